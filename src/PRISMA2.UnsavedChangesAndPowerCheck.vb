' Checks a PRISMA2 session for pending edits before it is left, and reads the device's power
' state. IsAllChangesSaved scans the Changed flags of PatientPara and DevicePara and asks the user
' through the localized PRFrmMain.IniLng texts. It then switches to the view where each change
' lives, calls the matching send or accept handler, and offers to save to file. CheckDevicePower
' reads a status reply through the shared DeviceModel port and tests bits of its third byte.
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports System.IO.Ports
Imports log4net

Partial Public Class PRISMA2
    Inherits BiLevel

    ''' <summary>
    ''' Returns False only when the user picks Cancel in the first prompt. Yes, No, offline use, no
    ''' changes and a caught exception all leave it True.
    ''' </summary>
    Public Overrides Function IsAllChangesSaved() As Boolean
        'if changes are made but not accepted or saved
        Dim bAllOK As Boolean
        Try
            Dim tmp As Long
            Dim accepted As Boolean = False
            Dim patientAccepted As Boolean = False
            Dim send As Boolean = False
            Dim answer As Boolean = False
            Dim serviceparachanged As Boolean = False
            bAllOK = True

            Dim i As Long
            For i = 0 To UBound(PatientPara)
                If PatientPara(i).Changed = 1 Then
                    ' Depending on PrSWVersion, a changed patient value is either accepted on the
                    ' device (1.502 and later) or sent (earlier), so accepted and send are never
                    ' both set in one call.
                    If (PrSWVersion >= 1.502F) Then
                        accepted = True
                    Else
                        send = True
                    End If
                End If
            Next i
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Changed = 1 Then
                    ' Indices 19 to 23, 27 to 34 and 39 to 46 count as service parameters, handled
                    ' from the TimesAndCounters view. Every other changed index goes through
                    ' ParameterSettings.
                    If (i > 18 And i < 24) Or (i > 26 And i < 35) Or (i > 38 And i < 47) Then
                        serviceparachanged = True
                    Else
                        answer = True
                    End If
                End If
            Next i

            ' When offline, no prompt is shown and patientAccepted stays False, so True is
            ' returned without saving.
            If Online Then

                ' patientAccepted is still False at this point, since it is only set after the
                ' send prompt below.
                If patientAccepted Or accepted Or send Or answer Or serviceparachanged Then

                    ' OkCancel (1) Or AbortRetryIgnore (2) gives the YesNoCancel style (3), which
                    ' is why the cases below test Yes, No and Cancel.
                    tmp = MsgBox(PRFrmMain.IniLng(50) & vbNewLine & PRFrmMain.IniLng(51), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, ProgName)

                    Select Case tmp
                        ' Each pending category is handled in turn: switch to its view, confirm
                        ' once more, then send or accept. Declining one still moves on to the
                        ' next.
                        Case MsgBoxResult.Yes
                            If answer = True Then
                                SelectView(MainViews.ParameterSettings)

                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    SendParametersClicked()
                                End If

                            End If

                            If serviceparachanged = True Then
                                SelectView(MainViews.TimesAndCounters)

                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    SendServiceParametersClicked()
                                End If

                            End If

                            If accepted = True Then
                                SelectView(MainViews.Patient)

                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    AcceptPatientDataClicked()
                                End If

                            End If

                        ' Exit Try here skips both the send prompt and the save offer below.
                        Case MsgBoxResult.No
                            bAllOK = True
                            'discard the changes
                            Exit Try
                        Case MsgBoxResult.Cancel
                            bAllOK = False
                            'cancel everything
                            Exit Try

                    End Select
                End If

                ' Reached after Yes or when nothing changed. send is set only below version 1.502,
                ' so this prompt and the later save offer occur only there.
                If send = True Then

                    SelectView(MainViews.Patient)

                    If MsgBox(PRFrmMain.IniLng(54) & vbNewLine & PRFrmMain.IniLng(55), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                        AcceptPatientDataClicked()
                        patientAccepted = True
                    End If

                End If


            End If

            If patientAccepted = True Then

                If MsgBox(PRFrmMain.IniLng(56) & vbNewLine & PRFrmMain.IniLng(57), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    SelectView(MainViews.Patient)
                    ' Saving is refused while realtime data is running. Otherwise FileOpened
                    ' chooses between Save and Save As.
                    If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then

                        If Not FileOpened Then
                            PRFrmMain.MnuSaveAs_Click(Nothing, Nothing)
                        Else
                            PRFrmMain.MnuSave_Click(Nothing, Nothing)
                        End If

                    Else
                        MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)
                    End If
                End If
            End If

        Catch ex As Exception
            If Debugvar Then
                Deklarationen.ErrorMessage("IsAllChangesSaved, " & ex.ToString, "AutoCPAP")
            End If
        End Try

        Return bAllOK
    End Function

    ''' <summary>
    ''' Returns 1 if any of bits 2 to 5 of the third reply byte is set, 0 if none is, and -1 if the
    ''' read does not return 0 or throws.
    ''' </summary>
    Public Overrides Function CheckDevicePower() As Integer
        Dim res As Integer
        Dim bit(7) As Byte
        Dim i As Integer
        Dim data As Byte()

        Try
            ' Only a ReadData result of 0 lets the reply bytes in PortCommunication.Data be
            ' decoded.
            res = DeviceModel.getInstance().PortCommunication.ReadData(64, RCISubCommand.EMPTY_COMMAND)
            data = DeviceModel.getInstance().PortCommunication.Data
            If res = 0 Then
                ' Bits are peeled off least significant first, so bit(i) holds bit i. For example,
                ' a byte of 20 (binary 10100) gives bit(2)=1 and bit(4)=1, so the function returns
                ' 1.
                For i = 0 To 7
                    bit(i) = data(2) Mod 2
                    data(2) = data(2) \ 2
                Next i

                If bit(2) = 1 Or bit(3) = 1 Or bit(4) = 1 Or bit(5) = 1 Then
                    CheckDevicePower = 1
                Else
                    CheckDevicePower = 0
                End If
            Else
                CheckDevicePower = -1
            End If
        Catch ex As Exception
            CheckDevicePower = -1
            If Debugvar Then
                Deklarationen.ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try

    End Function
End Class
