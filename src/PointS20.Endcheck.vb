' Carries out the end-check on a connected device and fills the end-check form from the current
' device parameters. DoEndcheck reads the option flags of Deklarationen.prFrmEndcheck and chooses
' one of two paths. One path only deletes device memory. The other resets the selected parameter
' groups, sends them with the PC clock as block 16, reads them back with command 0 and compares
' them with a snapshot. When the Para option is set and PrSWVersion is at least 1.502, it also
' resets, writes (block 128) and verifies (command 112) the patient data. Both forms stay disabled
' while this runs, and every exit after they are disabled re-enables them. Device.DevicePara,
' Device.PatientPara and the ParaSend buffer are the state shared by these steps.
Imports ObdeRa.common.ResourceTools
Imports ObdeRa.gui.ViewUtils

Partial Public Class PointS20
    Inherits MonoLevel

    ''' <summary>
    ''' Returns True only when it reaches the normal end of the Try block. Every GoTo endcheck_end,
    ''' and any exception, leaves the result False.
    ''' </summary>
    Public Overrides Function DoEndcheck() As Boolean

        Dim ParameterValueList() As Object
        Dim ErrCount As Integer
        Dim ParaCorrection() As Integer
        Dim ErrCounterParameter As Boolean
        Dim SNChanged As Boolean
        Dim SubDevModeChanged As Boolean
        Dim SerialChanged As Boolean = False
        Dim ModeChanged As Boolean = False

        Dim Index As Integer
        Dim Value As Integer
        Dim Sequenz As Integer

        Dim MsgText, MsgCaption As String
        Dim ProgressSteps As Integer
        Dim ShowCancel As Boolean
        Dim CancelText As String

        Try

            DoEndcheck = False

            SNChanged = False
            SubDevModeChanged = False

            With Deklarationen.prFrmEndcheck
                ' Option index 1 sets SNChanged and any other set index sets SubDevModeChanged.
                ' For example, if only index 1 is set, only SNChanged is True; if index 3 is set
                ' as well, SubDevModeChanged is True and the next check clears SNChanged.
                For Index = 0 To UBound(.EndcheckOptions)
                    If Index = 1 And .EndcheckOptions(Index) = True Then
                        SNChanged = True
                    Else
                        If .EndcheckOptions(Index) = True Then
                            SubDevModeChanged = True
                        End If
                    End If
                Next
            End With

            ' The send path has priority. SNChanged survives only when index 1 is the sole
            ' selected option, and then the code only deletes memory and skips the block that
            ' sends parameters.
            If SubDevModeChanged = True Then
                SNChanged = False
            End If


            ' With no option selected, the function leaves before the forms are disabled, so
            ' nothing needs re-enabling and the result stays False.
            If SNChanged = False And SubDevModeChanged = False Then
                GoTo endcheck_end
            End If

            ' Both forms are disabled from here on, so every later exit must enable them again.
            ' The abort branches and the Catch block each do this themselves.
            Deklarationen.PRFrmMain.Enabled = False
            Deklarationen.prFrmEndcheck.Enabled = False


            If SNChanged = True Then

                prDeviceHandle.DeleteMemory()
            Else
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = True Then
                    ''sn sollte wegen../ ../ immer reingelesen werden...
                    prDeviceHandle.DeleteMemory()
                End If
            End If

            If SubDevModeChanged = True Then

                MsgCaption = _
                    getResourceString(Deklarationen.PRFrmMain.IniLng, 36, "Data export")
                MsgText = _
                    getResourceString(Deklarationen.PRFrmMain.IniLng, 37, "Sending Parameters")
                CancelText = _
                    getResourceString(Deklarationen.PRFrmMain.BtnLng, 3, "Cancel")

                ' This condition matches the one that guards the patient data stage further down,
                ' so the progress view gets 120 steps only when that stage will also run, and 12
                ' otherwise.
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True And PrSWVersion >= 1.502F Then
                    ProgressSteps = 120
                Else
                    ProgressSteps = 12
                End If

                ShowCancel = False
                Deklarationen.PRFrmMain.TryToInitProgressView(MsgCaption, MsgText, ProgressSteps, CancelText, ShowCancel)
                Deklarationen.PRFrmMain.TryToShowProgressView()

                ' IniParaSend runs before any DevicePara entry is modified here. WriteParaSend and
                ' WriteServiceParaSend run only after all the edits below.
                IniParaSend()

                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True Then
                    ' These five parameters are flagged as Factory just for the reset loop below
                    ' and are set back to False after it, so they are always reset together with
                    ' the other factory parameters.
                    Device.DevicePara(ParaNames.DisplayIntro).Factory = True
                    Device.DevicePara(ParaNames.DisplaySWVersion).Factory = True
                    Device.DevicePara(ParaNames.DisplayTherapy).Factory = True
                    Device.DevicePara(ParaNames.EEPROMStorage).Factory = True
                    Device.DevicePara(ParaNames.DisplayParameter).Factory = True

                    ' Every parameter with Factory True takes its default value, and Changed = 1
                    ' makes the read-back comparison verify it.
                    For Index = 0 To UBound(Device.DevicePara)
                        If Device.DevicePara(Index).Factory = True Then
                            Device.DevicePara(Index).Changed = 1
                            Device.DevicePara(Index).Value = Device.DevicePara(Index).Def
                        End If
                    Next

                    Device.DevicePara(ParaNames.DisplayIntro).Factory = False
                    Device.DevicePara(ParaNames.DisplaySWVersion).Factory = False
                    Device.DevicePara(ParaNames.DisplayTherapy).Factory = False
                    Device.DevicePara(ParaNames.EEPROMStorage).Factory = False
                    Device.DevicePara(ParaNames.DisplayParameter).Factory = False

                End If

                ' Either the six time counters are zeroed and marked for verification, or any edit
                ' to them is replaced by the Saved value. Changed = 0 then keeps them out of the
                ' comparison loop.
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) = True Then
                    Device.DevicePara(ParaNames.FilterTime).Value = 0 : Device.DevicePara(ParaNames.FilterTime).Changed = 1
                    Device.DevicePara(ParaNames.StandByTime).Value = 0 : Device.DevicePara(ParaNames.StandByTime).Changed = 1
                    Device.DevicePara(ParaNames.BlowerTime).Value = 0 : Device.DevicePara(ParaNames.BlowerTime).Changed = 1
                    Device.DevicePara(ParaNames.TherapyTime).Value = 0 : Device.DevicePara(ParaNames.TherapyTime).Changed = 1
                    Device.DevicePara(ParaNames.BlowerServiceTime).Value = 0 : Device.DevicePara(ParaNames.BlowerServiceTime).Changed = 1
                    Device.DevicePara(ParaNames.StandByServiceTime).Value = 0 : Device.DevicePara(ParaNames.StandByServiceTime).Changed = 1
                Else
                    Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Saved : Device.DevicePara(ParaNames.FilterTime).Changed = 0
                    Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Saved : Device.DevicePara(ParaNames.StandByTime).Changed = 0
                    Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Saved : Device.DevicePara(ParaNames.BlowerTime).Changed = 0
                    Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Saved : Device.DevicePara(ParaNames.TherapyTime).Changed = 0
                    Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Saved : Device.DevicePara(ParaNames.BlowerServiceTime).Changed = 0
                    Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Saved : Device.DevicePara(ParaNames.StandByServiceTime).Changed = 0
                End If
                ' The language value is taken from the end-check form's SavedLanguageIndex rather
                ' than from the parameter itself.
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) = True Then
                    Device.DevicePara(ParaNames.Language).Changed = 1
                    Device.DevicePara(ParaNames.Language).Value = Deklarationen.prFrmEndcheck.SavedLanguageIndex
                End If
                ' With Changed = 0 the serial number is not verified after the read-back. The same
                ' applies to the intro text below.
                If Not Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) Then
                    'gespeicherten Wert zurückschreiben
                    Device.DevicePara(ParaNames.SerialNumber).Changed = 0
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Saved
                End If

                If Not Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) Then
                    'gespeicherten Wert zurückschreiben
                    Device.DevicePara(ParaNames.IntroText).Changed = 0
                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Saved
                End If

                ' The first eight bytes of ParaSend are assigned after these two calls, so the
                ' checksum and clock bytes set here override whatever the calls put in those
                ' positions.
                WriteParaSend()
                WriteServiceParaSend()

                '* Checksum = 0
                ParaSend(0) = 0

                '* Time = aktuell
                Dim dtNow As Date = Now
                ' Seconds, minutes and hours go into bytes 1 to 3, and day, month and year into
                ' bytes 5 to 7. All values come from one Now snapshot, so a date or hour rollover
                ' cannot mix two points in time.
                Value = Second(dtNow) : ParaSend(1) = CByte(Value)
                Value = Minute(dtNow) : ParaSend(2) = CByte(Value)
                Value = Hour(dtNow) : ParaSend(3) = CByte(Value)

                '* Weekday
                ParaSend(4) = 255

                '* Date = aktuell
                Value = DateAndTime.Day(dtNow) : ParaSend(5) = CByte(Value)
                Value = Month(dtNow) : ParaSend(6) = CByte(Value)
                ' Mod 100 keeps only the last two decimal digits of the year, so the value lies in
                ' 0 to 99 and CByte cannot overflow.
                Value = Year(dtNow) : Value = Value Mod 100 : ParaSend(7) = CByte(Value)

                ' This snapshot of every parameter value as sent is the reference that the
                ' comparison loop checks against after the read-back.
                ReDim ParameterValueList(UBound(Device.DevicePara))

                For Index = 0 To UBound(Device.DevicePara)
                    ParameterValueList(Index) = Device.DevicePara(Index).Value
                Next Index

                ' A non-zero result is shown as an error count. The forms are then re-enabled and
                ' the function ends with False, without reading anything back.
                ErrCount = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, _
                        GetBlockNumber(16))

                ''wird nachher wieder auf true gesetzt, wenn es schief geht...
                ErrCounterParameter = False

                If ErrCount <> 0 Then
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) + CStr(ErrCount) + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    Deklarationen.PRFrmMain.Enabled = True
                    Deklarationen.prFrmEndcheck.Enabled = True
                    Deklarationen.prFrmEndcheck.Activate()
                    GoTo endcheck_end
                End If

                ' Waits 50 ms between the write and the read-back.
                System.Threading.Thread.Sleep(50)

                MsgText = _
                getResourceString(Deklarationen.PRFrmMain.ServiceLng, 38, "Checking Parameters")
                ChangeProgressComment(MsgText)

                ' A non-zero ReadData result shows the message with code 1070 and sets
                ' ErrCounterParameter, which skips the storing and comparison block below.
                If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                    If ErrCounterParameter = False Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) + "1070" + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ErrCounterParameter = True
                End If

                If ErrCounterParameter = False Then

                    ' The read-back data is both stored in DeviceParameterData and passed to
                    ' WriteDeviceParameters before the plausibility check and comparison use the
                    ' parameters.
                    DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                    WriteDeviceParameters(0, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                    ' A failed plausibility check only shows the message with code 1060. The
                    ' comparison and the later stages still run.
                    If Not PlausibilityPara() Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) + "1060" + vbNewLine + Deklarationen.PRFrmMain.IniLng(34) + vbNewLine + Deklarationen.PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    ' Only parameters with Changed = 1 are checked. A match with the snapshot
                    ' clears Changed, and a mismatch keeps it at 1 and raises the error flag.
                    ' Matches for SerialNumber and Mode set the two flags later passed to
                    ' updateCurrentDeviceData.
                    For Index = 0 To UBound(ParameterValueList)

                        If Device.DevicePara(Index).Changed = 1 Then
                            If Device.DevicePara(Index).Value = ParameterValueList(Index) Then

                                '* Sonderbehandlung Seriennummer
                                If Index = ParaNames.SerialNumber Then SerialChanged = True
                                If Index = ParaNames.SerialNumber Then SerialChanged = True

                                '* Sonderbehandlung Mode
                                If Index = ParaNames.Mode Then ModeChanged = True

                                Device.DevicePara(Index).Changed = 0
                            Else
                                ErrCounterParameter = True
                                Device.DevicePara(Index).Changed = 1
                            End If
                        End If
                    Next Index

                    '* Vergleichen
                    If ErrCounterParameter = True Then
                        ' This message is shown once after the loop, however many parameters
                        ' differ.
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) + "1080" + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    Index = 0

                    ' Or does not short-circuit, so GetRealtimeDataRCI is called even when Index
                    ' is 3. If it keeps returning False, it runs for Index 0, 1, 2 and 3, which is
                    ' four calls at most.
                    Do Until (GetRealtimeDataRCI() Or Index > 2)
                        Index = Index + 1
                    Loop

                    Deklarationen.PRFrmMain.updateCurrentDeviceData(SerialChanged, ModeChanged)

                End If

                ' The flag is reset here, so a read error or mismatch in the parameter stage does
                ' not stop the patient data stage from running.
                ErrCounterParameter = False

                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then

                    Dim testString As String

                    testString = getResourceString(PRFrmMain.IniLng, 36, "Data import")
                    ChangeProgressCaption(testString)

                    MsgText = _
                    getResourceString(Deklarationen.PRFrmMain.IniLng, 47, "Deleting Patient Data")
                    ChangeProgressComment(MsgText)

                    ' Value and Saved are both set to the default, so Saved serves as the expected
                    ' value when the patient data is read back and compared.
                    For Index = 0 To UBound(Device.PatientPara)
                        Device.PatientPara(Index).Value = Device.PatientPara(Index).Def
                        Device.PatientPara(Index).Saved = Device.PatientPara(Index).Def
                        Device.PatientPara(Index).Changed = 1
                    Next Index

                    ' The patient values are written through the same ParaSend buffer that the
                    ' parameter stage used, this time as block 128.
                    IniPatientSend()
                    WritePatientSend()

                    ErrCount = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(128, ParaSend, _
                        prDeviceHandle.GetBlockNumber(128))

                    ' Any result other than 0 and 99999 aborts with the error count, as in the
                    ' parameter stage. The value 99999 leads to the extra read below.
                    If ErrCount <> 0 And ErrCount <> 99999 Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) + CStr(ErrCount) + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        Deklarationen.PRFrmMain.Enabled = True
                        Deklarationen.prFrmEndcheck.Enabled = True
                        Deklarationen.prFrmEndcheck.Activate()
                        GoTo endcheck_end
                    End If

                    If ErrCount = 99999 Then

                        ReDim ParaCorrection(15)

                        For Index = 0 To 15
                            ParaCorrection(Index) = 0
                        Next

                        System.Threading.Thread.Sleep(50)
                        ' If the read with command 112 succeeds, Sequenz runs from 0 to 40. Only
                        ' values up to LastReadSequenz mark slots. For example, with
                        ' LastReadSequenz = 5, slots 0, 1, 2, 5, 6, 7, 3, 4, 9, 10, 11 and 12 get
                        ' 1, while 8, 13, 14 and 15 stay 0. Sequenz values 9 to 39 match no case.
                        If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, devicecom.RCISubCommand.EMPTY_COMMAND) = 0 Then
                            Sequenz = 0
                            Do
                                If Sequenz <= LastReadSequenz Then
                                    Select Case Sequenz
                                        Case 0, 1, 2, 3, 4
                                            If Sequenz <= 2 Then
                                                ParaCorrection(Sequenz) = 1
                                            End If
                                            If Sequenz = 3 Then ParaCorrection(5) = 1
                                            If Sequenz = 4 Then ParaCorrection(6) = 1

                                        Case 5
                                            ParaCorrection(7) = 1 : ParaCorrection(3) = 1 : ParaCorrection(4) = 1
                                            ParaCorrection(9) = 1 : ParaCorrection(10) = 1 : ParaCorrection(11) = 1 : ParaCorrection(12) = 1

                                        Case 6, 7, 8
                                            If Sequenz = 6 Then ParaCorrection(8) = 1
                                            If Sequenz = 7 Then ParaCorrection(13) = 1
                                            If Sequenz = 8 Then ParaCorrection(14) = 1

                                        Case 40
                                            ParaCorrection(15) = 1

                                    End Select
                                End If
                                Sequenz = Sequenz + 1
                            Loop Until Sequenz > 40

                            ' The data read here is stored and applied right away, and checked
                            ' with the same plausibility test as the verification read that
                            ' follows.
                            PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                            WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                            If Not PlausibilityPatientPara() Then
                                MsgBox(Deklarationen.PRFrmMain.IniLng(4) + "1060" + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                            End If
                        End If

                    End If

                    ' This verification read runs whether or not the branch for result 99999 was
                    ' taken.
                    System.Threading.Thread.Sleep(50)

                    MsgText = _
                    getResourceString(Deklarationen.PRFrmMain.IniLng, 45, "Checking Patient Data")
                    ChangeProgressComment(MsgText)

                    If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                        If ErrCounterParameter = False Then
                            MsgBox(Deklarationen.PRFrmMain.IniLng(4) + "1070" + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        End If
                        ErrCounterParameter = True
                    End If

                    ' When the read fails, the function aborts after re-enabling the forms, so the
                    ' patient comparison, the view refresh and identifyDevice are skipped and the
                    ' result is False.
                    If ErrCounterParameter = True Then
                        Deklarationen.PRFrmMain.Enabled = True
                        Deklarationen.prFrmEndcheck.Enabled = True
                        Deklarationen.prFrmEndcheck.Activate()
                        GoTo endcheck_end
                    End If

                    PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                    WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                    If Not PlausibilityPatientPara() Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) + "1060" + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    '* Vergleichen
                    For Index = 0 To UBound(Device.PatientPara)
                        ' Each patient parameter still marked Changed passes when the read-back
                        ' Value equals Saved, which was set to its default above. Any difference
                        ' keeps Changed at 1 and leads to the message with code 1080.
                        If Device.PatientPara(Index).Changed = 1 Then
                            If Device.PatientPara(Index).Value = Device.PatientPara(Index).Saved Then
                                Device.PatientPara(Index).Changed = 0
                            Else
                                ErrCounterParameter = True
                                Device.PatientPara(Index).Changed = 1
                            End If
                        End If
                    Next Index

                    '* Vergleichen
                    If ErrCounterParameter = True Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) + "1080" + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.RefreshPatientData()

                End If

                ' These three calls run after both stages on the send path, whether or not the
                ' patient stage ran.
                Deklarationen.prFrmSettings.IsInitialized = False
                prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)


                Call identifyDevice()

            End If

            ' Both the memory-only path and the full send path reach this point and return True.
            Deklarationen.PRFrmMain.Enabled = True
            Deklarationen.prFrmEndcheck.Enabled = True
            Deklarationen.prFrmEndcheck.Activate()

            DoEndcheck = True

        Catch objException As Exception
            ' The exception is logged, and the forms are re-enabled but not activated. The result
            ' stays False from its first assignment.
            log.Error("error in Method DoEndcheck", objException)
            Deklarationen.PRFrmMain.Enabled = True
            Deklarationen.prFrmEndcheck.Enabled = True
        End Try

