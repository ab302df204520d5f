' Unpacks a raw parameter block into the DevicePara table, checks the patient parameter table
' against its limits, and reads patient data from the device port. WriteDeviceParameters decodes
' fixed byte offsets, mostly little-endian 16- and 32-bit values. It finishes by copying every
' Value into Saved, so the values just read become the unchanged baseline. ReadPatientData asks
' the shared DeviceModel's port for data, passes the buffer to WritePatientData twice, runs
' PlausibilityPatientPara to correct out-of-range entries, and only then fills the patient view.
' Errors are caught inside each method rather than thrown to the caller.
Option Explicit On

Imports System.Windows.Forms

Imports log4net
Imports Tools

Partial Public Class PRISMA2
    Inherits BiLevel

    ''' <summary>
    ''' Fills DevicePara from the raw byte array by fixed offset, up to index 178, so a shorter
    ''' array ends in the Catch part-way through. When werks is 99, the operating counters (standby,
    ''' blower, therapy, filter, standby cycle, service counters) and the intro text are skipped.
    ''' Those entries keep their earlier values and are still marked saved at the end.
    ''' </summary>
    Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)


        Dim p As Integer
        Dim DevP As Byte()
        Dim i As Integer
        Dim tempvar As Integer

        Dim IntroChar As String

        Try

            DevP = ParameterRawData

            ' Time sits in bytes 1 to 3 (second, minute, hour) and date in bytes 5 to 7; bytes 0
            ' and 4 are not read here.
            DevicePara(ParaNames.TimeSecond).Value = DevP(1)
            DevicePara(ParaNames.TimeMinute).Value = DevP(2)
            DevicePara(ParaNames.TimeHour).Value = DevP(3)

            DevicePara(ParaNames.DateDay).Value = DevP(5)
            DevicePara(ParaNames.DateMonth).Value = DevP(6)
            DevicePara(ParaNames.DateYear).Value = DevP(7)

            'now reset counter
            prFrmTimesCounters.TotalSecondCounter = 0

            'reread device time and store with current time
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()

            ' The clock timer is only re-enabled when online; offline, TimerNow is left as it was
            ' while the second counter has already been reset to zero.
            If Online Then
                prFrmTimesCounters.TimerNow.Enabled = True
            End If

            DevicePara(ParaNames.Language).Value = DevP(8)

            DevicePara(ParaNames.Mode).Value = DevP(9)
            DevicePara(ParaNames.AutoState).Value = DevP(10)
            DevicePara(ParaNames.MaskTestTime).Value = DevP(11)
            DevicePara(ParaNames.SoftStartTime).Value = DevP(12)
            DevicePara(ParaNames.HeatingStep).Value = DevP(13)
            DevicePara(ParaNames.LCD).Value = DevP(14)
            DevicePara(ParaNames.BlowerState).Value = DevP(15)
            DevicePara(ParaNames.DisplayIntro).Value = DevP(16)
            DevicePara(ParaNames.DisplaySWVersion).Value = DevP(17)
            DevicePara(ParaNames.DisplayTherapy).Value = DevP(18)
            DevicePara(ParaNames.EEPROMStorage).Value = DevP(19)
            DevicePara(ParaNames.DisplayParameter).Value = DevP(20)
            DevicePara(ParaNames.AutoTime).Value = DevP(21)
            ' AutoTime is capped at 10, so a device byte of, for example, 25 is stored as 10.
            If DevicePara(ParaNames.AutoTime).Value > 10 Then DevicePara(ParaNames.AutoTime).Value = 10

            DevicePara(ParaNames.MaskAlarmTime).Value = DevP(22) 'Alarmverzögerung Maske [sec]
            DevicePara(ParaNames.AlarmClockSlumber).Value = DevP(23)

            ' 16-bit values are little-endian: the byte at the higher offset is loaded first,
            ' multiplied by 256, and the lower byte is added. For example, byte 25 = 44 and byte
            ' 26 = 1 give 1*256+44 = 300.
            DevicePara(ParaNames.PressCPAP).Value = DevP(26)
            DevicePara(ParaNames.PressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value * 256 + DevP(25)
            DevicePara(ParaNames.SoftPressCPAP).Value = DevP(28)
            DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.SoftPressCPAP).Value * 256 + DevP(27)
            ' PIN state and code are extracted from the whole buffer by the DeviceParameters
            ' helpers rather than by offset here.
            DevicePara(ParaNames.PinState).Value = devicedef.DeviceParameters.getPinState(DevP)
            DevicePara(ParaNames.PinCode).Value = devicedef.DeviceParameters.getPinCode(DevP)


            'AlarmClock
            DevicePara(ParaNames.AlarmClockState).Value = DevP(39) \ 128
            ' Byte 39 packs the alarm clock: the top bit (\ 128) is the on/off state and the low
            ' seven bits (Mod 128) are the minute. For example, 158 gives state 1 and minute 30.
            DevicePara(ParaNames.AlarmClockMinute).Value = DevP(39) Mod 128
            DevicePara(ParaNames.AlarmClockHour).Value = DevP(40)
            DevicePara(ParaNames.AutoPress).Value = DevP(42)
            DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress).Value * 256 + DevP(41)
            DevicePara(ParaNames.MaskAlarmPress).Value = DevP(44)
            DevicePara(ParaNames.MaskAlarmPress).Value = DevicePara(ParaNames.MaskAlarmPress).Value * 256 + DevP(43)

            'aber, wenn 0 dann wird bei Berührung von Auto-Start auch 0 angezeigt. 
            '    81 Bytes sind nicht in der Firmware angegeben
            '    Aktuell bei Prisma Smart 3.0.14 (Pruefvorschriftt 16.xx)
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                ' A stored pressure of 0 means the mask alarm is off: the state becomes 0 and the
                ' pressure is replaced by 300 so the field does not hold 0. Any nonzero pressure
                ' sets the state to 1.
                DevicePara(ParaNames.MaskAlarmState).Value = 0
                DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            '-Standbytime  alt 45-145, REALTIME

            'Änderung 11.03.2016
            If werks <> 99 Then

                ' 32-bit counters are little-endian over four bytes: b0 + b1*256 + b2*65536 +
                ' b3*16777216. For example, bytes 45 to 48 = 16, 2, 0, 0 give 528. The two upper
                ' factors are Double literals, so 255 * 16777216 is computed without Integer
                ' overflow.
                DevicePara(ParaNames.StandByTime).Value = DevP(45)
                tempvar = DevP(46)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + tempvar * 256
                tempvar = DevP(47)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + tempvar * 65536.0
                tempvar = DevP(48)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + tempvar * 16777216.0


                '-Gebläsetime
                '- rechtsbündig Zahlen in Bytes einsetzen
                DevicePara(ParaNames.BlowerTime).Value = DevP(49)
                tempvar = DevP(50)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + tempvar * 256
                tempvar = DevP(51)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + tempvar * 65536.0
                tempvar = DevP(52)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + tempvar * 16777216.0

                '-Therapytime
                DevicePara(ParaNames.TherapyTime).Value = DevP(53)
                tempvar = DevP(54)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + tempvar * 256

                tempvar = DevP(55)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + tempvar * 65536.0

                tempvar = DevP(56)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + tempvar * 16777216.0

                '-Filtertime
                DevicePara(ParaNames.FilterTime).Value = DevP(57)
                tempvar = DevP(58)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + tempvar * 256
                tempvar = DevP(59)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + tempvar * 65536.0
                tempvar = DevP(60)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + tempvar * 16777216.0

                'Interval StandByFlow
                DevicePara(ParaNames.StandByCycle).Value = DevP(61)
                tempvar = DevP(62)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + tempvar * 256
                tempvar = DevP(63)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + tempvar * 65536.0
                tempvar = DevP(64)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + tempvar * 16777216.0

            End If

            'Werden immer gesendet
            'Interval Blower
            DevicePara(ParaNames.BlowerCycle).Value = DevP(65)
            ' Blower and filter cycle intervals are decoded for every werks value, unlike the
            ' counters before and after them.
            tempvar = DevP(66)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + tempvar * 256
            tempvar = DevP(67)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + tempvar * 65536.0
            tempvar = DevP(68)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + tempvar * 16777216.0

            '-FilterCycle
            DevicePara(ParaNames.FilterCycle).Value = DevP(69)
            tempvar = DevP(70)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + tempvar * 256
            tempvar = DevP(71)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + tempvar * 65536.0
            tempvar = DevP(72)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + tempvar * 16777216.0

            'Änderung 11.03.2016
            If werks <> 99 Then

                '-StandbyCounter
                '-SW02, Feb-2007
                DevicePara(ParaNames.StandByServiceTime).Value = DevP(145)
                ' Service counters use bytes 145 to 152, past the serial number block at 113 to
                ' 144, so the offsets here do not follow the order of the code.
                tempvar = DevP(146)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + tempvar * 256
                tempvar = DevP(147)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + tempvar * 65536.0
                tempvar = DevP(148)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + tempvar * 16777216.0

                '-BlowerServiceCounter
                DevicePara(ParaNames.BlowerServiceTime).Value = DevP(149)
                tempvar = DevP(150)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + tempvar * 256
                tempvar = DevP(151)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + tempvar * 65536.0
                tempvar = DevP(152)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + tempvar * 16777216.0

            End If

            'ExistingLanguage
            DevicePara(ParaNames.ExistingLanguage).Value = DevP(153)
            ' ExistingLanguage is decoded as a 32-bit value like the counters; its individual bits
            ' are not examined here.
            tempvar = DevP(154)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + tempvar * 256
            tempvar = DevP(155)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + tempvar * 65536.0
            tempvar = DevP(156)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + tempvar * 16777216.0
            'Prisma RCI Initialization
            initializeRCIParameter(ParaNames.MenuType, DevP)


            ' The real-time standby and blower counters (bytes 73 to 80) are decoded for every
            ' werks value, even 99. This happens after the RCI menu parameter has been initialised
            ' from the same buffer.
            DevicePara(ParaNames.StandByRealTime).Value = DevP(73)
            tempvar = DevP(74)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + tempvar * 256
            tempvar = DevP(75)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + tempvar * 65536.0
            tempvar = DevP(76)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + tempvar * 16777216.0

            DevicePara(ParaNames.BlowerRealTime).Value = DevP(77)
            tempvar = DevP(78)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + tempvar * 256
            tempvar = DevP(79)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + tempvar * 65536.0
            tempvar = DevP(80)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + tempvar * 16777216.0


            'Änderung 11.03.2016
            If werks <> 99 Then

                '-IntroText
                i = 81
                ' Intro text is at most 32 characters (bytes 81 to 112) and ends early at the
                ' first 0x00 or 0xFF byte. The value is cleared first so text from an earlier read
                ' is not appended to.
                DevicePara(ParaNames.IntroText).Value = ""

                Do While i < 113 And DevP(i) <> &H0 And DevP(i) <> &HFF

                    '  "ä"
                    If CInt(DevP(i)) = 132 Then
                        ' Seven device byte values are translated to the umlauts and ß named
                        ' beside them; every other byte goes through Chr unchanged.
                        IntroChar = Chr(228)
                        '   "Ä"
                    ElseIf CInt(DevP(i)) = 142 Then
                        IntroChar = Chr(196)
                        '   "ü"
                    ElseIf CInt(DevP(i)) = 129 Then
                        IntroChar = Chr(252)
                        '   "Ü"
                    ElseIf CInt(DevP(i)) = 154 Then
                        IntroChar = Chr(220)
                        '  "ö"
                    ElseIf CInt(DevP(i)) = 148 Then
                        IntroChar = Chr(246)
                        '   "Ö"
                    ElseIf CInt(DevP(i)) = 153 Then
                        IntroChar = Chr(214)
                        '   "ß"
                    ElseIf CInt(DevP(i)) = 224 Then
                        IntroChar = Chr(223)
                    Else
                        IntroChar = Chr(CInt(DevP(i)))
                    End If

                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & IntroChar
                    i = i + 1
                Loop

                'Speichern
                DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value
            End If

            '-SerialNumber
            DevicePara(ParaNames.SerialNumber).Value = ""

            ' The serial number always yields 32 characters: 0x00 and 0xFF bytes become spaces
            ' instead of ending the string, so padding is kept.
            For i = 113 To 144
                If (DevP(i) <> &H0) And (DevP(i) <> &HFF) Then
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & Chr(DevP(i))
                Else
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & " "
                End If
            Next

            ' Bytes 163 to 178 hold the bilevel settings: pressures and slopes are little-endian
            ' 16-bit pairs, while trigger, frequency, inspiration percentage and delay are single
            ' bytes.
            DevicePara(ParaNames.AutoPress2).Value = DevP(164)
            DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress2).Value * 256 + DevP(163)

            DevicePara(ParaNames.PressureInsp).Value = DevP(166)
            DevicePara(ParaNames.PressureInsp).Value = DevicePara(ParaNames.PressureInsp).Value * 256 + DevP(165)

            DevicePara(ParaNames.PressureExsp).Value = DevP(168)
            DevicePara(ParaNames.PressureExsp).Value = DevicePara(ParaNames.PressureExsp).Value * 256 + DevP(167)

            DevicePara(ParaNames.SoftPressBIPAP).Value = DevP(170)
            DevicePara(ParaNames.SoftPressBIPAP).Value = DevicePara(ParaNames.SoftPressBIPAP).Value * 256 + DevP(169)

            DevicePara(ParaNames.SlopeInsp).Value = DevP(172)
            DevicePara(ParaNames.SlopeInsp).Value = DevicePara(ParaNames.SlopeInsp).Value * 256 + DevP(171)

            DevicePara(ParaNames.SlopeExsp).Value = DevP(174)
            DevicePara(ParaNames.SlopeExsp).Value = DevicePara(ParaNames.SlopeExsp).Value * 256 + DevP(173)

            DevicePara(ParaNames.Trigger).Value = DevP(175)
            DevicePara(ParaNames.Frequency).Value = DevP(176)
            DevicePara(ParaNames.InspirationPerCent).Value = DevP(177)
            DevicePara(ParaNames.DelayTime).Value = DevP(178)

            'Save Parameter
            For p = 0 To UBound(DevicePara)
                ' Copying Value into Saved must run last so every decoded field is included. If an
                ' exception interrupts decoding, this step is skipped and Saved keeps its earlier
                ' contents.
                DevicePara(p).Saved = DevicePara(p).Value
            Next

        Catch ex As Exception

            ' Failures are only reported when Debugvar is set; otherwise the entries decoded so
            ' far silently keep their new values.
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString(), "AutoTREND.vb")

        End Try

    End Function



    ''' <summary>
    ''' Checks every Int-typed patient parameter against Min, Max and VStep, correcting it in place.
    ''' Returns False when any entry had to be changed; entries of other data types are not checked.
    ''' </summary>
    Function PlausibilityPatientPara() As Boolean

        Dim i As Integer
        Dim Save As Boolean
        Dim Ok As Boolean
        Dim Count As Integer

        Try

            Ok = True
            Save = False

            For i = 0 To UBound(PatientPara)

                If PatientPara(i).DataTyp = DataTypes.Int Then

                    ' Values below Min or above Max fall back to Def.
                    If PatientPara(i).Value < PatientPara(i).Min Then PatientPara(i).Value = PatientPara(i).Def : Save = True
                    If PatientPara(i).Value > PatientPara(i).Max Then PatientPara(i).Value = PatientPara(i).Def : Save = True
                    ' Values off the step grid are truncated to a multiple of VStep by integer
                    ' division. For example, Value 47 with VStep 5 gives 47 \ 5 = 9, so 45.
                    If PatientPara(i).Value Mod PatientPara(i).VStep <> 0 Then
                        Count = PatientPara(i).Value \ PatientPara(i).VStep
                        PatientPara(i).Value = PatientPara(i).VStep * Count
                        Save = True
                    End If

                    If Save Then
                        ' After a correction the index is stepped back, so Next revisits the same
                        ' entry and checks the corrected value, such as Def, again before moving
                        ' on.
                        i = i - 1
                        Ok = False
                        Save = False
                    End If

                End If

            Next

        Catch ex As Exception
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString(), "AutoTREND.vb")
        End Try

        ' On an exception, the result is whatever Ok held at that point.
        PlausibilityPatientPara = Ok

    End Function


    ''' <summary>
    ''' Requests the patient data block from the shared port. Returns 1 only when the block was read
    ''' and shown; every other path, including an exception, returns the Integer default 0.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer

        Dim ReturnValue As Integer


        Try

            ' A ReadData result of 0 is the only success case; any other value is treated as an
            ' error code.
            ReturnValue = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, devicecom.RCISubCommand.EMPTY_COMMAND)

            If ReturnValue = 0 Then

                ' The buffer must reach index 2603 (2604 bytes). A shorter reply is rejected with
                ' error 1090 and PatientData is cleared.
                If UBound(devicelog.DeviceModel.getInstance().PortCommunication.Data) >= 2603 Then

                    PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data

                    ' The same buffer is handed to WritePatientData twice, first with False and
                    ' then with True.
                    WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                    WritePatientData(True, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                    ' The plausibility check runs before the view is filled so the form shows
                    ' corrected values. The user is only warned, and the read still counts as
                    ' successful.
                    If PlausibilityPatientPara() = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" + vbCrLf + PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.WriteValuesofView(prFrmPatient)


                    ReadPatientData = 1

                Else
                    PatientData = Nothing
                    ReturnValue = 1090 : MsgBox(PRFrmMain.IniLng(4) & ReturnValue & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName) : ReadPatientData = 0
                    Exit Function

                End If
            Else

                ' Code 1111 is not shown to the user; every other failure code is displayed, and
                ' PatientData is cleared in both cases.
                If ReturnValue <> 1111 Then
                    MsgBox(PRFrmMain.IniLng(4) & ReturnValue & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                End If

                PatientData = Nothing

            End If


        Catch ex As Exception
            ' Exceptions are logged rather than shown, and the function then returns 0.
            log.Error("Error in Method ReadPatientData", ex)
        End Try

    End Function


End Class
