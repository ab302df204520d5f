Imports System.IO.Ports
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.deviceproperties
Imports ObdeRa.devicelog

Partial Public Class MELODY2
    Inherits BiLevel


#Region "MediaChecks"
    ''' <summary>
    ''' Checks, that patient data or device parameters have are not saved inbetween a media check
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function IsAllChangesSaved() As Boolean
        ' Both variables stay Nothing and are passed as sender and event arguments to the menu
        ' handlers.
        Dim EmptyArgs As EventArgs
        Dim NotSavedAny As Object
        Try
            Dim sgn As Long
            Dim NotSavedDev As Boolean = False 'Device having not accepted parameter changes
            Dim NotSavedPat As Boolean = False 'Online patientdata have not been named
            Dim SendDev As Boolean = False
            Dim AcceptPat As Boolean = False
            Dim NotSavedST As Boolean = False
            Dim i As Long

            IsAllChangesSaved = True
            For i = 0 To UBound(PatientPara)
                If PatientPara(i).Changed = 1 Then
                    ' From software version 1.502 on, changed patient data is handled in the
                    ' combined question; older versions get the separate accept question below.
                    If PrSWVersion >= 1.502F Then
                        NotSavedPat = True '"no" - since we have to start auto send online data after new adjusted alarm limits
                    Else
                        AcceptPat = True
                    End If
                End If
            Next

            'Device parameters
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Changed = 1 Then
                    ' Indexes 19-23, 27-34 and 39-46 are times and counters and are sent by
                    ' SendServiceParametersClicked; every other changed index goes through
                    ' SendParametersClicked.
                    If (i > 18 And i < 24) Or (i > 26 And i < 35) Or (i > 38 And i < 47) Then
                        NotSavedST = True
                    Else
                        NotSavedDev = True
                    End If
                End If
            Next

            If Online Then
                If (SendDev Or NotSavedPat Or AcceptPat Or NotSavedDev Or NotSavedST) = True Then
                    'Messagebox() - show question if device parameters should be sent
                    sgn = MsgBox(PRFrmMain.IniLng(50) & vbNewLine & PRFrmMain.IniLng(51), vbQuestion + vbAbortRetryIgnore + vbOKCancel, ProgName)
                    Select Case sgn
                        Case vbYes
                            If NotSavedDev Then 'Device parameters if not sent now
                                'Send device parameters to device
                                SelectView(MainViews.ParameterSettings)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), vbYesNo + vbQuestion, ProgName) = vbYes Then
                                    SendParametersClicked()
                                End If
                            End If
                            If NotSavedST Then 'Times and counters if not sent now
                                SelectView(MainViews.TimesAndCounters)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), vbYesNo + vbQuestion, ProgName) = vbYes Then
                                    SendServiceParametersClicked()
                                End If
                            End If
                            If NotSavedPat Then 'Patient Data if not accepted now
                                'Accept patient data
                                SelectView(MainViews.Patient)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), vbYesNo + vbQuestion, ProgName) = vbYes Then
                                    AcceptPatientDataClicked()
                                End If
                            End If
                        ' No keeps the changes unsent and skips the accept and save questions.
                        Case vbNo
                            IsAllChangesSaved = True
                            Exit Function
                        ' False tells the caller that changes are still pending.
                        Case vbCancel
                            IsAllChangesSaved = False
                            Exit Function
                    End Select
                End If
                ' After Yes in the combined question, older versions still get the separate accept
                ' question here.
                If AcceptPat Then 'patient name/changed data is not accepted. That situation occurs only in online mode
                    SelectView(MainViews.Patient)
                    If MsgBox(PRFrmMain.IniLng(54) & vbNewLine & PRFrmMain.IniLng(55), vbYesNo + vbQuestion, ProgName) = vbYes Then
                        'Accept patient data
                        AcceptPatientDataClicked()
                        ' Only accepting patient data here leads to the save question.
                        SendDev = True
                    End If
                End If
            End If

            If SendDev Then 'Asking for sending/saving patient data automatically
                If MsgBox(PRFrmMain.IniLng(56) & vbNewLine & PRFrmMain.IniLng(57), vbYesNo + vbQuestion, ProgName) = vbYes Then
                    'show patient view
                    SelectView(MainViews.Patient)
                    ' Saving is refused while realtime requests are running.
                    If Not ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                        ' Without an open file, Save As is used so a file name is chosen.
                        If Not FileOpened Then
                            PRFrmMain.MnuSaveAs_Click(NotSavedAny, EmptyArgs)
                        Else
                            PRFrmMain.MnuSave_Click(NotSavedAny, EmptyArgs)
                        End If
                    Else
                        MsgBox(PRFrmMain.IniLng(58), vbOKOnly + vbCritical, ProgName)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception is swallowed, so the result stays True unless Cancel already set
            ' False.
            If Debugvar Then ErrorMessage("IsAllChangesSaved, " & ex.ToString, "AutoCPAP")
        End Try
    End Function

    ''' <summary>
    ''' Checks, if an external power supply is connected - power loss warning
    ''' </summary>
    ''' <returns>1, if power is connected, 0 if not, -1 if the device could not be read</returns>
    ''' <remarks>This test only works when the communication module is inserted</remarks>
    Public Overrides Function CheckDevicePower() As Integer
        Try
            Dim bitcomp(7) As Byte
            Dim counter, value As Integer
            Dim data() As Byte
            value = DeviceModel.getInstance.PortCommunication.ReadData(64, RCISubCommand.EMPTY_COMMAND)
            data = DeviceModel.getInstance.PortCommunication.Data
            If value = 0 Then
                ' Splits data(2) into bits, least significant first, and leaves data(2) at 0.
                ' Example: 20 = 00010100 gives bits 2 and 4.
                For counter = 0 To 7
                    bitcomp(counter) = data(2) Mod 2
                    data(2) = data(2) \ 2
                Next
                ' Any of bits 2 to 5 counts as power connected, the same as (byte And &H3C) <> 0.
                If bitcomp(2) = 1 Or bitcomp(3) = 1 Or bitcomp(4) = 1 Or bitcomp(5) = 1 Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return -1
            End If
        Catch ex As Exception
            ' After an exception the function returns -1, the same as a failed read.
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
            Return -1
        End Try
    End Function

#End Region


End Class
