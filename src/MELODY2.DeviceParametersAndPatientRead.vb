' Decodes the raw parameter block read from the device into the Device.DevicePara entries, checks
' the patient parameters in Device.PatientPara against their limits, and reads the patient data
' block over the port. WriteDeviceParameters works on fixed byte offsets, and some offsets are
' skipped when werks is 99. It finishes by copying every Value into Saved. ReadPatientData fetches
' a block of at least 2604 bytes, passes it to WritePatientData twice, runs
' PlausibilityPatientPara on the result, and then refreshes the patient view. Both decoders need
' the whole buffer, because the highest offsets read are 178 and 2603.
Option Strict Off
Option Explicit On
Imports log4net
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog


Partial Public Class MELODY2
    Inherits BiLevel

    ''' <summary>
    ''' Fills DevicePara from a parameter block that must reach at least index 178, because the
    ''' bilevel fields at the end are always read. When werks is 99, the counters at 45–64, the
    ''' service times at 145–152 and the intro text are skipped, so those entries keep their earlier
    ''' values. A short array throws IndexOutOfRange, which the Catch below handles. Nothing assigns
    ''' the return value, so the function returns Nothing.
    ''' </summary>
    Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte) As Object
        Dim z As String
        Dim d() As Byte
        Dim i As Integer
        Dim f As Integer
        Dim index As Long

        Try

            d = ParameterRawData

            ' Time is at bytes 1–3 and the date at bytes 5–7. Bytes 0 and 4 are not read.
            Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Value = d(1)
            Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Value = d(2)
            Device.DevicePara(Deklarationen.ParaNames.TimeHour).Value = d(3)

            Device.DevicePara(Deklarationen.ParaNames.DateDay).Value = d(5)
            Device.DevicePara(Deklarationen.ParaNames.DateMonth).Value = d(6)
            Device.DevicePara(Deklarationen.ParaNames.DateYear).Value = d(7)

            ' The time and date have just been loaded, so the seconds counter is reset and the
            ' device model updates its time from the new values. The display timer is restarted
            ' only while online.
            Deklarationen.prFrmTimesCounters.TotalSecondCounter = 0
            Call ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()
            If Deklarationen.Online Then Deklarationen.prFrmTimesCounters.TimerNow.Enabled = True

            Device.DevicePara(Deklarationen.ParaNames.Language).Value = d(8)
            Device.DevicePara(Deklarationen.ParaNames.Mode).Value = d(9)
            Device.DevicePara(Deklarationen.ParaNames.AutoState).Value = d(10)
            Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Value = d(11)
            Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Value = d(12)
            Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Value = d(13)
            Device.DevicePara(Deklarationen.ParaNames.LCD).Value = d(14)
            Device.DevicePara(Deklarationen.ParaNames.BlowerState).Value = d(15)

            Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Value = d(16)
            Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Value = d(17)
            Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Value = d(18)
            Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Value = d(19)
            Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Value = d(20)
            Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value = d(21)
            ' AutoTime is limited to 10. For example, a byte of 15 is stored as 10.
            If Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value > 10 Then Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value = 10
            Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Value = d(22)
            Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Value = d(23)

            ' Two-byte values are little-endian. The high byte (the higher index) is stored first,
            ' then multiplied by 256 and the low byte is added. For example, d(26)=2 and d(25)=88
            ' give 2*256+88 = 600.
            Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value = d(26)
            Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value = Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value * 256 + d(25)
            Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value = d(28)
            Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value = Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value * 256 + d(27)

            ' The PIN state and code are decoded by DeviceParameters from the full buffer, not
            ' from a fixed offset here.
            Device.DevicePara(Deklarationen.ParaNames.PinState).Value = ObdeRa.devicedef.DeviceParameters.getPinState(d)
            Device.DevicePara(Deklarationen.ParaNames.PinCode).Value = ObdeRa.devicedef.DeviceParameters.getPinCode(d)

            ' Byte 39 packs two fields. Bit 7 is the alarm-clock on/off flag and the low 7 bits
            ' are the minute. For example, 158 gives state 158\128 = 1 and minute 158 Mod 128 =
            ' 30.
            Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Value = d(39) \ 128
            Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Value = d(39) Mod 128
            Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Value = d(40)

            Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value = d(42)
            Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value = Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value * 256 + d(41)
            Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = d(44)
            Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value * 256 + d(43)
            ' A stored mask-alarm pressure of 0 means the alarm is off. The state is set to 0 and
            ' the pressure is replaced by 300, so the entry still holds a nonzero value.
            If Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = 0 Then
                Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Value = 0
                Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = 300
            Else
                Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Value = 1
            End If

            ' The four-byte counters are little-endian. Each higher byte is weighted by 256, 256^2
            ' and 256^3. The ^ operator yields a Double, which Option Strict Off converts back on
            ' assignment.
            If werks <> 99 Then
                Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = d(45)
                f = d(46)
                Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value + f * 256
                f = d(47)
                ' Worked value: the bytes 16, 14, 1, 0 at offsets 45–48 give 16 + 14*256 + 1*65536
                ' + 0 = 69136.
                Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value + f * 256 ^ 2
                f = d(48)
                Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value + f * 256 ^ 3

                Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = d(49)
                f = d(50)
                Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value + f * 256
                f = d(51)
                Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value + f * 256 ^ 2
                f = d(52)
                Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value + f * 256 ^ 3

                Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = d(53)
                f = d(54)
                Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value + f * 256
                f = d(55)
                Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value + f * 256 ^ 2
                f = d(56)
                Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value + f * 256 ^ 3

                Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = d(57)
                f = d(58)
                Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value + f * 256
                f = d(59)
                Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value + f * 256 ^ 2
                f = d(60)
                Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value + f * 256 ^ 3

                Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = d(61)
                f = d(62)
                Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value + f * 256
                f = d(63)
                Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value + f * 256 ^ 2
                f = d(64)
                Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value + f * 256 ^ 3
            End If

            ' The blower and filter cycles at 65–72 are read whatever werks is.
            Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = d(65)
            f = d(66)
            Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value + f * 256
            f = d(67)
            Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value + f * 256 ^ 2
            f = d(68)
            Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value + f * 256 ^ 3

            Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = d(69)
            f = d(70)
            Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value + f * 256
            f = d(71)
            Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value + f * 256 ^ 2
            f = d(72)
            Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value + f * 256 ^ 3

            ' The service times at 145–152 follow the same werks rule as the counters above.
            If werks <> 99 Then
                Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = d(145)
                f = d(146)
                Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value + f * 256
                f = d(147)
                Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value + f * 256 ^ 2
                f = d(148)
                Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value + f * 256 ^ 3

                Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = d(149)
                f = d(150)
                Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value + f * 256
                f = d(151)
                Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value + f * 256 ^ 2
                f = d(152)
                Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value + f * 256 ^ 3
            End If

            ' ExistingLanguage is assembled as a four-byte little-endian value from bytes 153–156,
            ' like the counters.
            Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = d(153)
            f = d(154)
            Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value + f * 256
            f = d(155)
            Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value + f * 256 ^ 2
            f = d(156)
            Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value + f * 256 ^ 3

            ' The menu type is handed to initializeRCIParameter together with the whole buffer,
            ' not read from a byte here.
            Call initializeRCIParameter(Deklarationen.ParaNames.MenuType, d)

            ' The real-time counters at 73–80 are decoded outside the werks check, so they are
            ' updated even when werks is 99.
            Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = d(73)
            f = d(74)
            Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value + f * 256
            f = d(75)
            Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value + f * 256 ^ 2
            f = d(76)
            Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value + f * 256 ^ 3

            Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = d(77)
            f = d(78)
            Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value + f * 256
            f = d(79)
            Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value + f * 256 ^ 2
            f = d(80)
            Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value + f * 256 ^ 3

            ' The intro text is at most 32 bytes (81–112). It ends early at the first 0 or 255
            ' byte, so an erased field gives an empty string.
            If werks <> 99 Then
                i = 81
                Device.DevicePara(Deklarationen.ParaNames.IntroText).Value = ""
                ' VB's And does not short-circuit, so d(i) is also read when i reaches 113. That
                ' is within bounds because the buffer must reach 178 anyway.
                Do While ((i < 113) And (d(i) <> 0) And (d(i) <> 255))
                    index = d(i)
                    Select Case index
                        ' Device codes for the German umlauts and ß are translated to their
                        ' character codes. Every other byte is taken through Chr as is.
                        Case &H84 'ä
                            z = Chr(228)
                        Case &H8E 'Ä
                            z = Chr(196)
                        Case &H81 'ü
                            z = Chr(252)
                        Case &H9A 'Ü
                            z = Chr(220)
                        Case &H94 'ö
                            z = Chr(246)
                        Case &H99 'Ö
                            z = Chr(214)
                        Case &HE0 'ß
                            z = Chr(223)
                        Case Else
                            z = Chr(d(i))
                    End Select
                    Device.DevicePara(Deklarationen.ParaNames.IntroText).Value = Device.DevicePara(Deklarationen.ParaNames.IntroText).Value & z
                    i = i + 1
                Loop
                ' IntroText is marked as saved here because it is filled only in this branch.
                Device.DevicePara(Deklarationen.ParaNames.IntroText).Saved = Device.DevicePara(Deklarationen.ParaNames.IntroText).Value
            End If

            ' The serial number is always exactly 32 characters from bytes 113–144. A 0 or 255
            ' byte becomes a space instead of ending the text, so padding is kept and nothing is
            ' trimmed.
            Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = ""
            For i = 113 To 144
                If d(i) <> 0 And d(i) <> 255 Then
                    Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value & Chr(d(i))
                Else
                    Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value & " "
                End If
            Next i

            ' The bilevel pressures and slopes at 163–174 are two-byte little-endian values.
            ' Trigger, frequency, inspiration percentage and delay are single bytes at 175–178.
            Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value = d(164)
            Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value = Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value * 256 + d(163)
            Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value = d(166)
            Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value = Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value * 256 + d(165)
            Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value = d(168)
            Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value = Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value * 256 + d(167)
            Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value = d(170)
            Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value = Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value * 256 + d(169)
            Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value = d(172)
            Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value = Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value * 256 + d(171)
            Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value = d(174)
            Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value = Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value * 256 + d(173)
            Device.DevicePara(Deklarationen.ParaNames.Trigger).Value = d(175)
            Device.DevicePara(Deklarationen.ParaNames.Frequency).Value = d(176)
            Device.DevicePara(Deklarationen.ParaNames.InspirationPerCent).Value = d(177)
            Device.DevicePara(Deklarationen.ParaNames.DelayTime).Value = d(178)

            ' The final loop copies Value to Saved for every DevicePara entry. This includes
            ' entries this call did not touch, such as those skipped when werks is 99. It runs
            ' only if no exception occurred above.
            For i = 0 To UBound(Device.DevicePara)
                Device.DevicePara(i).Saved = Device.DevicePara(i).Value
            Next i
        Catch exp As Exception
            ' After an error the remaining fields are not read and Saved is not updated. The
            ' error is always logged; the message appears only when Debugvar is set.
            log.Error("Error in Method WriteDeviceParameters", exp)
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & exp.ToString(), "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Returns True when every Int-typed patient parameter is already valid. Otherwise it corrects
    ''' the values in place and returns False. A value outside Min..Max is reset to Def. A value
    ''' that is not a multiple of VStep is truncated down to one. Parameters of other data types are
    ''' not checked.
    ''' </summary>
    Public Overloads Function PlausibilityPatientPara() As Boolean
        Try
            Dim plval As Integer
            Dim i As Integer

            PlausibilityPatientPara = True
            Dim input_error As Boolean = False

            ' UBound is used, so the loop covers the full array including its last index.
            For i = 0 To UBound(Device.PatientPara)
                'Datentyp Int checken
                If Device.PatientPara(i).DataTyp = DataTypes.Int Then
                    If Device.PatientPara(i).Value < Device.PatientPara(i).Min Then
                        Device.PatientPara(i).Value = Device.PatientPara(i).Def
                        input_error = True
                    End If
                    If Device.PatientPara(i).Value > Device.PatientPara(i).Max Then
                        Device.PatientPara(i).Value = Device.PatientPara(i).Def
                        input_error = True
                    End If
                    ' Integer division truncates the value to a multiple of VStep. For example,
                    ' Value 47 with VStep 5 gives 47\5 = 9 and is stored as 45.
                    If Device.PatientPara(i).Value Mod Device.PatientPara(i).VStep <> 0 Then 'Wert muß durch Stufe teilbar sein
                        plval = Device.PatientPara(i).Value \ Device.PatientPara(i).VStep
                        Device.PatientPara(i).Value = Device.PatientPara(i).VStep * plval
                        input_error = True
                    End If

                    'Bei Fehler: Durchlauf wiederholen
                    If input_error Then
                        ' Stepping i back makes Next revisit the same parameter, so the corrected
                        ' value is checked again before the loop moves on. The False result stays
                        ' set even after that recheck passes.
                        i = i - 1
                        PlausibilityPatientPara = False
                        input_error = False
                    End If
                End If
            Next i

        Catch exp As Exception
            ' On an exception the function returns whatever it had reached, which may still be
            ' True. The error is shown only when Debugvar is set and is not logged.
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & exp.ToString(), "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 only after a full, long-enough block has been decoded and shown. In every other
    ''' path the function returns 0, either set explicitly or left as the Integer default.
    ''' PatientData is cleared on every failure path.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer
        Try
            Dim i As Integer

            ' ReadData returns a status code, and 0 means success. The received bytes are then
            ' available in PortCommunication.Data.
            i = DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND)
            If i = 0 Then
                ' The decoder needs indices up to 2603, so anything shorter is treated as a failed
                ' read with code 1090.
                If UBound(DeviceModel.getInstance.PortCommunication.Data) >= 2603 Then
                    PatientData = DeviceModel.getInstance.PortCommunication.Data
                    ' The same buffer is decoded twice, once with False and once with True, before
                    ' the values are checked.
                    WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                    WritePatientData(True, DeviceModel.getInstance.PortCommunication.Data)
                    ' A failed check only warns the user with code 1060. The corrected values are
                    ' kept and still shown in the view.
                    If Not PlausibilityPatientPara() Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.WriteValuesofView(prFrmPatient)
                    ReadPatientData = 1
                Else
                    ' In this path the read itself succeeded but the block is too short, so the
                    ' stored data is dropped and 0 is returned.
                    PatientData = Nothing
                    i = 1090
                    MsgBox(PRFrmMain.IniLng(4) & i & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadPatientData = 0
                End If
            ElseIf i <> 1111 Then
                ' Any other nonzero status is reported to the user with its own code. The return
                ' value is left at its default of 0.
                MsgBox(PRFrmMain.IniLng(4) & i & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                PatientData = Nothing
            Else
                ' Status 1111 is passed over without a message, and only the stored data is
                ' cleared.
                PatientData = Nothing 'Read not finished
            End If

        Catch exp As Exception
            ' An exception is logged but not shown, and the function returns 0.
            log.Error("Error in Method ReadPatientData", exp)
        End Try
    End Function

End Class
