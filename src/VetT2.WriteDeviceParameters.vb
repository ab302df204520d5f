' Unpacks a raw parameter block read from the device into the DevicePara table of this partial
' VetT2 class, one buffer offset per parameter, then records every decoded value as the saved
' baseline. Single bytes map straight to parameters, 16-bit values are built low byte first,
' 32-bit counters come from four little-endian bytes, and the intro text and serial number come
' from 32-byte character runs. The werks argument decides whether the counters, service times and
' intro text are read. The current device's software version and RCI protocol version, taken from
' DeviceModel, decide how far into the buffer decoding reaches. Any exception is logged and
' swallowed, which leaves the parameters partly updated.
Option Strict Off
Option Explicit On
Imports log4net
Imports ObdeRa.devicedef
Imports ObdeRa.Deklarationen
Imports ObdeRa.Tools


Partial Public Class VetT2
	Inherits Device

    ''' <summary>
    ''' Expects ParameterRawData to be already filled. The unconditional reads reach index 188, and
    ''' the version-gated blocks reach 199, 205 and 219, so a shorter buffer raises an index error
    ''' that the Catch turns into a log entry. No value is returned; results are left in DevicePara.
    ''' </summary>
    Public Overridable Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)
        Dim IntroTextChar As String
        Try
            Dim Data() As Byte
            ' Data refers to the same array as ParameterRawData, not a copy, so the in-place
            ' change to byte 39 below is also seen by the caller.
            Data = ParameterRawData

            'Uhrzeit
            DevicePara(ParaNames.TimeSecond).Value = Data(1) 'Sekunde
            ' Bytes 0 and 4 are not read. Seconds, minutes and hours sit at 1 to 3, and day, month
            ' and year at 5 to 7.
            DevicePara(ParaNames.TimeMinute).Value = Data(2) 'Minute
            DevicePara(ParaNames.TimeHour).Value = Data(3) 'Stunde

            'Datum
            DevicePara(ParaNames.DateDay).Value = Data(5) 'T
            DevicePara(ParaNames.DateMonth).Value = Data(6)    'M
            ' The year is stored as the single raw byte, with no century added.
            DevicePara(ParaNames.DateYear).Value = Data(7)     'J

            Dim i As Long
            Dim j As Integer
            Dim k As Integer

            ' These steps run only after the clock and date parameters are stored. The seconds
            ' counter is zeroed and the current device's time is updated, and the timer is
            ' re-enabled only while Online.
            prFrmTimesCounters.TotalSecondCounter = 0
            devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()

            If Online = True Then
                prFrmTimesCounters.TimerNow.Enabled = True
            End If

            DevicePara(ParaNames.Language).Value = Data(8)
            DevicePara(ParaNames.Mode).Value = Data(9)
            ' Byte 10 packs two values: bit 7 gives AutoActive and the low seven bits give
            ' AutoState. For example, 133 gives 133 \ 128 = 1 and 133 Mod 128 = 5.
            DevicePara(ParaNames.AutoActive).Value = (Data(10) \ 128)
            DevicePara(ParaNames.AutoState).Value = Data(10) Mod 128
            DevicePara(ParaNames.MaskTestTime).Value = Data(11)
            DevicePara(ParaNames.SoftStartTime).Value = Data(12)
            DevicePara(ParaNames.HeatingStep).Value = Data(13)
            DevicePara(ParaNames.LCD).Value = Data(14)
            DevicePara(ParaNames.BlowerState).Value = Data(15)
            DevicePara(ParaNames.DisplayIntro).Value = Data(16)
            DevicePara(ParaNames.DisplaySWVersion).Value = Data(17)
            DevicePara(ParaNames.DisplayTherapy).Value = Data(18)
            DevicePara(ParaNames.EEPROMStorage).Value = Data(19)
            DevicePara(ParaNames.DisplayParameter).Value = Data(20)
            DevicePara(ParaNames.AutoTime).Value = Data(21)

            ' Byte 21 can hold up to 255, but AutoTime is capped at 10. A byte of 25, for example,
            ' is stored as 10, while the buffer byte itself is left unchanged.
            If DevicePara(ParaNames.AutoTime).Value > 10 Then
                DevicePara(ParaNames.AutoTime).Value = 10
            End If

            DevicePara(ParaNames.MaskAlarmTime).Value = Data(22)
            DevicePara(ParaNames.AlarmClockSlumber).Value = Data(23)
            DevicePara(ParaNames.PressStep).Value = Data(24)
            DevicePara(ParaNames.PressCPAP).Value = Data(26)
            ' 16-bit values are stored low byte first. The high byte at the even index is read,
            ' then multiplied by 256 and the low byte added. For example, Data(25)=44 and
            ' Data(26)=1 give 1*256+44 = 300. The same pattern repeats through byte 36 and for the
            ' later pairs.
            DevicePara(ParaNames.PressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value * 256 + Data(25)
            DevicePara(ParaNames.SoftPressCPAP).Value = Data(28)
            DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.SoftPressCPAP).Value * 256 + Data(27)
            DevicePara(ParaNames.MinPress).Value = Data(30)
            DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.MinPress).Value * 256 + Data(29)
            DevicePara(ParaNames.MaxPress).Value = Data(32)
            DevicePara(ParaNames.MaxPress).Value = DevicePara(ParaNames.MaxPress).Value * 256 + Data(31)
            DevicePara(ParaNames.StartPress).Value = Data(34)
            DevicePara(ParaNames.StartPress).Value = DevicePara(ParaNames.StartPress).Value * 256 + Data(33)
            DevicePara(ParaNames.SoftPressAPAP).Value = Data(36)
            DevicePara(ParaNames.SoftPressAPAP).Value = DevicePara(ParaNames.SoftPressAPAP).Value * 256 + Data(35)
            ' Both helpers receive the whole buffer, and they run before byte 39 is modified
            ' below.
            DevicePara(ParaNames.PinState).Value = devicedef.DeviceParameters.getPinState(Data)
            DevicePara(ParaNames.PinCode).Value = devicedef.DeviceParameters.getPinCode(Data)
            ' Byte 39 packs three fields: bit 7 is the alarm clock state, bit 6 is AlarmClock, and
            ' bits 0 to 5 are the minute. For example, 222 gives 222 \ 128 = 1, then 222 Mod 128 =
            ' 94, then 94 \ 64 = 1 and 94 Mod 64 = 30.
            DevicePara(ParaNames.AlarmClockState).Value = Data(39) \ 128
            ' Overwrites the buffer byte, and therefore the caller's array, with its low seven
            ' bits so the next two lines can split it further.
            Data(39) = Data(39) Mod 128
            DevicePara(ParaNames.AlarmClock).Value = Data(39) \ 64
            DevicePara(ParaNames.AlarmClockMinute).Value = Data(39) Mod 64
            DevicePara(ParaNames.AlarmClockHour).Value = Data(40)

            DevicePara(ParaNames.AutoPress).Value = Data(42)
            DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress).Value * 256 + Data(41)

            DevicePara(ParaNames.MaskAlarmPress).Value = Data(44)
            DevicePara(ParaNames.MaskAlarmPress).Value = DevicePara(ParaNames.MaskAlarmPress).Value * 256 + Data(43)
            ' A mask alarm pressure of zero means the alarm is off: the state becomes 0 and the
            ' stored pressure becomes 300. Any nonzero pressure sets the state to 1 and keeps the
            ' decoded pressure.
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                DevicePara(ParaNames.MaskAlarmState).Value = 0
                DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            'C300 (ONLY 99 , not by Config=Service!!!
            If werks <> 99 Then
                'S.u 46
                DevicePara(ParaNames.StandByTime).Value = Data(45)
                ' Four-byte counters are little-endian: b0 + b1*256 + b2*256^2 + b3*256^3. For
                ' example, bytes 16, 14, 0, 0 give 16 + 3584 = 3600. When werks is 99, this block,
                ' the service times and the intro text are skipped, and those entries keep
                ' whatever Value they held before, which the final loop still copies into Saved.
                k = Data(46)
                ' k holds a single byte of 0 to 255, so k * 256 stays well within Integer.
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + k * 256
                k = Data(47)
                ' The ^ operator yields Double in Visual Basic, so from the third byte on the sum
                ' is a Double. With Option Strict Off, it is converted implicitly when assigned to
                ' Value.
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + k * 256 ^ 2
                k = Data(48)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + k * 256 ^ 3

                DevicePara(ParaNames.BlowerTime).Value = Data(49)
                k = Data(50)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + k * 256
                k = Data(51)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + k * 256 ^ 2
                k = Data(52)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + k * 256 ^ 3


                DevicePara(ParaNames.TherapyTime).Value = Data(53)
                k = Data(54)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + k * 256
                k = Data(55)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + k * 256 ^ 2
                k = Data(56)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + k * 256 ^ 3

                DevicePara(ParaNames.FilterTime).Value = Data(57)
                k = Data(58)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + k * 256
                k = Data(59)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + k * 256 ^ 2
                k = Data(60)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + k * 256 ^ 3


                DevicePara(ParaNames.StandByCycle).Value = Data(61)
                k = Data(62)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + k * 256
                k = Data(63)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + k * 256 ^ 2
                k = Data(64)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + k * 256 ^ 3

            End If

            ' The blower and filter cycle counters at 65 to 72 are read for every werks value,
            ' unlike the counters above them.
            DevicePara(ParaNames.BlowerCycle).Value = Data(65)
            k = Data(66)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + k * 256
            k = Data(67)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + k * 256 ^ 2
            k = Data(68)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + k * 256 ^ 3


            DevicePara(ParaNames.FilterCycle).Value = Data(69)
            k = Data(70)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + k * 256
            k = Data(71)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + k * 256 ^ 2
            k = Data(72)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + k * 256 ^ 3


            If werks <> 99 Then
                '--------------------------------------
                ' Service-Stillstandzeiten 

                DevicePara(ParaNames.StandByServiceTime).Value = Data(145)
                ' The service standby and blower times sit at 145 to 152, after the serial number,
                ' and are only read when werks is not 99.
                k = Data(146)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + k * 256
                k = Data(147)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + k * 256 ^ 2
                k = Data(148)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + k * 256 ^ 3

                DevicePara(ParaNames.BlowerServiceTime).Value = Data(149)
                k = Data(150)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + k * 256
                k = Data(151)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + k * 256 ^ 2
                k = Data(152)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + k * 256 ^ 3

            End If

            ' Assembled like the counters, from the four little-endian bytes 153 to 156, for every
            ' werks value.
            DevicePara(ParaNames.ExistingLanguage).Value = Data(153)
            k = Data(154)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + k * 256
            k = Data(155)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + k * 256 ^ 2
            k = Data(156)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + k * 256 ^ 3

            ' Both calls receive the whole buffer, and the offsets they read are chosen inside
            ' initializeRCIParameter.
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, Data)
            initializeRCIParameter(ParaNames.MenuType, Data)

            DevicePara(ParaNames.FlexLevel).Value = Data(158)
            DevicePara(ParaNames.PressFlex).Value = Data(160)
            DevicePara(ParaNames.PressFlex).Value = DevicePara(ParaNames.PressFlex).Value * 256 + Data(159)
            DevicePara(ParaNames.SoftPressFlex).Value = Data(162)
            DevicePara(ParaNames.SoftPressFlex).Value = DevicePara(ParaNames.SoftPressFlex).Value * 256 + Data(161)
            ' The real standby and blower times at 73 to 80 are read regardless of werks, after
            ' the flex values even though they lie earlier in the buffer.
            DevicePara(ParaNames.StandByRealTime).Value = Data(73)
            k = Data(74)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + k * 256
            k = Data(75)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + k * 256 ^ 2
            k = Data(76)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + k * 256 ^ 3

            DevicePara(ParaNames.BlowerRealTime).Value = Data(77)
            k = Data(78)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + k * 256
            k = Data(79)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + k * 256 ^ 2
            k = Data(80)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + k * 256 ^ 3

            'C300 Einleitung
            If werks <> 99 Then
                ' Starts the intro text at byte 81 and resets it to empty first, so text from an
                ' earlier read is not appended to.
                j = 81
                DevicePara(ParaNames.IntroText).Value = ""

                ' Reads at most 32 bytes (81 to 112) and stops at the first 0 or 255. The text is
                ' therefore shorter than 32 characters whenever such a terminator appears.
                Do While j < 113 And Data(j) <> 0 And Data(j) <> 255

                    ' Seven device byte values are translated to the listed German characters.
                    ' Every other byte goes through Chr, whose result for values above 127 depends
                    ' on the system ANSI code page.
                    Select Case (Data(j))
                        Case 132
                            IntroTextChar = Chr(228) '"ä"
                        Case 142
                            IntroTextChar = Chr(196) '"Ä"
                        Case 129
                            IntroTextChar = Chr(252) '"ü"
                        Case 154
                            IntroTextChar = Chr(220) '"Ü"
                        Case 148
                            IntroTextChar = Chr(246) '"ö"
                        Case 153
                            IntroTextChar = Chr(214) '"Ö"

                        Case 224
                            IntroTextChar = Chr(223) '"ß"
                        Case Else
                            IntroTextChar = Chr(Data(j)) 'Standard
                    End Select

                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & IntroTextChar

                    j = j + 1
                Loop

                DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value

            End If

            ' Unlike the intro text, the serial number is always exactly 32 characters long. Bytes
            ' of 0 and 255 become spaces instead of ending it, so padding shows up as trailing or
            ' embedded spaces.
            DevicePara(ParaNames.SerialNumber).Value = ""


            j = 113

            Do While j < 145

                If Data(j) <> 0 And Data(j) <> 255 Then
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & Chr(Data(j))
                Else
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & " "
                End If

                j = j + 1

            Loop
            ' Bytes 163 to 178 hold more low-byte-first 16-bit values followed by single bytes.
            ' Byte 183 is never read, and 179 to 182 are read only in the versioned block below.
            DevicePara(ParaNames.AutoPress2).Value = Data(164)
            DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress2).Value * 256 + Data(163)
            DevicePara(ParaNames.PressureInsp).Value = Data(166)
            DevicePara(ParaNames.PressureInsp).Value = DevicePara(ParaNames.PressureInsp).Value * 256 + Data(165)
            DevicePara(ParaNames.PressureExsp).Value = Data(168)
            DevicePara(ParaNames.PressureExsp).Value = DevicePara(ParaNames.PressureExsp).Value * 256 + Data(167)
            DevicePara(ParaNames.SoftPressBIPAP).Value = Data(170)
            DevicePara(ParaNames.SoftPressBIPAP).Value = DevicePara(ParaNames.SoftPressBIPAP).Value * 256 + Data(169)
            DevicePara(ParaNames.SlopeInsp).Value = Data(172)
            DevicePara(ParaNames.SlopeInsp).Value = DevicePara(ParaNames.SlopeInsp).Value * 256 + Data(171)
            DevicePara(ParaNames.SlopeExsp).Value = Data(174)
            DevicePara(ParaNames.SlopeExsp).Value = DevicePara(ParaNames.SlopeExsp).Value * 256 + Data(173)
            DevicePara(ParaNames.Frequency).Value = Data(176)
            DevicePara(ParaNames.InspirationPerCent).Value = Data(177)
            DevicePara(ParaNames.DelayTime).Value = Data(178)
            DevicePara(ParaNames.ITrigger).Value = Data(184)
            DevicePara(ParaNames.ETrigger).Value = Data(185)
            DevicePara(ParaNames.PressureUnit).Value = Data(186)
            DevicePara(ParaNames.Trigger).Value = Data(187)
            DevicePara(ParaNames.RampAtPressureChange).Value = Data(188)
            ' An index of -1 in ParaNames marks a parameter this device lacks. Indexing DevicePara
            ' with -1 would throw, and the Catch would then skip every later step, including the
            ' Saved copy.
            If ParaNames.MaskType <> -1 Then
                DevicePara(ParaNames.MaskType).Value = Data(189)
            End If
            ' Versions are compared as Single values, and each gate adds a later byte range: from
            ' 2.13, bytes 190 to 197 and 179 to 182; from 2.14, bytes 198 and 199; from 3, bytes
            ' 200 to 205.
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2.13F Then
                DevicePara(ParaNames.AZV).Value = Data(190)
                DevicePara(ParaNames.InspirationPerTime).Value = Data(191)
                DevicePara(ParaNames.SafetyFrequency).Value = Data(192)
                DevicePara(ParaNames.TargetVolume).Value = Data(193)
                DevicePara(ParaNames.AdditionalPressure).Value = Data(194)
                DevicePara(ParaNames.AlarmAirOutlet).Value = Data(195)
                DevicePara(ParaNames.AlarmLowMinuteVolume).Value = Data(196)
                DevicePara(ParaNames.AlarmApnea).Value = Data(197)
                ' BitConverter follows the machine byte order, which is little-endian on the
                ' x86/x64 Windows that .NET Framework runs on. That matches the manual
                ' low-byte-first decoding above. Minimum and maximum inspiration times take bytes
                ' 179..180 and 181..182.
                ' The two times are parameters of this device from 2.14 on (index -1 before).
                If ParaNames.MinimumInspirationTime <> -1 Then
                    DevicePara(ParaNames.MinimumInspirationTime).Value = BitConverter.ToUInt16(Data, 179)
                    DevicePara(ParaNames.MaximumInspirationTime).Value = BitConverter.ToUInt16(Data, 181)
                End If
            End If
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2.14F Then
                DevicePara(ParaNames.EDS).Value = Data(198)
                DevicePara(ParaNames.EEPROMSaveType).Value = Data(199)
            End If
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 3 Then
                DevicePara(ParaNames.IFlex).Value = Data(200)
                DevicePara(ParaNames.EFlex).Value = Data(201)
                ' Bytes 202 to 205 form a signed 32-bit value, read in machine byte order like the
                ' 16-bit reads.
                DevicePara(ParaNames.SalesVersion).Value = BitConverter.ToInt32(Data, 202)
            End If
            ' This block is gated by the RCI protocol version rather than the software version.
            ' Its 16-bit values start at 206, 208, 211 and 213, with single bytes at 210 and 215
            ' to 219, so not every pair starts on an even offset.
            If devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                DevicePara(ParaNames.IMaxFlexPressure).Value = BitConverter.ToUInt16(Data, 206)
                DevicePara(ParaNames.IFlexResistance).Value = BitConverter.ToUInt16(Data, 208)
                DevicePara(ParaNames.IFlexProfile).Value = Data(210)
                DevicePara(ParaNames.EMaxFlexPressure).Value = BitConverter.ToUInt16(Data, 211)
                DevicePara(ParaNames.EFlexResistance).Value = BitConverter.ToUInt16(Data, 213)
                DevicePara(ParaNames.EFlexProfile).Value = Data(215)
                DevicePara(ParaNames.ShowBackRespiration).Value = Data(216)
                DevicePara(ParaNames.IntroDeviceNameTimeout).Value = Data(217)
                DevicePara(ParaNames.BacteriaFilterUsage).Value = Data(218)
                DevicePara(ParaNames.ResistanceOscillation).Value = Data(219)
            End If

            ' Runs only when every read above succeeded. It copies Value into Saved for every
            ' entry, including those this call did not touch, so afterwards Saved matches Value
            ' throughout DevicePara.
            For j = 0 To UBound(DevicePara)
                DevicePara(j).Saved = DevicePara(j).Value
            Next
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the call gives the caller no sign of
            ' failure. DevicePara keeps the Values set before the failure, and the final loop does
            ' not refresh Saved.
            log.Error("error while tried to write device Parameters in Method: WriteDeviceParameters", ex)
        End Try
    End Function

End Class
