' Tracks whether the patient and device parameters of MonoLevel hold unsaved edits and guides the
' user through sending or saving them. It also writes clock settings and a serial number to the
' device over the port, and fills the patient form from the stored values. The shared state is the
' Changed flag on each PatientPara and DevicePara entry: IsAllChangesSaved reads these flags to
' pick its prompts, and SendSerialNumber clears the serial number's flag after sending.
' WriteDateAndTime pauses a running blower around the parameter send, with the user's consent, and
' then restores it. Several steps wait with Thread.Sleep between port writes, which blocks the
' calling thread.
Imports System.Threading
Imports log4net
Imports ObdeRa.devicedef


Partial Public Class MonoLevel
    Inherits Device


    ' --------------------------------------
    ' logging
    ' --------------------------------------


    ' --------------------------------------
    ' Überprüfen ob alle Änderungen gespeichert sind
    ' --------------------------------------
    ' Parameter:
    '       -
    ' --------------------------------------
    Public Overridable Function IsAllChangesSaved() As Boolean
        ' Returns True when the caller may go on, meaning there were no changes, the user chose
        ' No, or the Yes path has run. It returns False only when the user cancels the first
        ' prompt. An exception is reported only when DEBUGVAR is set, and the result is still
        ' True.
        Dim Patient As Boolean = False,
        Device1 As Boolean = False,
        Device2 As Boolean = False,
        Device3 As Boolean = False,
        AllHasBeenSaved As Boolean = True,
        Msg As Long,
        i As Long
        Try
            ' --------------------------------------
            ' Überprüft ob was verändert wurde
            ' --------------------------------------
            Device1 = False : Device2 = False : Device3 = False : Patient = False

            ' A single patient field marked Changed is enough to set Patient.
            For i = 0 To UBound(PatientPara)

                If PatientPara(i).Changed = ParaChangedState.Changed Then

                    Patient = True

                End If

            Next

            ' Device1 stands for patient data not yet saved to a file. It leads to the file-save
            ' prompt further down, online or offline.
            If PatDataSave = False Then

                Device1 = True

            End If

            For i = 0 To UBound(DevicePara)

                ' BlowerState is skipped, so switching the blower alone never counts as an unsaved
                ' change.
                If Not i = ParaNames.BlowerState Then

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        Select Case i

                            ' Changed indexes 8–12, 16–21, 24–26 and MenuTypeChangeBlocked belong
                            ' to the TimesAndCounters group, and every other changed index belongs
                            ' to the parameter settings. For example, a change at index 10 sets
                            ' Device3 and a change at index 5 sets Device2.
                            Case 8 To 12, 16 To 21, 24 To 26, ParaNames.MenuTypeChangeBlocked

                                Device3 = True

                            Case Else

                                Device2 = True

                        End Select

                    End If

                End If

            Next

            ' --------------------------------------
            ' Fragt nach ob Änderungen gespeichert werden sollen
            ' --------------------------------------

            If Online Then

                ' Device and patient changes are offered only while online. Offline, only Device1
                ' can lead to a prompt.
                If Device1 Or Patient Or Device2 Or Device3 Then

                    Msg = MsgBox(PRFrmMain.IniLng(50) & Chr(13) & Chr(10) &
                                 PRFrmMain.IniLng(51), vbQuestion + vbYesNoCancel, ProgName)

                    Select Case Msg

                        ' Yes falls through to the patient and file prompts below. Each changed
                        ' device group is shown in its own view and confirmed once more before it
                        ' is sent.
                        Case vbYes

                            If Device2 Then

                                SelectView(MainViews.ParameterSettings)

                                If MsgBox(PRFrmMain.IniLng(52) & Chr(13) &
                                 Chr(10) & PRFrmMain.IniLng(53), vbQuestion + vbYesNo, ProgName) = vbYes Then

                                    SendParametersClicked()

                                End If

                            End If

                            If Device3 Then

                                SelectView(MainViews.TimesAndCounters)

                                If MsgBox(PRFrmMain.IniLng(52) & Chr(13) &
                                 Chr(10) & PRFrmMain.IniLng(53), vbQuestion + vbYesNo, ProgName) = vbYes Then

                                    SendServiceParametersClicked()

                                End If

                            End If

                        ' No returns at once and skips the patient and file prompts.
                        Case vbNo

                            AllHasBeenSaved = True

                            Return AllHasBeenSaved

                        ' Cancel is the only path that returns False.
                        Case vbCancel

                            AllHasBeenSaved = False

                            Return AllHasBeenSaved

                    End Select

                End If

                If Patient Then

                    SelectView(MainViews.Patient)

                    If MsgBox(PRFrmMain.IniLng(54) & Chr(13) &
                                 Chr(10) & PRFrmMain.IniLng(55), vbQuestion + vbYesNo, ProgName) = vbYes Then

                        ' Accepted patient data becomes a pending file change, so Device1 is
                        ' forced on to offer the file save next.
                        AcceptPatientDataClicked()

                        Device1 = True

                    End If

                End If

            End If

            If Device1 Then

                If MsgBox(PRFrmMain.IniLng(56) & Chr(13) &
                            Chr(10) & PRFrmMain.IniLng(57),
                            vbQuestion + vbYesNo, ProgName) = vbYes Then

                    SelectView(MainViews.Patient)

                    ' Saving to file is refused while realtime requests run, and the user only
                    ' gets the message.
                    If Not devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then

                        ' Without an opened file the Save As menu handler runs; otherwise the
                        ' plain Save handler runs.
                        If Not FileOpened Then

                            PRFrmMain.MnuSaveAs_Click(Nothing, Nothing)

                        Else

                            PRFrmMain.MnuSave_Click(Nothing, Nothing)

                        End If

                    Else

                        MsgBox(PRFrmMain.IniLng(58), vbCritical + vbOKOnly, ProgName)

                    End If

                End If

            End If

        Catch Ex As Exception

            If DEBUGVAR Then ErrorMessage("IsAllChangesSaved, " & Ex.ToString, NameOf(MonoLevel))

        End Try

        Return AllHasBeenSaved

    End Function

    ''' <summary>
    ''' Sends the parameter block after a date or time edit and returns True on success. If minute,
    ''' hour, day, month or year changed while PrBlowerState is set, the user must confirm, with No
    ''' as the default button. Declining returns False without sending anything.
    ''' </summary>
    Overridable Function WriteDateAndTime() As Boolean

        Dim AutoStateWasOn As Boolean = False,
            DateTimeChanged As Boolean = False,
            BlowerStopped As Boolean = False

        Try

            If DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or
               DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or
               DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then

                DateTimeChanged = True

            End If

            If DateTimeChanged And PrBlowerState Then

                If MsgBox(PRFrmMain.ServiceLng(38) & Chr(13) & Chr(10) &
                          PRFrmMain.IniLng(30), vbYesNo + vbExclamation + vbDefaultButton2, ProgName) = vbYes Then

                    ' Automatic mode is switched off first when its saved value is 1, and this is
                    ' remembered so it can be restored. If that send fails, nothing else has been
                    ' written and False is returned.
                    If DevicePara(ParaNames.AutoState).Saved = 1 Then

                        AutoStateWasOn = True

                        If Not sendAutomaticONOFF(False) Then

                            Return False

                        End If

                        Thread.Sleep(1000)

                    End If

                    devicelog.DeviceModel.getInstance.PortCommunication.write("!")
                    BlowerStopped = True

                    ' The path with a blower stop waits up to 11 s in total: 1 + 7 + 1 + 1 + 1 s
                    ' when automatic mode was on.
                    Thread.Sleep(7000)

                Else

                    Return False

                End If

            End If

            ' Runs on every path that reaches here, with or without a blower stop.
            SendParameters(False, True)

            Thread.Sleep(1000)

            ' The restore order is: automatic off is sent again, "!" toggles the blower back on,
            ' and then automatic mode is switched on. One-second waits separate the writes.
            If BlowerStopped Then

                If AutoStateWasOn Then

                    If Not sendAutomaticONOFF(False) Then

                        Return False

                    End If

                    Thread.Sleep(1000)

                End If

                devicelog.DeviceModel.getInstance.PortCommunication.write("!")
                ' Cleared right after the restart toggle so that the Catch block cannot toggle the
                ' blower a second time.
                BlowerStopped = False

                Thread.Sleep(1000)

                If AutoStateWasOn Then

                    If Not sendAutomaticONOFF(True) Then

                        Return False

                    End If

                End If

            End If

            Return True

        Catch Ex As Exception

            log.[Error]("error in Method WriteDateAndTime", Ex)
            ' A blower and automatic mode paused above are switched on again ("!" toggles the
            ' blower, so it is written only while the blower is still stopped).
            Try
                If BlowerStopped Then devicelog.DeviceModel.getInstance.PortCommunication.write("!")
                If AutoStateWasOn Then sendAutomaticONOFF(True)
            Catch Ex2 As Exception
                log.[Error]("error in Method WriteDateAndTime", Ex2)
            End Try

        End Try

        ' Reached only after an exception.
        Return False

    End Function

    ''' <summary>
    ''' Builds the full parameter send buffer, places the serial number in it, writes it with
    ''' WriteData(65, ...) and then refreshes the views. The main form is disabled during the send
    ''' and re-enabled on both the error path and the success path. The function sets no return
    ''' value.
    ''' </summary>
    Overridable Function SendSerialNumber()

        Dim OpenComError, i, j As Long,
            IsMenuTypeChangeRequest As Boolean = True,
            CreateMsg As Boolean = False,
            TmpString As String

        Try

            PRFrmMain.Enabled = False
            Application.DoEvents()
            ' ParaSend is prepared by IniParaSend and filled with the normal and service
            ' parameters before the serial number overwrites slots 40 to 47.
            prDeviceHandle.IniParaSend(79)
            WriteParaSend()
            WriteServiceParaSend()

            i = ParaNames.SerialNumber

            If DevicePara(i).Changed = "1" Then

                j = 40

                TmpString = DevicePara(i).Value

                ' Bytes 40–47 take the serial number one character code at a time. A shorter value
                ' is padded with spaces and a longer one is cut after 8 characters; for example,
                ' "AB12" gives 65, 66, 49, 50, 32, 32, 32, 32.
                Do While j < 48

                    If Len(TmpString) > 0 Then

                        ParaSend(j) = Asc(Left(TmpString, 1S))

                        TmpString = Mid(TmpString, 1S + 1S)

                    Else

                        ParaSend(j) = Asc(" ")

                    End If

                    j += 1

                Loop

            End If

            ' The flag is cleared whether or not the serial number was copied, and before the
            ' outcome of the send is known.
            DevicePara(i).Changed = ParaChangedState.NotChanged

            OpenComError = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(65, ParaSend)

            ' A nonzero WriteData result is treated as an error code and shown in the message.
            If OpenComError Then

                MsgBox(PRFrmMain.IniLng(4) & OpenComError & Chr(13) & Chr(10) &
               PRFrmMain.IniLng(5) & Chr(13) & Chr(10) &
               PRFrmMain.IniLng(39), vbOKOnly + vbExclamation, ProgName)

                PRFrmMain.Enabled = True

                Exit Function

            Else

                ' After a successful send, the times/counters and patient views are rewritten from
                ' the current values, and the main form reloads the device data.
                TherapyData = False

                Thread.Sleep(200)

                WriteValuesOfView(prFrmTimesCounters)

                PRFrmMain.Enabled = True
                Application.DoEvents()

                prDeviceHandle.WriteValuesofView(prFrmPatient)

                PRFrmMain.updateCurrentDeviceData(IsMenuTypeChangeRequest, CreateMsg)

            End If

        Catch Ex As Exception

            log.[Error]("error in Method SendSerialNumber", Ex)

        End Try

    End Function

    ''' <summary>
    ''' Copies the stored patient values, the unit choices and a few device values into the patient
    ''' form, and resets the text colour of the edit controls to black. A zero in a numeric patient
    ''' field is shown as an empty box.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient)

        Dim Help1, Help2 As Single

        Try

            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value

            Frm.TxtPatID.ForeColor = System.Drawing.Color.Black

            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value

            Frm.TxtLName.ForeColor = System.Drawing.Color.Black

            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value

            Frm.TxtFName.ForeColor = System.Drawing.Color.Black

            ' Sex 1 checks Male, 2 checks Female, and any other value unchecks both.
            If PatientPara(PatientNames.Sex).Value = 1 Then

                Frm.RBtnMale.Checked = True

            Else

                If PatientPara(PatientNames.Sex).Value = 2 Then

                    Frm.RBtnFemale.Checked = True

                Else

                    Frm.RBtnMale.Checked = False
                    Frm.RBtnFemale.Checked = False

                End If

            End If

            Frm.RBtnMale.ForeColor = System.Drawing.Color.Black

            Frm.RBtnFemale.ForeColor = System.Drawing.Color.Black

            ' IsInitialized is flipped before and again after the birthday is written. It is
            ' therefore inverted only while TxtBirthday changes and ends as it started.
            Frm.IsInitialized = Not Frm.IsInitialized

            ' ----------------------------------------------------------

            If Not PatientPara(PatientNames.Birthday).Value = 0 Then

                ' The birthday is packed as year * 65536 + month * 256 + day. For example,
                ' 129762577 is 1980*65536 + 5*256 + 17, which is 17 May 1980, shown in the current
                ' culture's short date format.
                Frm.TxtBirthday.Text = DateSerial(PatientPara(PatientNames.Birthday).Value \ 65536,
                                           (PatientPara(PatientNames.Birthday).Value \ 256) And &HFF, PatientPara(PatientNames.Birthday).Value And &HFF).ToShortDateString()

            Else

                Frm.TxtBirthday.Text = ""

            End If

            Frm.TxtBirthday.ForeColor = System.Drawing.Color.Black

            Frm.IsInitialized = Not Frm.IsInitialized

            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value

            Frm.TxtStreet.ForeColor = System.Drawing.Color.Black

            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value

            Frm.TxtCity.ForeColor = System.Drawing.Color.Black

            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value

            Frm.TxtZipCode.ForeColor = System.Drawing.Color.Black

            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value

            Frm.TxtPhone.ForeColor = System.Drawing.Color.Black


            ' ----------------------------------------------------------

            If UnitWeight = 0 Then  ' kg selected

                ' UnitWeight 0 selects kg and any other value selects lb. UnitHeight below works
                ' the same way for cm and in.
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"

            Else ' lb 

                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"

            End If

            If UnitHeight = 0 Then  ' cm selected

                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"

            Else ' in

                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"

            End If

            If Not PatientPara(PatientNames.Weight).Value = 0 Then

                If UnitWeight = 1 Then

                    ' Value / Convert gives kilograms, and lb multiplies that by 2.204623. With
                    ' Value 750 and Convert 10, the box shows 75.0 kg or 165.3 lb.
                    Frm.TxtWeight.Text = Format(2.204623 * PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")

                Else

                    Frm.TxtWeight.Text = Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")

                End If

            Else

                Frm.TxtWeight.Text = ""

            End If

            Frm.TxtWeight.ForeColor = System.Drawing.Color.Black

            If Not PatientPara(PatientNames.Height).Value = 0 Then

                If UnitHeight = 1 Then

                    ' Inches are Value * 0.393701 rounded to a whole number; for example, 180
                    ' gives 70.87, shown as 71. The cm branch shows Value as stored.
                    Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)

                Else

                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value

                End If

            Else

                Frm.TxtHeight.Text = ""

            End If

            Frm.TxtHeight.ForeColor = System.Drawing.Color.Black

            If Not PatientPara(PatientNames.BPdias).Value = 0 Then

                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value

            Else

                Frm.TxtMin.Text = ""

            End If

            Frm.TxtMin.ForeColor = System.Drawing.Color.Black

            If Not PatientPara(PatientNames.BPsys).Value = 0 Then

                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value

            Else

                Frm.TxtMax.Text = ""

            End If

            Frm.TxtMax.ForeColor = System.Drawing.Color.Black

            ' Cleared first so that a BMI from an earlier patient does not stay when one of the
            ' inputs is now missing.
            Frm.LblBMIValue.Text = ""
            If Not (Frm.TxtWeight.Text = "") And Not (Frm.TxtHeight.Text = "") Then

                If Not PatientPara(PatientNames.Height).Value = 0 Then

                    Help1 = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert

                    Help2 = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert

                    ' PatientPara(PatientNames.Weight) is stored in kg and PatientPara(PatientNames.Height) in cm, whatever unit is shown.
                    Help2 /= 100.0!

                    Frm.LblBMIValue.Visible = True

                    ' BMI is kg divided by metres squared; for example, 75 kg and 180 cm give 75 /
                    ' 1.8^2 = 23.1.
                    Frm.LblBMIValue.Text = Format(Help1 / (Help2) ^ 2, "0.0")

                End If

            End If

            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value

            Frm.TxtInsurance.ForeColor = System.Drawing.Color.Black

            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value

            Frm.TxtGP.ForeColor = System.Drawing.Color.Black

            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value

            Frm.TxtComment.ForeColor = System.Drawing.Color.Black

            Frm.LblModeValue.Text = DeviceMode.getMode(DevicePara(ParaNames.Mode).Value).DisplayValue

            Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressureInsp).Value /
                DevicePara(ParaNames.PressureInsp).Convert & " " & DevicePara(ParaNames.PressureInsp).Unit

            ' Shows at most the first 16 characters of the serial number.
            Frm.LblSNValue.Text = Left(DevicePara(ParaNames.SerialNumber).Value, 16S)

            ' The software version is split into its integer part and the fraction times 1000 as
            ' three digits, so 3.04 shows as 3.040.
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            ' --------------------------------------

        Catch Ex As Exception

            ' On an exception the form may be left partly filled, and the error is shown only when
            ' DEBUGVAR is set.
            If DEBUGVAR Then ErrorMessage("WriteValuesOfView(FrmPatient), " & Ex.ToString, "AutoTREND")

        End Try

    End Function

End Class
