' Decodes a raw parameter byte block from the device into the shared Device.DevicePara table,
' checks the integer patient parameters against their limits, and loads patient data through the
' device model's port. WriteDeviceParameters reads fixed byte offsets as single bytes, 16-bit
' little-endian pairs, 32-bit little-endian counters and two 32-byte character fields, then copies
' every Value to Saved so the new state becomes the baseline. ReadPatientData requests command 112
' and stores the returned buffer in PatientData. It passes that buffer to WritePatientData twice,
' first with False and then with True, runs PlausibilityPatientPara, and finally fills the patient
' view. Each method catches its own exceptions, so callers never see one thrown.
Imports System.Math
Imports ObdeRa.devicedef
Imports ObdeRa.devicecom
Imports Tools
Imports Tools.FolderHandling
Imports Tools.ArrayHandling
Imports Tools.CodingHandling
Imports Tools.ValueHandlingString
Imports Tools.Conversion


Partial Public Class Viva2
    Inherits MonoLevel

#Region " DeviceParametres "

    'PARAMETER EINLESEN
    Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData As Byte()) As Object


        ' IntroChar holds one translated character of the intro text, and CharCode holds the raw
        ' byte it was taken from.
        Dim IntroChar As String
        Dim itemp, i, j As Integer
        Dim CharCode As Long
        Dim bytAlarmClock As Byte

        ' The function never assigns its own result, so callers always receive Nothing. Only the
        ' side effects on Device.DevicePara and the time counters matter.
        Try

            'Device Para einlesen
            With ParameterRawData
                ' Offsets start at 1 and byte 4 is skipped, so seconds, minutes and hours come
                ' from bytes 1–3 and day, month and year from bytes 5–7.
                Device.DevicePara(Deklarationen.ParaNames.TimeSecond).Value = .GetValue(1)
                Device.DevicePara(Deklarationen.ParaNames.TimeMinute).Value = .GetValue(2)
                Device.DevicePara(Deklarationen.ParaNames.TimeHour).Value = .GetValue(3)
                Device.DevicePara(Deklarationen.ParaNames.DateDay).Value = .GetValue(5)
                Device.DevicePara(Deklarationen.ParaNames.DateMonth).Value = .GetValue(6)
                Device.DevicePara(Deklarationen.ParaNames.DateYear).Value = .GetValue(7)
                'unkonstante Zeit korrigieren
                Deklarationen.prFrmTimesCounters.TotalSecondCounter = 0
                ' TotalSecondCounter is cleared just before updateTime runs on the current device.
                ' The ticking timer is switched back on only while Deklarationen.Online is set.
                devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()
                If Deklarationen.Online Then
                    Deklarationen.prFrmTimesCounters.TimerNow.Enabled = True
                End If

                ' Bytes 8 to 23 each map one-to-one onto a single setting with no scaling.
                Device.DevicePara(Deklarationen.ParaNames.Language).Value = .GetValue(8)
                Device.DevicePara(Deklarationen.ParaNames.Mode).Value = .GetValue(9)
                Device.DevicePara(Deklarationen.ParaNames.AutoState).Value = .GetValue(10)
                Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Value = .GetValue(11)
                Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Value = .GetValue(12)
                Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Value = .GetValue(13)
                Device.DevicePara(Deklarationen.ParaNames.LCD).Value = .GetValue(14)
                Device.DevicePara(Deklarationen.ParaNames.BlowerState).Value = .GetValue(15)
                Device.DevicePara(Deklarationen.ParaNames.DisplayIntro).Value = .GetValue(16)
                Device.DevicePara(Deklarationen.ParaNames.DisplaySWVersion).Value = .GetValue(17)
                Device.DevicePara(Deklarationen.ParaNames.DisplayTherapy).Value = .GetValue(18)
                Device.DevicePara(Deklarationen.ParaNames.EEPROMStorage).Value = .GetValue(19)
                Device.DevicePara(Deklarationen.ParaNames.DisplayParameter).Value = .GetValue(20)
                Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value = .GetValue(21)
                ' AutoTime is clamped only from above. A raw byte of 25 is stored as 10, and no
                ' lower limit is applied.
                If Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value > 10 Then
                    Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value = 10
                End If

                Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Value = .GetValue(22)
                Device.DevicePara(Deklarationen.ParaNames.AlarmClockSlumber).Value = .GetValue(23)
                ' 16-bit values are little-endian. The high byte at the higher offset is read
                ' first, multiplied by 256, and the low byte is added. Example: byte 25 = 44 and
                ' byte 26 = 1 gives 1*256+44 = 300.
                Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value = .GetValue(26)
                Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value = Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value * 256 + (.GetValue(25))
                Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value = .GetValue(28)
                Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value = Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value * 256 + (.GetValue(27))
                'Coded Pin State
                Device.DevicePara(Deklarationen.ParaNames.PinState).Value = DeviceParameters.getPinState(ParameterRawData)
                'Coded Pin Code
                Device.DevicePara(Deklarationen.ParaNames.PinCode).Value = DeviceParameters.getPinCode(ParameterRawData)
                'Alarm Clock State
                bytAlarmClock = .GetValue(39)
                ' Byte 39 packs two values. The top bit is the on/off state and the low seven bits
                ' are the minute. Example: 173 gives Int(173/128) = 1 for the state and 173 Mod
                ' 128 = 45 for the minute, while 127 gives state 0.
                Device.DevicePara(Deklarationen.ParaNames.AlarmClockState).Value = CInt(Int(bytAlarmClock / 128))
                Device.DevicePara(Deklarationen.ParaNames.AlarmClockMinute).Value = CInt(bytAlarmClock Mod 128)
                ' The alarm hour has its own byte, 40, and is not packed.
                Device.DevicePara(Deklarationen.ParaNames.AlarmClockHour).Value = .GetValue(40)

                Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value = .GetValue(42)
                Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value = Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value * 256 + (.GetValue(41))
                Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = .GetValue(44)
                Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value * 256 + (.GetValue(43))
                ' A mask alarm pressure of 0 means the alarm is off. In that case the state
                ' becomes 0 and the pressure is replaced with 300, so the stored pressure is never
                ' 0. Any nonzero pressure sets the state to 1 and is kept unchanged.
                If Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = 0 Then
                    Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Value = 0
                    Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value = 300
                Else
                    Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Value = 1
                End If

                ' When werks is 99, this block, the service times and the intro text are skipped.
                ' Those parameters keep their previous Value, which the final loop still copies to
                ' Saved.
                If werks <> 99 Then
                    ' Each 32-bit counter is little-endian and built by adding each higher byte
                    ' times 256, 256^2 and 256^3. Example: bytes 16, 39, 0, 0 give 16+39*256 =
                    ' 10000.
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = .GetValue(45)
                    itemp = .GetValue(46)
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value + (itemp * 256)
                    itemp = .GetValue(47)
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value + (itemp * 256 ^ 2)
                    itemp = .GetValue(48)
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value + (itemp * 256 ^ 3)
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = .GetValue(49)
                    itemp = .GetValue(50)
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value + (itemp * 256)
                    itemp = .GetValue(51)
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value + (itemp * 256 ^ 2)
                    itemp = .GetValue(52)
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value + (itemp * 256 ^ 3)
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = .GetValue(53)
                    itemp = .GetValue(54)
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value + (itemp * 256)
                    itemp = .GetValue(55)
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value + (itemp * 256 ^ 2)
                    itemp = .GetValue(56)
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value + (itemp * 256 ^ 3)
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = .GetValue(57)
                    itemp = .GetValue(58)
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value + (itemp * 256)
                    itemp = .GetValue(59)
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value + (itemp * 256 ^ 2)
                    itemp = .GetValue(60)
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value + (itemp * 256 ^ 3)
                    Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = .GetValue(61)
                    itemp = .GetValue(62)
                    Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value + (itemp * 256)
                    itemp = .GetValue(63)
                    Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value + (itemp * 256 ^ 2)
                    itemp = .GetValue(64)
                    Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value = Device.DevicePara(Deklarationen.ParaNames.StandByCycle).Value + (itemp * 256 ^ 3)
                End If
                ' BlowerCycle and FilterCycle (bytes 65–72) are decoded for every werks value.
                Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = .GetValue(65)
                itemp = .GetValue(66)
                Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value + (itemp * 256)
                itemp = .GetValue(67)
                Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value + (itemp * 256 ^ 2)
                itemp = .GetValue(68)
                Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerCycle).Value + (itemp * 256 ^ 3)
                Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = .GetValue(69)
                itemp = .GetValue(70)
                Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value + (itemp * 256)
                itemp = .GetValue(71)
                Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value + (itemp * 256 ^ 2)
                itemp = .GetValue(72)
                Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value = Device.DevicePara(Deklarationen.ParaNames.FilterCycle).Value + (itemp * 256 ^ 3)

                If werks <> 99 Then
                    ' The service counters sit at bytes 145–152, after the serial number field,
                    ' and use the same 32-bit little-endian layout.
                    Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = .GetValue(145)
                    itemp = .GetValue(146)
                    Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value + (itemp * 256)
                    itemp = .GetValue(147)
                    Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value + (itemp * 256 ^ 2)
                    itemp = .GetValue(148)
                    Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByServiceTime).Value + (itemp * 256 ^ 3)

                    Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = .GetValue(149)
                    itemp = .GetValue(150)
                    Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value + (itemp * 256)
                    itemp = .GetValue(151)
                    Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value + (itemp * 256 ^ 2)
                    itemp = .GetValue(152)
                    Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerServiceTime).Value + (itemp * 256 ^ 3)
                End If

                ' ExistingLanguage is read as a full 32-bit value from bytes 153–156 for every
                ' werks value.
                Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = .GetValue(153)
                itemp = .GetValue(154)
                Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value + (itemp * 256)
                itemp = .GetValue(155)
                Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value + (itemp * 256 ^ 2)
                itemp = .GetValue(156)
                Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value = Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Value + (itemp * 256 ^ 3)

                ' MenuType gets no fixed offset here. It is passed with the whole buffer to
                ' initializeRCIParameter. Byte 157 is not read in this method, and PressFlex pairs
                ' byte 160 (high) with byte 159 (low).
                initializeRCIParameter(Deklarationen.ParaNames.MenuType, ParameterRawData)
                Device.DevicePara(Deklarationen.ParaNames.FlexLevel).Value = .GetValue(158)
                Device.DevicePara(Deklarationen.ParaNames.PressFlex).Value = .GetValue(160)
                Device.DevicePara(Deklarationen.ParaNames.PressFlex).Value = Device.DevicePara(Deklarationen.ParaNames.PressFlex).Value * 256 + (.GetValue(159))

                ' The real-time counters at bytes 73–80 are read after the flex fields, out of
                ' offset order, and apply for every werks value.
                Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = .GetValue(73)
                itemp = .GetValue(74)
                Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value + (itemp * 256)
                itemp = .GetValue(75)
                Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value + (itemp * 256 ^ 2)
                itemp = .GetValue(76)
                Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByRealTime).Value + (itemp * 256 ^ 3)

                Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = .GetValue(77)
                itemp = .GetValue(78)
                Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value + (itemp * 256)
                itemp = .GetValue(79)
                Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value + (itemp * 256 ^ 2)
                itemp = .GetValue(80)
                Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerRealTime).Value + (itemp * 256 ^ 3)

                If werks <> 99 Then
                    ' The intro text field spans bytes 81–112. Reading stops at the first byte
                    ' that is 0 or 255, or at byte 113, so the text can be shorter than 32
                    ' characters or empty.
                    j = 81
                    Device.DevicePara(Deklarationen.ParaNames.IntroText).Value = ""
                    Do While (j < 113) And (.GetValue(j) <> 0) And (.GetValue(j) <> 255)
                        CharCode = .GetValue(j)
                        ' Seven raw codes are translated to different character codes before Chr.
                        ' Every other byte goes through Chr unchanged. Example: raw 132 yields
                        ' Chr(228), not Chr(132).
                        If CharCode = 132 Then
                            IntroChar = Chr(228)
                        ElseIf CharCode = 142 Then
                            IntroChar = Chr(196)
                        ElseIf CharCode = 129 Then
                            IntroChar = Chr(252)
                        ElseIf CharCode = 154 Then
                            IntroChar = Chr(220)
                        ElseIf CharCode = 148 Then
                            IntroChar = Chr(246)
                        ElseIf CharCode = 153 Then
                            IntroChar = Chr(214)
                        ElseIf CharCode = 224 Then
                            IntroChar = Chr(223)
                        Else
                            IntroChar = Chr(.GetValue(j))
                        End If
                        Device.DevicePara(Deklarationen.ParaNames.IntroText).Value = Device.DevicePara(Deklarationen.ParaNames.IntroText).Value & IntroChar
                        j = j + 1
                    Loop
                    ' Saved is set here right after the text is built. The final loop sets it
                    ' again for all parameters.
                    Device.DevicePara(Deklarationen.ParaNames.IntroText).Saved = Device.DevicePara(Deklarationen.ParaNames.IntroText).Value
                End If

                ' Unlike the intro text, the serial number is always 32 characters long (bytes
                ' 113–144). A byte of 0 or 255 becomes a space instead of ending the field, so
                ' padding remains as trailing spaces.
                Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = ""
                j = 113
                Do While j < 145
                    If (.GetValue(j) <> 0) And (.GetValue(j) <> 255) Then
                        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value & Chr(.GetValue(j))
                    Else
                        Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value & " "
                    End If
                    j = j + 1
                Loop

                ' The remaining pressure and slope settings are 16-bit little-endian pairs at
                ' bytes 163–174, low byte first in the buffer.
                Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value = .GetValue(164)
                Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value = Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value * 256 + (.GetValue(163))

                Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value = .GetValue(166)
                Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value = Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value * 256 + (.GetValue(165))

                Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value = .GetValue(168)
                Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value = Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value * 256 + (.GetValue(167))

                Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value = .GetValue(170)
                Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value = Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value * 256 + (.GetValue(169))

                Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value = .GetValue(172)
                Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value = Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value * 256 + (.GetValue(171))

                Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value = .GetValue(174)
                Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value = Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value * 256 + (.GetValue(173))

                ' Trigger, frequency, inspiration share and delay are single bytes at 175–178, the
                ' highest offset this method reads.
                Device.DevicePara(Deklarationen.ParaNames.Trigger).Value = .GetValue(175)
                Device.DevicePara(Deklarationen.ParaNames.Frequency).Value = .GetValue(176)
                Device.DevicePara(Deklarationen.ParaNames.InspirationPerCent).Value = .GetValue(177)
                Device.DevicePara(Deklarationen.ParaNames.DelayTime).Value = .GetValue(178)


                ' Copying every Value to Saved marks the whole set as unchanged. This includes
                ' parameters skipped for werks 99. The loop runs only if no exception occurred
                ' above.
                For i = 0 To UBound(Device.DevicePara)
                    Device.DevicePara(i).Saved = Device.DevicePara(i).Value
                Next
            End With
        Catch ex As Exception
            ' A buffer shorter than the offsets read raises IndexOutOfRangeException and lands
            ' here. Values decoded before the failure stay set, but Saved is not refreshed. The
            ' error is shown only when Debugvar is set.
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    'Plausibilitätsprruefung neue Device Paras (nur Integer Paras, da bei String nur (min,max) Laenge anzugeben)
    Public Function PlausibilityPatientPara() As Boolean

        ' i walks the patient parameter table. j holds the whole number of VStep units in a value.
        Dim i, j As Integer
        Dim blnPlausChanged As Boolean

        Try

            ' The result starts True and turns False once any integer parameter had to be
            ' corrected. Parameters of other data types are not checked.
            PlausibilityPatientPara = True
            blnPlausChanged = False

            For i = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(i).DataTyp = Device.DataTypes.Int Then

                    'Parameter bereich (min, max)	
                    If Device.PatientPara(i).Value < Device.PatientPara(i).Min Then
                        ' A value below Min or above Max is replaced by Def, not clamped to the
                        ' nearest limit.
                        Device.PatientPara(i).Value = Device.PatientPara(i).Def
                        blnPlausChanged = True
                    End If
                    If Device.PatientPara(i).Value > Device.PatientPara(i).Max Then
                        Device.PatientPara(i).Value = Device.PatientPara(i).Def
                        blnPlausChanged = True
                    End If

                    'Parameter steps (vstep)
                    If Device.PatientPara(i).Value Mod Device.PatientPara(i).VStep <> 0 Then
                        ' Integer division rounds an off-step value down to a multiple of VStep
                        ' for positive values. Example: Value 47 with VStep 5 gives 47\5 = 9, so
                        ' the value becomes 45.
                        j = Device.PatientPara(i).Value \ Device.PatientPara(i).VStep
                        Device.PatientPara(i).Value = Device.PatientPara(i).VStep * j
                        blnPlausChanged = True
                    End If

                    ' Decrementing i makes the Next revisit the same parameter. A corrected value,
                    ' such as a Def that was just applied, is checked again, and the loop moves on
                    ' only when a parameter passes unchanged.
                    If blnPlausChanged = True Then
                        i = i - 1
                        PlausibilityPatientPara = False
                        blnPlausChanged = False
                    End If

                End If
            Next i

        Catch ex As Exception
            ' After an exception, the result keeps whatever was assigned before the failure. The
            ' error is reported only when Debugvar is set.
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    'Lesen der Patientindaten
    Public Overrides Function ReadPatientData() As Integer

        ' strMsgBox collects the pieces of the plausibility warning so they can be joined into one
        ' string.
        Dim strMsgBox() As String
        Dim intReturn As Integer

        Try

            'Patienten Daten
            intReturn = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND)
            ' ReadData returns 0 on success. Any other value is an error code that is either shown
            ' to the user or, for 1111, ignored below.
            If intReturn = 0 Then

                'Daten ok
                If UBound(devicelog.DeviceModel.getInstance().PortCommunication.Data) >= 2603 Then

                    'globale setzen
                    PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data

                    'Einlesen der Device Parameter
                    WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                    ' This point is reached only when the port buffer has an upper bound of at
                    ' least 2603. WritePatientData is given the same buffer twice, first with
                    ' False and then with True.
                    WritePatientData(True, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                    'Plausibilitätsprruefung neue Device Paras (nur Integer Paras, da bei String nur (min,max) Laenge anzugeben)
                    If PlausibilityPatientPara() = False Then
                        ' The warning combines IniLng texts 4, 34 and 35 with code 1060. The
                        ' corrected values stay in Device.PatientPara and are shown in the view
                        ' afterwards.
                        strMsgBox = New String() {PRFrmMain.IniLng(4), "1060" & vbNewLine, PRFrmMain.IniLng(34), vbNewLine, PRFrmMain.IniLng(35)}
                        MsgBox(String.Concat(strMsgBox), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    'Werte in PatientenForm einlesen
                    prDeviceHandle.WriteValuesofView(prFrmPatient)

                    ' A result of 1 means success. Every other path, including a caught exception,
                    ' returns the Integer default 0 or an explicit 0.
                    ReadPatientData = 1
                Else

                    'Daten nicht OK, neu einlesen 
                    PatientData = Nothing
                    ' A buffer that is too short is reported as code 1090, and PatientData is
                    ' cleared so that no partial data remains.
                    intReturn = 1090
                    MsgBox(PRFrmMain.IniLng(4) & intReturn & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadPatientData = 0
                    'Information mit entsprechenden Fehlercode anzeigen

                    Exit Function
                End If
            Else
                ' Error 1111 is suppressed silently, and every other nonzero code is shown. In
                ' both cases PatientData is cleared and the function returns 0.
                If intReturn <> 1111 Then
                    'Information mit Fehlercode anzeigen
                    MsgBox(PRFrmMain.IniLng(4) & intReturn & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                Else 'nur bei Action 1100 (InitPatientData) wird Dummy eingelesen --> Fehler 1111 unterdruecken
                End If
                PatientData = Nothing
            End If

        Catch ex As Exception
            ' Exceptions are logged rather than shown. Because the result is set to 1 only as the
            ' last step, any failure before that returns 0.
            log.Error("Error in Method ReadPatientData", ex)
        End Try

    End Function

#End Region

End Class
