' Checks whether edited patient and device parameters still need to be sent to a connected device,
' and reports whether the program may carry on, along with reading a power-status flag from the
' device. IsAllChangesSaved sorts the changed-parameter flags into groups. It asks about sending
' only while the current device is online. It then sends each group through the matching send
' routine, picked by the device's data-source group. CheckDevicePower runs one port read and turns
' a byte of the reply into a tri-state result.
Imports System.IO.Ports

Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.devicecom
Imports ObdeRa.devicesyncconfig

Partial Public Class PointS20
    Inherits MonoLevel

#Region "Subs"

    ''' <summary>
    ''' Returns False only when the user picks Cancel in the first prompt. Every other path,
    ''' including an exception, keeps the True set before any work is done, so callers can treat
    ''' False as "stay where you are".
    ''' </summary>
    Public Overrides Function IsAllChangesSaved() As Boolean
        Dim PatChanged As Boolean
        Dim PatChanged2 As Boolean
        Dim DevChanged As Boolean
        Dim DevChanged2 As Boolean
        Dim TimerChanged As Boolean
        Dim i As Long
        Dim answer As Long
        Try
            PatChanged = False
            PatChanged2 = False
            DevChanged = False
            DevChanged2 = False
            TimerChanged = False

            IsAllChangesSaved = True

            ''''''''''''''''''''''''''''''Parameters''''''''''''''''''''''''''''''''''''

            For i = 0 To UBound(PatientPara)
                ' Patient changes are split by PrSWVersion. From version 1.502 on, they join the
                ' combined send prompt. Below it, they get the separate older-firmware handling
                ' further down.
                If PatientPara(CInt(i)).Changed = 1 Then
                    If PrSWVersion >= 1.502F Then
                        PatChanged = True
                    Else
                        PatChanged2 = True
                    End If
                End If
            Next i
            For i = 0 To UBound(DevicePara)
                If DevicePara(CInt(i)).Changed = 1 Then
                    ' And binds tighter than Or, so this picks indices 19–23, 27–34, 39–46 and
                    ' MenuTypeChangeBlocked. Those indices go out through
                    ' SendServiceParametersClicked from the TimesAndCounters view, and all others
                    ' through SendParametersClicked.
                    If i > 18 And i < 24 Or i > 26 And i < 35 Or i > 38 And i < 47 Or i = ParaNames.MenuTypeChangeBlocked Then
                        DevChanged2 = True
                    Else
                        DevChanged = True
                    End If
                End If
            Next i

            ' With no current device, or one that is not online, nothing is sent and nothing is
            ' asked, and the function returns True.
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then
                    If PatChanged Or DevChanged Or DevChanged2 Then
                        ' The button flags OR together to 1 Or 2 = 3, which is Yes/No/Cancel, plus
                        ' the question icon. That gives style 35, so the Cases below handle Yes,
                        ' No and Cancel.
                        answer = MsgBox(PRFrmMain.IniLng(50) & vbCrLf & PRFrmMain.IniLng(51), vbOKCancel Or vbAbortRetryIgnore Or vbQuestion, ProgName)

                        Select Case answer

                            Case MsgBoxResult.Yes 'send
                                ' PDB and SD devices get all parameters in one call. A CPAP device
                                ' is handled group by group, with a view switch and its own
                                ' confirmation before each send.
                                If devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB Or devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device Then
                                    PRFrmMain.SendParametersToSD()
                                ElseIf devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.CPAP Then
                                    If DevChanged = True Then
                                        SelectView(MainViews.ParameterSettings)
                                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                                            SendParametersClicked()
                                        End If
                                    End If
                                    If DevChanged2 = True Then
                                        SelectView(MainViews.TimesAndCounters)
                                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                                            SendServiceParametersClicked()
                                        End If
                                    End If
                                    If PatChanged = True Then
                                        SelectView(MainViews.Patient)
                                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                                            AcceptPatientDataClicked()
                                        End If
                                    End If
                                End If

                            ' No discards the pending sends and returns at once. The
                            ' older-firmware patient step and the save offer below are skipped.
                            Case MsgBoxResult.No
                                IsAllChangesSaved = True
                                Exit Function

                            Case MsgBoxResult.Cancel
                                IsAllChangesSaved = False
                                Exit Function
                        End Select
                    End If

                    ' Reached after a Yes, or when only older-firmware patient changes exist.
                    ' Accepting them here is the only place TimerChanged becomes True.
                    If PatChanged2 = True Then 'prior to 1.502
                        SelectView(MainViews.Patient)
                        If MsgBox(PRFrmMain.IniLng(54) & vbCrLf & PRFrmMain.IniLng(55), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                            AcceptPatientDataClicked()
                            TimerChanged = True
                        End If
                    End If

                End If

                ' After patient data is accepted on older firmware, the user is offered a save of
                ' the current data to file.
                If TimerChanged = True Then
                    If MsgBox(PRFrmMain.IniLng(56) & vbCrLf & PRFrmMain.IniLng(57), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                        SelectView(MainViews.Patient)
                        ' Saving is refused while realtime requests are running. Otherwise Save As
                        ' is used when no file is open yet, and plain Save when one is.
                        If Not devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                            If FileOpened = False Then
                                PRFrmMain.MnuSaveAs_Click(Nothing, Nothing)
                            Else
                                PRFrmMain.MnuSave_Click(Nothing, Nothing)
                            End If
                        Else
                            MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IsAllChangesSaved, " & ex.ToString(), "AutoCPAP")
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 when any of bits 2-5 of data byte 2 is set, 0 when none is, -1 when the read
    ''' fails; an exception also gives -1.
    ''' </summary>
    Public Overrides Function CheckDevicePower() As Integer
        Dim bitsArr(7) As Byte
        Dim i, retVal As Integer
        Dim tempData() As Byte
        Try
            ' Command 64 with an empty sub-command. A return of 0 means the read succeeded and the
            ' reply is in Data.
            retVal = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(CByte(64), RCISubCommand.EMPTY_COMMAND)
            tempData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            If retVal = 0 Then
                For i = 0 To 7
                    ' Each pass takes the lowest bit and then halves the byte, so bitsArr(0) holds
                    ' the least significant bit.
                    bitsArr(i) = CType(tempData(2) Mod 2, Byte)
                    tempData(2) = CType(tempData(2) \ 2, Byte)
                Next i
                ' This tests the mask 60, which is bits 2 to 5. For example, a byte of 16 gives
                ' bitsArr(4) = 1, so the result is 1. A byte of 3 sets only bits 0 and 1, so the
                ' result is 0.
                If bitsArr(2) = 1 Or bitsArr(3) = 1 Or bitsArr(4) = 1 Or bitsArr(5) = 1 Then
                    CheckDevicePower = 1
                Else
                    CheckDevicePower = 0
                End If
            Else
                CheckDevicePower = -1
            End If
        Catch ex As Exception
            CheckDevicePower = -1
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Function

#End Region

End Class
