' Implements two overrides for the device class. IsAllChangesSaved reports whether the caller may
' go on. It reads the Changed flags in Device.PatientPara and Device.DevicePara and sorts them
' into patient, device and time/counter groups. For an online device it then asks the user through
' message boxes, calls the matching send or accept handlers for the data source, and can save the
' file. CheckDevicePower sends one read with command &H40 and maps four bits of byte 2 of
' PortCommunication.Data to mains, battery or unknown.
#Region " Imports "

Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.threading

Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports System.Windows.Forms
Imports System

#End Region

Partial Public Class PointCPAP
    Inherits MonoLevel

    ''' <summary>
    ''' Returns False only when the user picks Cancel in the first dialog. Every other path,
    ''' including a caught exception, returns True.
    ''' </summary>
    Public Overrides Function IsAllChangesSaved() As Boolean

        Dim Filediff As Boolean
        Dim Again As Boolean
        Dim DataSaved As Boolean
        Dim DeviceDataChanged As Boolean
        Dim PatientDataChanged As Boolean
        Dim TimeCounterChanged As Boolean
        Dim i As Long
        Dim LngAns As MsgBoxResult
        Dim minu As Long, maxu As Long

        Try
            PatientDataChanged = False
            DataSaved = False
            DeviceDataChanged = False
            Filediff = False
            TimeCounterChanged = False
            Again = True

            ' at first check ob PatData oder DevData changed
            minu = 0
            ' A flag of 1 marks an edited entry. With PrSWVersion 1.502 or higher it joins the
            ' general send prompt. Below that it only sets DataSaved, which leads to the separate
            ' accept prompt and then to the save prompt.
            maxu = UBound(Device.PatientPara)
            For i = minu To maxu
                If Device.PatientPara(i).Changed = 1 Then
                    If PrSWVersion >= 1.502F Then
                        PatientDataChanged = True
                    Else
                        DataSaved = True
                    End If
                End If
            Next

            minu = 0
            maxu = UBound(Device.DevicePara)
            For i = minu To maxu
                If Device.DevicePara(i).Changed = 1 Then
                    ' And binds tighter than Or, so the test covers indexes 19 to 23, 27 to 34, 39
                    ' to 46 and MenuTypeChangeBlocked. For example, i = 30 counts as a
                    ' time/counter change, while i = 24 counts as device data.
                    If i > 18 And i < 24 Or i > 26 And i < 35 Or i > 38 And i < 47 Or i = ParaNames.MenuTypeChangeBlocked Then
                        TimeCounterChanged = True
                    Else
                        DeviceDataChanged = True
                    End If

                End If
            Next

            ' --- ask for device data

            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                If DeviceModel.getInstance().CurrentDevice.OnlineState = ObdeRa.devicedef.OnlineState.ONLINE Then
                    If PatientDataChanged Or DeviceDataChanged Or TimeCounterChanged Then
                        ' The styles add to 1 + 2 = 3, which is YesNoCancel plus the question
                        ' icon, so the Yes, No and Cancel cases below are the possible answers.
                        LngAns = MsgBox(PRFrmMain.IniLng(50) & vbCrLf & PRFrmMain.IniLng(51), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, ProgName)
                        Select Case LngAns
                            Case MsgBoxResult.Yes
                                ' PDB and SD data sources get all changes in one
                                ' SendParametersToSD call. A CPAP source is handled one group at a
                                ' time, each with its own view and confirmation.
                                If DeviceModel.getInstance().CurrentDevice.DataSource.ID = ObdeRa.devicedef.DeviceGroupId.PDB Or DeviceModel.getInstance().CurrentDevice.DataSource.ID = ObdeRa.devicedef.DeviceGroupId.SD_Device Then
                                    PRFrmMain.SendParametersToSD()
                                ElseIf DeviceModel.getInstance().CurrentDevice.DataSource.ID = ObdeRa.devicedef.DeviceGroupId.CPAP Then
                                    If DeviceDataChanged Then
                                        SelectView(MainViews.ParameterSettings)
                                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                                            SendParametersClicked()
                                        End If
                                    End If
                                    If TimeCounterChanged Then
                                        SelectView(MainViews.TimesAndCounters)
                                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                                            SendServiceParametersClicked()
                                        End If
                                    End If


                                    If PatientDataChanged Then
                                        SelectView(MainViews.Patient)
                                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                                            AcceptPatientDataClicked()
                                        End If
                                    End If
                                End If
                            ' No returns at once and skips the DataSaved and save prompts. Yes
                            ' falls through to them.
                            Case MsgBoxResult.No
                                Return True
                            Case MsgBoxResult.Cancel
                                Return False
                        End Select
                    End If
                    ' This is checked whether or not the first dialog was shown. It runs only
                    ' after a Yes or when no group was flagged.
                    If DataSaved Then
                        SelectView(MainViews.Patient)
                        If MsgBox(PRFrmMain.IniLng(54) & vbCrLf & PRFrmMain.IniLng(55), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                            AcceptPatientDataClicked()
                            ' Filediff is set only on this path, so the save prompt below can
                            ' appear only for an online device whose patient data was accepted
                            ' here.
                            Filediff = True
                        End If
                    End If
                End If

                ' save trenddata with new data from device
                If Filediff Then
                    If MsgBox(PRFrmMain.IniLng(56) & vbCrLf & PRFrmMain.IniLng(57), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                        SelectView(MainViews.Patient)
                        ' Saving is refused while realtime requests are running, and message 58 is
                        ' shown instead.
                        If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                            ' Uses Save As when no file is open yet, otherwise saves to the open
                            ' file.
                            If Not FileOpened Then
                                PRFrmMain.MnuSaveAs_Click(Nothing, Nothing)
                            Else
                                PRFrmMain.MnuSave_Click(Nothing, Nothing)
                            End If
                        Else
                            MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, ProgName)
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            ' The error is reported only when Debugvar is set. The function then returns True.
            If Debugvar Then ErrorMessage("IsAllChangesSaved, " & ex.ToString, "AutoCPAP")
        End Try

        Return Again
    End Function



    ''' <summary>
    ''' Returns 0 for mains, 1 for battery and -1 when the read fails or throws.
    ''' </summary>
    Public Overrides Function CheckDevicePower() As Integer
        ' check, what kind of power device uses
        'If Ergebnis = 0 then the sytem is running on the network
        '                = 1                  running on the battery
        '                = -1                 unknown
        '

        Dim tmpbackup() As Byte
        Dim Device_State(7) As Byte
        Dim i As Integer
        Dim back As Integer

        Try
            ' A return value of 0 from ReadData means the reply bytes in Data can be used.
            back = DeviceModel.getInstance().PortCommunication.ReadData(&H40, RCISubCommand.EMPTY_COMMAND)
            tmpbackup = DeviceModel.getInstance().PortCommunication.Data
            ' Das Byte 2 wurde vom Aufrufer als von rechts nach links umgekehrte Bitfolge ausgewertet
            If back = 0 Then
                i = 0
                Do
                    ' Splits byte 2 into bits, least significant first, so Device_State(k) holds
                    ' bit k. After eight halvings the byte is zero.
                    Device_State(i) = tmpbackup(2) Mod 2
                    tmpbackup(2) = tmpbackup(2) \ 2
                    i = i + 1
                Loop Until i >= 8
                ' Any of bits 2 to 5 (mask &H3C) means battery. For example, a byte of &H0C (12)
                ' sets bits 2 and 3 and returns 1, while &H03 sets only bits 0 and 1 and returns
                ' 0.
                If Device_State(2) = 1 Or Device_State(3) = 1 Or Device_State(4) = 1 Or Device_State(5) = 1 Then
                    CheckDevicePower = 1
                Else
                    CheckDevicePower = 0
                End If
            Else
                CheckDevicePower = -1
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
            ' The same -1 is returned for an exception as for a failed read, so callers cannot
            ' tell the two apart.
            CheckDevicePower = -1
        End Try
    End Function




End Class ' pointCPAP
