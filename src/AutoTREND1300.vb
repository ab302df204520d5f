' Implements a device variant on top of AutoCPAP that converts between a 145-byte parameter block
' and the devicepara entries. IniParaSend fills ParaSend with placeholder bytes. WriteParaSend and
' WriteServiceParaSend then overwrite only the slots of parameters marked Changed, so they must
' run after IniParaSend. WriteDeviceParameters works the other way: it decodes a block read from
' the device into devicepara and records each value as Saved. SendFactorySettings chains these
' steps: it resets factory parameters to their defaults, builds and writes the block, reads it
' back, decodes it and flags any parameter whose returned value differs from its default.
' Multi-byte numbers are little-endian throughout, so the offsets used for sending and for
' decoding must stay in step.
Imports System.Threading
Imports ObdeRa.devicecom
Imports ObdeRa.globals
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.operation
Imports ObdeRa.deviceproperties

Public Class AutoTREND1300
    Inherits AutoCPAP

    Public Sub New()
        Bound = 143
        ' Sizes RealTimeData to 22 rows by one column (indices 0 to 21 and 0), which the default
        ' property PrRealTimeData indexes directly.
        ReDim Device.RealTimeData(21, 0)
        ' übergeordnete Werte für die WaitTimeBetween und WaitTime auf zwei Basiswerte der Timeout 
        WaitTimeBetween = 1200 'Mode TREND H
        WaitTime = 50 'Mode TREND H
    End Sub

#Region "TREND S Windows Form with Share Memory"

