' Runs the end-of-check actions chosen in the endcheck form for this device, and fills that form's
' fields from the current device parameters. DoEndcheck reads the form's option flags and
' optionally deletes device memory. It then prepares Device.DevicePara values (factory defaults,
' zeroed or restored time counters, language, serial number, intro text), sends them in one block
' with a timestamp, reads them back and compares them with a snapshot to clear or keep each
' Changed flag. When parameters are reset and the software version is at least 1.502, it also
' resets patient parameters to their defaults and writes and verifies them the same way. Once the
' main and endcheck forms are disabled, every exit re-enables them, including the exception
' handler; EndcheckUpdateDisplayData separately splits the serial number and intro text into the
' form's 16-character boxes.
Imports log4net

Imports ObdeRa.common
Imports ObdeRa.gui
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom

Partial Public Class MELODY2
    Inherits BiLevel

#Region "Startup"
    ''' <summary>
    ''' Ausführen der im FrmEndcheck angewählten Aktionen; dies umfaßt das Löschen von angesammelten gerätespezifischen
    '''               Zeitmeßwerten (Filterzeit etc), das Löschen der Patientendaten, und das Zurücksetzen von Einstellungen
    '''               im Gerätezugriffsbereich (zB Geräteseriennummer) auf Defaultwerte.
    ''' </summary>
    ''' <returns>Boolean Success</returns>
    Public Overrides Function DoEndcheck() As Boolean

        'RCI-spezifische Variablen

        Dim i, j, k, Result As Integer
        ' Set only when a serial number or mode value that was sent is confirmed by the read-back,
        ' and then handed to updateCurrentDeviceData.
        Dim MustWriteSerialNumber As Boolean = False
        Dim MustChangeMode As Boolean = False
        ' Used as an error flag: it becomes True after a failed read or after a read-back value
        ' that differs from what was sent.
        Dim DoCommand As Boolean

        ' Holds each DevicePara Value as it was just before the block write, so the values read
        ' back can be compared index by index.
        Dim TmpParaSend() As Object           'Variable to hold actual parameter data (17.07.08)
        Dim EndcheckForm As FrmEndcheck

        Try
            ' The result starts as False, so every exit before the final Return True reports
            ' failure, including the path through Catch.
            DoEndcheck = False

            'NEW code for new parameter sending of time parameter  (17.07.08)

            Dim BackupExecuted As Boolean = False
            Dim userdata As Boolean = False

            'Searching for the commandnumber to execute (added: 16.01.09)
            EndcheckForm = PRFrmEndcheck
            ' Any checked Memory option sets userdata; any other checked option sets
            ' BackupExecuted, so both flags can be set in one scan.
            For i = 0 To UBound(EndcheckForm.EndcheckOptions)
                'deleting of the userdata
                If i = EndcheckSteps.Memory And EndcheckForm.EndcheckOptions(i) Then
                    userdata = True
                    'only restore
                ElseIf EndcheckForm.EndcheckOptions(i) Then
                    BackupExecuted = True
                End If
            Next
            EndcheckForm = Nothing

            ' When other steps are selected, userdata is cleared, but memory is still deleted
            ' through the second branch below because it re-reads the Memory option directly.
            If BackupExecuted Then userdata = False
            ' With no option checked, the method returns False without disabling any form.
            If Not BackupExecuted And Not userdata Then Exit Function

            ' Both forms stay disabled while the device is being written, so no settings can be
            ' changed mid-transfer.
            PRFrmMain.Enabled = False
            PRFrmEndcheck.Enabled = False

            ' Memory is deleted whenever the Memory option is set; userdata alone only means that
            ' no write step follows.
            If userdata Then
                'delete data without backup
                PrDeviceHandle.DeleteMemory()
            ElseIf PrFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) Then
                'delete data and backup were activated
                PrDeviceHandle.DeleteMemory()
            End If

            If BackupExecuted Then
                'restore saved data
                Dim progresscap As String = ResourceTools.getResourceString(PrFrmMain.IniLng, 36, "Data export")
                Dim comment As String = ResourceTools.getResourceString(PrFrmMain.IniLng, 37, "Sending Parameters")
                Dim btnCancelCaption As String = ResourceTools.getResourceString(PrFrmMain.BtnLng, 3, "Cancel")
                Dim maxJobCount As Integer
                ' The longer progress range covers the extra patient-data stage, which runs under
                ' the same option and version condition further down.
                If PrFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then
                    maxJobCount = 120
                Else
                    maxJobCount = 12
                End If
                Dim cancelButtonEnabled As Boolean = False
                PrFrmMain.TryToInitProgressView(progresscap, comment, maxJobCount, btnCancelCaption, cancelButtonEnabled)
                PrFrmMain.TryToShowProgressView()
                ' Write full reset of parameter
                If PrFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) Then
                    ' These five display parameters are flagged as factory parameters only for the
                    ' loop below, so that a full reset also returns them to their defaults; the
                    ' flags are cleared again right after.
                    Device.DevicePara(ParaNames.DisplayIntro).Factory = True
                    Device.DevicePara(ParaNames.DisplaySWVersion).Factory = True
                    Device.DevicePara(ParaNames.DisplayTherapy).Factory = True
                    Device.DevicePara(ParaNames.EEPROMStorage).Factory = True
                    'neu
                    Device.DevicePara(ParaNames.DisplayParameter).Factory = True

                    ' Each factory parameter gets its default value and is marked Changed = 1, so
                    ' the block write and the later read-back check include it.
                    For i = 0 To UBound(Device.DevicePara)
                        If Device.DevicePara(i).Factory Then
                            Device.DevicePara(i).Changed = 1
                            Device.DevicePara(i).Value = Device.DevicePara(i).Def
                        End If
                    Next
                    Device.DevicePara(ParaNames.DisplayIntro).Factory = False
                    Device.DevicePara(ParaNames.DisplaySWVersion).Factory = False
                    Device.DevicePara(ParaNames.DisplayTherapy).Factory = False
                    Device.DevicePara(ParaNames.EEPROMStorage).Factory = False
                    Device.DevicePara(ParaNames.DisplayParameter).Factory = False
                End If
                ' Reset Filter and operating hours
                If PrFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) Then
                    ' If the time counters option is selected, each counter is set to 0 and marked
                    ' for sending. Otherwise each counter is put back to its Saved value with
                    ' Changed = 0, so that edits made elsewhere are neither sent nor checked.
                    Device.DevicePara(ParaNames.FilterTime).Value = 0
                    Device.DevicePara(ParaNames.FilterTime).Changed = 1
                    Device.DevicePara(ParaNames.StandByTime).Value = 0
                    Device.DevicePara(ParaNames.StandByTime).Changed = 1
                    Device.DevicePara(ParaNames.BlowerTime).Value = 0
                    Device.DevicePara(ParaNames.BlowerTime).Changed = 1
                    Device.DevicePara(ParaNames.TherapyTime).Value = 0
                    Device.DevicePara(ParaNames.TherapyTime).Changed = 1
                    'reverted endcheck
                    Device.DevicePara(ParaNames.BlowerServiceTime).Value = 0
                    Device.DevicePara(ParaNames.BlowerServiceTime).Changed = 1
                    Device.DevicePara(ParaNames.StandByServiceTime).Value = 0
                    Device.DevicePara(ParaNames.StandByServiceTime).Changed = 1
                Else
                    'first restore saved values as we want to modify them
                    Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Saved
                    Device.DevicePara(ParaNames.FilterTime).Changed = 0
                    Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Saved
                    Device.DevicePara(ParaNames.StandByTime).Changed = 0
                    Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Saved
                    Device.DevicePara(ParaNames.BlowerTime).Changed = 0
                    Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Saved
                    Device.DevicePara(ParaNames.TherapyTime).Changed = 0
                    'reverted endcheck
                    Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Saved
                    Device.DevicePara(ParaNames.BlowerServiceTime).Changed = 0
                    Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Saved
                    Device.DevicePara(ParaNames.StandByServiceTime).Changed = 0
                End If
                ' The language chosen in the endcheck form is always marked as changed, so it is
                ' verified after the write even if it equals the current value.
                If PrFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) Then
                    ' Write saved language in endcheck
                    Device.DevicePara(ParaNames.Language).Changed = 1
                    Device.DevicePara(ParaNames.Language).Value = PrFrmEndcheck.SavedLanguageIndex
                End If
                ' Write saved serial number in endcheck or previous (dt, nicht geänderteBackup) SerialNumber
                If Not PrFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) Then
                    ' Without the serial number option, the serial number reverts to its Saved
                    ' value and is not marked, so it is left out of the comparison and
                    ' MustWriteSerialNumber cannot be set.
                    Device.DevicePara(ParaNames.SerialNumber).Changed = 0
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Saved
                End If
                ' Write saved intro text in endcheck or previous (dt, nicht geänderteBackup) IntroText
                If Not PrFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) Then
                    ' Without the intro text option, the intro text reverts to its Saved value in
                    ' the same way.
                    Device.DevicePara(ParaNames.IntroText).Changed = 0
                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Saved
                End If

                'Write Parameterscommand the first time
                IniParaSend(Bound)
                'Write first data block
                WriteParaSend()
                ' The parameter and service parameter blocks are filled first; the timestamp bytes
                ' below are assigned afterwards, so they hold their values in ParaSend(0) to
                ' ParaSend(7) when the block is sent.
                WriteServiceParaSend()

                'NEW code for new parameter sending of time parameter  (17.07.08)

                ParaSend(0) = 0           'reservation
                ' A single Now value is read once so that all the time fields belong to the same
                ' instant. Byte 0 is reserved as 0 and byte 4 is reserved as 255; the bytes in
                ' between hold second, minute and hour, and the bytes after hold day, month and a
                ' two-digit year.
                Dim dtNow As Date = Now
                Result = Second(dtNow)
                ParaSend(1) = CByte(Result)
                Result = Minute(dtNow)
                ParaSend(2) = CByte(Result)
                Result = Hour(dtNow)
                ParaSend(3) = CByte(Result)
                ParaSend(4) = 255       'Reservation
                Result = DateAndTime.Day(dtNow)
                ParaSend(5) = CByte(Result)
                Result = Month(dtNow)
                ParaSend(6) = CByte(Result)
                Result = Year(dtNow)
                ' Only the last two digits of the year fit the byte; a year ending in 07 gives
                ' Result = 7.
                Result = Result Mod 100
                ParaSend(7) = CByte(Result)

                'write value of parameter in TmpParaSend for later comparison
                ReDim TmpParaSend(UBound(Device.DevicePara))
                ' The snapshot is taken after every Value has been set, so it holds exactly what
                ' this write is meant to put on the device.
                For i = 0 To UBound(Device.DevicePara)
                    TmpParaSend(i) = Device.DevicePara(i).Value
                Next

                ' Sends the block with command 16; any nonzero result is treated as a failed
                ' write.
                Result = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, GetBlockNumber(16))
                DoCommand = False
                If Result <> 0 Then
                    'WriteCommand not successfull
                    MsgBox(PrFrmMain.IniLng(4) & Result & vbCrLf & PrFrmMain.IniLng(5) & vbNewLine & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    ' On a failed write, the forms are re-enabled and the method returns False
                    ' before anything is read back.
                    PRFrmMain.Enabled = True
                    PRFrmEndcheck.Enabled = True
                    PrFrmEndcheck.Activate()
                    Exit Function
                End If
                ' A short 50 ms pause is kept between the write and the read-back request.
                System.Threading.Thread.Sleep(50)
                comment = ResourceTools.getResourceString(PrFrmMain.ServiceLng, 38, "Checking Parameters")
                ChangeProgressComment(comment)
                ' Reads the parameter block back with command 0. A failure only shows error 1070
                ' and skips the verification; it does not end the method.
                If DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                    If DoCommand = False Then
                        MsgBox(PrFrmMain.IniLng(4) & "1070" & vbNewLine & PrFrmMain.IniLng(5) & vbCrLf & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    DoCommand = True
                End If

                If DoCommand = False Then
                    ' Stores the raw read data, then decodes it into Device.DevicePara, which
                    ' overwrites the Values that were sent. This is why the snapshot is needed for
                    ' the comparison.
                    DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
                    'Enthärten der eingelesenen Werte
                    WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)
                    'Plausibilität prüfen
                    If Not PlausibilityPara() Then
                        MsgBox(PrFrmMain.IniLng(4) & "1060" & vbNewLine & PrFrmMain.IniLng(34) & vbCrLf & PrFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    'NEW code for new parameter sending of time parameter  (17.07.08)
                    'Checken of the ParameterChanged

                    For i = 0 To UBound(TmpParaSend)
                        ' Only parameters marked Changed are checked. A match clears the flag, and
                        ' for the serial number or mode it records that the change took effect. A
                        ' mismatch keeps Changed = 1 and sets DoCommand, which leads to one 1080
                        ' message after the loop.
                        If Device.DevicePara(i).Changed = 1 Then
                            If Device.DevicePara(i).Value = TmpParaSend(i) Then
                                ' ParaNames values double as DevicePara indices here, so the
                                ' serial number and mode are recognised by their position in the
                                ' array.
                                If i = ParaNames.SerialNumber Then MustWriteSerialNumber = True
                                If i = ParaNames.Mode Then MustChangeMode = True
                                Device.DevicePara(i).Changed = 0
                            Else
                                DoCommand = True                'Value has changed so retry write
                                Device.DevicePara(i).Changed = 1
                            End If
                        End If

                    Next

                    If DoCommand Then
                        MsgBox(PrFrmMain.IniLng(4) & "1080" & vbNewLine & PrFrmMain.IniLng(5) & vbCrLf & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    ' Because Or does not short-circuit, GetRealtimeDataRCI is called on every
                    ' pass. The loop ends when it returns True or when i exceeds 2, so it is
                    ' called at most four times (with i = 0, 1, 2 and 3).
                    i = 0
                    'Display changes
                    While Not (GetRealtimeDataRCI() Or i > 2)
                        i += 1
                    End While

                    PrFrmMain.updateCurrentDeviceData(MustWriteSerialNumber, MustChangeMode)

                End If
                ' DoCommand is reset so that the patient stage starts with its own error state,
                ' independent of any parameter read-back result.
                DoCommand = False
                ' The patient stage runs only together with the full parameter reset, and only
                ' when the software version is at least 1.502.
                If PrFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then

                    ' Delete Patient Data
                    progresscap = ResourceTools.getResourceString(PrFrmMain.IniLng, 36, "Data Export")
                    ' Event raise to "Data Export"
                    ChangeProgressCaption(progresscap)
                    comment = ResourceTools.getResourceString(PrFrmMain.IniLng, 47, "Deleting Patient Data")
                    ChangeProgressComment(comment)
                    ' Value and Saved are both set to the default and every entry is marked
                    ' Changed, so the read-back comparison below checks each patient parameter
                    ' against its default.
                    For i = 0 To UBound(Device.PatientPara)
                        Device.PatientPara(i).Value = Device.PatientPara(i).Def
                        Device.PatientPara(i).Saved = Device.PatientPara(i).Def
                        Device.PatientPara(i).Changed = 1
                    Next
                    'Schreiben der eingelesenen Werte
                    IniPatientSend()
                    WritePatientSend()

                    ' Writes the patient block with command 128. Result 99999 is not treated as a
                    ' failure; the branch that handles it reads the patient block first, as its
                    ' own comment explains. Any other nonzero result re-enables the forms and
                    ' returns False.
                    Result = DeviceModel.getInstance().PortCommunication.WriteData(128, ParaSend, PrDeviceHandle.GetBlockNumber(128))
                    If Result <> 0 And Result <> 99999 Then
                        'WriteCommand not successfull
                        MsgBox(PrFrmMain.IniLng(4) & Result & vbCrLf & PrFrmMain.IniLng(5) & vbNewLine & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        PRFrmMain.Enabled = True
                        PRFrmEndcheck.Enabled = True
                        PrFrmEndcheck.Activate()
                        Exit Function
                    ElseIf Result = 99999 Then
                        'bug fix for firmware version <1.500:
                        'when the WritePatientDataSend is executed first time it can happen
                        'the the second message which is sended by the rci is the response of the 
                        'ReadPatientData Event
                        'because of this we must get the response message of the ReadPatientData event
                        'which is 99999. That this wont happen, the PedianetSend will be reseted.(Maybe it will be fixed in 1.500)

                        'Reset some data
                        Dim BufSend(15) As Integer
                        For i = 0 To 15
                            BufSend(i) = 0
                        Next

                        System.Threading.Thread.Sleep(50)

                        ' Checking Patient Data
                        If DeviceModel.getInstance().PortCommunication.ReadData(&H70, RCISubCommand.EMPTY_COMMAND) = 0 Then
                            For j = 0 To 40
                                If j <= LastReadSequenz Then
                                    Select Case j
                                        ' Set BufSend for patient data to Null
                                        Case 0 To 4
                                            If j <= 2 Then BufSend(j) = 1
                                            If j = 3 Then BufSend(5) = 1
                                            If j = 4 Then BufSend(6) = 1
                                        Case 5
                                            BufSend(7) = 1
                                            BufSend(3) = 1
                                            BufSend(4) = 1
                                            BufSend(9) = 1
                                            BufSend(10) = 1
                                            BufSend(11) = 1
                                            BufSend(12) = 1
                                        Case 6 To 8
                                            If j = 6 Then BufSend(8) = 1
                                            If j = 7 Then BufSend(13) = 1
                                            If j = 8 Then BufSend(14) = 1
                                        Case 40
                                            BufSend(15) = 1
                                    End Select
                                End If
                            Next j

                        End If

                        ' Decodes whatever the port's data buffer holds into the patient
                        ' parameters and runs the patient plausibility check, reporting 1060 if it
                        ' fails.
                        PatientData = DeviceModel.getInstance().PortCommunication.Data
                        WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
                        If Not PlausibilityPatientPara() Then
                            MsgBox(PrFrmMain.IniLng(4) & "1060" & vbNewLine & PrFrmMain.IniLng(5) & vbCrLf & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        End If

                    End If
                    'END of code


                    System.Threading.Thread.Sleep(50)
                    ' Reads the patient block with command &H70. A failure reports 1070,
                    ' re-enables the forms and returns False.
                    comment = ResourceTools.getResourceString(PrFrmMain.IniLng, 45, "Checking Patient Data")
                    ChangeProgressComment(comment)
                    ' Checking Patient Data
                    If DeviceModel.getInstance().PortCommunication.ReadData(&H70, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                        If DoCommand = False Then
                            MsgBox(PrFrmMain.IniLng(4) & "1070" & vbNewLine & PrFrmMain.IniLng(5) & vbCrLf & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        End If
                        DoCommand = True
                    End If
                    If DoCommand Then
                        PRFrmMain.Enabled = True
                        PRFrmEndcheck.Enabled = True
                        PrFrmEndcheck.Activate()
                        Exit Function
                    End If
                    PatientData = DeviceModel.getInstance().PortCommunication.Data
                    WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
                    'Plausibilität prüfen
                    If Not PlausibilityPatientPara() Then
                        MsgBox(PrFrmMain.IniLng(4) & "1060" & vbNewLine & PrFrmMain.IniLng(5) & vbCrLf & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    ' Each read-back value is compared with Saved, which equals the default set
                    ' above. A match clears Changed; any mismatch leaves it set and leads to one
                    ' 1080 message.
                    For i = 0 To UBound(Device.PatientPara)
                        If Device.PatientPara(i).Changed = 1 Then
                            If Device.PatientPara(i).Value = Device.PatientPara(i).Saved Then
                                Device.PatientPara(i).Changed = 0
                            Else
                                DoCommand = True
                                Device.PatientPara(i).Changed = 1
                            End If
                        End If
                    Next
                    If DoCommand Then
                        MsgBox(PrFrmMain.IniLng(4) & "1080" & vbNewLine & PrFrmMain.IniLng(5) & vbCrLf & PrFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

                    End If
                    ' The patient view is refreshed only after the read-back, so it shows the
                    ' values decoded from the device.
                    PrDeviceHandle.RefreshPatientData()

                End If

                'Comment: When you push the Cancel Button in FrmEndcheck, the IsInitialized Property of the FrmSettings
                'will not called and thats why the SettingsForms will not the set the values corectly
                PrFrmSettings.IsInitialized = False
                ' The patient form values are written through the device handle after the settings
                ' form has been marked uninitialised.
                PrDeviceHandle.WriteValuesOfView(PrFrmPatient)

                'now set the correct display values of the actually deviceId
                identifyDevice()
            End If

            ' This is the normal exit. The forms are re-enabled and the endcheck form is brought
            ' back to the front.
            PRFrmMain.Enabled = True
            PRFrmEndcheck.Enabled = True
            PrFrmEndcheck.Activate()

            ' True is returned even after parameter read-back errors 1070, 1080 or 1060, because
            ' those only show a message; only a failed write or a failed patient read returns
            ' False.
            Return True

        Catch ex As Exception
            ' Any exception is logged and both forms are re-enabled. The method then returns the
            ' False set at the start, and the endcheck form is not activated.
            log.Error("error in Method DoEndcheck", ex)
            PRFrmMain.Enabled = True
            PRFrmEndcheck.Enabled = True
        End Try

    End Function

    Public Overrides Function EndcheckUpdateDisplayData() As Object
        Try
            ' Fills the endcheck form from the current DevicePara values: the language list, the
            ' serial number and intro text boxes, and the intro preset list. It then resets all
            ' these controls to black text.
            ViewUtils.initializeLanguageCombo(PrFrmEndcheck.CboLanguage, Device.getExistingLanguagesList)
            With PrFrmEndcheck
                .TxtSerial1.MaxLength = 16
                .TxtSerial2.MaxLength = 16
                ' Box 1 takes the first 16 characters of the serial number and box 2 the last 16,
                ' each trimmed. A 32-character value splits into two halves, while a value of 16
                ' characters or fewer shows the same text in both boxes.
                .TxtSerial1.Text = Trim(Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                .TxtSerial2.Text = Trim(Right(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                'Neue Intro auch für Rechneranschluß
                'Aufteilung auf Textfelder
                Dim sval As String
                Dim sval1 As String

                ' An intro text longer than 16 characters is split into characters 1 to 16 and 17
                ' to 32, with trailing spaces removed from each part. A shorter text fills only
                ' box 1 and leaves box 2 empty.
                If Len(Device.DevicePara(ParaNames.IntroText).Value) > 16 Then
                    sval = Left(CStr(Device.DevicePara(ParaNames.IntroText).Value), 16)
                    sval = sval.TrimEnd(" "c)
                    .TxtIntro1.Text = sval

                    sval1 = Mid(CStr(Device.DevicePara(ParaNames.IntroText).Value), 17, 16)
                    sval1 = sval1.TrimEnd(" "c)
                    .TxtIntro2.Text = sval1
                ElseIf Len(Device.DevicePara(ParaNames.IntroText).Value) <= 16 Then
                    sval = Left(CStr(Device.DevicePara(ParaNames.IntroText).Value), 16)
                    sval = sval.TrimEnd(" "c)
                    .TxtIntro1.Text = sval
                    .TxtIntro2.Text = ""
                Else
                    .TxtIntro1.Text = ""
                    .TxtIntro2.Text = ""
                End If
                .CboIntroText.Items.Clear()
                Dim j As Integer
                ' Adds the 18 presets Intro1 to Intro18 at indices 0 to 17, then the special entry
                ' at index 18, which is the one selected.
                For j = 1 To 18
                    .CboIntroText.Items.Add("Intro" & j)
                Next
                .CboIntroText.Items.Add(PrFrmMain.DeviceLng(32)) 'Sondereinstellungen
                .CboIntroText.SelectedIndex = 18
                .TxtIntro1.ForeColor = Drawing.Color.Black
                .TxtIntro2.ForeColor = Drawing.Color.Black
                .CboIntroText.ForeColor = Drawing.Color.Black
                .CboLanguage.ForeColor = Drawing.Color.Black
                .TxtSerial1.ForeColor = Drawing.Color.Black
                .TxtSerial2.ForeColor = Drawing.Color.Black
            End With
        Catch ex As Exception
            ' Errors are only shown when Debugvar is set; otherwise they are swallowed and the
            ' form keeps whatever was filled before the error.
            If Debugvar Then ErrorMessage("EndcheckUpdateDisplayData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

#End Region

End Class