' Every early exit jumps here with the result left False.
endcheck_end:
    End Function

    ''' <summary>
    ''' Fills the end-check form's language combo, serial and intro text boxes and intro selection
    ''' combo from Device.DevicePara and resets the control colours. Exceptions are reported only
    ''' when Deklarationen.Debugvar is set and are otherwise ignored.
    ''' </summary>
    Public Overrides Function EndcheckUpdateDisplayData() As Object

        Try

            Dim Index As Integer
            Dim strIntro1, strIntro2 As String

            With Deklarationen.prFrmEndcheck

                initializeLanguageCombo(.CboLanguage, Device.getExistingLanguagesList())

                '* Serial number
                .TxtSerial1.MaxLength = 16
                .TxtSerial2.MaxLength = 16
                ' The first box shows the leftmost 16 characters and the second the rightmost 16.
                ' A 20-character serial gives characters 1 to 16 and 5 to 20, and a serial of 16
                ' characters or fewer appears in both boxes.
                .TxtSerial1.Text = Trim(Microsoft.VisualBasic.Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                .TxtSerial2.Text = Trim(Microsoft.VisualBasic.Right(Device.DevicePara(ParaNames.SerialNumber).Value, 16))

                '* Intro text
                If Len(Device.DevicePara(ParaNames.IntroText).Value) > 16 Then
                    strIntro1 = Microsoft.VisualBasic.Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                    strIntro1 = strIntro1.TrimEnd(" "c)
                    .TxtIntro1.Text = strIntro1
                    strIntro2 = Microsoft.VisualBasic.Mid(Device.DevicePara(ParaNames.IntroText).Value, 17, 16)
                    strIntro2 = strIntro2.TrimEnd(" "c)
                    .TxtIntro2.Text = strIntro2
                Else
                    If Len(Device.DevicePara(ParaNames.IntroText).Value) <= 16 Then
                        strIntro1 = Microsoft.VisualBasic.Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                        strIntro1 = strIntro1.TrimEnd(" "c)
                        .TxtIntro1.Text = strIntro1
                        .TxtIntro2.Text = ""
                    Else
                        .TxtIntro1.Text = ""
                        .TxtIntro2.Text = ""
                    End If
                End If

                '* IntroText
                .CboIntroText.Items.Clear()

                ' Adds the entries Intro1 to Intro18 at indices 0 to 17, then the DeviceLng(32)
                ' text at index 18, which SelectedIndex = 18 selects.
                For Index = 1 To 18
                    .CboIntroText.Items.Add("Intro" + CStr(Index))
                Next Index
                .CboIntroText.Items.Add(Deklarationen.PRFrmMain.DeviceLng(32))
                .CboIntroText.SelectedIndex = 18


                ' All six input controls are set back to black each time the form data is
                ' refreshed.
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black

            End With

        Catch objException As Exception
            If Deklarationen.Debugvar Then
                ErrorMessage("EndcheckUpdateDisplayData, " + objException.ToString, _
                          "AutoTREND.vb")
            End If
        End Try

    End Function

End Class
