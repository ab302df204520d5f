' Adapts the shared AutoCPAP device handling to one parameter-block layout. It decodes a raw
' parameter block into the inherited DevicePara entries (WriteDeviceParameters). It encodes edited
' entries back into the ParaSend buffer: IniParaSend sizes and pre-fills the buffer, then
' WriteParaSend and WriteServiceParaSend overwrite only the fields whose entries are marked
' Changed, so they must run after it. SendFactorySettings chains these steps into one write, reads
' the block back from the device and compares each factory parameter with its default. The
' inherited RealTimeData array is exposed as the default indexed property.
Imports ObdeRa.common.ResourceTools
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog

''' <summary>
''' All parameter state lives in inherited members (DevicePara, ParaSend, PatientPara,
''' RealTimeData), so every method here reads or mutates shared state rather than returning new
''' data.
''' </summary>
Public Class AutoTREND1305

    Inherits AutoCPAP

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New()

        Bound = 157

        ' Sizes the realtime table to 22 rows by one column (indexes 0..21 and 0), which is the
        ' shape the default PrRealTimeData property indexes into.
        ReDim RealTimeData(21, 0)

        WaitTime = 0

        WaitTimeBetween = 200

    End Sub

    ''' <summary>
    ''' Returns 1 if any of bits 2 to 5 of byte 2 in the reply are set, 0 if none are, and -1 when
    ''' the read fails or throws.
    ''' </summary>
    Public Function CheckDevicePower() As Integer

        Dim BitArray(7) As Byte          'Byte 2 of countercommand fragmented in bits
        Dim i As Integer
        Dim ua As Integer
        Dim Result As Integer

        Dim CounterCMD As Byte()

        Try

            ' A non-zero result from ReadData is treated as a failed read, and the method returns
            ' -1 without looking at the reply buffer.
            Result = DeviceModel.getInstance.PortCommunication.ReadData(&H40, RCISubCommand.EMPTY_COMMAND)
            CounterCMD = DeviceModel.getInstance.PortCommunication.Data

            If Result = 0 Then

                ' Splits byte 2 into bits by repeated Mod 2 and integer division, least
                ' significant bit first. For example, 20 gives bits 0,0,1,0,1,0,0,0, so
                ' BitArray(2) is 1 and the method returns 1. The loop overwrites CounterCMD(2) as
                ' it goes, ending at 0.
                For i = 0 To 7                                             'convert byte2 of counter command to bit-array
                    BitArray(i) = CounterCMD(2) Mod 2
                    CounterCMD(2) = CInt(CounterCMD(2) \ 2)
                Next

                ' Bits 2 to 5 together make the mask &H3C. A byte of 3 (bits 0 and 1) or 64 (bit
                ' 6) therefore gives 0, while 4, 8, 16 or 32 each give 1.
                If BitArray(2) = 1 Or BitArray(3) = 1 Or BitArray(4) = 1 Or BitArray(5) = 1 Then
                    Return 1
                Else
                    Return 0
                End If

            Else
                Return -1
            End If

        Catch ex As Exception

            ' Exceptions are caught and reported only when Debugvar is set; the caller gets
            ' -1 either way.
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")

            Return -1

        End Try

    End Function

    ''' <summary>
    ''' Encodes the clock, alarm clock, slumber and filter-time fields when their entries are
    ''' Changed. Service counters are encoded only when ServiceMode is at least CONTROLLER, and the
    ''' display and real-time fields only in PHTController mode. Fields left untouched keep whatever
    ''' IniParaSend or earlier writers stored.
    ''' </summary>
    Public Overrides Sub WriteServiceParaSend()

        Dim ua As Boolean
        Dim i As Integer

        Dim SerialNumberText As String

        Try


            ' Four-byte counters go out least significant byte first through repeated Mod 256 and
            ' \ 256. For example, 70000 becomes 112, 17, 1, 0, because 112 + 17*256 + 1*65536 =
            ' 70000. The same pattern recurs for every counter below.
            If DevicePara(ParaNames.FilterTime).Changed = ParaChangedState.Changed Then

                ParaSend(57) = DevicePara(ParaNames.FilterTime).Value Mod 256

                Dim HighBytes As Integer = DevicePara(ParaNames.FilterTime).Value \ 256

                ParaSend(58) = HighBytes Mod 256

                HighBytes = HighBytes \ 256

                ParaSend(59) = HighBytes Mod 256

                ParaSend(60) = HighBytes \ 256

            End If

            ' Any change to state, hour or minute rewrites both bytes. Byte 39 packs the state
            ' into bit 7 and the minute into the low seven bits: state 1 with minute 30 gives 128
            ' + 30 = 158, which WriteDeviceParameters splits back with \ 128 and Mod 128.
            If DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then

                ParaSend(39) = DevicePara(ParaNames.AlarmClockState).Value * 128 + DevicePara(ParaNames.AlarmClockMinute).Value

                ParaSend(40) = DevicePara(ParaNames.AlarmClockHour).Value

            End If

            If DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then

                ParaSend(23) = DevicePara(ParaNames.AlarmClockSlumber).Value

            End If

            ' The seconds entry is not part of the trigger, but it is written with the rest
            ' whenever the minute, hour or any date part changed.
            If DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then

                ' Bytes 0 and 4 get fixed values (0 and &HFF) instead of parameter values.
                ' SendFactorySettings writes the same constants when it stamps the current time.
                ParaSend(0) = 0
                ParaSend(1) = DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = &HFF
                ParaSend(5) = DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = DevicePara(ParaNames.DateMonth).Value

                ' Only the last two decimal digits of the year are sent, because of Mod 100.
                ' WriteDeviceParameters reads byte 7 back unchanged, so a decoded year is
                ' two-digit.
                Dim HighBytes As Integer = DevicePara(ParaNames.DateYear).Value

                HighBytes = HighBytes Mod 100

                ParaSend(7) = HighBytes

            End If

            ' The counters in this block use the same four-byte little-endian layout. Each one
            ' occupies four consecutive bytes: 45-48, 49-52, 53-56, 65-68 and 69-72, then 145-148
            ' and 149-152 for the service times.
            If ServiceMode >= ServiceModes.CONTROLLER Then

                i = ParaNames.StandByTime

                If DevicePara(i).Changed = ParaChangedState.Changed Then

                    ParaSend(45) = DevicePara(i).Value Mod 256
                    Dim HighBytes As Integer = DevicePara(i).Value \ 256
                    ParaSend(46) = HighBytes Mod 256
                    HighBytes = HighBytes \ 256
                    ParaSend(47) = HighBytes Mod 256
                    ParaSend(48) = HighBytes \ 256

                End If

                i = ParaNames.BlowerTime

                If DevicePara(i).Changed = ParaChangedState.Changed Then

                    ParaSend(49) = DevicePara(i).Value Mod 256
                    Dim HighBytes As Integer = DevicePara(i).Value \ 256
                    ParaSend(50) = HighBytes Mod 256
                    HighBytes = HighBytes \ 256
                    ParaSend(51) = HighBytes Mod 256
                    ParaSend(52) = HighBytes \ 256

                End If

                i = ParaNames.TherapyTime

                If DevicePara(i).Changed = ParaChangedState.Changed Then

                    ParaSend(53) = DevicePara(i).Value Mod 256
                    Dim HighBytes As Integer = DevicePara(i).Value \ 256
                    ParaSend(54) = HighBytes Mod 256
                    HighBytes = HighBytes \ 256
                    ParaSend(55) = HighBytes Mod 256
                    ParaSend(56) = HighBytes \ 256

                End If

                i = ParaNames.BlowerCycle

                If DevicePara(i).Changed = ParaChangedState.Changed Then

                    ParaSend(65) = DevicePara(i).Value Mod 256
                    Dim HighBytes As Integer = DevicePara(i).Value \ 256
                    ParaSend(66) = HighBytes Mod 256
                    HighBytes = HighBytes \ 256
                    ParaSend(67) = HighBytes Mod 256
                    ParaSend(68) = HighBytes \ 256

                End If

                i = ParaNames.FilterCycle

                If DevicePara(i).Changed = ParaChangedState.Changed Then

                    ParaSend(69) = DevicePara(i).Value Mod 256
                    Dim HighBytes As Integer = DevicePara(i).Value \ 256
                    ParaSend(70) = HighBytes Mod 256
                    HighBytes = HighBytes \ 256
                    ParaSend(71) = HighBytes Mod 256
                    ParaSend(72) = HighBytes \ 256

                End If

                i = ParaNames.StandByServiceTime

                If DevicePara(i).Changed = ParaChangedState.Changed Then

                    ParaSend(145) = DevicePara(i).Value Mod 256
                    Dim HighBytes As Integer = DevicePara(i).Value \ 256
                    ParaSend(146) = HighBytes Mod 256
                    HighBytes = HighBytes \ 256
                    ParaSend(147) = HighBytes Mod 256
                    ParaSend(148) = HighBytes \ 256

                End If

                i = ParaNames.BlowerServiceTime

                If DevicePara(i).Changed = ParaChangedState.Changed Then

                    ParaSend(149) = DevicePara(i).Value Mod 256
                    Dim HighBytes As Integer = DevicePara(i).Value \ 256
                    ParaSend(150) = HighBytes Mod 256
                    HighBytes = HighBytes \ 256
                    ParaSend(151) = HighBytes Mod 256
                    ParaSend(152) = HighBytes \ 256

                End If

                ' The serial number is encoded here only while the service panel on the
                ' times/counters form is visible. The PHTController branch below encodes it again
                ' without that check.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then

                    i = ParaNames.SerialNumber

                    If DevicePara(i).Changed = "1" Then

                        ' The serial number fills exactly 32 bytes, 113 to 144, one character code
                        ' per byte. Longer text is cut off after 32 characters, and shorter text
                        ' is padded with zeros. For example, "AB12" gives four character bytes
                        ' followed by 28 zeros.
                        Dim ByteIndex As Long = 113

                        SerialNumberText = DevicePara(i).Value

                        Do While ByteIndex < 145

                            If Len(SerialNumberText) > 0 Then

                                ParaSend(ByteIndex) = Asc(Left(SerialNumberText, 1))
                                SerialNumberText = Mid(SerialNumberText, 2)

                            Else

                                ParaSend(ByteIndex) = 0

                            End If

                            ByteIndex += 1

                        Loop

                    End If


                End If

                ' The menu-type fields are handed to saveRCIParameter on every call in controller
                ' mode, whether or not they changed. WriteParaSend makes the same two calls.
                saveRCIParameter(ParaNames.MenuType, ParaSend)
                saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                ' This nested block is reached only when the outer ServiceMode test also passed.
                ' It adds the single-byte display and storage flags at 16 to 20 and the counters
                ' at 61-64, 73-76 and 77-80.
                If ServiceMode = ServiceModes.PHTController Then

                    i = ParaNames.DisplayIntro

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(16) = DevicePara(i).Value

                    End If

                    i = ParaNames.DisplaySWVersion

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(17) = DevicePara(i).Value

                    End If

                    i = ParaNames.DisplayTherapy

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(18) = DevicePara(i).Value

                    End If

                    i = ParaNames.EEPROMStorage

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(19) = DevicePara(i).Value

                    End If

                    i = ParaNames.DisplayParameter

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(20) = DevicePara(i).Value

                    End If

                    i = ParaNames.StandByCycle

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(61) = DevicePara(i).Value Mod 256
                        Dim HighBytes As Integer = DevicePara(i).Value \ 256
                        ParaSend(62) = HighBytes Mod 256
                        HighBytes = HighBytes \ 256
                        ParaSend(63) = HighBytes Mod 256
                        ParaSend(64) = HighBytes \ 256

                    End If

                    i = ParaNames.StandByRealTime

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(73) = DevicePara(i).Value Mod 256
                        Dim HighBytes As Integer = DevicePara(i).Value \ 256
                        ParaSend(74) = HighBytes Mod 256
                        HighBytes = HighBytes \ 256
                        ParaSend(75) = HighBytes Mod 256
                        ParaSend(76) = HighBytes \ 256

                    End If

                    i = ParaNames.BlowerRealTime

                    If DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(77) = DevicePara(i).Value Mod 256
                        Dim HighBytes As Integer = DevicePara(i).Value \ 256
                        ParaSend(78) = HighBytes Mod 256
                        HighBytes = HighBytes \ 256
                        ParaSend(79) = HighBytes Mod 256
                        ParaSend(80) = HighBytes \ 256

                    End If

                    i = ParaNames.SerialNumber

                    ' The serial number is written again here regardless of panel visibility, into
                    ' the same 32 bytes with the same zero padding as the earlier block.
                    If DevicePara(i).Changed = "1" Then

                        Dim ByteIndex As Long = 113

                        SerialNumberText = DevicePara(i).Value

                        Do While ByteIndex < 145

                            If Len(SerialNumberText) > 0 Then

                                ParaSend(ByteIndex) = Asc(Left(SerialNumberText, 1))
                                SerialNumberText = Mid(SerialNumberText, 2)

                            Else

                                ParaSend(ByteIndex) = 0

                            End If

                            ByteIndex += 1

                        Loop

                    End If

                End If

            End If

        Catch ex As Exception

            If Debugvar Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Sub

    ''' <summary>
    ''' Decodes a raw parameter block into DevicePara. Single bytes map one-to-one, pressures are
    ''' two-byte little-endian and counters four-byte little-endian. Afterwards every entry's Saved
    ''' is set to its Value, so the block becomes the new baseline. When werks is 99, the wear
    ''' counters, service times and intro text keep their current values.
    ''' </summary>
    Public Overrides Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData As Byte())

        ' werks == 99 -> Read PM (Device Parameters)
        ' werks == else -> Read FS (After factory settings for setting default parameters)

        Dim IntroChar As String
        Dim ByteValue As Long
        Dim CounterByte As Integer
        Dim ByteIndex As Integer

        Dim ParaData As Byte()

        Try
            ParaData = ParameterRawData

            ' Byte 0 and byte 4 are skipped when decoding the clock. They are the fixed-value
            ' positions the encoders fill with 0 and &HFF.
            DevicePara(ParaNames.TimeSecond).Value = ParaData(1)
            DevicePara(ParaNames.TimeMinute).Value = ParaData(2)
            DevicePara(ParaNames.TimeHour).Value = ParaData(3)
            DevicePara(ParaNames.DateDay).Value = ParaData(5)
            DevicePara(ParaNames.DateMonth).Value = ParaData(6)
            DevicePara(ParaNames.DateYear).Value = ParaData(7)
            ' Resetting TotalSecondCounter and calling updateTime keep the displayed clock in step
            ' with the time just read. The form timer is restarted only while Online.
            prFrmTimesCounters.TotalSecondCounter = 0

            DeviceModel.getInstance().CurrentDevice.updateTime()

            If Online Then prFrmTimesCounters.TimerNow.Enabled = True

            DevicePara(ParaNames.Language).Value = ParaData(8)
            DevicePara(ParaNames.Mode).Value = ParaData(9)
            DevicePara(ParaNames.AutoState).Value = ParaData(10)
            DevicePara(ParaNames.MaskTestTime).Value = ParaData(11)
            DevicePara(ParaNames.SoftStartTime).Value = ParaData(12)
            DevicePara(ParaNames.HeatingStep).Value = ParaData(13)
            DevicePara(ParaNames.LCD).Value = ParaData(14)
            DevicePara(ParaNames.BlowerState).Value = ParaData(15)
            DevicePara(ParaNames.DisplayIntro).Value = ParaData(16)
            DevicePara(ParaNames.DisplaySWVersion).Value = ParaData(17)
            DevicePara(ParaNames.DisplayTherapy).Value = ParaData(18)
            DevicePara(ParaNames.EEPROMStorage).Value = ParaData(19)
            DevicePara(ParaNames.DisplayParameter).Value = ParaData(20)
            DevicePara(ParaNames.AutoTime).Value = ParaData(21)

            ' AutoTime is capped at 10 on input, so an erased byte of 255 shows up as 10 rather
            ' than an out-of-range value.
            If DevicePara(ParaNames.AutoTime).Value > 10 Then DevicePara(ParaNames.AutoTime).Value = 10

            DevicePara(ParaNames.MaskAlarmTime).Value = ParaData(22)
            DevicePara(ParaNames.AlarmClockSlumber).Value = ParaData(23)
            DevicePara(ParaNames.PressStep).Value = ParaData(24)
            ' Two-byte values are rebuilt as high*256 + low, with the high byte at the later
            ' index. For example, bytes 232 and 3 give 3*256 + 232 = 1000, the inverse of the Mod
            ' 256 / \ 256 split in WriteParaSend.
            DevicePara(ParaNames.PressCPAP).Value = ParaData(26)
            DevicePara(ParaNames.PressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value * 256 + ParaData(25)
            DevicePara(ParaNames.SoftPressCPAP).Value = ParaData(28)
            DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.SoftPressCPAP).Value * 256 + ParaData(27)
            DevicePara(ParaNames.MinPress).Value = ParaData(30)
            DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.MinPress).Value * 256 + ParaData(29)
            DevicePara(ParaNames.MaxPress).Value = ParaData(32)
            DevicePara(ParaNames.MaxPress).Value = DevicePara(ParaNames.MaxPress).Value * 256 + ParaData(31)
            DevicePara(ParaNames.StartPress).Value = ParaData(34)
            DevicePara(ParaNames.StartPress).Value = DevicePara(ParaNames.StartPress).Value * 256 + ParaData(33)

            DevicePara(ParaNames.SoftPressAPAP).Value = ParaData(36)
            DevicePara(ParaNames.SoftPressAPAP).Value = DevicePara(ParaNames.SoftPressAPAP).Value * 256 + ParaData(35)

            ' PIN state and code are decoded by a shared helper from the whole block.
            ' WriteParaSend encodes them itself into bytes 37 and 38.
            DevicePara(ParaNames.PinState).Value = devicedef.DeviceParameters.getPinState(ParaData)
            DevicePara(ParaNames.PinCode).Value = devicedef.DeviceParameters.getPinCode(ParaData)

            DevicePara(ParaNames.AlarmClockState).Value = ParaData(39) \ 128
            DevicePara(ParaNames.AlarmClockMinute).Value = ParaData(39) Mod 128
            DevicePara(ParaNames.AlarmClockHour).Value = ParaData(40)

            DevicePara(ParaNames.AutoPress).Value = ParaData(42)
            DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress).Value * 256 + ParaData(41)

            DevicePara(ParaNames.MaskAlarmPress).Value = ParaData(44)
            DevicePara(ParaNames.MaskAlarmPress).Value = DevicePara(ParaNames.MaskAlarmPress).Value * 256 + ParaData(43)

            ' A stored mask-alarm pressure of 0 means the alarm is off. The state becomes 0 and
            ' the pressure shown to the user is replaced by 300. WriteParaSend reverses this by
            ' sending 0,0 whenever the state is 0.
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then

                DevicePara(ParaNames.MaskAlarmState).Value = 0
                DevicePara(ParaNames.MaskAlarmPress).Value = 300

            Else

                DevicePara(ParaNames.MaskAlarmState).Value = 1

            End If

            ' With werks 99 (the read-back after a factory write), the standby, blower, therapy
            ' and filter times and the standby cycle at bytes 45-64 are left as they were. Blower
            ' and filter cycles, real times and the language word are always decoded.
            If werks <> 99 Then

                DevicePara(ParaNames.StandByTime).Value = ParaData(45)

                CounterByte = ParaData(46)

                ' Each counter is accumulated byte by byte with weights 256, 65536 and 16777216.
                ' For example, bytes 112, 17, 1, 0 rebuild 70000.
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + CounterByte * 256

                CounterByte = ParaData(47)

                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + CounterByte * 65536.0

                CounterByte = ParaData(48)

                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + CounterByte * 16777216.0

                DevicePara(ParaNames.BlowerTime).Value = ParaData(49)

                CounterByte = ParaData(50)

                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + CounterByte * 256

                CounterByte = ParaData(51)

                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + CounterByte * 65536.0

                CounterByte = ParaData(52)

                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + CounterByte * 16777216.0

                DevicePara(ParaNames.TherapyTime).Value = ParaData(53)

                CounterByte = ParaData(54)

                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + CounterByte * 256

                CounterByte = ParaData(55)

                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + CounterByte * 65536.0

                CounterByte = ParaData(56)

                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + CounterByte * 16777216.0

                DevicePara(ParaNames.FilterTime).Value = ParaData(57)

                CounterByte = ParaData(58)

                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + CounterByte * 256

                CounterByte = ParaData(59)

                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + CounterByte * 65536.0

                CounterByte = ParaData(60)

                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + CounterByte * 16777216.0

                DevicePara(ParaNames.StandByCycle).Value = ParaData(61)

                CounterByte = ParaData(62)

                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + CounterByte * 256

                CounterByte = ParaData(63)

                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + CounterByte * 65536.0

                CounterByte = ParaData(64)

                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + CounterByte * 16777216.0

            End If

            DevicePara(ParaNames.BlowerCycle).Value = ParaData(65)

            CounterByte = ParaData(66)

            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + CounterByte * 256

            CounterByte = ParaData(67)

            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + CounterByte * 65536.0

            CounterByte = ParaData(68)

            ' The top byte is staged in a Long before it is added. Its weight is 16777216, so a
            ' top byte of 128 or more already exceeds the Integer range.
            ByteValue = CounterByte * 16777216.0

            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + ByteValue

            DevicePara(ParaNames.FilterCycle).Value = ParaData(69)

            CounterByte = ParaData(70)

            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + CounterByte * 256

            CounterByte = ParaData(71)

            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + CounterByte * 65536.0

            CounterByte = ParaData(72)

            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + CounterByte * 16777216.0

            If werks <> 99 Then

                DevicePara(ParaNames.StandByServiceTime).Value = ParaData(145)

                CounterByte = ParaData(146)

                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + CounterByte * 256

                CounterByte = ParaData(147)

                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + CounterByte * 65536.0

                CounterByte = ParaData(148)

                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + CounterByte * 16777216.0

                DevicePara(ParaNames.BlowerServiceTime).Value = ParaData(149)

                CounterByte = ParaData(150)

                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + CounterByte * 256

                CounterByte = ParaData(151)

                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + CounterByte * 65536.0

                CounterByte = ParaData(152)

                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + CounterByte * 16777216.0

            End If

            DevicePara(ParaNames.ExistingLanguage).Value = ParaData(153)

            CounterByte = ParaData(154)

            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + CounterByte * 256

            CounterByte = ParaData(155)

            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + CounterByte * 65536.0

            CounterByte = ParaData(156)

            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + CounterByte * 16777216.0

            ' The menu-type fields are decoded by the shared RCI helper, which receives the same
            ' block.
            initializeRCIParameter(ParaNames.MenuType, ParaData)
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaData)

            ' Byte 158 is the last index of the 0..158 buffer that IniParaSend allocates.
            DevicePara(ParaNames.FlexLevel).Value = ParaData(158)

            DevicePara(ParaNames.StandByRealTime).Value = ParaData(73)

            CounterByte = ParaData(74)

            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + CounterByte * 256

            CounterByte = ParaData(75)

            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + CounterByte * 65536.0

            CounterByte = ParaData(76)

            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + CounterByte * 16777216.0

            DevicePara(ParaNames.BlowerRealTime).Value = ParaData(77)

            CounterByte = ParaData(78)

            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + CounterByte * 256

            CounterByte = ParaData(79)

            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + CounterByte * 65536.0

            CounterByte = ParaData(80)

            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + CounterByte * 16777216.0

            ' The intro text is read only outside the werks 99 read-back. It is rebuilt from
            ' scratch, and its Saved value is set right after the loop.
            If werks <> 99 Then

                ByteIndex = 81

                DevicePara(ParaNames.IntroText).Value = ""

                ' Reading stops at the first 0 or &HFF byte or after 32 bytes (81 to 112), so an
                ' erased or zero-filled area decodes to an empty string.
                Do While ByteIndex < 113 And (ParaData(ByteIndex) <> 0) And (ParaData(ByteIndex) <> &HFF)

                    ByteValue = ParaData(ByteIndex)

                    ' Seven device byte codes are translated to specific characters, and every
                    ' other byte is taken as its own character code. WriteParaSend applies the
                    ' inverse pairs, 228 to 132, 196 to 142 and so on, when encoding.
                    Select Case ByteValue

                        Case 132
                            IntroChar = Chr(&HE4) 'a-Umlaut

                        Case 142
                            IntroChar = Chr(&HC4) 'A-Umlaut

                        Case 129
                            IntroChar = Chr(&HFC) 'u-Umlaut

                        Case 154
                            IntroChar = Chr(&HDC) 'U-Umlaut

                        Case 148
                            IntroChar = Chr(&HF6) 'o-Umlaut

                        Case 153
                            IntroChar = Chr(&HD6) 'O-Umlaut

                        Case 224
                            IntroChar = Chr(&HDF) 'ss

                        Case Else
                            IntroChar = Chr(ParaData(ByteIndex))

                    End Select

                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & IntroChar

                    ByteIndex += 1

                Loop

                DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value

            End If

            DevicePara(ParaNames.SerialNumber).Value = ""

            ByteIndex = 113

            ' Unlike the intro text, the serial number always decodes to 32 characters. Each 0 or
            ' &HFF byte becomes a space, so trailing padding shows as spaces rather than
            ' shortening the string.
            Do While ByteIndex < 145

                If (ParaData(ByteIndex) <> 0) And (ParaData(ByteIndex) <> &HFF) Then

                    DevicePara(ParaNames.SerialNumber).Value &= Chr(ParaData(ByteIndex))

                Else

                    DevicePara(ParaNames.SerialNumber).Value &= " "

                End If

                ByteIndex += 1

            Loop

            ' This marks every entry as saved with its freshly read value, including the ones
            ' werks 99 left untouched. The Changed flags themselves are not reset here.
            For ByteIndex = 0 To UBound(DevicePara)

                DevicePara(ByteIndex).Saved = DevicePara(ByteIndex).Value

            Next

        Catch ex As Exception

            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Sub

    ''' <summary>
    ''' Clears PatientData and returns the fixed code 2 without talking to the device.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer

        PatientData = Nothing


        Return 2

    End Function

    ''' <summary>
    ''' Returns the same three-byte array whatever CMD is. SendFactorySettings passes the result to
    ''' WriteData as the block identifier.
    ''' </summary>
    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()

        Dim result(2) As Byte

        Try
            '=4.
            result(0) = 61
            result(1) = 52
            result(2) = 46

            Return result

        Catch ex As Exception

            If Debugvar Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Function

    ''' <summary>
    ''' Reallocates ParaSend as 159 bytes (indexes 0 to &amp;H9E) and pre-fills it so that unchanged
    ''' fields carry filler values. It must run before WriteParaSend and WriteServiceParaSend,
    ''' because ReDim discards anything they wrote earlier.
    ''' </summary>
    Public Overrides Sub IniParaSend()

        Dim i As Long

        Dim rangeTo As Long

        Try
            rangeTo = &H9E
            ReDim ParaSend(rangeTo)

            For i = 0 To &H2C

                ParaSend(i) = &HFF

            Next

            ' Between 45 and 80, every index divisible by 4 (48, 52, ..., 80) gets &H7F instead of
            ' &HFF. These are exactly the highest bytes of the four-byte counters that start at
            ' 45, 49, 53 and so on.
            For i = &H2D To &H50

                If i Mod 4 = 0 Then

                    ParaSend(i) = &H7F

                Else

                    ParaSend(i) = &HFF

                End If

            Next

            For i = &H51 To &H90

                ParaSend(i) = &HFF

            Next

            ' The same rule applies from 145 to 158, giving &H7F at 148, 152 and 156. These are
            ' the top bytes of the service times and the language word. Index 158 is not divisible
            ' by 4 and stays &HFF.
            For i = &H91 To rangeTo

                If i Mod 4 = 0 Then

                    ParaSend(i) = &H7F

                Else

                    ParaSend(i) = &HFF

                End If

            Next


        Catch ex As Exception

            If Debugvar Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Sub

    ''' <summary>
    ''' Encodes user-editable therapy settings into ParaSend. Each field is written only when its
    ''' entry is Changed, except the pressure group, which is written as a whole. Call it after
    ''' IniParaSend.
    ''' </summary>
    Public Overrides Sub WriteParaSend()

        Dim PressureChanged As Boolean
        Dim i As Long
        Dim ByteIndex As Long

        Dim IntroText As String
        Dim CharCode As Byte

        Try

            PressureChanged = False

            ' The mode and all six pressures form one group. A change to any of them rewrites
            ' bytes 9 and 25 to 36 together, so the device always receives a consistent set.
            For i = 0 To UBound(DevicePara)

                Select Case i

                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP

                        If DevicePara(i).Changed = ParaChangedState.Changed Then PressureChanged = True

                End Select

            Next

            ' Each pressure is split low byte first. For example, 1000 gives 232 then 3.
            If PressureChanged Then

                ParaSend(9) = DevicePara(ParaNames.Mode).Value
                ParaSend(25) = DevicePara(ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = DevicePara(ParaNames.PressCPAP).Value \ 256
                ParaSend(27) = DevicePara(ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = DevicePara(ParaNames.SoftPressCPAP).Value \ 256
                ParaSend(29) = DevicePara(ParaNames.MinPress).Value Mod 256
                ParaSend(30) = DevicePara(ParaNames.MinPress).Value \ 256
                ParaSend(31) = DevicePara(ParaNames.MaxPress).Value Mod 256
                ParaSend(32) = DevicePara(ParaNames.MaxPress).Value \ 256
                ParaSend(33) = DevicePara(ParaNames.StartPress).Value Mod 256
                ParaSend(34) = DevicePara(ParaNames.StartPress).Value \ 256
                ParaSend(35) = DevicePara(ParaNames.SoftPressAPAP).Value Mod 256
                ParaSend(36) = DevicePara(ParaNames.SoftPressAPAP).Value \ 256

            End If

            If DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed Then

                ParaSend(8) = DevicePara(ParaNames.Language).Value

            End If

            If DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then

                ParaSend(10) = DevicePara(ParaNames.AutoState).Value

            End If

            If DevicePara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then

                ParaSend(11) = DevicePara(ParaNames.MaskTestTime).Value

            End If

            If DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then

                ParaSend(12) = DevicePara(ParaNames.SoftStartTime).Value

            End If

            If DevicePara(ParaNames.HeatingStep).Changed = ParaChangedState.Changed Then

                ParaSend(13) = DevicePara(ParaNames.HeatingStep).Value

            End If

            If DevicePara(ParaNames.AutoTime).Changed = ParaChangedState.Changed Then

                ParaSend(21) = DevicePara(ParaNames.AutoTime).Value

            End If

            If DevicePara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then

                ParaSend(22) = DevicePara(ParaNames.MaskAlarmTime).Value

            End If

            If DevicePara(ParaNames.PressStep).Changed = ParaChangedState.Changed Then

                ParaSend(24) = DevicePara(ParaNames.PressStep).Value

            End If

            If DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.PinState).Changed = ParaChangedState.Changed Then

                ' Byte 38 carries the PIN code's high byte plus 64 when PinState is 0. For
                ' example, code 300 with state 0 gives byte 37 = 44 and byte 38 = 1 + 64 = 65,
                ' while state 1 adds nothing.
                ParaSend(37) = DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = DevicePara(ParaNames.PinCode).Value \ 256
                ParaSend(38) = ParaSend(38) + (1 - DevicePara(ParaNames.PinState).Value) * 64

            End If

            If DevicePara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then

                ParaSend(41) = DevicePara(ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = DevicePara(ParaNames.AutoPress).Value \ 256

            End If

            If DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then

                ' A disabled mask alarm is sent as pressure 0,0 whatever pressure value is held.
                ' This matches the decoding rule in WriteDeviceParameters.
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then

                    ParaSend(43) = 0
                    ParaSend(44) = 0

                Else

                    ParaSend(43) = DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = DevicePara(ParaNames.MaskAlarmPress).Value \ 256

                End If

            End If

            If DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then

                ' Only the first CRLF pair is removed, using the 1-based position from InStr. "AB"
                ' & vbCrLf & "CD" gives position 3, Left(...,2) = "AB" and Mid(...,5) = "CD", so
                ' the result is "ABCD". Any later line break stays in the text.
                ByteIndex = InStr(DevicePara(ParaNames.IntroText).Value, vbCrLf)


                If ByteIndex = 0 Then

                    IntroText = DevicePara(ParaNames.IntroText).Value

                Else

                    IntroText = Left(DevicePara(ParaNames.IntroText).Value, ByteIndex - 1)
                    IntroText = IntroText + Mid(DevicePara(ParaNames.IntroText).Value, ByteIndex + 2)

                End If

                ByteIndex = 81

                ' The intro text occupies 32 bytes, 81 to 112. Extra characters are dropped and
                ' the rest is zero-filled, which also ends the text for the decoder.
                Do While ByteIndex < 113

                    If Len(IntroText) > 0 Then

                        ParaSend(ByteIndex) = Asc(Left(IntroText, 1))

                        CharCode = ParaSend(ByteIndex)

                        ' This maps the seven character codes from Asc back to the device codes
                        ' that WriteDeviceParameters decodes: 228 to 132, 196 to 142, 252 to 129,
                        ' 220 to 154, 246 to 148, 214 to 153 and 223 to 224.
                        Select Case CharCode

                            Case 228
                                ParaSend(ByteIndex) = 132

                            Case 196
                                ParaSend(ByteIndex) = 142

                            Case 252
                                ParaSend(ByteIndex) = 129

                            Case 220
                                ParaSend(ByteIndex) = 154

                            Case 246
                                ParaSend(ByteIndex) = 148

                            Case 214
                                ParaSend(ByteIndex) = 153

                            Case 223
                                ParaSend(ByteIndex) = 224

                        End Select

                        IntroText = Mid(IntroText, 2)

                    Else

                        ParaSend(ByteIndex) = 0

                    End If

                    ByteIndex += 1

                Loop

            End If

            If DevicePara(ParaNames.ExistingLanguage).Changed = ParaChangedState.Changed Then

                ' When the language entry is Changed, the four-byte field gets the constant
                ' 2,0,0,0 rather than the entry's own value.
                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0

            End If

            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            If DevicePara(ParaNames.FlexLevel).Changed = ParaChangedState.Changed Then

                ParaSend(158) = DevicePara(ParaNames.FlexLevel).Value

            End If

        Catch ex As Exception

            If Debugvar Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Sub

    ''' <summary>
    ''' Resets every factory-flagged parameter to its default, builds the full buffer and stamps it
    ''' with the PC clock. It writes the buffer with command &amp;H10, then reads the block back
    ''' with command &amp;H0. It decodes the reply without touching counters or intro text and
    ''' checks that each factory parameter now equals its default. Finally it polls realtime data
    ''' and refreshes the three views.
    ''' </summary>
    Public Overrides Sub SendFactorySettings()

        Dim result As Integer

        Dim TimePart As Integer
        Dim i As Integer

        Dim ErrorFlag As Boolean

        Dim ProgressComment As String

        Try

            ' Marking the defaults as Changed is what makes the encoders below include them. The
            ' verification loop later relies on the same flags to pick the parameters to compare.
            For i = 0 To UBound(DevicePara)

                If DevicePara(i).Factory Then

                    DevicePara(i).Changed = ParaChangedState.Changed
                    DevicePara(i).Value = DevicePara(i).Def

                End If

            Next

            ' The order matters. IniParaSend reallocates the buffer, then the two encoders
            ' overwrite the changed fields, then the clock bytes below overwrite whatever the
            ' date/time entries put there.
            IniParaSend()
            WriteParaSend()

            WriteServiceParaSend()

            ' The device clock is set from a single Now snapshot, so all parts belong to the same
            ' instant. The year again keeps only its last two digits.
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            TimePart = DateAndTime.Second(dtNow)
            ParaSend(1) = TimePart
            TimePart = DateAndTime.Minute(dtNow)
            ParaSend(2) = TimePart
            TimePart = DateAndTime.Hour(dtNow)
            ParaSend(3) = TimePart
            ParaSend(4) = &HFF
            TimePart = DateAndTime.Day(dtNow)
            ParaSend(5) = TimePart
            TimePart = DateAndTime.Month(dtNow)
            ParaSend(6) = TimePart
            TimePart = DateAndTime.Year(dtNow)
            TimePart = TimePart Mod 100
            ParaSend(7) = TimePart

            ' A non-zero result reports the error code to the user but does not stop the method.
            ' It still attempts the read-back, so only one message is shown if both steps fail.
            result = DeviceModel.getInstance().PortCommunication.WriteData(&H10, ParaSend, prDeviceHandle.GetBlockNumber(16))

            ErrorFlag = False

            If result <> 0 Then

                MsgBox(PRFrmMain.IniLng(4) & result & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProgName)

                ErrorFlag = True

            End If

            Threading.Thread.Sleep(50)

            ProgressComment = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")

            ChangeProgressComment(ProgressComment)

            ' The read-back failure message uses code 1070 and is suppressed when the write
            ' already reported an error. Either failure ends the method before any decoding.
            If DeviceModel.getInstance().PortCommunication.ReadData(&H0, RCISubCommand.EMPTY_COMMAND) <> 0 Then

                If Not ErrorFlag Then MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProgName)

                ErrorFlag = True

            End If

            If ErrorFlag Then Exit Sub

            DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data
            ' Decoding with werks 99 updates only the settings, so the comparison below never sees
            ' wear counters or the intro text change.
            WriteDeviceParameters(99, DeviceModel.getInstance.PortCommunication.Data)

            'CheckDeviceParameters

            If Not PlausibilityPara() Then

                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProgName)

            End If

            ' Each factory parameter still flagged Changed is compared with its default. A match
            ' clears the flag. A mismatch keeps it and sets ErrorFlag, except for index 18, which
            ' never raises the error. ErrorFlag is known to be False on entry here because of the
            ' early exit above.
            For i = 0 To UBound(DevicePara)

                If (DevicePara(i).Changed = ParaChangedState.Changed) And (DevicePara(i).Factory) Then

                    If DevicePara(i).Def = DevicePara(i).Value Then

                        DevicePara(i).Changed = ParaChangedState.NotChanged

                    Else

                        If i <> 18 Then

                            ErrorFlag = True

                            DevicePara(i).Changed = ParaChangedState.Changed

                        End If

                    End If

                End If

            Next

            ' One summary message with code 1080 covers all mismatched parameters. The Changed
            ' flags left set show which ones differ.
            If ErrorFlag Then MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProgName)

            i = 0

            ' Or does not short-circuit, so GetRealtimeDataRCI runs even when the counter test
            ' is already true. With i rising from 0 to 3 that gives at most four
            ' attempts, and the loop ends early on the first True.
            Do Until GetRealtimeDataRCI() Or i > 2

                i += 1

            Loop

            ' The three views are refreshed even when verification failed, so they show the values
            ' actually read back.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception

            If Debugvar Then ErrorMessage("SendFactorySettings, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Sub

    ''' <summary>
    ''' Copies each changed patient parameter's Value into Saved and clears its flag, then rebuilds
    ''' and encodes the patient send buffer. The Function declares no return type and contains no
    ''' Return, so it gives back Nothing.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked()

        Dim i As Integer

        Try

            ' PatDataSave starts True and is set False as soon as one parameter was changed, so it
            ' ends True only when nothing had changed.
            PatDataSave = True

            For i = 0 To UBound(PatientPara)

                If PatientPara(i).Changed = ParaChangedState.Changed Then

                    PatientPara(i).Saved = PatientPara(i).Value
                    PatDataSave = False
                    PatientPara(i).Changed = ParaChangedState.NotChanged

                End If

            Next

            DesignView(prFrmPatient)

            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()

        Catch ex As Exception

            If Debugvar Then ErrorMessage("AcceptPatientDataClicked, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Function

    ''' <summary>
    ''' Gets or sets the PrRealTimeData value using the specified indexes.
    ''' </summary>
    ''' <param name="index1">Identifies which index location from Realtimedata to return (TYPE, System.Int32).</param>
    ''' <param name="index2">Identifies which index location from Realtimedata to return (TYPE, System.Int32).</param>
    ''' <returns>The value at the specified index locations.</returns>
    Default Public Property PrRealTimeData(ByVal index1 As Integer, ByVal index2 As Integer) As Object
        Get
            ' Indexes go straight to the inherited RealTimeData array. With the shape set in the
            ' constructor, index1 must be 0 to 21 and index2 must be 0.
            Return RealTimeData(index1, index2)
        End Get
        Set(ByVal value As Object)
            RealTimeData(index1, index2) = value
        End Set
    End Property

End Class
