' Partial class of the bi-level device that runs the end check, fills the end-check view, and
' decides whether the program may go offline with unsaved changes. DoEndcheck reads the option
' flags from the end-check form and adjusts DevicePara values and their Changed flags. It packs
' them into ParaSend, adds the current time, writes to the port, and reads the parameters back to
' verify them. EndcheckUpdateDisplayData fills the end-check controls from the same DevicePara
' entries that DoEndcheck later writes. IsAllChangesSaved scans the Changed flags of PatientPara
' and DevicePara and offers to send or save each group.
Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports ObdeRa.MessageIDs
Partial Public Class BiLevel
    Inherits Device

#Region "Public Methods"

    ''' <summary>
    ''' do the endcheck, process the selected options and send them to the device
    ''' </summary>
    Public Overridable Function DoEndcheck() As Boolean
        ' Set to True only at the end of a normal run, so the early exits (no option chosen,
        ' failed write) and exceptions return False.
        Dim completed As Boolean = False
        ' Set during verification when the serial number or mode read back matches what was sent;
        ' both are passed to updateCurrentDeviceData.
        Dim serial As Boolean = False
        Dim modeChange As Boolean = False
        Try
            Dim checkFailed As Boolean
            Dim deleteData As Boolean
            Dim saveOnly As Boolean

            ' Index 1 of EndcheckOptions selects deleting data, and any other checked index
            ' selects the full send, for example options 1 and 3 checked sets both flags.
            With prFrmEndcheck
                'check which endcheck option is selected 
                For i As Integer = 0 To UBound(.EndcheckOptions)
                    If i = 1 And .EndcheckOptions(i) = True Then
                        deleteData = True
                    ElseIf .EndcheckOptions(i) = True Then
                        saveOnly = True
                    End If
                Next
                ' The full send wins over delete-only, so checking index 1 together with any other
                ' option still sends parameters.
                If saveOnly Then deleteData = False
                ' Leaves before the forms are disabled, so nothing has to be re-enabled on this
                ' path.
                If Not saveOnly And Not deleteData Then Exit Function
            End With

            ' Both forms stay disabled for the whole device exchange and are re-enabled on every
            ' exit path below.
            PRFrmMain.Enabled = False
            prFrmEndcheck.Enabled = False
            'delete the memory
            If deleteData Then
                ' Delete-only path: after clearing the memory the method skips straight to
                ' re-enabling the forms and reports success.
                prDeviceHandle.DeleteMemory()
            Else
                ' In the full-send path the memory is cleared only when the Memory option is also
                ' checked.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) Then prDeviceHandle.DeleteMemory()
            End If
            If saveOnly Then
                ' A five-step progress view is shown without step display while parameters are
                ' sent and checked.
                Dim frmTitle As String = _
                                     ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data export")
                Dim lblTitle As String = _
                    ResourceTools.getResourceString(PRFrmMain.IniLng, 37, "Sending Parameters")
                Dim btnTitle As String = _
                    ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
                Dim noOfSteps As Integer = 5
                Dim displaySteps As Boolean = False
                PRFrmMain.TryToInitProgressView(frmTitle, lblTitle, noOfSteps, btnTitle, displaySteps)
                PRFrmMain.TryToShowProgressView()

                Dim errorCode As Integer
                Dim n As Integer
                ' Prepares ParaSend before the parameter edits below are packed into it by
                ' WriteParaSend.
                IniParaSend(79)
                'delete modified data
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) Then
                    ' Only parameters marked Factory return to their default, and each one is
                    ' flagged as changed so it counts in the verification loop.
                    For n = 0 To UBound(DevicePara)
                        If DevicePara(n).Factory Then
                            DevicePara(n).Changed = 1
                            DevicePara(n).Value = DevicePara(n).Def
                        End If
                    Next
                End If
                'reset time counter info
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) Then
                    ' The four time counters are either zeroed and flagged for sending, or
                    ' restored to their last saved values with the changed flag cleared so unsent
                    ' edits are discarded.
                    DevicePara(ParaNames.FilterTime).Value = 0
                    DevicePara(ParaNames.FilterTime).Changed = 1
                    DevicePara(ParaNames.StandByTime).Value = 0
                    DevicePara(ParaNames.StandByTime).Changed = 1
                    DevicePara(ParaNames.BlowerTime).Value = 0
                    DevicePara(ParaNames.BlowerTime).Changed = 1
                    DevicePara(ParaNames.TherapyTime).Value = 0
                    DevicePara(ParaNames.TherapyTime).Changed = 1
                Else
                    DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Saved
                    DevicePara(ParaNames.FilterTime).Changed = 0
                    DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Saved
                    DevicePara(ParaNames.StandByTime).Changed = 0
                    DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Saved
                    DevicePara(ParaNames.BlowerTime).Changed = 0
                    DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Saved
                    DevicePara(ParaNames.TherapyTime).Changed = 0
                End If
                'reset language
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) Then
                    ' The language comes from the index the user picked, and TxtOffset is set
                    ' together with it, to 248 for index 1 and to 242 otherwise.
                    DevicePara(ParaNames.Language).Changed = 1
                    DevicePara(ParaNames.Language).Value = prFrmEndcheck.SavedLanguageIndex
                    If DevicePara(ParaNames.Language).Value = 1 Then
                        DevicePara(ParaNames.TxtOffset).Value = 248
                    Else
                        DevicePara(ParaNames.TxtOffset).Value = 242
                    End If
                End If
                'reset serialnumber
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) = False Then
                    ' When the option is unchecked, any pending serial-number edit is dropped and
                    ' the saved value is restored, so it is neither sent nor verified.
                    DevicePara(ParaNames.SerialNumber).Changed = 0
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Saved
                End If
                'reset Intro
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) = False Then
                    DevicePara(ParaNames.IntroText).Changed = 0
                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Saved
                End If

                ' WriteParaSend packs the DevicePara values into ParaSend before the copy and the
                ' time fields below are applied.
                WriteParaSend()
                ' Mirrors the 80 packed bytes into DeviceParameterData at offset 16, so
                ' ParaSend(0) lands in DeviceParameterData(16) and ParaSend(79) in
                ' DeviceParameterData(95).
                For n = 0 To 79
                    DeviceParameterData(n + 16) = ParaSend(n)
                Next n
                WriteServiceParaSend()
                ' Blocks the calling thread for three seconds before the current time is read and
                ' stamped into the buffer.
                System.Threading.Thread.Sleep(3000)
                Dim dtNow As Date = Now
                ' Each time field is stored as two decimal digits in hex form: minute 45 becomes
                ' "&H45", which is 69; year 2024 becomes 24 and then 36.
                ParaSend(16) = Math.Round(Val("&H" & CStr(Minute(dtNow))))
                ParaSend(15) = Math.Round(Val("&H" & CStr(Hour(dtNow))))
                ParaSend(17) = dtNow.DayOfWeek
                ' DayOfWeek gives 0 for Sunday, which is remapped to 7 so the day runs from 1 to
                ' 7.
                If ParaSend(17) = 0 Then ParaSend(17) = 7
                ParaSend(17) = Math.Round(Val("&H" & CStr(ParaSend(17))))
                ParaSend(18) = Math.Round(Val("&H" & CStr(DateAndTime.Day(dtNow))))
                ParaSend(19) = Math.Round(Val("&H" & CStr(Month(dtNow))))
                Dim prYear As Integer = Year(dtNow)
                prYear = prYear Mod 100
                ParaSend(20) = Math.Round(Val("&H" & CStr(prYear)))
                ' Adds 16 to byte 12 on every send and another 32 when the Memory option is
                ' checked, setting those two bit values on top of what WriteParaSend put there.
                ParaSend(12) += 16
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) Then
                    ParaSend(12) += 32
                End If

                ' Snapshot of every parameter value as sent, kept for comparison after the
                ' read-back.
                Dim PrValue(UBound(DevicePara)) As Object
                Dim reminder As Integer
                For reminder = 0 To UBound(DevicePara)
                    PrValue(reminder) = DevicePara(reminder).Value
                Next

                ' A nonzero result shows the error with its code, restores the forms and returns
                ' False without reading back.
                errorCode = DeviceModel.getInstance.PortCommunication.WriteData(&H41S, ParaSend) 'put parameters
                checkFailed = False
                If errorCode <> 0 Then
                    MsgBox(PRFrmMain.IniLng(4) + CStr(errorCode) + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    PRFrmMain.Enabled = True
                    prFrmEndcheck.Enabled = True
                    prFrmEndcheck.Activate()
                    Exit Function
                Else
                    Threading.Thread.Sleep(2000)
                End If

                Dim prChkVal As String = _
                        ResourceTools.getResourceString(PRFrmMain.ServiceLng, 38, "Checking Parameters")
                ChangeProgressComment(prChkVal)
                ' Reads back Bound + 1 bytes so the values the device accepted can be compared
                ' with the snapshot.
                errorCode = DeviceModel.getInstance.PortCommunication.ReadData(&H61S, Bound + 1) 'get device parameter
                If errorCode <> 0 Then
                    ' From here checkFailed is the error flag: a failed read shows one message and skips
                    ' the comparison below.
                    If Not checkFailed Then
                        Dim messageParts(4) As String
                        messageParts(0) = PRFrmMain.IniLng(4)
                        messageParts(1) = "1070" + vbCrLf
                        messageParts(2) = PRFrmMain.IniLng(5)
                        messageParts(3) = vbCrLf
                        messageParts(4) = PRFrmMain.IniLng(39)
                        MsgBox(messageParts(0) + messageParts(1) + messageParts(2) + messageParts(3) + messageParts(4), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    checkFailed = True
                End If

                If checkFailed = False Then
                    ' The read-back data replaces DeviceParameterData and is fed through
                    ' WriteDeviceParameters before the plausibility check and the comparison.
                    DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data
                    WriteDeviceParameters(0, DeviceModel.getInstance.PortCommunication.Data)
                    ' A failed plausibility check only shows a message; verification continues.
                    If PlausibilityPara() = False Then
                        Dim messageParts() As String = {PRFrmMain.IniLng(4), "1060" + vbCrLf, PRFrmMain.IniLng(34), vbCrLf, PRFrmMain.IniLng(35)}
                        MsgBox(messageParts(0) + messageParts(1) + messageParts(2) + messageParts(3) + messageParts(4), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    ' Only entries still flagged as changed are checked. A match clears the flag,
                    ' and a mismatch keeps it set and marks the check as failed, so that entry is
                    ' sent again next time.
                    For n = 0 To UBound(PrValue)
                        If DevicePara(n).Changed = 1 Then
                            If DevicePara(n).Value = PrValue(n) Then
                                If n = ParaNames.SerialNumber Then serial = True
                                If n = ParaNames.Mode Then modeChange = True
                                DevicePara(n).Changed = 0
                            ElseIf n = ParaNames.IntroText Then
                                ' A differing intro text is accepted when it contains the fixed
                                ' marker text, compared case-insensitively; without it the entry
                                ' counts as a mismatch.
                                If InStr(DevicePara(n).Value, "SydaRia", CompareMethod.Text) = 0 Then
                                    checkFailed = True
                                    DevicePara(n).Changed = 1
                                Else
                                    DevicePara(n).Changed = 0
                                End If
                            Else
                                checkFailed = True
                                DevicePara(n).Changed = 1
                            End If
                        End If
                    Next

                    ' One summary message covers all mismatches rather than one per parameter.
                    If checkFailed Then
                        Dim messageParts() As String = {PRFrmMain.IniLng(4), "1080" + vbCrLf, PRFrmMain.IniLng(5), vbCrLf, PRFrmMain.IniLng(39)}
                        MsgBox(messageParts(0) + messageParts(1) + messageParts(2) + messageParts(3) + messageParts(4), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' Runs whenever the read-back succeeded, even after mismatches, and passes
                    ' which of serial number and mode were confirmed.
                    PRFrmMain.updateCurrentDeviceData(serial, modeChange)
                End If
                ' The views are rewritten even when the read-back failed, so they show the current
                ' DevicePara state.
                checkFailed = False
                prDeviceHandle.WriteValuesOfView(prFrmPatient)
                prDeviceHandle.WriteValuesOfView(prFrmSettings)
                prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
            End If
            'resume with normal state
            PRFrmMain.Enabled = True
            ' Reached on both the delete-only path and the full-send path; the write-failure path
            ' restores the forms on its own.
            prFrmEndcheck.Enabled = True
            prFrmEndcheck.Activate()
            completed = True

        Catch ex As Exception
            ' Any exception is logged and the forms are re-enabled, and the method returns False.
            log.Error("error in Method DoEndcheck", ex)
            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True
        End Try
        Return completed
    End Function


    ''' <summary>
    ''' update data shown in views
    ''' </summary>
    Public Overridable Function EndcheckUpdateDisplayData()
        ' Errors are reported only when Debugvar is set; otherwise the controls stay as far as
        ' they were filled.
        Try
            Dim i As Integer
            Dim IntroStr1 As String
            Dim IntroStr2 As String

            ' The list holds two entries, so the stored language value must be 0 or 1 to select an
            ' entry.
            With prFrmEndcheck.CboLanguage
                .Items.Clear()
                .Items.Add(PRFrmMain.LngLng(0))
                .Items.Add(PRFrmMain.LngLng(1))
                .SelectedIndex = DevicePara(ParaNames.Language).Value
            End With
            ' And binds tighter than Or, so the language panel is enabled for versions in [4,
            ' 4.7), [5, 5.6), [6, 6.7) or exactly 7.0. For example, 5.3 enables it and 4.8
            ' disables it.
            If PrSWVersion < 4.7F And PrSWVersion >= 4 Or _
                PrSWVersion < 5.6F And PrSWVersion >= 5 Or _
                PrSWVersion < 6.7F And PrSWVersion >= 6 Or _
                PrSWVersion = 7.0F Then

                prFrmEndcheck.PnlLanguage.Enabled = True
            Else
                prFrmEndcheck.ChkLanguage.Checked = False
                prFrmEndcheck.PnlLanguage.Enabled = False
                prFrmEndcheck.CboLanguage.Items.Clear()
            End If

            With prFrmEndcheck
                ' Only the first eight characters of the serial number are shown, and the second
                ' box is emptied and disabled.
                .TxtSerial1.MaxLength = 8
                .TxtSerial2.MaxLength = 8
                .TxtSerial1.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 8))
                .TxtSerial2.Text = ""
                .TxtSerial2.Enabled = False

                ' The intro text is split into two 16-character lines with trailing spaces
                ' trimmed, so a 20-character text shows characters 1 to 16 and 17 to 20.
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                    IntroStr1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    .TxtIntro1.Text = IntroStr1.TrimEnd(New Char() {" "c})
                    IntroStr2 = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    .TxtIntro2.Text = IntroStr2.TrimEnd(New Char() {" "c})
                ElseIf Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                    IntroStr1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    .TxtIntro1.Text = IntroStr1.TrimEnd(New Char() {" "c})
                    .TxtIntro2.Text = ""
                Else
                    .TxtIntro1.Text = ""
                    .TxtIntro2.Text = ""
                End If
                ' Adds 18 numbered entries followed by one localized entry at index 18, which is
                ' preselected.
                .CboIntroText.Items.Clear()
                For i = 1 To 18
                    .CboIntroText.Items.Add("Intro" & i)
                Next i
                .CboIntroText.Items.Add(PRFrmMain.DeviceLng(32))
                .CboIntroText.SelectedIndex = 18

                ' Resets the input colors to black each time the view is filled.
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black
            End With
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("EndcheckUpdateDisplayData, " & ex.ToString, "BiLevel.vb")
        End Try
    End Function

    ''' <summary>
    ''' Check if it is allowed to go offline.
    ''' If there are unsaved data it is asked if they should be send first
    ''' </summary>
    Public Overridable Function IsAllChangesSaved() As Boolean
        ' Stays True unless the user cancels the first prompt, which returns False directly.
        Dim prAccept As Boolean = True
        Dim prPatientChanged As Boolean = False
        Dim prParamChanged As Boolean = False
        Dim prTimeCountChanged As Boolean = False
        Dim prOtherDataChanged As Boolean = False
        Try
            Dim i As Long
            Dim e As System.EventArgs
            Dim sender As Object
            Dim result As Long

            ' Any flagged patient entry marks patient data as changed, and an unsaved patient data
            ' set (PatDataSave False) marks other data for the save prompt.
            For i = 0 To UBound(PatientPara)
                If PatientPara(i).Changed = 1 Then prPatientChanged = True
            Next
            If PatDataSave = False Then prOtherDataChanged = True

            ' BlowerState is ignored. Changed indices 8 to 12, 16 to 21, 24 to 26 and
            ' MenuTypeChangeBlocked count as time and counter data, and every other changed index
            ' counts as a setting.
            For i = 0 To UBound(DevicePara)
                If i <> ParaNames.BlowerState Then
                    If DevicePara(i).Changed = 1 Then
                        If (i > 7 And i < 13) Or (i > 15 And i < 22) Or (i > 23 And i < 27) _
                             Or i = ParaNames.MenuTypeChangeBlocked Then
                            prTimeCountChanged = True
                        Else
                            prParamChanged = True
                        End If
                    End If
                End If
            Next i

            ' Sending to the device is offered only while online; offline, only the file-save
            ' prompt can appear.
            If Online Then
                If prOtherDataChanged Or prPatientChanged Or prParamChanged Or prTimeCountChanged Then
                    ' vbOKCancel plus vbAbortRetryIgnore adds up to the Yes/No/Cancel button
                    ' style, so the result is 6 for Yes, 7 for No or 2 for Cancel.
                    result = MsgBox(PRFrmMain.IniLng(50) + vbCrLf + PRFrmMain.IniLng(51), CInt(vbOKCancel + vbAbortRetryIgnore + MsgBoxStyle.Question), ProgName)
                    ' Yes opens the matching view for each changed group and asks once per group
                    ' before sending.
                    Select Case result
                        Case 6
                            If prParamChanged Then
                                SelectView(MainViews.ParameterSettings)
                                If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), vbYesNo + MsgBoxStyle.Question, ProgName) = vbYes Then
                                    SendParametersClicked()
                                End If
                            End If
                            If prTimeCountChanged Then
                                SelectView(MainViews.TimesAndCounters)
                                If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), vbYesNo + MsgBoxStyle.Question, ProgName) = vbYes Then
                                    SendServiceParametersClicked()
                                End If
                            End If
                        ' No returns at once, skipping the patient and save prompts below.
                        Case 7
                            Return True
                        Case 2
                            Return False
                    End Select
                End If

                ' Asked whenever online patient changes exist, after any Yes in the prompt above.
                If prPatientChanged Then
                    SelectView(MainViews.Patient)
                    If MsgBox(PRFrmMain.IniLng(54) & vbCrLf & PRFrmMain.IniLng(55), vbYesNo + MsgBoxStyle.Question, ProgName) = vbYes Then
                        AcceptPatientDataClicked()
                        ' Accepted patient data also counts as unsaved data, so the save prompt
                        ' follows.
                        prOtherDataChanged = True
                    End If
                End If
            End If

            ' Saving is refused with a message while real-time data is running. Otherwise Save As
            ' runs when no file is open and Save runs when one is, with sender and e passed as
            ' Nothing.
            If prOtherDataChanged Then
                If MsgBox(PRFrmMain.IniLng(56) & vbCrLf & PRFrmMain.IniLng(57), vbYesNo + MsgBoxStyle.Question, ProgName) = vbYes Then
                    SelectView(MainViews.Patient)

                    If Not (DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning) Then
                        If Not FileOpened Then
                            PRFrmMain.MnuSaveAs_Click(sender, e)
                        Else
                            PRFrmMain.MnuSave_Click(sender, e)
                        End If
                    Else
                        MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)
                    End If
                End If
            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("IsAllChangesSaved, " & ex.ToString, "BiLevel")
        End Try
        ' Returns True after all prompts, including when the user declines to send or save.
        Return prAccept
    End Function
#End Region
End Class
