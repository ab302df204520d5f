' Runs the end-of-line check on a connected Viva2 device and fills the check form's display
' fields. DoEndcheck reads the options ticked on prFrmEndcheck and may erase device memory. It
' resets chosen groups in the shared DevicePara array, stamps the current clock into ParaSend,
' writes the block to the device, reads it back and compares the values with a snapshot. When the
' parameter step is ticked and PrSWVersion is at least 1.502, it resets PatientPara to defaults
' and runs a similar write, read-back and compare cycle for patient data.
' EndcheckUpdateDisplayData fills the serial, intro-text and language controls of the same form
' from DevicePara.
Imports System.Threading
Imports ObdeRa.common


Partial Public Class Viva2
    Inherits MonoLevel


    ''' <summary>
    ''' Returns True only when it reaches the end; an empty option selection, an early exit or an
    ''' exception all leave it False. Every Exit Function after the form is disabled re-enables both
    ''' PRFrmMain and prFrmEndcheck first. Plausibility and mismatch messages only warn, and the run
    ''' goes on.
    ''' </summary>
    Public Overrides Function DoEndcheck() As Boolean
        Dim functionReturnValue As Boolean = False
        Dim ReturnCode, i, j As Integer
        Dim DataSendOk, ClearAll, ClassCorrection As Boolean
        Dim tmp() As Object
        Dim CurrentSerial As Boolean = False
        Dim CorrectMode As Boolean = False
        Dim dateValue As Integer
        Dim secondRange As Integer
        Dim progressString As String
        Dim cancelarText As String
        Dim dialogText As String
        Dim fromCommdialogWithCancel As Boolean
        Dim newTime As String
        Try
            functionReturnValue = False
            ClearAll = False
            ClassCorrection = False


            With prFrmEndcheck

                ' Index 1 of EndcheckOptions selects ClearAll, and any other ticked index selects
                ' ClassCorrection. For example, options {False, True, False} give ClearAll only,
                ' while {True, True, False} give both.
                For i = 0 To UBound(.EndcheckOptions)
                    If i = 1 And .EndcheckOptions(i) = True Then
                        ClearAll = True
                    ElseIf .EndcheckOptions(i) = True Then '0 = Parameter, 1 = Fabrikat, 2 = Service
                        ClassCorrection = True
                    End If
                Next

            End With

            ' ClassCorrection wins over ClearAll, so ClearAll stays True only when index 1 is the
            ' sole ticked option.
            If ClassCorrection = True Then
                ClearAll = False
            End If

            ' With nothing ticked, the method leaves before the form is disabled and returns
            ' False.
            If ClassCorrection = False And ClearAll = False Then
                Exit Function
            End If

            prFrmEndcheck.Enabled = False

            'Daten komplett ins Gerät übertragen?
            If ClearAll = True Then
                ' With ClearAll the memory is erased unconditionally; otherwise it is erased only
                ' when the Memory step is ticked.
                prDeviceHandle.DeleteMemory()
            Else
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = True Then
                    prDeviceHandle.DeleteMemory()
                End If
            End If

            ' The progress view is set up only in the ClassCorrection case, and the later
            ' ChangeProgressCaption and ChangeProgressComment calls update this same view.
            If ClassCorrection = True Then
                'sendeparameter
                dialogText = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data export")
                progressString = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 37, "Sending Parameters")

                cancelarText = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
                ' The range of 120 is chosen under the same condition that later gates the patient
                ' data export, so the longer range covers that extra phase; otherwise it is 12.
                If (prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F) Then
                    secondRange = 120
                Else
                    secondRange = 12
                End If

                fromCommdialogWithCancel = False

                PRFrmMain.TryToInitProgressView(dialogText, progressString, secondRange, _
                                                 cancelarText, fromCommdialogWithCancel)
                PRFrmMain.TryToShowProgressView()

            End If


            If ClassCorrection = True Then

                'EndcheckOptions: 0=Fab. Checkliste, 1=Fab. Daten, 2=Service Daten, 3=Language, 4=SerialNumber, 5=StartText
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True Then
                    ' Marks exactly five display and storage parameters and resets only those to
                    ' their Def value with Changed = 1. It then clears the marks again, so Factory
                    ' ends up False for every entry.
                    For i = 0 To UBound(DevicePara)
                        DevicePara(i).Factory = False
                    Next
                    DevicePara(ParaNames.DisplayIntro).Factory = True
                    DevicePara(ParaNames.DisplaySWVersion).Factory = True
                    DevicePara(ParaNames.DisplayTherapy).Factory = True
                    DevicePara(ParaNames.EEPROMStorage).Factory = True
                    DevicePara(ParaNames.DisplayParameter).Factory = True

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


                ' When ticked, the six time counters are zeroed and marked Changed. When not
                ' ticked, each counter is put back to its Saved value with Changed = 0, so edits
                ' made in the form are discarded.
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
                ' The language value comes from the index saved on the check form, not from
                ' DevicePara.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) = True Then
                    DevicePara(ParaNames.Language).Changed = 1
                    DevicePara(ParaNames.Language).Value = prFrmEndcheck.SavedLanguageIndex
                End If
                ' Serial number and intro text are reverted to Saved with Changed = 0 when their
                ' steps are not ticked, so only ticked fields keep edited values.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) = False Then
                    DevicePara(ParaNames.SerialNumber).Changed = 0
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Saved
                End If
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) = False Then
                    DevicePara(ParaNames.IntroText).Changed = 0
                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Saved
                End If

                'INI DES SENDEBUFFER ###################
                IniParaSend(Bound)
                ' The timestamp bytes below are assigned after WriteParaSend and
                ' WriteServiceParaSend. Bytes 0 to 7 of ParaSend therefore end up holding byte 0 =
                ' 0, the time, the 255 marker and the date, whatever those calls wrote there.
                WriteParaSend()
                WriteServiceParaSend()
                ParaSend(0) = 0
                ' A single captured Now keeps seconds, minutes, hours, day, month and year
                ' consistent, even if the clock ticks over while the bytes are filled.
                Dim dtNow As Date = Now
                dateValue = Second(dtNow)
                ParaSend(1) = dateValue         'Sekunde (1 Byte)

                dateValue = Minute(dtNow)
                ParaSend(2) = dateValue         'Minute (1 Byte)

                dateValue = Hour(dtNow)
                ParaSend(3) = dateValue         'Stunde (1 Byte)

                ParaSend(4) = 255           '(1 Byte) U.a. für Testdaten-Kennzeichnung und Mauspad-Einstellungen

                dateValue = DateAndTime.Day(dtNow)
                ParaSend(5) = dateValue         'Tag (1 Byte)

                dateValue = Month(dtNow)
                ParaSend(6) = dateValue          'Monat (1 Byte)

                dateValue = Year(dtNow)
                ' Only the last two digits of the year are kept; a four-digit year ending in 07
                ' stores 7.
                dateValue = CByte(dateValue Mod 100)
                ParaSend(7) = dateValue         'Jahr (1 Byte) Aus Kompatibilitätsgründen abzüglich 2000

                ' Snapshot of every parameter value as sent, used after the read-back to find
                ' values the device did not take.
                ReDim tmp(UBound(DevicePara))
                For i = 0 To UBound(DevicePara)
                    tmp(i) = DevicePara(i).Value
                Next i

                ReturnCode = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, GetBlockNumber(16))

                DataSendOk = False
                If ReturnCode <> 0 Then
                    MsgBox(PRFrmMain.IniLng(4) & ReturnCode & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    PRFrmMain.Enabled = True
                    prFrmEndcheck.Enabled = True
                    prFrmEndcheck.Activate()
                    Exit Function
                End If

                ' Short pause before the parameter block is requested back from the device.
                Thread.Sleep(50)

                newTime = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 38, "Checking Parameters")
                ChangeProgressComment(newTime)

                ' A nonzero result means the read-back failed. Error 1070 is shown and DataSendOk
                ' is set, which skips the whole comparison below but does not abort the run.
                Dim result As Integer = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND)

                If result <> 0 Then
                    If Not DataSendOk Then
                        MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    DataSendOk = True
                End If

                ' DataSendOk works as an error flag here: True means the read failed or a value
                ' did not come back as sent.
                If DataSendOk = False Then
                    'zum Abgleich der Plausibilität und Korrekturen
                    DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                    ' The read-back data is stored in DeviceParameterData and passed to
                    ' WriteDeviceParameters before the plausibility check; a failed check shows
                    ' 1060 and only warns.
                    WriteDeviceParameters(0, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                    If PlausibilityPara() = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) _
                        & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' Each parameter marked Changed has its Value compared with the snapshot. If
                    ' they are equal, Changed is cleared and a match on the serial number or mode
                    ' is recorded. If they differ, Changed stays 1 and error 1080 is shown after
                    ' the loop.
                    For i = 0 To UBound(tmp)
                        If DevicePara(i).Changed = 1 Then
                            If DevicePara(i).Value = tmp(i) Then
                                If i = ParaNames.SerialNumber Then 'Seriennummer
                                    CurrentSerial = True
                                End If
                                If i = ParaNames.Mode Then 'Modus
                                    CorrectMode = True
                                End If
                                DevicePara(i).Changed = 0
                            Else
                                DataSendOk = True
                                DevicePara(i).Changed = 1
                            End If
                        End If
                    Next
                    If DataSendOk = True Then
                        MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' Tries GetRealtimeDataRCI up to three times and stops at the first True; if
                    ' all three fail, the method carries on.
                    For i = 0 To 2 Step 1
                        If GetRealtimeDataRCI = False Then
                        Else
                            Exit For
                        End If
                    Next

                    ' Tells the main form whether the serial number and the mode came back exactly
                    ' as sent; both flags stay False if the comparison did not run.
                    PRFrmMain.updateCurrentDeviceData( _
                        CurrentSerial, _
                       CorrectMode)

                End If

            End If

            ' Reset so the patient phase starts without the error state of the parameter phase.
            DataSendOk = False
            ' The same condition as the progress range choice, so this phase runs only when the
            ' 120 range was used.
            If (prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F) Then
                'Daten exportieren


                dialogText = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data Export")
                ChangeProgressCaption(dialogText)


                progressString = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
                ChangeProgressComment(progressString)

                ' Every patient parameter is set to its default. Saved is set to the same default,
                ' and this Saved value is what the comparison after the read-back checks against.
                For i = 0 To UBound(PatientPara)
                    PatientPara(i).Value = PatientPara(i).Def
                    PatientPara(i).Saved = PatientPara(i).Def
                    PatientPara(i).Changed = 1
                Next i

                IniPatientSend()
                WritePatientSend()

                ' Patient data is sent as block 128. A return of 99999 is taken as the device
                ' acknowledgement, and any other nonzero code aborts with False.
                ReturnCode = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(128, ParaSend, prDeviceHandle.GetBlockNumber(128))

                If ReturnCode <> 0 And ReturnCode <> 99999 Then
                    MsgBox(PRFrmMain.IniLng(4) & ReturnCode & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    PRFrmMain.Enabled = True
                    prFrmEndcheck.Enabled = True
                    prFrmEndcheck.Activate()
                    Exit Function
                End If

                If ReturnCode = 99999 Then 'Bestätigung des Gerätes
                    ' Flags read sequences up to LastReadSequenz. Steps 0-2 set slots 0-2, steps 3
                    ' and 4 set slots 5 and 6, step 5 sets slots 3, 4, 7 and 9-12, steps 6-8 set
                    ' slots 8, 13 and 14, and step 40 sets slot 15.
                    Dim dataRead(15) As Integer
                    For i = 0 To 15
                        dataRead(i) = 0
                    Next i

                    Thread.Sleep(50)

                    ' After an acknowledgement, block 112 is read once here. If this read fails,
                    ' only the decode and plausibility check are skipped.
                    Dim result As Integer = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, devicecom.RCISubCommand.EMPTY_COMMAND)
                    If result = 0 Then

                        For j = 0 To 40
                            If j <= LastReadSequenz Then
                                Select Case j
                                    Case 0, 1, 2, 3, 4
                                        If j <= 2 Then
                                            dataRead(j) = 1
                                        End If
                                        If j = 3 Then
                                            dataRead(5) = 1
                                        End If
                                        If j = 4 Then
                                            dataRead(6) = 1
                                        End If
                                    Case 5
                                        dataRead(7) = 1
                                        dataRead(3) = 1
                                        dataRead(4) = 1
                                        dataRead(9) = 1
                                        dataRead(10) = 1
                                        dataRead(11) = 1
                                        dataRead(12) = 1
                                    Case 6, 7, 8
                                        If j = 6 Then
                                            dataRead(8) = 1
                                        End If
                                        If j = 7 Then
                                            dataRead(13) = 1
                                        End If
                                        If j = 8 Then
                                            dataRead(14) = 1
                                        End If
                                    Case 40
                                        dataRead(15) = 1
                                End Select
                            End If
                        Next j

                        PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                        WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                        If PlausibilityPatientPara() = False Then
                            MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        End If
                    End If

                End If

                Thread.Sleep(50)

                newTime = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
                ChangeProgressComment(newTime)

                ' Block 112 is read again. Because DataSendOk was reset to False, a failed read
                ' always shows 1070 and then aborts with False.
                If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                    If Not DataSendOk Then
                        MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    DataSendOk = True
                End If
                If DataSendOk = True Then
                    PRFrmMain.Enabled = True
                    prFrmEndcheck.Enabled = True
                    prFrmEndcheck.Activate()
                    Exit Function
                End If

                'zum Abgleich der Plausibilität und Korrekturen
                PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                If PlausibilityPatientPara() = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ' Any changed patient parameter whose Value differs from Saved keeps Changed = 1
                ' and triggers the 1080 warning. The run still continues to the refresh.
                For i = 0 To UBound(PatientPara)
                    If PatientPara(i).Changed = 1 Then
                        If PatientPara(i).Value = PatientPara(i).Saved Then
                            PatientPara(i).Changed = 0
                        Else
                            DataSendOk = True
                            PatientPara(i).Changed = 1
                        End If
                    End If
                Next i
                If DataSendOk = True Then
                    MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If

                prDeviceHandle.RefreshPatientData()

            End If

            ' Clearing IsInitialized makes the settings form rebuild on next use. The patient view
            ' and the device identification are then refreshed before both forms are re-enabled.
            prFrmSettings.IsInitialized = False
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            identifyDevice()

            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True
            prFrmEndcheck.Activate()
            functionReturnValue = True

        Catch ex As Exception
            ' On any exception, only prFrmEndcheck is re-enabled and the return value stays False.
            log.Error("error in Method DoEndcheck", ex)
            prFrmEndcheck.Enabled = True
        End Try
        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Fills the check form's language list, serial boxes, intro boxes and intro preset list from
    ''' DevicePara, then resets their text colour to black.
    ''' </summary>
    Public Overrides Function EndcheckUpdateDisplayData() As Object
        Try


            ' Initialize available device's language selection ComboBox (CboLanguage)
            With prFrmEndcheck
                gui.ViewUtils.initializeLanguageCombo( _
                    .CboLanguage, _
                    Device.getExistingLanguagesList)
            End With

            With prFrmEndcheck
                .TxtSerial1.MaxLength = 16
                .TxtSerial2.MaxLength = 16

                ' The serial is shown as its first and last 16 characters. A 32-character value
                ' splits into two halves, while a 20-character value shows characters 1-16 and
                ' 5-20.
                .TxtSerial1.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                .TxtSerial2.Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))

                Dim TxtIntro1, TxtIntro2 As String

                ' Intro text longer than 16 characters is split at 16. For a 25-character text,
                ' the first box gets characters 1-16 and the second gets characters 17-25, each
                ' with trailing spaces removed; characters past 32 are not shown.
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                    TxtIntro1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    TxtIntro1 = TxtIntro1.TrimEnd(" "c)
                    .TxtIntro1.Text = TxtIntro1
                    TxtIntro2 = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    TxtIntro2 = TxtIntro2.TrimEnd(" "c)
                    .TxtIntro2.Text = TxtIntro2
                ElseIf Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                    TxtIntro1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    TxtIntro1 = TxtIntro1.TrimEnd(" "c)
                    .TxtIntro1.Text = TxtIntro1
                    .TxtIntro2.Text = ""
                Else
                    .TxtIntro1.Text = ""
                    .TxtIntro2.Text = ""
                End If


                .CboIntroText.Items.Clear()
                ' Indexes 0-17 hold Intro1 to Intro18 and index 18 holds the localized entry,
                ' which is the one selected.
                For i As Integer = 1 To 18
                    .CboIntroText.Items.Add("Intro" & i)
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
            ' Errors are reported only when Debugvar is set; otherwise they are swallowed
            ' silently.
            If Debugvar Then ErrorMessage("EndcheckUpdateDisplayData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function
End Class