#Region "Properties"

    ''' <summary>
    ''' Default property, so an instance can be indexed as obj(i, j) to reach device.RealTimeData;
    ''' with the bounds set in the constructor, index1 runs 0 to 21 and index2 must be 0, and
    ''' anything outside raises the array's range exception.
    ''' </summary>
    Default Public Property PrRealTimeData(ByVal index1 As Integer, ByVal index2 As Integer) As Object
        Get
            Return device.RealTimeData(index1, index2)
        End Get
        Set(ByVal value As Object)
            device.RealTimeData(index1, index2) = value
        End Set
    End Property

#End Region

#Region "Read data"

    ' -1   ungültige Daten in Ram -> Dummmy Lesnung
    '  0   RAM ok (keine ungültigen Daten), Power nicht ok
    '  1   RAM ok, POWER ok
    Public Function CheckDevicePower() As Integer
        Dim i As Integer
        Dim ByteArray(7) As Byte
        Dim result As Integer
        Dim data() As Byte

        Try
            ' Command &H40 reads a status block. Only a zero result counts as a valid reply; any
            ' other result returns -1, the same code the exception handler returns.
            result = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H40S, RCISubCommand.EMPTY_COMMAND)
            data = devicelog.DeviceModel.getInstance.PortCommunication.Data
            If result = 0 Then
                i = 0
                ' Splits data(1) into its eight bits, least significant first, so ByteArray(i)
                ' holds bit i; data(1) is divided down to zero in the process. Example: a status
                ' byte of 20 gives ByteArray(2) = 1 and ByteArray(4) = 1, all others 0.
                Do
                    ByteArray(i) = data(1) Mod 2
                    data(1) = data(1) \ 2
                    i = i + 1
                Loop Until i > 7
                ' Power counts as present if any of bits 2 to 5 is set; bits 0, 1, 6 and 7 are
                ' ignored. Example: a status byte of 3 sets only bits 0 and 1, so the function
                ' returns 0.
                If ByteArray(2) = 1 Or ByteArray(3) = 1 Or ByteArray(4) = 1 Or ByteArray(5) = 1 Then
                    Return 1 ' RAM ok, Power ok
                Else
                    Return 0 ' RAM ok, Power nicht angeschlossen
                End If
            Else
                Return -1 ' ungültige Daten im RAM
            End If

        Catch ex As Exception
            ' An exception is reported as -1, the same code as a failed read.
            If debugvar Then
                ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
            End If
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Writes the service-level parameters that are marked Changed into their ParaSend slots and
    ''' leaves every other slot as it was, so it relies on IniParaSend having filled the
    ''' placeholders first. The counters are gated by ServiceMode, the serial number additionally by
    ''' a visible panel, and the display flags and real-time counters by PHTController mode.
    ''' </summary>
    Public Overrides Sub WriteServiceParaSend()

        Dim Serial As String
        Dim ParaSerial As Long
        Dim Parameternumber As Integer
        Dim RealValue As Integer

        Try
            ' bisherige SendeParameter der Pumpe zurücksetzen
            ' die Menüparameter aktuellen Wert der View übernehmen
            Parameternumber = ParaNames.FilterTime
            If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                ' 32-bit counters are split little-endian into four bytes by repeated Mod 256 and
                ' \ 256. Example: 70000 gives 112, 17, 1, 0, since 1 * 65536 + 17 * 256 + 112 =
                ' 70000. Every counter below uses the same pattern at its own four-byte slot, and
                ' WriteDeviceParameters reassembles them from the same offsets.
                ParaSend(57) = CByte(Devicepara(Parameternumber).Value Mod 256)
                RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                ParaSend(58) = CByte(RealValue Mod 256)
                RealValue = RealValue \ 256
                ParaSend(59) = CByte(RealValue Mod 256)
                ParaSend(60) = CByte(RealValue \ 256)
            End If

            ' A change to any one of the three alarm clock values rewrites both bytes, because
            ' state and minute share byte 39.
            If devicepara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or devicepara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or devicepara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then
                ' The state goes into the top bit and the minute into the low seven bits;
                ' WriteDeviceParameters splits the byte back with \ 128 and Mod 128. Example:
                ' state 1 and minute 30 give 158.
                ParaSend(39) = devicepara(ParaNames.AlarmClockState).Value * 128 + devicepara(ParaNames.AlarmClockMinute).Value
                ParaSend(40) = devicepara(ParaNames.AlarmClockHour).Value
            End If

            If devicepara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then
                ParaSend(23) = devicepara(ParaNames.AlarmClockSlumber).Value
            End If

            If devicepara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or devicepara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or devicepara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or devicepara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or devicepara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                ' Clock block layout: byte 0 is 0, bytes 1 to 3 hold second, minute and hour, byte
                ' 4 is &HFF, and bytes 5 to 7 hold day, month and two-digit year.
                ' SendFactorySettings fills the same layout from the PC clock.
                ParaSend(0) = 0
                ParaSend(1) = devicepara(ParaNames.TimeSecond).Value
                ParaSend(2) = devicepara(ParaNames.TimeMinute).Value
                ParaSend(3) = devicepara(ParaNames.TimeHour).Value
                ParaSend(4) = &HFFS
                ParaSend(5) = devicepara(ParaNames.DateDay).Value
                ParaSend(6) = devicepara(ParaNames.DateMonth).Value
                RealValue = devicepara(ParaNames.DateYear).Value
                ' Only the last two digits of the year are sent, so the value fits in one byte.
                RealValue = RealValue Mod 100
                ParaSend(7) = CByte(RealValue)
            End If

            ' StandByCycle wird nicht angezeigt

            If ServiceMode >= ServiceModes.CONTROLLER Then
                ' Everything from here to the end of the block runs only when ServiceMode is
                ' CONTROLLER or higher in the enum's ordering; below that level, no counter,
                ' serial or display slot is touched.
                Parameternumber = ParaNames.StandByTime
                If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                    ParaSend(45) = CByte(Devicepara(Parameternumber).Value Mod 256)
                    RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                    ParaSend(46) = CByte(RealValue Mod 256)
                    RealValue = RealValue \ 256
                    ParaSend(47) = CByte(RealValue Mod 256)
                    ParaSend(48) = CByte(RealValue \ 256)
                End If
                Parameternumber = ParaNames.BlowerTime
                If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                    ParaSend(49) = CByte(Devicepara(Parameternumber).Value Mod 256)
                    RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                    ParaSend(50) = CByte(RealValue Mod 256)
                    RealValue = RealValue \ 256
                    ParaSend(51) = CByte(RealValue Mod 256)
                    ParaSend(52) = CByte(RealValue \ 256)
                End If
                Parameternumber = ParaNames.TherapyTime
                If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                    ParaSend(53) = CByte(Devicepara(Parameternumber).Value Mod 256)
                    RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                    ParaSend(54) = CByte(RealValue Mod 256)
                    RealValue = RealValue \ 256
                    ParaSend(55) = CByte(RealValue Mod 256)
                    ParaSend(56) = CByte(RealValue \ 256)
                End If

                Parameternumber = ParaNames.BlowerCycle
                If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                    ParaSend(65) = CByte(Devicepara(Parameternumber).Value Mod 256)
                    RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                    ParaSend(66) = CByte(RealValue Mod 256)
                    RealValue = RealValue \ 256
                    ParaSend(67) = CByte(RealValue Mod 256)
                    ParaSend(68) = CByte(RealValue \ 256)
                End If

                Parameternumber = ParaNames.FilterCycle
                If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                    ParaSend(69) = CByte(Devicepara(Parameternumber).Value Mod 256)
                    RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                    ParaSend(70) = CByte(RealValue Mod 256)
                    RealValue = RealValue \ 256
                    ParaSend(71) = CByte(RealValue Mod 256)
                    ParaSend(72) = CByte(RealValue \ 256)
                End If

                ' The serial number is sent at this level only while the serial-number panel on
                ' the times and counters form is visible; the PHTController branch below writes it
                ' again whatever the panel's state.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    Parameternumber = ParaNames.SerialNumber
                    If devicepara(Parameternumber).Changed = "1" Then
                        ' The serial number fills bytes 113 to 144, 32 bytes. Each byte takes one
                        ' character code, and the bytes after the end of the string are padded
                        ' with zero; characters beyond the 32nd are dropped.
                        ParaSerial = 113
                        Serial = devicepara(Parameternumber).Value
                        Do While ParaSerial < 145
                            If Len(Serial) > 0 Then
                                ParaSend(ParaSerial) = Asc(Left(Serial, 1))
                                Serial = Mid(Serial, 2)
                            Else
                                ParaSend(ParaSerial) = 0
                            End If
                            ParaSerial = ParaSerial + 1
                        Loop
                    End If
                End If

                ' PHTController mode also allows the display flags in bytes 16 to 20, the
                ' StandByCycle counter and the two real-time counters in bytes 73 to 80.
                If ServiceMode = ServiceModes.PHTController Then
                    Parameternumber = ParaNames.DisplayIntro
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then ParaSend(16) = devicepara(Parameternumber).Value
                    Parameternumber = ParaNames.DisplaySWVersion
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then ParaSend(17) = devicepara(Parameternumber).Value
                    Parameternumber = ParaNames.DisplayTherapy
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then ParaSend(18) = devicepara(Parameternumber).Value
                    Parameternumber = ParaNames.EEPROMStorage
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then ParaSend(19) = devicepara(Parameternumber).Value
                    Parameternumber = ParaNames.DisplayParameter
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then ParaSend(20) = devicepara(Parameternumber).Value

                    Parameternumber = ParaNames.StandByCycle
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                        ParaSend(61) = CByte(Devicepara(Parameternumber).Value Mod 256)
                        RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                        ParaSend(62) = CByte(RealValue Mod 256)
                        RealValue = RealValue \ 256
                        ParaSend(63) = CByte(RealValue Mod 256)
                        ParaSend(64) = CByte(RealValue \ 256)
                    End If

                    Parameternumber = ParaNames.StandByRealTime
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                        ParaSend(73) = CByte(Devicepara(Parameternumber).Value Mod 256)
                        RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                        ParaSend(74) = CByte(RealValue Mod 256)
                        RealValue = RealValue \ 256
                        ParaSend(75) = CByte(RealValue Mod 256)
                        ParaSend(76) = CByte(RealValue \ 256)
                    End If

                    Parameternumber = ParaNames.BlowerRealTime
                    If devicepara(Parameternumber).Changed = ParaChangedState.Changed Then
                        ParaSend(77) = CByte(Devicepara(Parameternumber).Value Mod 256)
                        RealValue = CInt(Devicepara(Parameternumber).Value \ 256)
                        ParaSend(78) = CByte(RealValue Mod 256)
                        RealValue = RealValue \ 256
                        ParaSend(79) = CByte(RealValue Mod 256)
                        ParaSend(80) = CByte(RealValue \ 256)
                    End If

                    ' Same 32-byte serial encoding as above, here independent of the panel. When
                    ' both blocks run, they write identical bytes from the same Value.
                    Parameternumber = ParaNames.SerialNumber
                    If devicepara(Parameternumber).Changed = "1" Then
                        ParaSerial = 113
                        Serial = devicepara(Parameternumber).Value
                        Do While ParaSerial < 145
                            If Len(Serial) > 0 Then
                                ParaSend(ParaSerial) = Asc(Left(Serial, 1))
                                Serial = Mid(Serial, 2)
                            Else
                                ParaSend(ParaSerial) = 0
                            End If
                            ParaSerial = ParaSerial + 1
                        Loop
                    End If
                End If

            End If

        Catch ex As Exception
            ' Errors are reported only when debugvar is set. Slots written before the exception
            ' stay in ParaSend, and the caller gets no indication.
            If debugvar Then
                ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub

#End Region

#Region "Write Parameters"

    ''' <summary>
    ''' Decodes a raw parameter block into devicepara using the same offsets the send methods write,
    ''' then records every value as Saved. When werks is 99, the counters in bytes 45 to 64 and the
    ''' intro text are not read and keep their previous values; SendFactorySettings passes 99 when
    ''' it decodes the block it has just written.
    ''' </summary>
    Public Overrides Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)
        Dim ParaData() As Byte
        Dim IntroChar As String
        Dim ByteCount As Integer
        Dim Parameternumber As Integer

        Try
            ParaData = ParameterRawData
            ' Bytes 0 and 4 of the clock block are not decoded.
            devicepara(ParaNames.TimeSecond).Value = ParaData(1)
            devicepara(ParaNames.TimeMinute).Value = ParaData(2)
            devicepara(ParaNames.TimeHour).Value = ParaData(3)
            devicepara(ParaNames.DateDay).Value = ParaData(5)
            devicepara(ParaNames.DateMonth).Value = ParaData(6)
            devicepara(ParaNames.DateYear).Value = ParaData(7)
            ' Resets TotalSecondCounter and calls updateTime after the new time values are stored.
            ' The timer on the counters form is enabled only while Online.
            prFrmTimesCounters.TotalSecondCounter = 0
            devicelog.DeviceModel.getInstance.CurrentDevice.updateTime()
            If Online = True Then prFrmTimesCounters.TimerNow.Enabled = True

            devicepara(ParaNames.Language).Value = ParaData(8)
            devicepara(ParaNames.Mode).Value = ParaData(9)
            ' ACHTUNG: Offset um 1 Byte
            devicepara(ParaNames.AutoState).Value = ParaData(10)
            devicepara(ParaNames.MaskTestTime).Value = ParaData(11)
            devicepara(ParaNames.SoftStartTime).Value = ParaData(12)
            devicepara(ParaNames.HeatingStep).Value = ParaData(13)
            devicepara(ParaNames.LCD).Value = ParaData(14) ' TREND S
            devicepara(ParaNames.BlowerState).Value = ParaData(15) ' TREND S
            devicepara(ParaNames.DisplayIntro).Value = ParaData(16)
            devicepara(ParaNames.DisplaySWVersion).Value = ParaData(17)
            devicepara(ParaNames.DisplayTherapy).Value = ParaData(18)
            devicepara(ParaNames.EEPROMStorage).Value = ParaData(19)
            devicepara(ParaNames.DisplayParameter).Value = ParaData(20)
            devicepara(ParaNames.AutoTime).Value = ParaData(21)
            ' Values above 10 read from the device are clamped to 10.
            If devicepara(ParaNames.AutoTime).Value > 10 Then devicepara(ParaNames.AutoTime).Value = 10
            devicepara(ParaNames.MaskAlarmTime).Value = ParaData(22)
            devicepara(ParaNames.AlarmClockSlumber).Value = ParaData(23)
            devicepara(ParaNames.PressStep).Value = ParaData(24)
            ' 16-bit values are little-endian: the byte at the even offset is the high byte,
            ' multiplied by 256, and the byte before it is the low byte. Example: byte 25 = 88 and
            ' byte 26 = 2 give PressCPAP = 2 * 256 + 88 = 600.
            devicepara(ParaNames.PressCPAP).Value = ParaData(26)
            devicepara(ParaNames.PressCPAP).Value = devicepara(ParaNames.PressCPAP).Value * 256 + ParaData(25)
            devicepara(ParaNames.SoftPressCPAP).Value = ParaData(28)
            devicepara(ParaNames.SoftPressCPAP).Value = devicepara(ParaNames.SoftPressCPAP).Value * 256 + ParaData(27)
            devicepara(ParaNames.MinPress).Value = ParaData(30)
            devicepara(ParaNames.MinPress).Value = devicepara(ParaNames.MinPress).Value * 256 + ParaData(29)
            devicepara(ParaNames.MaxPress).Value = ParaData(32)
            devicepara(ParaNames.MaxPress).Value = devicepara(ParaNames.MaxPress).Value * 256 + ParaData(31)
            devicepara(ParaNames.StartPress).Value = ParaData(34)
            devicepara(ParaNames.StartPress).Value = devicepara(ParaNames.StartPress).Value * 256 + ParaData(33)
            devicepara(ParaNames.SoftPressAPAP).Value = ParaData(36)
            devicepara(ParaNames.SoftPressAPAP).Value = devicepara(ParaNames.SoftPressAPAP).Value * 256 + ParaData(35)
            ' PIN state and code are taken from the same block by helper methods; WriteParaSend
            ' packs them back into bytes 37 and 38.
            devicepara(ParaNames.PinState).Value = devicedef.DeviceParameters.getPinState(ParaData)
            devicepara(ParaNames.PinCode).Value = devicedef.DeviceParameters.getPinCode(ParaData)
            ' Siehe AlarmClock
            devicepara(ParaNames.AlarmClockState).Value = CInt(ParaData(39) \ 128)
            devicepara(ParaNames.AlarmClockMinute).Value = CInt(ParaData(39) Mod 128)
            devicepara(ParaNames.AlarmClockHour).Value = ParaData(40)
            devicepara(ParaNames.AutoPress).Value = ParaData(42)
            devicepara(ParaNames.AutoPress).Value = devicepara(ParaNames.AutoPress).Value * 256 + ParaData(41)
            devicepara(ParaNames.MaskAlarmPress).Value = ParaData(44)
            devicepara(ParaNames.MaskAlarmPress).Value = devicepara(ParaNames.MaskAlarmPress).Value * 256 + ParaData(43)

            ' A stored mask alarm pressure of 0 means the alarm is off: the state becomes 0 and
            ' the pressure is set to 300. WriteParaSend reverses this by sending 0 whenever the
            ' state is 0, so the 300 reaches the device only if the alarm is switched on.
            If devicepara(ParaNames.MaskAlarmPress).Value = 0 Then
                devicepara(ParaNames.MaskAlarmState).Value = 0
                devicepara(ParaNames.MaskAlarmPress).Value = 300
                ' Umschreiben der maximale Maskendruckbegrenzung , wenn MaskAlarmPress=0
            Else
                devicepara(ParaNames.MaskAlarmState).Value = 1
            End If

            If Not werks = 99 Then
                ' Skipped for werks = 99: the StandByTime, BlowerTime, TherapyTime, FilterTime and
                ' StandByCycle counters keep whatever Value they had before.
                devicepara(ParaNames.StandByTime).Value = ParaData(45)
                ByteCount = ParaData(46)
                devicepara(ParaNames.StandByTime).Value = devicepara(ParaNames.StandByTime).Value + ByteCount * 256
                ByteCount = ParaData(47)
                devicepara(ParaNames.StandByTime).Value = devicepara(ParaNames.StandByTime).Value + ByteCount * 65536.0
                ByteCount = ParaData(48)
                ' The factors 65536.0 and 16777216.0 are Double, so these sums are computed in
                ' floating point. With Integer literals, ByteCount * 16777216 would overflow
                ' Integer for any byte of 128 or more. Example: bytes 0, 0, 0, 128 give 128 *
                ' 16777216 = 2147483648, one past Integer's maximum.
                devicepara(ParaNames.StandByTime).Value = devicepara(ParaNames.StandByTime).Value + ByteCount * 16777216.0
                devicepara(ParaNames.BlowerTime).Value = ParaData(49)
                ByteCount = ParaData(50)
                devicepara(ParaNames.BlowerTime).Value = devicepara(ParaNames.BlowerTime).Value + ByteCount * 256
                ByteCount = ParaData(51)
                devicepara(ParaNames.BlowerTime).Value = devicepara(ParaNames.BlowerTime).Value + ByteCount * 65536.0
                ByteCount = ParaData(52)
                devicepara(ParaNames.BlowerTime).Value = devicepara(ParaNames.BlowerTime).Value + ByteCount * 16777216.0
                devicepara(ParaNames.TherapyTime).Value = ParaData(53)
                ByteCount = ParaData(54)
                devicepara(ParaNames.TherapyTime).Value = devicepara(ParaNames.TherapyTime).Value + ByteCount * 256
                ByteCount = ParaData(55)
                devicepara(ParaNames.TherapyTime).Value = devicepara(ParaNames.TherapyTime).Value + ByteCount * 65536.0
                ByteCount = ParaData(56)
                devicepara(ParaNames.TherapyTime).Value = devicepara(ParaNames.TherapyTime).Value + ByteCount * 16777216.0
                devicepara(ParaNames.FilterTime).Value = ParaData(57)
                ByteCount = ParaData(58)
                devicepara(ParaNames.FilterTime).Value = devicepara(ParaNames.FilterTime).Value + ByteCount * 256
                ByteCount = ParaData(59)
                devicepara(ParaNames.FilterTime).Value = devicepara(ParaNames.FilterTime).Value + ByteCount * 65536.0
                ByteCount = ParaData(60)
                devicepara(ParaNames.FilterTime).Value = devicepara(ParaNames.FilterTime).Value + ByteCount * 16777216.0
                devicepara(ParaNames.StandByCycle).Value = ParaData(61)
                ByteCount = ParaData(62)
                devicepara(ParaNames.StandByCycle).Value = devicepara(ParaNames.StandByCycle).Value + ByteCount * 256
                ByteCount = ParaData(63)
                devicepara(ParaNames.StandByCycle).Value = devicepara(ParaNames.StandByCycle).Value + ByteCount * 65536.0
                ByteCount = ParaData(64)
                devicepara(ParaNames.StandByCycle).Value = devicepara(ParaNames.StandByCycle).Value + ByteCount * 16777216.0
            End If
            ' minu Wert aus Mutiplikationen mit Minus. Geht das sonnst schief.
            devicepara(ParaNames.BlowerCycle).Value = ParaData(65)
            ' BlowerCycle, FilterCycle and the two real-time counters are decoded whatever werks
            ' is.
            ByteCount = ParaData(66)
            devicepara(ParaNames.BlowerCycle).Value = devicepara(ParaNames.BlowerCycle).Value + ByteCount * 256
            ByteCount = ParaData(67)
            devicepara(ParaNames.BlowerCycle).Value = devicepara(ParaNames.BlowerCycle).Value + ByteCount * 65536.0
            ByteCount = ParaData(68)
            devicepara(ParaNames.BlowerCycle).Value = devicepara(ParaNames.BlowerCycle).Value + ByteCount * 16777216.0
            devicepara(ParaNames.FilterCycle).Value = ParaData(69)
            ByteCount = ParaData(70)
            devicepara(ParaNames.FilterCycle).Value = devicepara(ParaNames.FilterCycle).Value + ByteCount * 256
            ByteCount = ParaData(71)
            devicepara(ParaNames.FilterCycle).Value = devicepara(ParaNames.FilterCycle).Value + ByteCount * 65536.0
            ByteCount = ParaData(72)
            devicepara(ParaNames.FilterCycle).Value = devicepara(ParaNames.FilterCycle).Value + ByteCount * 16777216.0

            devicepara(ParaNames.StandByRealTime).Value = ParaData(73)
            ByteCount = ParaData(74)
            devicepara(ParaNames.StandByRealTime).Value = devicepara(ParaNames.StandByRealTime).Value + ByteCount * 256
            ByteCount = ParaData(75)
            devicepara(ParaNames.StandByRealTime).Value = devicepara(ParaNames.StandByRealTime).Value + ByteCount * 65536.0
            ByteCount = ParaData(76)
            devicepara(ParaNames.StandByRealTime).Value = devicepara(ParaNames.StandByRealTime).Value + ByteCount * 16777216.0

            devicepara(ParaNames.BlowerRealTime).Value = ParaData(77)
            ByteCount = ParaData(78)
            devicepara(ParaNames.BlowerRealTime).Value = devicepara(ParaNames.BlowerRealTime).Value + ByteCount * 256
            ByteCount = ParaData(79)
            devicepara(ParaNames.BlowerRealTime).Value = devicepara(ParaNames.BlowerRealTime).Value + ByteCount * 65536.0
            ByteCount = ParaData(80)
            devicepara(ParaNames.BlowerRealTime).Value = devicepara(ParaNames.BlowerRealTime).Value + ByteCount * 16777216.0
            If Not werks = 99 Then
                Parameternumber = 81
                devicepara(ParaNames.IntroText).Value = ""
                ' The intro text runs from byte 81 up to, but not including, the first byte that
                ' is 0 or 255, and at most to byte 112, so it has at most 32 characters.
                Do While Parameternumber < 113 And ParaData(Parameternumber) <> 0 And ParaData(Parameternumber) <> 255
                    ' Seven device codes are translated to other character codes. WriteParaSend
                    ' applies the exact reverse table, so the two tables must be edited together.
                    ' Every other byte becomes Chr of its own value.
                    Select Case ParaData(Parameternumber)
                        Case 132
                            IntroChar = Chr(228)
                        Case 142
                            IntroChar = Chr(196)
                        Case 129
                            IntroChar = Chr(252)
                        Case 154
                            IntroChar = Chr(220)
                        Case 148
                            IntroChar = Chr(246)
                        Case 153
                            IntroChar = Chr(214)
                        Case 224
                            IntroChar = Chr(223)
                        Case Else
                            IntroChar = Chr(ParaData(Parameternumber))
                    End Select
                    devicepara(ParaNames.IntroText).Value = devicepara(ParaNames.IntroText).Value & IntroChar
                    Parameternumber = Parameternumber + 1
                Loop
                ' IntroText's Saved is set here already; the loop at the end of the method sets it
                ' again along with every other parameter.
                devicepara(ParaNames.IntroText).Saved = devicepara(ParaNames.IntroText).Value
            End If
            ' The serial number always comes out as 32 characters. Each of bytes 113 to 144 adds
            ' one character, and a 0 or 255 byte becomes a space rather than ending the string, so
            ' padding appears as spaces.
            devicepara(ParaNames.SerialNumber).Value = ""
            Parameternumber = 113
            Do While Parameternumber < 145
                If ParaData(Parameternumber) <> 0 And ParaData(Parameternumber) <> 255 Then
                    devicepara(ParaNames.SerialNumber).Value = devicepara(ParaNames.SerialNumber).Value & Chr(ParaData(Parameternumber))
                Else
                    devicepara(ParaNames.SerialNumber).Value = devicepara(ParaNames.SerialNumber).Value & " "
                End If
                Parameternumber = Parameternumber + 1
            Loop
            ' Every parameter's Saved is set to its current Value. This includes the parameters
            ' skipped when werks is 99, which keep their earlier Value.
            ByteCount = 0
            Do While ByteCount <= UBound(devicepara)
                devicepara(ByteCount).Saved = devicepara(ByteCount).Value
                ByteCount = ByteCount + 1
            Loop
        Catch ex As Exception
            If debugvar Then
                ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub

#End Region

#End Region

#Region "Patient-Data"

    ''' <summary>
    ''' Reads nothing from the device: PatientData is cleared and the fixed code 2 is returned.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer
        PatientData = Nothing
        Return 2
    End Function

#End Region

#Region "Send Parameters"

    Public Overrides Sub IniParaSend()
        Dim Lng As Long
        Dim ParaIndex As Long


        Try
            Lng = 144
            ' ParaSend gets indices 0 to 144, 145 bytes. This matches the highest offset the write
            ' methods and WriteDeviceParameters use.
            ReDim ParaSend(Lng)
            ParaIndex = 0
            ' Bytes 0 to 44 (clock, settings, pressures, PIN, alarm) start as &HFF, the
            ' placeholder for an unchanged value.
            Do Until ParaIndex > 44
                ParaSend(ParaIndex) = &HFFS
                ParaIndex = ParaIndex + 1
            Loop
            ParaIndex = 45
            Do Until ParaIndex > 80
                ' Within the counters at 45 to 80, offsets divisible by 4 (48, 52, up to 80) are
                ' the top byte of each four-byte counter and get &H7F. An untouched counter
                ' therefore reads little-endian as &H7FFFFFFF, the largest positive 32-bit value.
                If (ParaIndex Mod 4) = 0 Then
                    ParaSend(ParaIndex) = &H7FS
                Else
                    ParaSend(ParaIndex) = &HFFS
                End If
                ParaIndex = ParaIndex + 1
            Loop


            ' auf &HFF setzen
            ParaIndex = 81
            ' Intro text (81 to 112) and serial number (113 to 144) start as &HFF.
            ' WriteDeviceParameters treats 255 as the end of the intro text and as a blank in the
            ' serial number.
            Do Until ParaIndex > 144
                ParaSend(ParaIndex) = &HFFS '255
                ParaIndex = ParaIndex + 1
            Loop
        Catch ex As Exception
            If debugvar Then
                ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the user-facing therapy settings that are marked Changed into ParaSend. It must
    ''' follow IniParaSend, which supplies the &amp;HFF placeholders for the slots left untouched
    ''' here.
    ''' </summary>
    Public Overrides Sub WriteParaSend()
        Dim ParaIndex As Long
        Dim IntroText As String
        Dim PressureChanged As Boolean

        Try
            PressureChanged = False
            ParaIndex = 0
            ' Scans the whole devicepara array only to find out whether Mode or any of the six
            ' pressures changed; Select Case compares each index with the ParaNames constants.
            Do While ParaIndex <= UBound(devicepara)
                Select Case ParaIndex
                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP
                        If devicepara(ParaIndex).Changed = ParaChangedState.Changed Then PressureChanged = True
                End Select
                ParaIndex = ParaIndex + 1
            Loop
            If PressureChanged = True Then
                ' If any one of the group changed, Mode and all six pressures are written, not
                ' only the changed value. Each pressure is split into a low byte at the odd offset
                ' and a high byte at the next one.
                ParaSend(9) = devicepara(ParaNames.Mode).Value
                ParaSend(25) = CByte(devicepara(ParaNames.PressCPAP).Value Mod 256)
                ParaSend(26) = CByte(devicepara(ParaNames.PressCPAP).Value \ 256)
                ParaSend(27) = CByte(devicepara(ParaNames.SoftPressCPAP).Value Mod 256)
                ParaSend(28) = CByte(devicepara(ParaNames.SoftPressCPAP).Value \ 256)
                ParaSend(29) = CByte(devicepara(ParaNames.MinPress).Value Mod 256)
                ParaSend(30) = CByte(devicepara(ParaNames.MinPress).Value \ 256)
                ParaSend(31) = CByte(devicepara(ParaNames.MaxPress).Value Mod 256)
                ParaSend(32) = CByte(devicepara(ParaNames.MaxPress).Value \ 256)
                ParaSend(33) = CByte(devicepara(ParaNames.StartPress).Value Mod 256)
                ParaSend(34) = CByte(devicepara(ParaNames.StartPress).Value \ 256)
                ParaSend(35) = CByte(devicepara(ParaNames.SoftPressAPAP).Value Mod 256)
                ParaSend(36) = CByte(devicepara(ParaNames.SoftPressAPAP).Value \ 256)
            End If

            If devicepara(ParaNames.Language).Changed = ParaChangedState.Changed Then ParaSend(8) = devicepara(ParaNames.Language).Value
            If devicepara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then ParaSend(10) = devicepara(ParaNames.AutoState).Value
            If devicepara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then ParaSend(11) = devicepara(ParaNames.MaskTestTime).Value
            If devicepara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then ParaSend(12) = devicepara(ParaNames.SoftStartTime).Value
            If devicepara(ParaNames.HeatingStep).Changed = ParaChangedState.Changed Then ParaSend(13) = devicepara(ParaNames.HeatingStep).Value
            If devicepara(ParaNames.AutoTime).Changed = ParaChangedState.Changed Then ParaSend(21) = devicepara(ParaNames.AutoTime).Value
            If devicepara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then ParaSend(22) = devicepara(ParaNames.MaskAlarmTime).Value
            If devicepara(ParaNames.PressStep).Changed = ParaChangedState.Changed Then ParaSend(24) = devicepara(ParaNames.PressStep).Value

            If devicepara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or devicepara(ParaNames.PinState).Changed = ParaChangedState.Changed Then
                ' The PIN code goes into bytes 37 (low) and 38 (high). Bit 6 of byte 38 (&H40) is
                ' added when PinState is 0 and left clear when PinState is 1. Example: code 1234
                ' with PinState 0 gives 210 and 4 + 64 = 68.
                ParaSend(37) = CByte(devicepara(ParaNames.PinCode).Value Mod 256)
                ParaSend(38) = CByte(devicepara(ParaNames.PinCode).Value \ 256)
                ParaSend(38) = ParaSend(38) + ((1 - devicepara(ParaNames.PinState).Value) * &H40) ' PinState hinzufügen.
            End If

            If devicepara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then
                ParaSend(41) = CByte(devicepara(ParaNames.AutoPress).Value Mod 256)
                ParaSend(42) = CByte(devicepara(ParaNames.AutoPress).Value \ 256)
            End If

            If devicepara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or devicepara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                ' With the alarm state 0, pressure 0 is sent; WriteDeviceParameters turns a 0
                ' pressure back into state 0.
                If devicepara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = CByte(devicepara(ParaNames.MaskAlarmPress).Value Mod 256)
                    ParaSend(44) = CByte(devicepara(ParaNames.MaskAlarmPress).Value \ 256)
                End If
            End If

            If devicepara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                ' The search text is the two-character line break vbCrLf, and ParaIndex +
                ' 2 skips exactly that length, so both must change together. Only the first match
                ' is cut out.
                ParaIndex = InStr(devicepara(ParaNames.IntroText).Value, vbCrLf)
                If ParaIndex = 0 Then
                    IntroText = devicepara(ParaNames.IntroText).Value
                Else
                    IntroText = Left(devicepara(ParaNames.IntroText).Value, ParaIndex - 1) & Mid(devicepara(ParaNames.IntroText).Value, ParaIndex + 2)
                End If
                ' The text fills bytes 81 to 112, one character per byte, padded with zeros;
                ' anything past 32 characters is dropped.
                ParaIndex = 81
                Do While ParaIndex < 113
                    If Len(IntroText) > 0 Then
                        ParaSend(ParaIndex) = Asc(Left(IntroText, 1))
                        ' Reverse of the seven-entry table in WriteDeviceParameters; both tables
                        ' must list the same pairs.
                        Select Case ParaSend(ParaIndex)
                            Case 228
                                ParaSend(ParaIndex) = 132
                            Case 196
                                ParaSend(ParaIndex) = 142
                            Case 252
                                ParaSend(ParaIndex) = 129
                            Case 220
                                ParaSend(ParaIndex) = 154
                            Case 246
                                ParaSend(ParaIndex) = 148
                            Case 214
                                ParaSend(ParaIndex) = 153
                            Case 223
                                ParaSend(ParaIndex) = 224
                        End Select
                        IntroText = Mid(IntroText, 2)
                    Else
                        ParaSend(ParaIndex) = 0
                    End If
                    ParaIndex = ParaIndex + 1
                Loop
            End If

        Catch ex As Exception
            If debugvar Then
                ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the same three bytes for every CMD; SendFactorySettings passes the result to
    ''' WriteData together with command &amp;H10.
    ''' </summary>
    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Dim BlockNumber(2) As Byte

        Try
            BlockNumber(0) = &H3DS
            BlockNumber(1) = &H34S
            BlockNumber(2) = &H20S
            Return BlockNumber
        Catch ex As Exception
            If debugvar Then
                ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Restores factory defaults on the device and checks that they took effect. Factory parameters
    ''' are given their Def values, the send block is built and stamped with the PC clock, then
    ''' written, read back, decoded and compared. Each failure shows its own numbered message, and a
    ''' failed write or read ends the method before decoding.
    ''' </summary>
    Public Overrides Sub SendFactorySettings()
        Dim ParaIndex As Integer
        Dim TimePart As Integer
        Dim result As Integer

        Try
            Dim ParaCheck As Boolean
            ' Marking a parameter Changed is what makes WriteParaSend and WriteServiceParaSend
            ' copy it. Parameters without the Factory flag keep their current Value and Changed
            ' state.
            For ParaIndex = 0 To UBound(devicepara)
                If Device.devicepara(ParaIndex).Factory Then
                    Device.devicepara(ParaIndex).Changed = ParaChangedState.Changed
                    Device.devicepara(ParaIndex).Value = Device.devicepara(ParaIndex).Def
                End If
            Next ParaIndex

            ' IniParaSend must run first because the two write methods only overwrite slots.
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()

            ' The clock bytes are always overwritten with the PC's current time, whether or not
            ' any time parameter changed.
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            TimePart = Second(dtNow)
            ParaSend(1) = TimePart
            TimePart = Minute(dtNow)
            ParaSend(2) = TimePart
            TimePart = Hour(dtNow)
            ParaSend(3) = TimePart
            ParaSend(4) = &HFFS
            TimePart = DateAndTime.Day(dtNow)
            ParaSend(5) = TimePart
            TimePart = Month(dtNow)
            ParaSend(6) = TimePart
            TimePart = Year(dtNow)
            TimePart = TimePart Mod 100
            ParaSend(7) = TimePart

            ' A nonzero result shows the error code and sets ParaCheck, but the readback still
            ' runs.
            result = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(&H10, ParaSend, prDeviceHandle.GetBlockNumber(&H10))
            ParaCheck = False
            If result <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & result & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                ParaCheck = True
            End If

            ' Pauses 50 ms before the block is read back with command &H00.
            Threading.Thread.Sleep(50)
            Dim Text2 As String
            Text2 = ObdeRa.common.ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")

            ChangeProgressComment(Text2)
            If Not devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H0S, RCISubCommand.EMPTY_COMMAND) = 0 Then
                ' Message 1070 appears only if the write had not already reported an error, so a
                ' single pass shows one error message at most.
                If ParaCheck = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ParaCheck = True
            End If

            ' Any write or read failure stops here, before decoding, so devicepara keeps the
            ' defaults set above.
            If ParaCheck = True Then Exit Sub

            DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data
            ' werks = 99 leaves the counters in bytes 45 to 64 and the intro text untouched, so
            ' only the other fields are replaced by what the device stored.
            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance.PortCommunication.Data)

            If Not PlausibilityPara() Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' For each factory parameter still marked Changed: if the device returned the default,
            ' the flag is cleared; otherwise it stays set, and message 1080 is shown afterwards.
            ' Index 18 never triggers the message but keeps its Changed flag when its value
            ' differs.
            For ParaIndex = 0 To UBound(devicepara)
                If devicepara(ParaIndex).Changed = ParaChangedState.Changed And devicepara(ParaIndex).Factory Then
                    If devicepara(ParaIndex).Def = devicepara(ParaIndex).Value Then
                        devicepara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        If ParaIndex <> 18 Then
                            ParaCheck = True
                            devicepara(ParaIndex).Changed = ParaChangedState.Changed
                        End If
                    End If
                End If
            Next ParaIndex

            If ParaCheck = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' View: workaround for TREND S - invalid real data
            Dim counter As Integer = 0
            ' VB's Or evaluates both sides, so GetRealtimeDataRCI is called once more even after
            ' counter exceeds 2. The loop makes up to four calls in all, at counter values 0, 1, 2
            ' and 3.
            While Not (GetRealtimeDataRCI() Or counter > 2)
                ' sometimes there are invalid values on the first try
                counter += 1
            End While
            ' The three views are refreshed after the readback, so they show the values the device
            ' returned.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            If debugvar Then
                ErrorMessage("SendFactorySettings, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Commits every changed patient parameter by copying Value to Saved and clearing Changed.
    ''' PatDataSave ends True only if no parameter was changed. The patient form is then redrawn and
    ''' the patient send buffer is rebuilt, initialised before it is written. The function sets no
    ''' return value.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked() As Object

        Dim ParaIndex As Integer

        Try
            PatDataSave = True
            ParaIndex = 0
            Do While ParaIndex <= UBound(PatientPara)
                If PatientPara(ParaIndex).Changed = ParaChangedState.Changed Then
                    PatientPara(ParaIndex).Saved = PatientPara(ParaIndex).Value
                    PatDataSave = False
                    PatientPara(ParaIndex).Changed = ParaChangedState.NotChanged
                End If
                ParaIndex = ParaIndex + 1
            Loop

            DesignView(prFrmPatient)

            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()

        Catch ex As Exception
            If debugvar Then
                ErrorMessage("AcceptPatientDataClicked, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

#End Region

End Class
