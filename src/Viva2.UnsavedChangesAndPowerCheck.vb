' Checks for unsaved parameter and patient changes and walks the user through saving them, and
' reads a device status byte to report a power check result. IsAllChangesSaved sorts changed
' entries of PatientPara and DevicePara into groups. When online, it asks the user and, per group,
' switches view and offers to send the data. It returns False only when the user cancels, so the
' caller can stop. CheckDevicePower returns 1, 0 or -1 from one ReadData call.
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom

Partial Class Viva2
    Inherits MonoLevel

#Region "Functions for level specific dialog (Get values box)"


    ''' <summary>
    ''' Checks if everything is saved
    ''' </summary>
    Public Overrides Function IsAllChangesSaved() As Boolean
        Dim response As Long
        Dim changedPRPatient As Boolean = False
        Dim changedSRPatient As Boolean = False
        Dim changedPRDevice As Boolean = False
        Dim changedSRDevice As Boolean = False
        Dim changedService As Boolean = False
        Dim i As Long
        Dim result As Boolean = True

        Try
            ' PatientPara entries with Changed = 1 go into one of two flags by PrSWVersion. At
            ' 1.502 or higher they join the combined prompt. Below it they get their own accept
            ' prompt further down.
            For i = 0 To UBound(PatientPara)
                If PatientPara(i).Changed = 1 Then
                    If PrSWVersion >= 1.502F Then
                        changedPRPatient = True
                    Else
                        changedSRPatient = True
                    End If
                End If
            Next i
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Changed = 1 Then
                    ' The index alone decides the group. Indices 19–23, 27–34 and 39–46 count as
                    ' service parameters. For example, index 20 sets changedService and index 24
                    ' sets changedPRDevice.
                    If i > 18 And i < 24 Or i > 26 And i < 35 Or i > 38 And i < 47 Then
                        changedService = True
                    Else
                        changedPRDevice = True
                    End If
                End If
            Next i

            If Online Then
                If changedSRDevice Or changedPRPatient Or changedSRPatient Or changedPRDevice Or changedService Then
                    ' OkCancel Or AbortRetryIgnore combines to the YesNoCancel style, which is why
                    ' the answers handled are Yes, No and Cancel. On Yes, each changed group gets
                    ' its own view switch and confirmation before sending, in the order device,
                    ' service, patient.
                    response = MsgBox(PRFrmMain.IniLng(50) & vbNewLine & PRFrmMain.IniLng(51), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, ProgName)
                    Select Case response
                        Case MsgBoxResult.Yes
                            If changedPRDevice Then
                                SelectView(MainViews.ParameterSettings)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    SendParametersClicked()
                                End If
                            End If
                            If changedService Then
                                SelectView(MainViews.TimesAndCounters)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    SendServiceParametersClicked()
                                End If
                            End If
                            If changedPRPatient Then
                                SelectView(MainViews.Patient)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    AcceptPatientDataClicked()
                                End If
                            End If
                        ' Cancel returns False so the caller can abort. No returns True and leaves
                        ' the changes unsent.
                        Case MsgBoxResult.Cancel
                            result = False
                            Return result
                        Case MsgBoxResult.No
                            result = True
                            Return result
                    End Select
                End If
                If changedSRPatient Then
                    SelectView(MainViews.Patient)
                    If MsgBox(PRFrmMain.IniLng(54) & vbNewLine & PRFrmMain.IniLng(55), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                        AcceptPatientDataClicked()
                        ' Accepting the patient data sets changedSRDevice, which leads into the
                        ' save-to-file prompt that follows.
                        changedSRDevice = True
                    End If
                End If
            End If

            If changedSRDevice Then
                If MsgBox(PRFrmMain.IniLng(56) & vbNewLine & PRFrmMain.IniLng(57), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    SelectView(MainViews.Patient)
                    ' Saving is refused with a message while realtime requesting runs. Otherwise
                    ' Save As is used when no file is open, and Save when one is.
                    If Not DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                        If Not FileOpened Then
                            'the file is not opend so we have to do the complete jam with new file
                            PRFrmMain.MnuSaveAs_Click(Nothing, Nothing)
                        Else
                            'there is a file opend, so save that one
                            PRFrmMain.MnuSave_Click(Nothing, Nothing)
                        End If
                    Else
                        MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception is reported only when Debugvar is set. result keeps its value, which
            ' is True unless an earlier branch returned.
            If Debugvar Then ErrorMessage("IsAllChangesSaved, " & ex.ToString, "AutoCPAP")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns values of device power check
    ''' </summary>
    Public Overrides Function CheckDevicePower() As Integer
        ' sw receives the eight bits of status byte 2, least significant bit first.
        Dim sw(7) As Byte
        Dim i As Integer
        Dim result As Integer
        Dim ret As Integer
        Dim daten() As Byte

        Try

            ' A return value of 0 means the read succeeded, and the reply is then taken from
            ' PortCommunication.Data.
            ret = DeviceModel.getInstance.PortCommunication.ReadData(64, RCISubCommand.EMPTY_COMMAND)

            daten = DeviceModel.getInstance.PortCommunication.Data

            If ret = 0 Then
                For i = 0 To 7
                    ' Repeated Mod 2 and integer division by 2 split the byte into bits. For
                    ' example, 20 gives bits 2 and 4 set, so the result is 1. A value of 3 sets
                    ' only bits 0 and 1, so the result is 0.
                    sw(i) = daten(2) Mod 2
                    daten(2) = daten(2) \ 2
                Next i

                If sw(2) = 1 Or sw(3) = 1 Or sw(4) = 1 Or sw(5) = 1 Then
                    result = 1
                Else
                    result = 0
                End If
            Else
                ' A failed read returns -1, the same value as an exception, so callers cannot tell
                ' the two apart.
                result = -1
            End If

        Catch ex As Exception
            ' An exception returns -1 (unknown).
            result = -1
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
        End Try
        Return result
    End Function

#End Region

End Class
