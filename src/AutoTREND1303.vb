' Translates between the device's raw parameter block and the shared `Device.DevicePara` table, in
' both directions. `WriteDeviceParameters` decodes a block read from the port into parameter
' values and marks every value as saved. `IniParaSend` fills the outgoing `ParaSend` buffer with
' filler bytes. `WriteParaSend` and `WriteServiceParaSend` then overwrite only the byte groups
' whose parameters are flagged Changed, so these two must run after `IniParaSend`.
' `SendFactorySettings` runs that whole cycle end to end: reset to defaults, build the buffer,
' write it with command 16, read it back with command &H0, decode it and compare it. Multi-byte
' values are stored low byte first throughout.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

''' <summary>
''' Device handler built on `AutoCPAP`; every method here reads or writes the shared `Device` arrays
''' and the inherited `ParaSend` buffer rather than keeping its own state.
''' </summary>
Public Class AutoTREND1303
    Inherits AutoCPAP
    ''' <summary>
    ''' Sets up the inherited fields this device uses; the base constructor runs first, so the
    ''' values set here replace whatever it assigned.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me.Bound = 157
        ' Sizes the real-time table to 22 rows by one column, indexes 0 to 21 by 0, so anything
        ' read through `PrRealTimeData` must stay in those bounds.
        ReDim Device.RealTimeData(21, 0)
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' Default indexed property, so `handler(i, j)` reads and writes `Device.RealTimeData(i, j)`
    ''' directly, with no copy or range check of its own.
    ''' </summary>
    Default Public Overloads Property PrRealTimeData(ByVal index1 As Integer, ByVal index2 As Integer) As Object
        Get
            PrRealTimeData = Device.RealTimeData(index1, index2)
        End Get
        Set(ByVal Value As Object)
            Device.RealTimeData(index1, index2) = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns 1 if any of bits 2 to 5 of Data(2) from command &amp;H40 is set, 0 if none is, and
    ''' -1 if the read fails or an exception is caught.
    ''' </summary>
    Function CheckDevicePower() As Integer

        Dim PowerBits(7) As Byte
        Dim p As Integer
        Dim rc As Integer
        Dim Data() As Byte

        Try

            ' A return code of 0 is the only case treated as a successful read; any other code
            ' skips the bit test and yields -1.
            rc = ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.ReadData(&H40, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND)
            Data = ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.Data

            If rc = 0 Then
                ' Splits Data(2) into bits, lowest first, so PowerBits(p) is bit p. Example: &H14 sets
                ' PowerBits(2) and PowerBits(4), giving 1; &H41 sets only bits 0 and 6, giving 0. The loop
                ' divides Data(2) down to 0.
                For p = 0 To 7
                    PowerBits(p) = Data(2) Mod 2
                    Data(2) = Data(2) \ 2
                Next p
                ' Bits 0, 1, 6 and 7 are split out but never looked at, so only the middle four
                ' bits decide the result.
                If PowerBits(2) = 1 Or PowerBits(3) = 1 Or PowerBits(4) = 1 Or PowerBits(5) = 1 Then
                    CheckDevicePower = 1
                Else
                    CheckDevicePower = 0
                End If
            Else
                CheckDevicePower = -1
            End If

        Catch ex As Exception
            CheckDevicePower = -1
            If Debugvar = True Then ErrorMessage("CheckDevicePower, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Adds the clock, alarm clock, counters and serial number to `ParaSend`. Each group is written
    ''' only when its parameter is flagged Changed, so unchanged groups keep the filler bytes from
    ''' `IniParaSend`. The deeper counters need a higher `ServiceMode`.
    ''' </summary>
    Overrides Sub WriteServiceParaSend()

        Dim a As Long
        Dim i As Integer
        Dim tmp As Integer
        Dim s As String

        Try

            ' `FilterTime` is written in every service mode, unlike the counters further down,
            ' which sit behind the `ServiceMode` check.
            i = ParaNames.FilterTime
            If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                ' Splits the value into four bytes, low byte first. Example: 70000 gives 70000 Mod
                ' 256 = 112, then 273 Mod 256 = 17, then 1 Mod 256 = 1, then 0, so bytes 57 to 60
                ' are 112, 17, 1, 0.
                ParaSend(57) = CInt(Device.DevicePara(i).Value Mod 256)
                tmp = Device.DevicePara(i).Value \ 256
                ParaSend(58) = tmp Mod 256
                tmp = tmp \ 256
                ParaSend(59) = tmp Mod 256
                ParaSend(60) = tmp \ 256
            End If

            ' State, minute and hour are written together if any one of them changed, because
            ' state and minute share byte 39.
            If Device.DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then
                ' The state goes into the top bit and the minute into the low seven bits. Example:
                ' state 1, minute 30 gives 128 + 30 = 158, which `WriteDeviceParameters` splits
                ' back with \ 128 and Mod 128.
                ParaSend(39) = CInt(Device.DevicePara(ParaNames.AlarmClockState).Value * 128 + Device.DevicePara(ParaNames.AlarmClockMinute).Value)
                ParaSend(40) = CInt(Device.DevicePara(ParaNames.AlarmClockHour).Value)
            End If

            If Device.DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then
                ParaSend(23) = CInt(Device.DevicePara(ParaNames.AlarmClockSlumber).Value)
            End If

            ' A change to any of minute, hour, day, month or year rewrites the whole clock group,
            ' seconds included. A change to `TimeSecond` alone does not trigger it.
            If Device.DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                ParaSend(0) = 0
                ParaSend(1) = Device.DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = Device.DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = Device.DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = 255
                ParaSend(5) = Device.DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = Device.DevicePara(ParaNames.DateMonth).Value
                tmp = Device.DevicePara(ParaNames.DateYear).Value
                ' Only the last two decimal digits of the year fit the device field, and
                ' `WriteDeviceParameters` stores that byte back into `DateYear` unchanged.
                tmp = tmp Mod 100
                ParaSend(7) = tmp
            End If

            ' This relies on the ordering of the `ServiceModes` values: every mode at or above
            ' `CONTROLLER` may write the usage and service counters below.
            If ServiceMode >= ServiceModes.CONTROLLER Then

                ' Each counter uses the same four-byte, low-first layout as `FilterTime`. The
                ' slots are 45-48, 49-52, 53-56, 65-68, 69-72, 145-148 and 149-152, and they match
                ' the offsets `WriteDeviceParameters` reads.
                i = ParaNames.StandByTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(45) = CInt(Device.DevicePara(i).Value Mod 256)
                    tmp = Device.DevicePara(i).Value \ 256
                    ParaSend(46) = tmp Mod 256
                    tmp = tmp \ 256
                    ParaSend(47) = tmp Mod 256
                    ParaSend(48) = tmp \ 256
                End If

                i = ParaNames.BlowerTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(49) = CInt(Device.DevicePara(i).Value Mod 256)
                    tmp = Device.DevicePara(i).Value \ 256
                    ParaSend(50) = tmp Mod 256
                    tmp = tmp \ 256
                    ParaSend(51) = tmp Mod 256
                    ParaSend(52) = tmp \ 256
                End If

                i = ParaNames.TherapyTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(53) = CInt(Device.DevicePara(i).Value Mod 256)
                    tmp = Device.DevicePara(i).Value \ 256
                    ParaSend(54) = tmp Mod 256
                    tmp = tmp \ 256
                    ParaSend(55) = tmp Mod 256
                    ParaSend(56) = tmp \ 256
                End If

                i = ParaNames.BlowerCycle
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(65) = CInt(Device.DevicePara(i).Value Mod 256)
                    tmp = Device.DevicePara(i).Value \ 256
                    ParaSend(66) = tmp Mod 256
                    tmp = tmp \ 256
                    ParaSend(67) = tmp Mod 256
                    ParaSend(68) = tmp \ 256
                End If

                i = ParaNames.FilterCycle
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(69) = CInt(Device.DevicePara(i).Value Mod 256)
                    tmp = Device.DevicePara(i).Value \ 256
                    ParaSend(70) = tmp Mod 256
                    tmp = tmp \ 256
                    ParaSend(71) = tmp Mod 256
                    ParaSend(72) = tmp \ 256
                End If

                i = ParaNames.StandByServiceTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(145) = CInt(Device.DevicePara(i).Value Mod 256)
                    tmp = Device.DevicePara(i).Value \ 256
                    ParaSend(146) = tmp Mod 256
                    tmp = tmp \ 256
                    ParaSend(147) = tmp Mod 256
                    ParaSend(148) = tmp \ 256
                End If

                i = ParaNames.BlowerServiceTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(149) = CInt(Device.DevicePara(i).Value Mod 256)
                    tmp = Device.DevicePara(i).Value \ 256
                    ParaSend(150) = tmp Mod 256
                    tmp = tmp \ 256
                    ParaSend(151) = tmp Mod 256
                    ParaSend(152) = tmp \ 256
                End If

                ' In this branch the serial number is written only while the serial-number panel
                ' on the times form is shown.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    i = ParaNames.SerialNumber
                    If Device.DevicePara(i).Changed = "1" Then
                        ' The serial number fills bytes 113 to 144, so 32 characters, one
                        ' character code each. Longer strings are cut at 32 and shorter ones are
                        ' padded with zero bytes.
                        a = 113
                        s = CStr(Device.DevicePara(i).Value)
                        While a < 145
                            If Len(s) > 0 Then
                                ParaSend(a) = Asc(Left(s, 1))
                                s = Mid(s, 2)
                            Else
                                ParaSend(a) = 0
                            End If
                            a = a + 1
                        End While
                    End If
                End If

                ' Both menu parameters are handed the same `ParaSend` buffer; `WriteParaSend`
                ' makes the same two calls, and `WriteDeviceParameters` reads them back through
                ' `initializeRCIParameter`.
                saveRCIParameter(ParaNames.MenuType, ParaSend)
                saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                ' Only in this exact mode are the display flags, the stand-by cycle and the
                ' real-time counters written; higher modes do not reach this block.
                If ServiceMode = ServiceModes.PHTController Then


                    ' Each display and storage flag occupies a single byte, 16 to 20, at the same
                    ' offsets `WriteDeviceParameters` reads.
                    i = ParaNames.DisplayIntro
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then ParaSend(16) = CInt(Device.DevicePara(i).Value)
                    i = ParaNames.DisplaySWVersion
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then ParaSend(17) = CInt(Device.DevicePara(i).Value)

                    i = ParaNames.DisplayTherapy
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then ParaSend(18) = CInt(Device.DevicePara(i).Value)

                    i = ParaNames.EEPROMStorage
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then ParaSend(19) = CInt(Device.DevicePara(i).Value)

                    i = ParaNames.DisplayParameter
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then ParaSend(20) = CInt(Device.DevicePara(i).Value)

                    ' `StandByCycle` (61-64) is writable only here, while `StandByRealTime`
                    ' (73-76) and `BlowerRealTime` (77-80) use the same four-byte layout.
                    i = ParaNames.StandByCycle
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(61) = CInt(Device.DevicePara(i).Value Mod 256)
                        tmp = Device.DevicePara(i).Value \ 256
                        ParaSend(62) = tmp Mod 256
                        tmp = tmp \ 256
                        ParaSend(63) = tmp Mod 256
                        ParaSend(64) = tmp \ 256
                    End If

                    i = ParaNames.StandByRealTime
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(73) = CInt(Device.DevicePara(i).Value Mod 256)
                        tmp = Device.DevicePara(i).Value \ 256
                        ParaSend(74) = tmp Mod 256
                        tmp = tmp \ 256
                        ParaSend(75) = tmp Mod 256
                        ParaSend(76) = tmp \ 256
                    End If

                    i = ParaNames.BlowerRealTime
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(77) = CInt(Device.DevicePara(i).Value Mod 256)
                        tmp = Device.DevicePara(i).Value \ 256
                        ParaSend(78) = tmp Mod 256
                        tmp = tmp \ 256
                        ParaSend(79) = tmp Mod 256
                        ParaSend(80) = tmp \ 256
                    End If

                    ' In this mode the serial number is written whether or not the panel is
                    ' visible, into the same bytes 113 to 144.
                    i = ParaNames.SerialNumber
                    If Device.DevicePara(i).Changed = "1" Then
                        a = 113
                        s = CStr(Device.DevicePara(i).Value)
                        While a < 145
                            If Len(s) > 0 Then
                                ParaSend(a) = Asc(Left(s, 1))
                                s = Mid(s, 2)
                            Else
                                ParaSend(a) = 0
                            End If
                            a = a + 1
                        End While
                    End If

                End If


            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Decodes a raw parameter block into `Device.DevicePara`, then copies every `Value` into
    ''' `Saved` so the table reads as unchanged. When `werks` is 99 the usage counters, service
    ''' counters, stand-by cycle and intro text are skipped and keep their current values.
    ''' </summary>
    Overrides Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)

        Dim IntroChar As String
        Dim p As Integer
        Dim tmp As Integer
        Dim Data() As Byte

        Try

            Data = ParameterRawData
            ' `Data(0)` and `Data(4)` are not read. The year is taken as the two-digit byte the
            ' device holds.
            Device.DevicePara(ParaNames.TimeSecond).Value = Data(1)
            Device.DevicePara(ParaNames.TimeMinute).Value = Data(2)
            Device.DevicePara(ParaNames.TimeHour).Value = Data(3)
            Device.DevicePara(ParaNames.DateDay).Value = Data(5)
            Device.DevicePara(ParaNames.DateMonth).Value = Data(6)
            Device.DevicePara(ParaNames.DateYear).Value = Data(7)
            ' Restarts the on-screen clock count from the time just read, before `updateTime`
            ' refreshes the current device's time.
            prFrmTimesCounters.TotalSecondCounter = 0
            DeviceModel.getInstance().CurrentDevice.updateTime()
            ' The running clock timer is started only while online.
            If CBool(Online) = True Then prFrmTimesCounters.TimerNow.Enabled = True
            ' Parameter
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
            ' Any stored `AutoTime` above 10 is clamped to 10; lower values pass through as read.
            If Device.DevicePara(ParaNames.AutoTime).Value > 10 Then Device.DevicePara(ParaNames.AutoTime).Value = 10
            Device.DevicePara(ParaNames.MaskAlarmTime).Value = Data(22)
            Device.DevicePara(ParaNames.AlarmClockSlumber).Value = Data(23)
            Device.DevicePara(ParaNames.PressStep).Value = Data(24)
            ' Two-byte values are high byte times 256 plus low byte. Example: `Data(25)` = 200 and
            ' `Data(26)` = 3 give 3 * 256 + 200 = 968. The same rule applies to pressures 27 to
            ' 36, `AutoPress` and `MaskAlarmPress`.
            Device.DevicePara(ParaNames.PressCPAP).Value = Data(26)
            Device.DevicePara(ParaNames.PressCPAP).Value = Device.DevicePara(ParaNames.PressCPAP).Value * 256 + Data(25)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Data(28)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Device.DevicePara(ParaNames.SoftPressCPAP).Value * 256 + Data(27)
            Device.DevicePara(ParaNames.MinPress).Value = Data(30)
            Device.DevicePara(ParaNames.MinPress).Value = Device.DevicePara(ParaNames.MinPress).Value * 256 + Data(29)
            Device.DevicePara(ParaNames.MaxPress).Value = Data(32)
            Device.DevicePara(ParaNames.MaxPress).Value = Device.DevicePara(ParaNames.MaxPress).Value * 256 + Data(31)
            Device.DevicePara(ParaNames.StartPress).Value = Data(34)
            Device.DevicePara(ParaNames.StartPress).Value = Device.DevicePara(ParaNames.StartPress).Value * 256 + Data(33)
            Device.DevicePara(ParaNames.SoftPressAPAP).Value = Data(36)
            Device.DevicePara(ParaNames.SoftPressAPAP).Value = Device.DevicePara(ParaNames.SoftPressAPAP).Value * 256 + Data(35)

            ' PIN state and code are pulled from the block by helpers rather than decoded inline;
            ' `WriteParaSend` packs them into bytes 37 and 38.
            Device.DevicePara(ParaNames.PinState).Value = DeviceParameters.getPinState(Data)
            Device.DevicePara(ParaNames.PinCode).Value = DeviceParameters.getPinCode(Data)

            ' This splits the combined byte written by `WriteServiceParaSend`. Example: 158 gives
            ' state 158 \ 128 = 1 and minute 158 Mod 128 = 30.
            Device.DevicePara(ParaNames.AlarmClockState).Value = Data(39) \ 128
            Device.DevicePara(ParaNames.AlarmClockMinute).Value = Data(39) Mod 128
            Device.DevicePara(ParaNames.AlarmClockHour).Value = Data(40)

            Device.DevicePara(ParaNames.AutoPress).Value = Data(42)
            Device.DevicePara(ParaNames.AutoPress).Value = Device.DevicePara(ParaNames.AutoPress).Value * 256 + Data(41)

            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Data(44)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Device.DevicePara(ParaNames.MaskAlarmPress).Value * 256 + Data(43)
            ' A stored pressure of 0 means the alarm is off. The state becomes 0 and the pressure
            ' field is set to 300 so it still holds a value, and `WriteParaSend` turns state 0
            ' back into two zero bytes.
            If Device.DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 0
                Device.DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            ' `werks` 99 is the value `SendFactorySettings` passes after its read-back, so these
            ' counters keep their current values in that case.
            If werks <> 99 Then
                Device.DevicePara(ParaNames.StandByTime).Value = Data(45)
                tmp = Data(46)
                ' Four-byte values are rebuilt low byte first. Example: bytes 112, 17, 1, 0 give
                ' 112 + 17 * 256 + 1 * 65536 + 0 = 70000.
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + tmp * 256
                tmp = Data(47)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + tmp * 2 ^ 16
                tmp = Data(48)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + tmp * 2 ^ 24

                Device.DevicePara(ParaNames.BlowerTime).Value = Data(49)
                tmp = Data(50)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + tmp * 256
                tmp = Data(51)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + tmp * 2 ^ 16
                tmp = Data(52)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + tmp * 2 ^ 24

                Device.DevicePara(ParaNames.TherapyTime).Value = Data(53)
                tmp = Data(54)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + tmp * 256
                tmp = Data(55)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + tmp * 2 ^ 16
                tmp = Data(56)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + tmp * 2 ^ 24

                Device.DevicePara(ParaNames.FilterTime).Value = Data(57)
                tmp = Data(58)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + tmp * 256
                tmp = Data(59)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + tmp * 2 ^ 16
                tmp = Data(60)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + tmp * 2 ^ 24

                Device.DevicePara(ParaNames.StandByCycle).Value = Data(61)
                tmp = Data(62)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + tmp * 256
                tmp = Data(63)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + tmp * 2 ^ 16
                tmp = Data(64)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + tmp * 2 ^ 24
            End If

            ' The blower and filter cycle counters are decoded for every `werks` value, unlike the
            ' groups guarded above.
            Device.DevicePara(ParaNames.BlowerCycle).Value = Data(65)
            tmp = Data(66)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + tmp * 256
            tmp = Data(67)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + tmp * 2 ^ 16
            tmp = Data(68)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + tmp * 2 ^ 24

            Device.DevicePara(ParaNames.FilterCycle).Value = Data(69)
            tmp = Data(70)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + tmp * 256
            tmp = Data(71)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + tmp * 2 ^ 16
            tmp = Data(72)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + tmp * 2 ^ 24

            If werks <> 99 Then
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Data(145)
                tmp = Data(146)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + tmp * 256
                tmp = Data(147)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + tmp * 2 ^ 16
                tmp = Data(148)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + tmp * 2 ^ 24

                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Data(149)
                tmp = Data(150)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + tmp * 256
                tmp = Data(151)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + tmp * 2 ^ 16
                tmp = Data(152)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + tmp * 2 ^ 24
            End If

            ' `ExistingLanguage` is read as a four-byte value; `WriteParaSend` only ever writes 2,
            ' 0, 0, 0 into these bytes.
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Data(153)
            tmp = Data(154)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + tmp * 256
            tmp = Data(155)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + tmp * 2 ^ 16
            tmp = Data(156)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + tmp * 2 ^ 24

            ' Counterpart of the `saveRCIParameter` calls in the two write methods, reading the
            ' same menu parameters from the raw block.
            initializeRCIParameter(ParaNames.MenuType, Data)
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, Data)
            ' Byte 158 is the last index of the block, matching `EndOfMemory` in `IniParaSend`, so
            ' `Data` must hold at least 159 bytes or this line throws.
            Device.DevicePara(ParaNames.FlexLevel).Value = Data(158)

            ' The real-time counters are read here for every `werks` value, after the language and
            ' menu fields, using the same four-byte rule.
            Device.DevicePara(ParaNames.StandByRealTime).Value = Data(73)
            tmp = Data(74)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + tmp * 256
            tmp = Data(75)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + tmp * 2 ^ 16
            tmp = Data(76)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + tmp * 2 ^ 24

            Device.DevicePara(ParaNames.BlowerRealTime).Value = Data(77)
            tmp = Data(78)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + tmp * 256
            tmp = Data(79)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + tmp * 2 ^ 16
            tmp = Data(80)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + tmp * 2 ^ 24

            ' The intro text is rebuilt from empty, so a block with no text leaves an empty
            ' string.
            If werks <> 99 Then
                p = 81
                Device.DevicePara(ParaNames.IntroText).Value = ""
                ' Reads at most 32 bytes (81 to 112) and stops early at the first 0 or &HFF byte.
                While (p < 113) And (Data(p) <> 0) And (Data(p) <> &HFF)
                    ' Device byte values for the German umlauts and sharp s are translated to the
                    ' characters in the comments; `WriteParaSend` applies the reverse table.
                    Select Case Data(p)
                        Case &H84
                            IntroChar = Chr(228) 'ä
                        Case &H8E
                            IntroChar = Chr(196) 'Ä
                        Case &H81
                            IntroChar = Chr(252) 'ü
                        Case &H9A
                            IntroChar = Chr(220) 'Ü
                        Case &H94
                            IntroChar = Chr(246) 'ö
                        Case &H99
                            IntroChar = Chr(214) 'Ö
                        Case &HE0
                            IntroChar = Chr(223) 'ß
                        Case Else
                            IntroChar = Chr(Data(p))
                    End Select
                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & IntroChar
                    p = p + 1
                End While
                ' Recording the intro text as saved here only matters inside this branch; the loop
                ' at the end sets every `Saved` anyway.
                Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value
            End If

            ' The serial number always comes out 32 characters long, because 0 and &HFF bytes
            ' become spaces instead of ending the string. Zero padding written by
            ' `WriteServiceParaSend` therefore reads back as trailing spaces.
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            p = 113
            While p < 145
                If Data(p) <> 0 And Data(p) <> &HFF Then
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(Data(p))
                Else
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & " "
                End If
                p = p + 1
            End While


            ' Makes `Saved` equal to `Value` for every parameter, including those skipped when
            ' `werks` is 99, so later comparisons start from this state.
            For p = 0 To UBound(Device.DevicePara)
                Device.DevicePara(p).Saved = Device.DevicePara(p).Value
            Next p

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WriteDeviceParameters, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Clears `PatientData` and returns 2 without reading anything from the device.
    ''' </summary>
    Overrides Function ReadPatientData() As Integer
        PatientData = Nothing
        ReadPatientData = 2
    End Function

    ''' <summary>
    ''' Returns the same three bytes whatever `CMD` is, as a new array on each call.
    ''' </summary>
    Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()

        'Selektion der Blocknummer
        Dim ret As Byte()
        Dim BlockNumber(2) As Byte
        Try
            BlockNumber(0) = &H3D
            BlockNumber(1) = &H34 'Asc("4")
            BlockNumber(2) = &H2E 'Asc(".")
            ret = BlockNumber
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("GetBlockNumber, " & ex.ToString(), "AutoTREND.vb")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Rebuilds `ParaSend` as a fresh 159-byte buffer (indexes 0 to &amp;H9E) of filler bytes,
    ''' which the write methods then partly overwrite. It must run before them, because the `ReDim`
    ''' discards any earlier contents.
    ''' </summary>
    Overrides Sub IniParaSend()

        Dim i As Long
        Dim EndOfMemory As Long
        Try

            EndOfMemory = &H9E

            ReDim ParaSend(EndOfMemory)
            For i = &H0 To &H2C
                ParaSend(i) = &HFF
            Next
            ' Indexes divisible by 4 from 48 to 80 are the high bytes of the four-byte counters
            ' 45-48 up to 77-80. Each such group is left as FF FF FF 7F, which reads as &H7FFFFFFF
            ' low byte first.
            For i = &H2D To &H50
                If ((i Mod 4) = 0) Then ParaSend(i) = &H7F Else ParaSend(i) = &HFF
            Next
            For i = &H51 To &H90
                ParaSend(i) = &HFF
            Next
            ' The same pattern covers 148, 152 and 156, the high bytes of the groups at 145, 149
            ' and 153; bytes 157 and 158 stay &HFF.
            For i = &H91 To EndOfMemory
                If ((i Mod 4) = 0) Then ParaSend(i) = &H7F Else ParaSend(i) = &HFF
            Next

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("IniParaSend, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the user settings into `ParaSend`: mode and pressures, single-byte settings, PIN,
    ''' auto and mask-alarm pressures, intro text, language, menu fields and flex level. Each is
    ''' written only when flagged Changed, except the pressure group, which goes out as a whole.
    ''' </summary>
    Overrides Sub WriteParaSend()

        Dim i As Long
        Dim c As Byte
        Dim changedModePress As Boolean
        Dim IntroText As String

        Try

            ' The loop only detects whether any pressure or the mode changed. If one did, all six
            ' pressures and the mode are written from their current values together.
            changedModePress = False
            For i = 0 To UBound(Device.DevicePara)
                Select Case i
                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP
                        If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                            changedModePress = True
                        End If
                End Select
            Next i

            If changedModePress = True Then

                ParaSend(9) = Device.DevicePara(ParaNames.Mode).Value
                ' Pressures use two bytes, low first. Example: 968 gives 968 Mod 256 = 200 and 968
                ' \ 256 = 3, matching the decode in `WriteDeviceParameters`.
                ParaSend(25) = CInt(Device.DevicePara(ParaNames.PressCPAP).Value Mod 256)
                ParaSend(26) = CInt(Device.DevicePara(ParaNames.PressCPAP).Value \ 256)
                ParaSend(27) = CInt(Device.DevicePara(ParaNames.SoftPressCPAP).Value Mod 256)
                ParaSend(28) = CInt(Device.DevicePara(ParaNames.SoftPressCPAP).Value \ 256)
                ParaSend(29) = CInt(Device.DevicePara(ParaNames.MinPress).Value Mod 256)
                ParaSend(30) = CInt(Device.DevicePara(ParaNames.MinPress).Value \ 256)
                ParaSend(31) = CInt(Device.DevicePara(ParaNames.MaxPress).Value Mod 256)
                ParaSend(32) = CInt(Device.DevicePara(ParaNames.MaxPress).Value \ 256)
                ParaSend(33) = CInt(Device.DevicePara(ParaNames.StartPress).Value Mod 256)
                ParaSend(34) = CInt(Device.DevicePara(ParaNames.StartPress).Value \ 256)
                ParaSend(35) = CInt(Device.DevicePara(ParaNames.SoftPressAPAP).Value Mod 256)
                ParaSend(36) = CInt(Device.DevicePara(ParaNames.SoftPressAPAP).Value \ 256)

            End If

            ' Each of these settings occupies one byte at the offset `WriteDeviceParameters` reads
            ' it from.
            If Device.DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed Then ParaSend(8) = CInt(Device.DevicePara(ParaNames.Language).Value)
            If Device.DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then ParaSend(10) = CInt(Device.DevicePara(ParaNames.AutoState).Value)
            If Device.DevicePara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then ParaSend(11) = CInt(Device.DevicePara(ParaNames.MaskTestTime).Value)
            If Device.DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then ParaSend(12) = CInt(Device.DevicePara(ParaNames.SoftStartTime).Value)
            If Device.DevicePara(ParaNames.HeatingStep).Changed = ParaChangedState.Changed Then ParaSend(13) = CInt(Device.DevicePara(ParaNames.HeatingStep).Value)
            If Device.DevicePara(ParaNames.AutoTime).Changed = ParaChangedState.Changed Then ParaSend(21) = CInt(Device.DevicePara(ParaNames.AutoTime).Value)
            If Device.DevicePara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then ParaSend(22) = CInt(Device.DevicePara(ParaNames.MaskAlarmTime).Value)
            If Device.DevicePara(ParaNames.PressStep).Changed = ParaChangedState.Changed Then ParaSend(24) = CInt(Device.DevicePara(ParaNames.PressStep).Value)
            ' The PIN code takes byte 37 plus the low part of byte 38, and 64 is added to byte 38
            ' when `PinState` is 0. Example: code 1500 with state 0 gives 220 and 5 + 64 = 69;
            ' with state 1 byte 38 stays 5.
            If Device.DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.PinState).Changed = ParaChangedState.Changed Then
                ParaSend(37) = CInt(Device.DevicePara(ParaNames.PinCode).Value Mod 256)
                ParaSend(38) = CInt(Device.DevicePara(ParaNames.PinCode).Value \ 256)
                ' range PIN 0..2047
                ParaSend(38) = ParaSend(38) + (1 - Device.DevicePara(ParaNames.PinState).Value) * 64
            End If
            If Device.DevicePara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then
                ParaSend(41) = CInt(Device.DevicePara(ParaNames.AutoPress).Value Mod 256)
                ParaSend(42) = CInt(Device.DevicePara(ParaNames.AutoPress).Value \ 256)
            End If
            ' Alarm state 0 is sent as pressure 0 whatever pressure is stored, which is how
            ' `WriteDeviceParameters` recognises the alarm as off.
            If Device.DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                If Device.DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = CInt(Device.DevicePara(ParaNames.MaskAlarmPress).Value Mod 256)
                    ParaSend(44) = CInt(Device.DevicePara(ParaNames.MaskAlarmPress).Value \ 256)
                End If
            End If

            ' Writes the intro text into bytes 81 to 112 with the line break removed.
            If Device.DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                ' Only the first line break (two characters) is cut out; i + 2 resumes just after
                ' it.
                i = InStr(CStr(Device.DevicePara(ParaNames.IntroText).Value), vbCrLf)
                If i = 0 Then
                    IntroText = CStr(Device.DevicePara(ParaNames.IntroText).Value)
                Else
                    IntroText = Left(Device.DevicePara(ParaNames.IntroText).Value, i - 1)
                    IntroText = IntroText & Mid(Device.DevicePara(ParaNames.IntroText).Value, i + 2)
                End If
                ' Takes at most 32 characters; the rest of the range is zero-filled, so text
                ' decoded later stops at the first zero.
                For i = 81 To 112
                    If Len(IntroText) > 0 Then
                        'Geändertes Zeichen
                        ParaSend(i) = Asc(Left(IntroText, 1))
                        c = ParaSend(i)
                        ' Reverse of the table in `WriteDeviceParameters`: each umlaut and sharp s
                        ' character code is replaced by its device byte, and other codes pass
                        ' through unchanged.
                        If c = 228 Then
                            ParaSend(i) = &H84
                        ElseIf c = 196 Then
                            ParaSend(i) = &H8E
                        ElseIf c = 252 Then
                            ParaSend(i) = &H81
                        ElseIf c = 220 Then
                            ParaSend(i) = &H9A
                        ElseIf c = 246 Then
                            ParaSend(i) = &H94
                        ElseIf c = 214 Then
                            ParaSend(i) = &H99
                        ElseIf c = 223 Then
                            ParaSend(i) = &HE0
                        End If
                        IntroText = Mid(IntroText, 2)
                    Else
                        ParaSend(i) = 0
                    End If
                Next
            End If

            ' Any change writes the fixed four-byte value 2, not the parameter's `Value`.
            If Device.DevicePara(ParaNames.ExistingLanguage).Changed = ParaChangedState.Changed Then
                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0
            End If

            ' Same two menu calls as in `WriteServiceParaSend`, made here too so a user-level
            ' write also carries the menu fields.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            ' The flex level goes into byte 158, the last byte of the buffer.
            If Device.DevicePara(ParaNames.FlexLevel).Changed = ParaChangedState.Changed Then ParaSend(158) = CInt(Device.DevicePara(ParaNames.FlexLevel).Value)

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WriteParaSend, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Resets every factory parameter to its default and sends the full block. It then reads the
    ''' block back and checks each default arrived, reporting failures by message box. Finally it
    ''' reloads real-time data and refreshes the three views.
    ''' </summary>
    Overrides Sub SendFactorySettings()

        Dim TransferFailed As Boolean
        Dim TimePart As Integer
        Dim i As Integer
        Dim rc As Integer
        Dim ProgressComment As String

        Try

            ' Forcing `Changed` on each factory parameter makes the write methods include it in
            ' `ParaSend` with its default value.
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Factory = True Then
                    Device.DevicePara(i).Changed = ParaChangedState.Changed
                    Device.DevicePara(i).Value = Device.DevicePara(i).Def
                End If
            Next i
            ' This order is required: `IniParaSend` recreates the buffer, and the two write
            ' methods then fill only the changed groups.
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()

            ' The clock is always set from the PC's current time here, even if the clock
            ' parameters were not changed, overwriting bytes 0 to 7 from `WriteServiceParaSend`.
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            TimePart = Second(dtNow)
            ParaSend(1) = TimePart
            TimePart = Minute(dtNow)
            ParaSend(2) = TimePart
            TimePart = Hour(dtNow)
            ParaSend(3) = TimePart
            ParaSend(4) = 255
            TimePart = DateAndTime.Day(dtNow)
            ParaSend(5) = TimePart
            TimePart = Month(dtNow)
            ParaSend(6) = TimePart
            TimePart = Year(dtNow)
            TimePart = TimePart Mod 100
            ParaSend(7) = TimePart

            ' Writes the whole buffer with command 16; any nonzero return code is reported with
            ' that code in the message.
            rc = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            TransferFailed = False
            If rc <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & rc & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                TransferFailed = True
            End If
            ' Short pause between the write and the read-back on the port.
            System.Threading.Thread.Sleep(50)

            ProgressComment = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(ProgressComment)
            ' Command &H0 reads the parameter block back. It runs even after a failed write, but
            ' then no second message is shown because TransferFailed is already True.
            If DeviceModel.getInstance().PortCommunication.ReadData(&H0, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If TransferFailed = False Then MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                TransferFailed = True
            End If

            ' Nothing is decoded or verified when either transfer failed.
            If TransferFailed = True Then Exit Sub

            DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
            ' `werks` 99 keeps the counters and intro text out of the decode, so only the other
            ' settings are refreshed from the read-back.
            WriteDeviceParameters(99, DeviceModel.getInstance().PortCommunication.Data)

            ' A failed plausibility check is only reported; the verification below still runs.
            If PlausibilityPara() = False Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If
            ' A factory parameter whose read-back value equals its default is marked NotChanged.
            ' Any other one, except index 18, stays Changed and counts as a failed transfer.
            For i = 0 To UBound(Device.DevicePara)
                If (Device.DevicePara(i).Changed = ParaChangedState.Changed) And (Device.DevicePara(i).Factory = True) Then
                    If Device.DevicePara(i).Def = Device.DevicePara(i).Value Then
                        Device.DevicePara(i).Changed = ParaChangedState.NotChanged
                    ElseIf i <> 18 Then
                        TransferFailed = True
                        Device.DevicePara(i).Changed = ParaChangedState.Changed
                    End If
                End If
            Next i
            If TransferFailed = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' Because `And` does not short-circuit, `GetRealtimeDataRCI` runs on every test. With
            ' repeated failures that is four calls: i goes 0, 1, 2, 3 and the fourth test ends the
            ' loop.
            i = 0
            While GetRealtimeDataRCI() = False And i <= 2
                i = i + 1
            End While

            ' Refreshes the patient, settings and times views from the parameters just read back.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("SendFactorySettings, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Commits changed patient values as saved, redraws the patient view and rebuilds the patient
    ''' send buffer.
    ''' </summary>
    Overrides Function AcceptPatientDataClicked()

        Dim p As Integer

        Try
            ' Ends True only if no patient parameter was flagged Changed; any changed one sets it
            ' to False.
            PatDataSave = True
            For p = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(p).Changed = ParaChangedState.Changed Then
                    Device.PatientPara(p).Saved = Device.PatientPara(p).Value
                    PatDataSave = False
                    Device.PatientPara(p).Changed = ParaChangedState.NotChanged
                End If
            Next
            ' Runs after the `Changed` flags are cleared, so the view is drawn from committed
            ' values before the patient buffer is built.
            DesignView(prFrmPatient)
            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("AcceptPatientDataClicked, " & ex.ToString(), "AutoTREND.vb")
        End Try
    End Function

End Class
