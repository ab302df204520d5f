' Runs the end check for the PRISMA2 device and refreshes the end-check form's fields from the
' device parameters. DoEndcheck reads the option flags of prFrmEndcheck and may clear the device
' memory. It then prepares the DevicePara array: factory defaults, zeroed or restored time
' counters, language, serial number and intro text. It packs these into ParaSend behind a time
' stamp, writes them to the device and reads them back to verify each parameter it marked as
' changed. With the parameter option and PrSWVersion of 1.502 or more, it also resets the patient
' parameters to defaults and writes and verifies them the same way. The main and end-check forms
' are disabled for the run, and every exit after that point, including the exception handler,
' enables them again.
Option Strict Off
Option Explicit On

Imports ObdeRa.devicecom
Imports System.Math
Imports System.Threading
Imports log4net
Imports ObdeRa.common
Imports ObdeRa.gui
Imports System.Drawing
Imports ObdeRa.devicelog

Partial Public Class PRISMA2
    Inherits BiLevel

    ''' <summary>
    ''' Returns True when the selected steps ran to the end and False when nothing was selected, a
    ''' write failed, the patient readback failed or an exception occurred. The last two return the
    ''' Boolean default rather than an explicit value. Verification mismatches are only reported and
    ''' do not change the result.
    ''' </summary>
    Public Overrides Function DoEndcheck() As Boolean
        Try
            ' morethanOnce and Mode_treated record whether the serial number or the mode was
            ' written and confirmed, and are passed to updateCurrentDeviceData.
            Dim morethanOnce As Boolean = False
            Dim Mode_treated As Boolean = False
            Dim MakeSmallEC As Boolean
            Dim ResetCounters As Boolean
            Dim buffer() As Object
            Dim Prozess As Integer

            With prFrmEndcheck
                For i = 0 To UBound(.EndcheckOptions)
                    ' Index 1 of EndcheckOptions is the counter reset. Any other checked option
                    ' asks for the small end check.
                    If i = 1 And .EndcheckOptions(i) = True Then
                        ResetCounters = True
                    ElseIf .EndcheckOptions(i) = True Then
                        MakeSmallEC = True
                    End If

                Next i
            End With

            ' The small end check takes precedence over the counter reset. With options 1 and 3
            ' checked, for example, only the small end check runs. With option 1 alone, the memory
            ' is cleared and the function returns True without sending parameters.
            If MakeSmallEC Then ResetCounters = False
            If (MakeSmallEC = False And ResetCounters = False) Then Return False

            prFrmMain.Enabled = False
            prFrmEndcheck.Enabled = False

            ' A counter reset clears the memory and goes straight on. The Memory option clears it
            ' and then waits four seconds before the parameter writes that follow in the same run.
            If ResetCounters = True Then
                prDeviceHandle.DeleteMemory()

            ElseIf prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = True Then
                prDeviceHandle.DeleteMemory()
                Thread.Sleep(4000)
            End If

            If MakeSmallEC = True Then

                Dim ProzTitel As String
                Dim ProzComment As String
                Dim ProzName As String
                Dim maxProzess As Integer
                ProzTitel = getResourceString(PRFrmMain.IniLng, 36, "Data export")
                ProzComment = getResourceString(PRFrmMain.IniLng, 37, "Sending Parameters")
                ProzName = getResourceString(PRFrmMain.BtnLng, 3, "Cancel")

                ' The progress range is 120 when the patient-data step further down will also run,
                ' which uses the same condition, and 12 otherwise.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True And PrSWVersion >= 1.502F Then
                    maxProzess = 120
                Else
                    maxProzess = 12
                End If

                PRFrmMain.TryToInitProgressView(ProzTitel, ProzComment, maxProzess, ProzName, False)
                PRFrmMain.TryToShowProgressView()

                ' These five display and storage parameters are flagged as Factory only for the
                ' loop below, so they are reset to defaults together with the genuine factory
                ' parameters. They are left False afterwards, whatever they held before.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True Then
                    DevicePara(ParaNames.displayIntro).Factory = True
                    DevicePara(ParaNames.DisplaySWVersion).Factory = True
                    DevicePara(ParaNames.DisplayTherapy).Factory = True
                    DevicePara(ParaNames.EEPROMStorage).Factory = True
                    DevicePara(ParaNames.DisplayParameter).Factory = True
                    ' Each Factory parameter takes its default value and is marked Changed = 1, so
                    ' the send routines include it and the readback loop later verifies it.
                    For i = 0 To UBound(DevicePara)
                        If DevicePara(i).Factory = True Then
                            DevicePara(i).Changed = 1
                            DevicePara(i).Value = DevicePara(i).Def
                        End If
                    Next

                    DevicePara(ParaNames.DisplayIntro).Factory = False
                    DevicePara(ParaNames.DisplaySWVersion).Factory = False
                    DevicePara(ParaNames.DisplayTherapy).Factory = False
                    DevicePara(ParaNames.EEPROMStorage).Factory = False
                    DevicePara(ParaNames.DisplayParameter).Factory = False

                End If

                ' When TimeCounters is checked, all six operating-time counters are set to 0 and
                ' marked for sending. Otherwise each one gets its Saved value back and is
                ' unmarked, so pending edits to the counters are not written.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) = True Then
                    DevicePara(ParaNames.FilterTime).Value = 0
                    DevicePara(ParaNames.FilterTime).Changed = 1
                    DevicePara(ParaNames.StandByTime).Value = 0
                    DevicePara(ParaNames.StandByTime).Changed = 1
                    DevicePara(ParaNames.BlowerTime).Value = 0
                    DevicePara(ParaNames.BlowerTime).Changed = 1
                    DevicePara(ParaNames.TherapyTime).Value = 0
                    DevicePara(ParaNames.TherapyTime).Changed = 1
                    DevicePara(ParaNames.BlowerServiceTime).Value = 0
                    DevicePara(ParaNames.BlowerServiceTime).Changed = 1
                    DevicePara(ParaNames.StandByServiceTime).Value = 0
                    DevicePara(ParaNames.StandByServiceTime).Changed = 1
                Else
                    DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Saved
                    DevicePara(ParaNames.FilterTime).Changed = 0
                    DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Saved
                    DevicePara(ParaNames.StandByTime).Changed = 0
                    DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Saved
                    DevicePara(ParaNames.BlowerTime).Changed = 0
                    DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Saved
                    DevicePara(ParaNames.TherapyTime).Changed = 0
                    DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Saved
                    DevicePara(ParaNames.BlowerServiceTime).Changed = 0
                    DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Saved
                    DevicePara(ParaNames.StandByServiceTime).Changed = 0
                End If

                ' The language sent is the index held by prFrmEndcheck.SavedLanguageIndex, not the
                ' current DevicePara value.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) = True Then
                    DevicePara(ParaNames.Language).Changed = 1
                    DevicePara(ParaNames.Language).Value = prFrmEndcheck.SavedLanguageIndex
                End If

                ' When the SerialNumber or IntroText option is unchecked, the parameter is
                ' restored to its Saved value and unmarked, so an unsaved edit is never written by
                ' the end check.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) = False Then
                    DevicePara(ParaNames.SerialNumber).Changed = 0
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Saved
                End If

                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) = False Then
                    DevicePara(ParaNames.IntroText).Changed = 0
                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Saved
                End If

                ' These three calls build ParaSend from DevicePara. The code below then overwrites
                ' bytes 0 to 7 with a time stamp.
                IniParaSend(Bound)
                WriteParaSend()
                WriteServiceParaSend()

                ParaSend(0) = 0
                ' All fields come from one Now reading, so they cannot straddle a minute or hour
                ' change. At 14:05:09 the bytes 1 to 3 are 9, 5 and 14. The year is reduced Mod
                ' 100 to its last two digits so it fits in a byte.
                Dim dtNow As Date = Now
                Prozess = Second(dtNow)
                ParaSend(1) = CByte(Prozess)
                Prozess = Minute(dtNow)
                ParaSend(2) = CByte(Prozess)
                Prozess = Hour(dtNow)
                ParaSend(3) = CByte(Prozess)
                ParaSend(4) = 255
                Prozess = DateAndTime.Day(dtNow)
                ParaSend(5) = CByte(Prozess)
                Prozess = Month(dtNow)
                ParaSend(6) = CByte(Prozess)
                Prozess = Year(dtNow)
                Prozess = Prozess Mod 100
                ParaSend(7) = CByte(Prozess)

                ' This is a snapshot of the intended values. After the readback has been written
                ' into the model, each marked parameter is compared against this copy.
                ReDim buffer(UBound(DevicePara))
                For i = 0 To UBound(DevicePara)
                    buffer(i) = DevicePara(i).Value
                Next i

                ' The parameters go out as block 16. A non-zero result is shown as the error
                ' number, the forms are enabled again and the function returns False.
                Prozess = DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, GetBlockNumber(16))
                If Prozess <> 0 Then
                    MsgBox(PRFrmMain.IniLng(4) & Prozess & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    PRFrmMain.Enabled = True
                    prFrmEndcheck.Enabled = True
                    prFrmEndcheck.Activate()
                    Return False
                End If


                ' error_procedure collects readback failures for the parameter step. It is cleared
                ' again before the patient step.
                Dim error_procedure As Boolean = False

                Thread.Sleep(50)
                ProzComment = getResourceString(PRFrmMain.ServiceLng, 38, "Checking Parameters")
                ChangeProgressComment(ProzComment)

                ' Reads the parameters back. A non-zero result shows message 1070 and skips the
                ' whole verification, but the end check goes on.
                Prozess = DeviceModel.getInstance.PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND)
                If Prozess <> 0 Then
                    If error_procedure = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    error_procedure = True
                End If

                If error_procedure = False Then
                    DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data

                    ' Failed plausibility produces only a message (1060). The comparison below
                    ' still runs.
                    WriteDeviceParameters(0, DeviceModel.getInstance.PortCommunication.Data)
                    If PlausibilityPara() = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & _
                              PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' For each parameter marked as changed, a match with the snapshot clears the
                    ' mark. A mismatch keeps it set and raises the 1080 message once after the
                    ' loop. For example, if the serial number was written and read back unchanged,
                    ' morethanOnce becomes True.
                    For i = 0 To UBound(buffer)
                        If DevicePara(i).Changed = 1 Then
                            If DevicePara(i).Value = buffer(i) Then
                                If i = ParaNames.SerialNumber Then

                                    morethanOnce = True
                                End If
                                If i = ParaNames.Mode Then
                                    Mode_treated = True
                                End If
                                DevicePara(i).Changed = 0
                            Else
                                error_procedure = True
                                DevicePara(i).Changed = 1
                            End If
                        End If
                    Next
                    If error_procedure = True Then
                        MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' Up to four attempts, stopping at the first one that returns True. If all
                    ' four fail, the code still continues.
                    For i = 0 To 3
                        If GetRealtimeDataRCI() = True Then Exit For
                    Next

                    PRFrmMain.updateCurrentDeviceData(morethanOnce, Mode_treated)
                End If
                error_procedure = False


                ' The patient-data step runs only with the parameter option and firmware version
                ' 1.502 or later, which matches the progress range chosen above.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True And PrSWVersion >= 1.502F Then
                    ChangeProgressCaption(getResourceString(PRFrmMain.IniLng, 36, "Data Export"))

                    ProzComment = getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
                    ChangeProgressComment(ProzComment)

                    ' Value and Saved are both set to the default, so the readback check below
                    ' compares the device's patient data against the defaults.
                    For i = 0 To UBound(PatientPara)
                        PatientPara(i).Value = PatientPara(i).Def
                        PatientPara(i).Saved = PatientPara(i).Def
                        PatientPara(i).Changed = 1
                    Next

                    IniPatientSend()
                    WritePatientSend()

                    ' The patient data goes out as block 128. 99999 is not treated as a failure
                    ' and leads to an extra read of block 112. Any other non-zero result ends the
                    ' run with False.
                    Prozess = DeviceModel.getInstance.PortCommunication.WriteData(128, ParaSend, prDeviceHandle.GetBlockNumber(128))
                    If Prozess <> 0 And Prozess <> 99999 Then

                        MsgBox(PRFrmMain.IniLng(4) & Prozess & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        PRFrmMain.Enabled = True
                        prFrmEndcheck.Enabled = True
                        prFrmEndcheck.Activate()
                        Return False

                    ElseIf Prozess = 99999 Then

                        Dim Liste(15) As Integer
                        Dim s As Integer
                        For x = 0 To 15
                            Liste(x) = 0
                        Next

                        Thread.Sleep(50)
                        If DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 Then

                            ' Builds 16 flags from LastReadSequenz. Sequences 0 to 2 map to the
                            ' same index, 3 to 5, 4 to 6, 5 to indices 3, 4, 7 and 9 to 12, 6 to
                            ' 8, 7 to 13, 8 to 14, and 40 to 15. With LastReadSequenz = 5, for
                            ' example, indices 0 to 7 and 9 to 12 become 1.
                            For s = 0 To 40
                                If s <= LastReadSequenz Then
                                    Select Case s
                                        Case 0 To 4
                                            If s <= 2 Then
                                                Liste(s) = 1
                                            End If
                                            If s = 3 Then
                                                Liste(5) = 1
                                            End If
                                            If s = 4 Then
                                                Liste(6) = 1
                                            End If
                                        Case 5
                                            Liste(7) = 1
                                            Liste(3) = 1
                                            Liste(4) = 1
                                            Liste(9) = 1
                                            Liste(10) = 1
                                            Liste(11) = 1
                                            Liste(12) = 1
                                        Case 6 To 8
                                            If s = 6 Then
                                                Liste(8) = 1
                                            End If
                                            If s = 7 Then
                                                Liste(13) = 1
                                            End If
                                            If s = 8 Then
                                                Liste(14) = 1
                                            End If
                                        Case 40
                                            Liste(15) = 1
                                    End Select
                                End If
                            Next s

                            PatientData = DeviceModel.getInstance.PortCommunication.Data

                            WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                            If PlausibilityPatientPara() = False Then
                                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                            End If
                        End If
                    End If

                    Thread.Sleep(50)

                    ProzComment = getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
                    ChangeProgressComment(ProzComment)

                    ' Block 112 is read again on both the normal and the 99999 path. A failure
                    ' shows 1070 and leaves through Exit Function, so the result is False.
                    If DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                        If error_procedure = False Then
                            MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        End If
                        error_procedure = True
                    End If

                    If error_procedure = True Then
                        PRFrmMain.Enabled = True
                        prFrmEndcheck.Enabled = True
                        prFrmEndcheck.Activate()
                        Exit Function
                    End If

                    PatientData = DeviceModel.getInstance.PortCommunication.Data

                    WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)

                    If PlausibilityPatientPara() = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' A mismatch between the read value and the default stored in Saved keeps the
                    ' parameter marked and triggers the 1080 message. Either way the patient data
                    ' is refreshed afterwards.
                    For i = 0 To UBound(PatientPara)
                        If PatientPara(i).Changed = 1 Then
                            If PatientPara(i).Value = PatientPara(i).Saved Then
                                PatientPara(i).Changed = 0
                            Else
                                error_procedure = True
                                PatientPara(i).Changed = 1
                            End If
                        End If
                    Next

                    If error_procedure = True Then
                        MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.RefreshPatientData()

                End If

                ' IsInitialized is cleared before the patient view is written and the device is
                ' identified again. This sequence runs twice in a row.
                prFrmSettings.IsInitialized = False
                prDeviceHandle.WriteValuesOfView(prFrmPatient)

                identifyDevice()
                prFrmSettings.IsInitialized = False
                prDeviceHandle.WriteValuesOfView(prFrmPatient)
                identifyDevice()

            End If

            ' Shared success exit for both the counter-reset-only path and the completed small end
            ' check.
            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True
            prFrmEndcheck.Activate()
            Return True

        Catch ex As Exception
            ' After logging, both forms are enabled again and the function falls through with the
            ' default result False. Unlike the other exits, it does not call Activate.
            log.Error("error in Method DoEndcheck", ex)
            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True
        End Try

    End Function

    ''' <summary>
    ''' Fills the end-check form from DevicePara: language list, serial number, intro text,
    ''' intro-text choices, and black text colours for all edited controls. Exceptions are reported
    ''' only when Debugvar is True.
    ''' </summary>
    Public Overrides Function EndcheckUpdateDisplayData()

        Try

            With prFrmEndcheck
                ViewUtils.initializeLanguageCombo(prFrmEndcheck.CboLanguage, Device.getExistingLanguagesList())
                .TxtSerial1.MaxLength = 16
                .TxtSerial2.MaxLength = 16

                ' The serial number is shown as its first and last 16 characters. For a
                ' 20-character value, characters 5 to 16 appear in both boxes. For a value of 16
                ' characters or fewer, both boxes show the same text.
                .TxtSerial1.Text = Trim(Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))
                .TxtSerial2.Text = Trim(Right(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))

                ' Intro text longer than 16 characters is split into characters 1 to 16 and 17 to
                ' 32, with trailing spaces trimmed from each part. Anything beyond character 32 is
                ' not shown. Shorter text goes entirely into the first box and the second box is
                ' cleared.
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                    Dim leftPart As String = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    leftPart = leftPart.TrimEnd(New Char() {" "c})
                    .TxtIntro1.Text = leftPart
                    Dim right As String = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    right = right.TrimEnd(New Char() {" "c})
                    .TxtIntro2.Text = right
                ElseIf Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                    Dim leftPart As String = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    leftPart = leftPart.TrimEnd(New Char() {" "c})
                    .TxtIntro1.Text = leftPart
                    .TxtIntro2.Text = ""
                Else
                    .TxtIntro1.Text = ""
                    .TxtIntro2.Text = ""
                End If

                ' Builds 19 entries, Intro1 to Intro18 at indexes 0 to 17 and a localized entry at
                ' index 18. The localized entry is selected by default.
                .CboIntroText.Items.Clear()
                For i = 1 To 18
                    .CboIntroText.Items.Add("Intro" & CStr(i))
                Next

                .CboIntroText.Items.Add(PRFrmMain.DeviceLng(32))
                .CboIntroText.SelectedIndex = 18
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black
            End With

        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("EndcheckUpdateDisplayData, " & ex.ToString(), "AutoTREND.vb")
            End If
        End Try
    End Function

End Class
