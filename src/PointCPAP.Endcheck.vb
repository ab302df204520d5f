' Runs the end-check for a PointCPAP device and fills the end-check form from the device
' parameters. DoEndcheck reads the option flags from prFrmEndcheck and picks one of two paths. One
' path only deletes the device memory. The other edits the DevicePara entries, sends them as one
' block and reads them back to verify, and with the Para option and software version 1.502 or
' later it also resets, sends and verifies the patient data. EndcheckUpdateDisplayData fills the
' form's serial number, intro text and language controls from DevicePara, so the form shows the
' values that the next DoEndcheck call will send.
Imports ObdeRa.common
Imports ObdeRa.configdata
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.gui
Imports TREND_Utils.utils.Alarm
Imports TREND_Utils.utils
Imports TREND_Utils.nonUtils
Imports TREND_Parameters
Imports TREND_PhysicalUnits
Imports TREND_PhysicalUnits.utils

Partial Public Class PointCPAP
    Inherits MonoLevel

#Region "Endcheck"


    ' Function for endcheck and device setup, stores parameters in device
    Public Overrides Function DoEndcheck() As Boolean
        ' ret stays False unless the sequence reaches its normal end. An early exit after a write
        ' error, or a failed patient read-back, returns False.
        Dim ret As Boolean = False
        ' blnSaveChanged records a failed read or a mismatch in the current verification step. It
        ' is cleared before each phase.
        Dim blnSaveChanged As Boolean = False
        ' These two flags are set only when SerialNumber or Mode was sent and read back unchanged.
        ' They are later handed to updateCurrentDeviceData.
        Dim blnSerialNumber As Boolean = False
        Dim blnMode As Boolean = False
        Try
            ret = False
            Dim blnDeleteMemory As Boolean = False
            Dim blnDeleteParameter As Boolean = False
            '************************************************************************************
            For Index = 0 To UBound(prFrmEndcheck.EndcheckOptions)
                ' Option 1 on its own means "delete memory only"; any other checked option selects
                ' the parameter path. For example, if only option 1 is checked, the result is
                ' memory-only, while options 1 and 3 checked give the parameter path.
                If Index = 1 And prFrmEndcheck.EndcheckOptions(Index) = True Then
                    blnDeleteMemory = True
                Else
                    If prFrmEndcheck.EndcheckOptions(Index) = True Then
                        blnDeleteParameter = True
                    End If
                End If
            Next Index
            '************************************************************************************
            If blnDeleteParameter = True Then
                ' The parameter path wins when both are selected. Memory deletion is then decided
                ' separately by the Memory option below.
                blnDeleteMemory = False
            End If
            '************************************************************************************
            If blnDeleteParameter = False And blnDeleteMemory = False Then GoTo ende
            '************************************************************************************
            PRFrmMain.Enabled = False
            ' Both forms stay disabled while the device is being talked to. Every exit after this
            ' point enables them again before it leaves.
            prFrmEndcheck.Enabled = False
            '************************************************************************************
            'Delete Memory
            If blnDeleteMemory = True Then
                ' Memory-only path: nothing is sent, and the method falls through to the normal
                ' end and returns True.
                prDeviceHandle.DeleteMemory()
            Else
                'Delete Timer
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = True Then
                    ' On the parameter path the memory is still cleared when the Memory option is
                    ' checked, before any parameters are sent.
                    prDeviceHandle.DeleteMemory()
                End If
                If blnDeleteParameter = True Then
                    Dim progressTitle As String = getResourceString(PRFrmMain.IniLng, 36, "Data export")
                    Dim progressComment As String = getResourceString(PRFrmMain.IniLng, 37, "Sending Parameters")
                    Dim progCancelButtonText As String = getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
                    Dim intProgressSteps As Integer
                    ' The progress bar gets 120 steps when the patient-data phase will also run,
                    ' because that phase uses the same condition. Otherwise it gets 12 steps for
                    ' parameters alone.
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then
                        intProgressSteps = 120
                    Else
                        intProgressSteps = 12
                    End If
                    PRFrmMain.TryToInitProgressView(progressTitle, progressComment, intProgressSteps, progCancelButtonText, False)
                    PRFrmMain.TryToShowProgressView()
                    '************************************************************************************
                    IniParaSend()
                    '************************************************************************************
                    'Send Parameters
                    '************************************************************************************
                    '############################################################################################
                    '  Factory Parameters
                    '############################################################################################
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True Then
                        ' These five display and EEPROM entries are marked Factory for a short
                        ' time, so the reset loop below also returns them to their defaults.
                        DevicePara(ParaNames.DisplayIntro).Factory = True
                        DevicePara(ParaNames.DisplaySWVersion).Factory = True
                        DevicePara(ParaNames.DisplayTherapy).Factory = True
                        DevicePara(ParaNames.EEPROMStorage).Factory = True
                        DevicePara(ParaNames.DisplayParameter).Factory = True

                        ' Every Factory entry is set to its default value and marked Changed, so
                        ' it is sent and later verified.
                        For loopCnt = 0 To UBound(DevicePara)
                            If DevicePara(loopCnt).Factory = True Then
                                DevicePara(loopCnt).Changed = 1
                                DevicePara(loopCnt).Value = DevicePara(loopCnt).Def
                            End If
                        Next loopCnt

                        ' The temporary Factory marks are removed again, so later code sees only
                        ' the entries that are factory parameters themselves.
                        DevicePara(ParaNames.DisplayIntro).Factory = False
                        DevicePara(ParaNames.DisplaySWVersion).Factory = False
                        DevicePara(ParaNames.DisplayTherapy).Factory = False
                        DevicePara(ParaNames.EEPROMStorage).Factory = False
                        DevicePara(ParaNames.DisplayParameter).Factory = False
                    End If
                    '############################################################################################
                    '    Service Parameters
                    '############################################################################################
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) = True Then
                        ' The six time counters are zeroed and marked for sending only when the
                        ' TimeCounters option is checked.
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
                        ' If the option is not checked, each counter goes back to the value last
                        ' read from the device and its Changed flag is cleared. Edits made
                        ' elsewhere are therefore not written and not verified.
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
                    '############################################################################################
                    'Language
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) = True Then
                        ' The language comes from the index stored by the end-check form, not from
                        ' the current DevicePara value.
                        DevicePara(ParaNames.Language).Changed = 1
                        DevicePara(ParaNames.Language).Value = prFrmEndcheck.SavedLanguageIndex
                    End If
                    '############################################################################################
                    'SerialNumber
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) = False Then
                        ' If the option is not checked, the serial number goes back to its saved
                        ' device value and is not verified, whatever was typed in the form.
                        DevicePara(ParaNames.SerialNumber).Changed = 0
                        DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Saved
                    End If
                    '############################################################################################
                    'IntroText
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) = False Then
                        ' The intro text works the same way: when not selected, the saved device
                        ' text is restored and the Changed flag is cleared.
                        DevicePara(ParaNames.IntroText).Changed = 0
                        DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Saved
                    End If
                    '************************************************************************************
                    WriteParaSend()
                    ' Both send builders run after every DevicePara edit above, so the buffer is
                    ' built from the final values.
                    WriteServiceParaSend()
                    '############################################################################################
                    ParaSend(0) = 0
                    ' The first eight bytes of ParaSend are overwritten with the current time and
                    ' date: second, minute, hour, a fixed 255, day, month and a two-digit year.
                    ParaSend(1) = DateTime.Now.Second()
                    ParaSend(2) = DateTime.Now.Minute()
                    ParaSend(3) = DateTime.Now.Hour()
                    ParaSend(4) = 255
                    ParaSend(5) = DateTime.Now.Day()
                    ParaSend(6) = DateTime.Now.Month()
                    ' Year Mod 100 keeps only the last two digits, so the value fits in a byte.
                    ParaSend(7) = CByte(DateTime.Now.Year() Mod 100)
                    '############################################################################################
                    Dim SaveParameters(UBound(DevicePara)) As Object
                    ' The values are saved before the transfer. After the read-back, DevicePara
                    ' holds the device's values, and this copy is what they are compared with.
                    For loopCnt = 0 To UBound(DevicePara)
                        SaveParameters(loopCnt) = DevicePara(loopCnt).Value
                    Next loopCnt
                    '############################################################################################
                    Dim blockNumber As Integer = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, GetBlockNumber(16))
                    blnSaveChanged = False
                    ' On a write error the forms are enabled and the method returns False, so
                    ' nothing is read back.
                    If blockNumber <> 0 Then
                        MsgBox(PRFrmMain.IniLng(4) & blockNumber & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        PRFrmMain.Enabled = True
                        prFrmEndcheck.Enabled = True
                        prFrmEndcheck.Activate()
                        GoTo ende
                    End If
                    '************************************************************************************
                    'Wait for updating display texts
                    System.Threading.Thread.Sleep(50)
                    ' The progress text changes to the checking phase before the read-back starts.
                    progressComment = getResourceString(PRFrmMain.ServiceLng, 38, "Checking Parameters")
                    ChangeProgressComment(progressComment)
                    '************************************************************************************
                    'Compare Parameters
                    If DeviceModel.getInstance().PortCommunication.ReadData(&H0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                        ' blnSaveChanged was cleared just above, so this message always appears
                        ' when the read fails.
                        If blnSaveChanged = False Then
                            MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        End If
                        blnSaveChanged = True
                    End If
                    If blnSaveChanged = False Then
                        ' The raw read-back is stored and parsed into DevicePara, which replaces
                        ' the values that were sent with the device's values.
                        DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
                        WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)
                        ' A failed plausibility check shows error 1060 but does not stop the
                        ' check.
                        If PlausibilityPara() = False Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                        ' Each entry marked Changed is compared with its value from before the
                        ' send. Example: if Mode was sent as 2 and read back as 2, its flag is
                        ' cleared and blnMode is set. If it was read back as 3, the flag stays set
                        ' and error 1080 follows.
                        For loopCnt = 0 To UBound(SaveParameters)
                            If DevicePara(loopCnt).Changed = 1 Then
                                If DevicePara(loopCnt).Value = SaveParameters(loopCnt) Then
                                    If loopCnt = ParaNames.SerialNumber Then blnSerialNumber = True
                                    If loopCnt = ParaNames.SerialNumber Then blnSerialNumber = True
                                    If loopCnt = ParaNames.Mode Then blnMode = True
                                    DevicePara(loopCnt).Changed = 0
                                Else
                                    blnSaveChanged = True
                                    DevicePara(loopCnt).Changed = 1
                                End If
                            End If
                        Next loopCnt
                        ' One 1080 message covers all mismatches. The method still carries on.
                        If blnSaveChanged = True Then MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        '************************************************************************************
                        'Update Realtime Data
                        '************************************************************************************
                        Dim errorCnt As Integer = 0
                        ' Because Or does not short-circuit, GetRealtimeDataRCI is called each
                        ' time the condition is checked. Tracing errorCnt through 0, 1, 2 and 3
                        ' gives at most four calls before the loop stops, whether or not they
                        ' succeed.
                        While Not (GetRealtimeDataRCI() Or errorCnt > 2)
                            errorCnt = errorCnt + 1
                        End While
                        ' The main form is refreshed. The two flags tell it whether the serial
                        ' number or the mode was confirmed by the device.
                        PRFrmMain.updateCurrentDeviceData(blnSerialNumber, blnMode)
                    End If
                    ' The flag is cleared so the patient data phase starts with no carried-over
                    ' failure.
                    blnSaveChanged = False
                    '************************************************************************************
                    'Send Patient Data
                    '************************************************************************************
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then
                        ' This phase runs under the same condition that chose 120 progress steps.
                        ' The caption and comment change to show the patient data reset.
                        Dim importTitle As String = getResourceString(PRFrmMain.IniLng, 36, "Data import")
                        ChangeProgressCaption(importTitle)
                        progressComment = getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
                        ChangeProgressComment(progressComment)
                        '************************************************************************************
                        'Patient Data
                        For loopCnt = 0 To UBound(PatientPara)
                            ' All patient entries are reset to their defaults, with Saved set to
                            ' match. After the read-back, any Changed entry whose Value no longer
                            ' equals its default counts as a mismatch.
                            PatientPara(loopCnt).Value = PatientPara(loopCnt).Def
                            PatientPara(loopCnt).Saved = PatientPara(loopCnt).Def
                            PatientPara(loopCnt).Changed = 1
                        Next loopCnt
                        IniPatientSend()
                        WritePatientSend()
                        ' The patient block is written at address &H80. Both 0 and 99999 count as
                        ' accepted; 99999 also starts the checksum read below.
                        blockNumber = DeviceModel.getInstance().PortCommunication.WriteData(&H80, ParaSend, prDeviceHandle.GetBlockNumber(&H80))
                        ' Any other return value is shown as a block error, and the method
                        ' re-enables the forms and returns False.
                        If (blockNumber <> 0 And blockNumber <> 99999) Then
                            MsgBox(PRFrmMain.IniLng(4) & blockNumber & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                            PRFrmMain.Enabled = True
                            prFrmEndcheck.Enabled = True
                            prFrmEndcheck.Activate()
                            GoTo ende
                        End If
                        '************************************************************************************
                        'Check Checksum
                        If blockNumber = 99999 Then
                            ' A flag array of 16 entries, all cleared. The loop below sets the
                            ' entries that belong to the read sequences finished so far.
                            Dim APatientData(15) As Integer
                            For ACount = 0 To 15
                                APatientData(ACount) = 0
                            Next ACount
                            '*************************************************************************
                            'Wait for updating display texts
                            System.Threading.Thread.Sleep(50)
                            '************************************************************************************
                            If DeviceModel.getInstance().PortCommunication.ReadData(&H70, RCISubCommand.EMPTY_COMMAND) = 0 Then
                                ' The indices from 0 up to LastReadSequenz are mapped onto the
                                ' flag entries. For example, with LastReadSequenz = 5, indices 0
                                ' to 4 set entries 0, 1, 2, 5 and 6, and index 5 sets entries 7,
                                ' 3, 4, 9, 10, 11 and 12. Index 40 matters only when
                                ' LastReadSequenz reaches 40.
                                For Index = 0 To 40
                                    If Index <= LastReadSequenz Then
                                        Select Case Index
                                            Case 0, 1, 2, 3, 4 'HeightData
                                                If Index <= 2 Then APatientData(Index) = 1
                                                If Index = 3 Then APatientData(5) = 1
                                                If Index = 4 Then APatientData(6) = 1
                                            Case 5
                                                APatientData(7) = 1 'Birthday
                                                APatientData(3) = 1 'CPAP
                                                APatientData(4) = 1 'Bi-Level
                                                APatientData(9) = 1 'O2
                                                APatientData(10) = 1 'O2Range
                                                APatientData(11) = 1
                                                APatientData(12) = 1
                                            Case 6, 7, 8
                                                If Index = 6 Then APatientData(8) = 1 'Age
                                                If Index = 7 Then APatientData(13) = 1 'Weight
                                                If Index = 8 Then APatientData(14) = 1 ' CPAP
                                            Case 40
                                                APatientData(15) = 1
                                        End Select
                                    End If
                                Next Index
                                ' The patient data read here is stored, parsed into PatientPara
                                ' and checked for plausibility.
                                PatientData = DeviceModel.getInstance().PortCommunication.Data
                                WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
                                If PlausibilityPatientPara() = False Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                            End If
                        End If
                        '************************************************************************************
                        'Wait for updating display texts
                        System.Threading.Thread.Sleep(50)
                        ' After a short pause for the display, the patient block is read again to
                        ' get the final verification data.
                        progressComment = getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
                        ChangeProgressComment(progressComment)
                        '************************************************************************************
                        If DeviceModel.getInstance().PortCommunication.ReadData(&H70, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                            ' A failed patient read shows 1070. Unlike the parameter phase, this
                            ' exits below with the forms enabled, and the method returns False.
                            If blnSaveChanged = False Then
                                MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                            End If
                            blnSaveChanged = True
                        End If
                        ' The only way blnSaveChanged is True at this point is the read failure
                        ' just above.
                        If blnSaveChanged = True Then
                            PRFrmMain.Enabled = True
                            prFrmEndcheck.Enabled = True
                            prFrmEndcheck.Activate()
                            GoTo ende
                        End If
                        ' The second read replaces the PatientPara values from the checksum branch
                        ' before the comparison.
                        PatientData = DeviceModel.getInstance().PortCommunication.Data
                        WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
                        If PlausibilityPatientPara() = False Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        '************************************************************************************
                        For loopCnt = 0 To UBound(PatientPara)
                            ' Saved holds the default sent above, so a Changed entry whose value
                            ' read back equal to it is confirmed and its flag is cleared.
                            If PatientPara(loopCnt).Changed = 1 Then
                                If PatientPara(loopCnt).Value = PatientPara(loopCnt).Saved Then
                                    PatientPara(loopCnt).Changed = 0                                                 ' no change -> clear Changed Flag
                                Else
                                    blnSaveChanged = True                                                           ' changed
                                    PatientPara(loopCnt).Changed = 1
                                End If
                            End If
                        Next loopCnt
                        ' Patient mismatches are reported once as 1080. The method still finishes
                        ' and returns True.
                        If blnSaveChanged = True Then MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        ' The patient data is refreshed once, after the comparison.
                        prDeviceHandle.RefreshPatientData()
                    End If
                    ' Clearing IsInitialized marks the settings form as not initialized after the
                    ' device values have changed.
                    prFrmSettings.IsInitialized = False
                    ' The patient form and the device identification are refreshed at the end of
                    ' the parameter path, whether or not the patient phase ran.
                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    identifyDevice()
                End If
            End If
            '************************************************************************************
            PRFrmMain.Enabled = True
            ' Normal end: both paths get here. Reported 1070, 1080 and 1060 conditions from the
            ' parameter phase still lead to True.
            prFrmEndcheck.Enabled = True
            prFrmEndcheck.Activate()
            '************************************************************************************
            ret = True
            ' The jump skips the Catch block and goes to the common return.
            GoTo ende
            '************************************************************************************
        Catch e As Exception
            ' Logged, and both forms are enabled again. The method then returns False.
            log.Error("error in Method DoEndcheck", e)
            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True
        End Try
ende:
        ' Every exit, normal, early or after an exception, returns through this label.
        Return ret
    End Function

    ''' <summary>
    ''' Fills the end-check form from DevicePara and resets all its input colors to black. It has no
    ''' Return statement, so it always returns Nothing; errors are shown only when Debugvar is set.
    ''' </summary>
    Public Overrides Function EndcheckUpdateDisplayData() As Object
        Try
            '************************************************************************************
            ViewUtils.initializeLanguageCombo(prFrmEndcheck.CboLanguage, Device.getExistingLanguagesList())
            ' The language combo is filled first, from the list of existing device languages. The
            ' other controls follow.
            With prFrmEndcheck
                '************************************************************************************
                'Update Serial Numbers
                .TxtSerial1.MaxLength = 16
                ' The serial number is split across two boxes of 16 characters each: the first 16
                ' characters go into the first box and the last 16 into the second. A 20-character
                ' value gives characters 1 to 16 and 5 to 20.
                .TxtSerial2.MaxLength = 16
                .TxtSerial1.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                .TxtSerial2.Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))
                '************************************************************************************
                'Update Intro Texts
                Dim strIntrotextpara As String
                Dim strIntrotextpara2 As String
                ' Intro text longer than 16 characters is split into two 16-character lines, and
                ' each line has its trailing spaces trimmed. For example, a 20-character text
                ' gives 16 characters in the first box and 4 in the second.
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                    strIntrotextpara = Mid(DevicePara(ParaNames.IntroText).Value, 1, 16)
                    strIntrotextpara = strIntrotextpara.TrimEnd(" ")
                    .TxtIntro1.Text = strIntrotextpara
                    strIntrotextpara2 = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    strIntrotextpara2 = strIntrotextpara2.TrimEnd(" ")
                    .TxtIntro2.Text = strIntrotextpara2
                Else
                    ' Text of 16 characters or fewer goes into the first box only, and the second
                    ' box is cleared.
                    If Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                        strIntrotextpara = Mid(DevicePara(ParaNames.IntroText).Value, 1, 16)
                        strIntrotextpara = strIntrotextpara.TrimEnd(" ")
                        .TxtIntro1.Text = strIntrotextpara
                        .TxtIntro2.Text = ""
                    Else
                        .TxtIntro1.Text = ""
                        .TxtIntro2.Text = ""
                    End If
                End If
                .CboIntroText.Items.Clear()
                ' The combo gets entries Intro1 to Intro18 at indices 0 to 17. The user-selectable
                ' entry is added next, at index 18.
                For z As Int32 = 1 To 18
                    .CboIntroText.Items.Add("Intro" & z)
                Next
                .CboIntroText.Items.Add(PRFrmMain.DeviceLng(32)) 'User selectable
                ' Index 18 is the user-selectable entry that was just added, so the intro boxes
                ' start as the active choice.
                .CboIntroText.SelectedIndex = 18
                ' Every input is shown in black, so the form starts with no highlighted fields.
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black
            End With
            '************************************************************************************
        Catch e As System.Exception
            ' Exceptions are shown only when Debugvar is True. Otherwise they are swallowed and
            ' the form may be left partly filled.
            If Debugvar = True Then ErrorMessage("EndcheckUpdateDisplayData, " & e.ToString, "AutoTREND.vb")
        End Try
    End Function
#End Region

End Class
