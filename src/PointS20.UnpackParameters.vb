' Decodes the device's raw parameter buffer into the shared Device.DevicePara table, and checks
' the Device.PatientPara table against each entry's limits. WriteDeviceParameters reads fixed byte
' offsets in three ways: a single byte maps straight to a parameter, a two-byte pair is
' little-endian (high byte assigned first, then multiplied by 256 plus the low byte), and a
' four-byte counter sums each byte times a power of 256. After every field is read, each Value is
' copied into Saved. PlausibilityPatientPara works separately on the patient table: it corrects
' values that are out of range or off-step and reports whether it changed anything.
Option Strict Off
Option Explicit On
Imports Tools
Partial Public Class PointS20
    Inherits ObdeRa.MonoLevel

    ''' <summary>
    ''' When werks equals 99, the counters at offsets 45-64 and 145-152 and the intro text are
    ''' skipped, so those parameters keep the values they already held. The buffer must reach at
    ''' least index 186. A shorter buffer throws partway through and the exception is caught, which
    ''' leaves the earlier fields updated but skips the final Saved snapshot. No return value is
    ''' assigned, so the caller receives Nothing.
    ''' </summary>
    Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte) As Object
        Dim Index As Integer
        Dim Data As Byte()
        Dim byteIndex As Long
        Dim tmpValue As Integer
        Dim IntroTextValue As String
        Try
            Data = ParameterRawData
            ' Bytes 1-3 hold seconds, minutes and hours, and bytes 5-7 hold day, month and year.
            ' Offsets 0 and 4 are not read here.
            Device.DevicePara(ParaNames.TimeSecond).Value = Data(1)
            Device.DevicePara(ParaNames.TimeMinute).Value = Data(2)
            Device.DevicePara(ParaNames.TimeHour).Value = Data(3)
            Device.DevicePara(ParaNames.DateDay).Value = Data(5)
            Device.DevicePara(ParaNames.DateMonth).Value = Data(6)
            Device.DevicePara(ParaNames.DateYear).Value = Data(7)
            ' The elapsed-seconds counter is zeroed right after the clock fields change. Then the
            ' current device's time is refreshed, and the timer is re-enabled only while online.
            prFrmTimesCounters.TotalSecondCounter = 0
            devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()
            If Online Then prFrmTimesCounters.TimerNow.Enabled = True
            Device.DevicePara(ParaNames.Language).Value = Data(8)
            Device.DevicePara(ParaNames.Mode).Value = Data(9)
            Device.DevicePara(ParaNames.AutoState).Value = Data(10)
            Device.DevicePara(ParaNames.MaskTestTime).Value = Data(11)
            Device.DevicePara(ParaNames.SoftStartTime).Value = Data(12)
            Device.DevicePara(ParaNames.HeatingStep).Value = Data(13)
            Device.DevicePara(ParaNames.LCD).Value = Data(14)
            Device.DevicePara(ParaNames.BlowerState).Value = Data(15)
            Device.DevicePara(ParaNames.DisplayIntro).Value = Data(16)
            Device.DevicePara(ParaNames.DisplaySWVersion).Value = Data(17)
            Device.DevicePara(ParaNames.DisplayTherapy).Value = Data(18)
            Device.DevicePara(ParaNames.EEPROMStorage).Value = Data(19)
            Device.DevicePara(ParaNames.DisplayParameter).Value = Data(20)
            Device.DevicePara(ParaNames.AutoTime).Value = Data(21)
            ' The value from byte 21 is capped at 10, so a stored 14 becomes 10 and anything up to
            ' 10 is kept.
            If Device.DevicePara(ParaNames.AutoTime).Value > 10 Then Device.DevicePara(ParaNames.AutoTime).Value = 10
            Device.DevicePara(ParaNames.MaskAlarmTime).Value = Data(22)
            Device.DevicePara(ParaNames.AlarmClockSlumber).Value = Data(23)
            Device.DevicePara(ParaNames.PressStep).Value = Data(24)
            ' This is a 16-bit little-endian pair: byte 26 is the high part and byte 25 the low
            ' part. Example: byte 25 = 44 and byte 26 = 1 give 1 * 256 + 44 = 300. Every two-byte
            ' pressure value below uses the same two-step pattern.
            Device.DevicePara(ParaNames.PressCPAP).Value = Data(26)
            Device.DevicePara(ParaNames.PressCPAP).Value = Device.DevicePara(ParaNames.PressCPAP).Value * 256 + Data(25)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Data(28)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Device.DevicePara(ParaNames.SoftPressCPAP).Value * 256 + Data(27)
            ' The whole buffer is passed to these helpers, so the PIN fields are located inside
            ' them rather than by an offset here.
            Device.DevicePara(ParaNames.PinState).Value = ObdeRa.devicedef.DeviceParameters.getPinState(Data)
            Device.DevicePara(ParaNames.PinCode).Value = ObdeRa.devicedef.DeviceParameters.getPinCode(Data)
            ' Byte 39 packs two values: the top bit is the alarm clock state and the low seven
            ' bits are the minute. Example: 158 gives 158 \ 128 = 1 and 158 Mod 128 = 30.
            Device.DevicePara(ParaNames.AlarmClockState).Value = Data(39) \ 128
            Device.DevicePara(ParaNames.AlarmClockMinute).Value = Data(39) Mod 128
            Device.DevicePara(ParaNames.AlarmClockHour).Value = Data(40)
            Device.DevicePara(ParaNames.AutoPress).Value = Data(42)
            Device.DevicePara(ParaNames.AutoPress).Value = Device.DevicePara(ParaNames.AutoPress).Value * 256 + Data(41)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Data(44)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Device.DevicePara(ParaNames.MaskAlarmPress).Value * 256 + Data(43)
            ' A zero mask alarm pressure sets MaskAlarmState to 0 and replaces the pressure with
            ' 300. Any other value sets the state to 1 and is kept as read.
            If Device.DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 0
                Device.DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            If werks <> 99 Then
                ' This four-byte little-endian counter is built up byte by byte, lowest byte
                ' first. Example: bytes 45-48 = 16, 14, 0, 0 give 16 + 14 * 256 = 3600. tmpValue
                ' is an Integer, so each byte is widened before it is multiplied. The counters
                ' that follow repeat this layout at their own offsets.
                Device.DevicePara(ParaNames.StandByTime).Value = Data(45)
                tmpValue = Data(46)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + tmpValue * 256
                tmpValue = Data(47)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + tmpValue * 256 ^ 2
                tmpValue = Data(48)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + tmpValue * 256 ^ 3
                Device.DevicePara(ParaNames.BlowerTime).Value = Data(49)
                tmpValue = Data(50)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + tmpValue * 256
                tmpValue = Data(51)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + tmpValue * 256 ^ 2
                tmpValue = Data(52)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + tmpValue * 256 ^ 3
                Device.DevicePara(ParaNames.TherapyTime).Value = Data(53)
                tmpValue = Data(54)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + tmpValue * 256
                tmpValue = Data(55)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + tmpValue * 256 ^ 2
                tmpValue = Data(56)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + tmpValue * 256 ^ 3
                Device.DevicePara(ParaNames.FilterTime).Value = Data(57)
                tmpValue = Data(58)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + tmpValue * 256
                tmpValue = Data(59)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + tmpValue * 256 ^ 2
                tmpValue = Data(60)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + tmpValue * 256 ^ 3
                Device.DevicePara(ParaNames.StandByCycle).Value = Data(61)
                tmpValue = Data(62)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + tmpValue * 256
                tmpValue = Data(63)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + tmpValue * 256 ^ 2
                tmpValue = Data(64)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + tmpValue * 256 ^ 3
            End If

            ' The blower and filter cycle counters at bytes 65-72 are read whatever the value of
            ' werks.
            Device.DevicePara(ParaNames.BlowerCycle).Value = Data(65)
            tmpValue = Data(66)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + tmpValue * 256
            tmpValue = Data(67)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + tmpValue * 256 ^ 2
            tmpValue = Data(68)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + tmpValue * 256 ^ 3
            Device.DevicePara(ParaNames.FilterCycle).Value = Data(69)
            tmpValue = Data(70)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + tmpValue * 256
            tmpValue = Data(71)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + tmpValue * 256 ^ 2
            tmpValue = Data(72)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + tmpValue * 256 ^ 3

            If werks <> 99 Then
                ' The service time counters sit after the serial number area, at bytes 145-152.
                ' Like the counters above, they are skipped when werks is 99.
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Data(145)
                tmpValue = Data(146)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + tmpValue * 256
                tmpValue = Data(147)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + tmpValue * 256 ^ 2
                tmpValue = Data(148)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + tmpValue * 256 ^ 3
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Data(149)
                tmpValue = Data(150)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + tmpValue * 256
                tmpValue = Data(151)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + tmpValue * 256 ^ 2
                tmpValue = Data(152)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + tmpValue * 256 ^ 3
            End If

            ' ExistingLanguage is always decoded as a four-byte value from bytes 153-156.
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Data(153)
            tmpValue = Data(154)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + tmpValue * 256
            tmpValue = Data(155)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + tmpValue * 256 ^ 2
            tmpValue = Data(156)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + tmpValue * 256 ^ 3

            'Weitere Beatmungsparameter
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, Data)
            ' Like the menu-change flag before it, the menu type is filled by a helper that
            ' receives the full buffer instead of a fixed offset.
            initializeRCIParameter(ParaNames.MenuType, Data)
            Device.DevicePara(ParaNames.FlexLevel).Value = Data(158)
            ' The real-time counters come from bytes 73-80, which lie earlier in the buffer than
            ' the neighbouring reads. They are decoded in every case.
            Device.DevicePara(ParaNames.StandByRealTime).Value = Data(73)
            tmpValue = Data(74)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + tmpValue * 256
            tmpValue = Data(75)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + tmpValue * 256 ^ 2
            tmpValue = Data(76)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + tmpValue * 256 ^ 3
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Data(77)
            tmpValue = Data(78)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + tmpValue * 256
            tmpValue = Data(79)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + tmpValue * 256 ^ 2
            tmpValue = Data(80)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + tmpValue * 256 ^ 3

            If werks <> 99 Then
                ' The intro text occupies bytes 81-112, so it holds at most 32 characters. It ends
                ' at the first 0 or 255 byte, and that byte is not appended.
                Index = 81
                ' The text is rebuilt from empty on each call. When werks is 99 this block is
                ' skipped, so IntroText keeps its previous Value.
                Device.DevicePara(ParaNames.IntroText).Value = ""
                Do While Index < 113 And Data(Index) <> 0 And Data(Index) <> 255
                    byteIndex = Data(Index)
                    ' Seven byte codes are translated to different character codes before they are
                    ' appended. Every other byte is passed through Chr unchanged.
                    Select Case byteIndex
                        Case 132
                            IntroTextValue = Chr(228)
                        Case 142
                            IntroTextValue = Chr(196)
                        Case 129
                            IntroTextValue = Chr(252)
                        Case 154
                            IntroTextValue = Chr(220)
                        Case 148
                            IntroTextValue = Chr(246)
                        Case 153
                            IntroTextValue = Chr(214)
                        Case 224
                            IntroTextValue = Chr(223)
                        Case Else
                            IntroTextValue = Chr(Data(Index))
                    End Select
                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & IntroTextValue
                    Index += 1
                Loop
                Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value
            End If

            ' The serial number is always built from all 32 bytes at 113-144. Unlike the intro
            ' text, a 0 or 255 byte does not end the scan; it becomes a space, so the result is
            ' always 32 characters long.
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            For Index = 113 To 144
                If Data(Index) <> 0 And Data(Index) <> 255 Then
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(Data(Index))
                Else
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & " "
                End If
            Next
            ' The remaining pressures and slopes are 16-bit little-endian pairs at bytes 159-174,
            ' decoded the same way as PressCPAP. Bytes 175-183 are not read.
            Device.DevicePara(ParaNames.PressFlex).Value = Data(160)
            Device.DevicePara(ParaNames.PressFlex).Value = Device.DevicePara(ParaNames.PressFlex).Value * 256 + Data(159)
            Device.DevicePara(ParaNames.SoftPressFlex).Value = Data(162)
            Device.DevicePara(ParaNames.SoftPressFlex).Value = Device.DevicePara(ParaNames.SoftPressFlex).Value * 256 + Data(161)
            Device.DevicePara(ParaNames.AutoPress2).Value = Data(164)
            Device.DevicePara(ParaNames.AutoPress2).Value = Device.DevicePara(ParaNames.AutoPress2).Value * 256 + Data(163)
            Device.DevicePara(ParaNames.PressureInsp).Value = Data(166)
            Device.DevicePara(ParaNames.PressureInsp).Value = Device.DevicePara(ParaNames.PressureInsp).Value * 256 + Data(165)
            Device.DevicePara(ParaNames.PressureExsp).Value = Data(168)
            Device.DevicePara(ParaNames.PressureExsp).Value = Device.DevicePara(ParaNames.PressureExsp).Value * 256 + Data(167)
            Device.DevicePara(ParaNames.SoftPressBIPAP).Value = Data(170)
            Device.DevicePara(ParaNames.SoftPressBIPAP).Value = Device.DevicePara(ParaNames.SoftPressBIPAP).Value * 256 + Data(169)
            Device.DevicePara(ParaNames.SlopeInsp).Value = Data(172)
            Device.DevicePara(ParaNames.SlopeInsp).Value = Device.DevicePara(ParaNames.SlopeInsp).Value * 256 + Data(171)
            Device.DevicePara(ParaNames.SlopeExsp).Value = Data(174)
            Device.DevicePara(ParaNames.SlopeExsp).Value = Device.DevicePara(ParaNames.SlopeExsp).Value * 256 + Data(173)
            ' The trigger settings and the pressure unit are single bytes at 184-186, the highest
            ' offsets this method reads.
            Device.DevicePara(ParaNames.ITrigger).Value = Data(184)
            Device.DevicePara(ParaNames.ETrigger).Value = Data(185)
            Device.DevicePara(ParaNames.PressureUnit).Value = Data(186)

            ' Copying every Value into Saved records the freshly read state as the baseline. This
            ' step runs only if nothing above threw.
            For Index = 0 To UBound(Device.DevicePara)
                Device.DevicePara(Index).Saved = Device.DevicePara(Index).Value
            Next
        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise the failure is silent.
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when every Int-typed patient parameter already lies within Min..Max and is
    ''' a whole multiple of VStep. Any correction sets the result to False, but the corrected value
    ''' stays in place. Parameters of other data types are not checked.
    ''' </summary>
    Public Function PlausibilityPatientPara() As Boolean
        Dim plausible As Boolean = True
        Dim _Msg As Boolean = False
        Dim Index As Integer
        Dim tmpInteger As Integer
        Try
            For Index = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(Index).DataTyp = DataTypes.Int Then
                    ' Out-of-range values are reset to the default, not clamped. Example: with Min
                    ' 40, Max 200 and Def 100, a value of 37 becomes 100.
                    If Device.PatientPara(Index).Value < Device.PatientPara(Index).Min Then Device.PatientPara(Index).Value = Device.PatientPara(Index).Def : _Msg = True
                    If Device.PatientPara(Index).Value > Device.PatientPara(Index).Max Then Device.PatientPara(Index).Value = Device.PatientPara(Index).Def : _Msg = True
                    ' Off-step values are truncated toward zero by integer division. Example:
                    ' Value 123 with VStep 5 gives 123 \ 5 = 24, so the value becomes 120.
                    If Device.PatientPara(Index).Value Mod Device.PatientPara(Index).VStep <> 0 Then tmpInteger = Device.PatientPara(Index).Value \ Device.PatientPara(Index).VStep : Device.PatientPara(Index).Value = Device.PatientPara(Index).VStep * tmpInteger : _Msg = True
                    ' After any correction the same index is checked again, because the snapped or
                    ' default value might itself break a rule. Example: Min 42, VStep 5 and Value
                    ' 43 snap to 40, which the repeat check finds below Min and resets to Def. The
                    ' loop moves on only after a check of that index makes no change.
                    If _Msg Then Index -= 1 : plausible = False : _Msg = False
                End If
            Next
        Catch ex As Exception
            ' An exception ends the scan early, and the result then reflects only the corrections
            ' made up to that point.
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString, "AutoTREND.vb")
        End Try
        PlausibilityPatientPara = plausible
    End Function
End Class
