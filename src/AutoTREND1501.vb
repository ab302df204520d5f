' Translates between the device's parameter block and the program's parameter table for one device
' type, building on AutoCPAP. WriteDeviceParameters unpacks a raw block read from the port into
' Device.DevicePara and then copies every Value into Saved. IniParaSend fills the outgoing
' ParaSend buffer with filler bytes. WriteParaSend and WriteServiceParaSend then overwrite only
' the fields whose parameters are marked changed. Numbers are little-endian, with two bytes for
' pressures and PIN and four for counters and times, and the text fields are fixed at 32 bytes.
' SendFactorySettings chains these calls: reset to defaults, build and write the buffer, read it
' back, decode it and compare.
Option Strict Off
Option Explicit On

Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef

''' <summary>
''' Pressures, mode and most settings go through WriteParaSend. Counters, clock, alarm clock and
''' serial number go through WriteServiceParaSend, which writes most of its fields only when
''' Deklarationen.ServiceMode allows it.
''' </summary>
Public Class AutoTREND1501
    Inherits AutoCPAP

    ''' <summary>
    ''' Sets Bound and the two wait times. The wait times belong to Deklarationen, not to this
    ''' instance, so constructing this class changes them for all code that reads them afterwards.
    ''' </summary>
    Public Sub New()
        Bound = 157
        Deklarationen.WaitTime = 0
        Deklarationen.WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' Returns 1 if any of bits 2 to 5 of status byte 2 is set, 0 if none is, and -1 if the read
    ''' failed. Byte 20 (bits 2 and 4) gives 1; 0xC3 (bits 0, 1, 6, 7) gives 0. If an exception is
    ''' caught, the function returns -1, the same result as a failed read.
    ''' </summary>
    Public Function CheckDevicePower() As Integer
        Dim PowerBits(7) As Byte
        Dim ReadResult As Integer
        Dim Data() As Byte
        Try
            ' Command 64 is sent with an empty sub-command. The reply bytes are then taken from
            ' PortCommunication.Data, not from the return value.
            ReadResult = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(64, RCISubCommand.EMPTY_COMMAND)
            Data = devicelog.DeviceModel.getInstance.PortCommunication.Data

            If ReadResult = 0 Then
                Dim i As Integer
                ' The byte is split lowest bit first, so PowerBits(i) is bit i.
                For i = 0 To 7
                    PowerBits(i) = Data(2) Mod 2
                    ' Dividing in place leaves Data(2) at 0 after the eight passes, so code after
                    ' the loop cannot read the original status byte from Data.
                    Data(2) = Data(2) \ 2
                Next

                ' Or does not short-circuit, so all four tests run. That is harmless here because
                ' they only compare array elements.
                If PowerBits(2) = 1 Or PowerBits(3) = 1 Or PowerBits(4) = 1 Or PowerBits(5) = 1 Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return -1
            End If
        Catch ex As Exception
            CheckDevicePower = -1
            If Deklarationen.Debugvar = True Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Copies changed service values into ParaSend at fixed byte offsets. Anything not marked
    ''' ParaChangedState.Changed keeps whatever IniParaSend or an earlier write left there. The
    ''' clock, alarm clock, AlarmClockSlumber and filter time are handled in every service mode.
    ''' Counters, serial number and menu settings need ServiceMode of at least CONTROLLER. Display
    ''' flags and the extra counters need exactly PHTController.
    ''' </summary>
    Public Overrides Sub WriteServiceParaSend()
        Dim adress As Long
        Dim i As Integer
        Dim SerialNumberText As String

        Try
            'Filterzeit
            i = ParaNames.FilterTime
            If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                ' This is a four-byte little-endian split. i holds the parameter index only until
                ' the next line replaces it with the shifted value, so DevicePara(i) must not be
                ' read again after that. Example: 70000 becomes 112, 17, 1, 0 in bytes 57 to 60.
                ParaSend(57) = Device.DevicePara(i).Value Mod 256
                i = Device.DevicePara(i).Value \ 256
                ParaSend(58) = i Mod 256
                i = i \ 256
                ParaSend(59) = i Mod 256
                ParaSend(60) = i \ 256
            End If

            'Alarmzeit
            If Device.DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then
                ' Byte 39 packs the on/off state into bit 7 above a 7-bit minute. This matches the
                ' \ 128 and Mod 128 split in WriteDeviceParameters; state 1 with minute 30 gives
                ' 158.
                ParaSend(39) = Device.DevicePara(ParaNames.AlarmClockState).Value * 128 + Device.DevicePara(ParaNames.AlarmClockMinute).Value
                ParaSend(40) = Device.DevicePara(ParaNames.AlarmClockHour).Value

            End If

            If Device.DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then
                ParaSend(23) = Device.DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            'Time-Date
            If Device.DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                ' A change to the seconds alone does not trigger this block, but when the block
                ' runs the stored seconds are sent too. Bytes 0 and 4 are fixed at 0 and 255, and
                ' WriteDeviceParameters skips both when reading.
                ParaSend(0) = 0
                ParaSend(1) = Device.DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = Device.DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = Device.DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = 255
                ParaSend(5) = Device.DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = Device.DevicePara(ParaNames.DateMonth).Value
                ' Only the last two decimal digits of the year are sent, so 1234 gives 34.
                ' WriteDeviceParameters later stores byte 7 back as that two-digit value.
                i = Device.DevicePara(ParaNames.DateYear).Value
                i = i Mod 100
                ParaSend(7) = i
            End If

            ' The PHTController block below is nested inside this one, so it runs only when that
            ' mode also compares at or above CONTROLLER.
            If Deklarationen.ServiceMode >= ServiceModes.CONTROLLER Then
                'Standbyzeit
                i = ParaNames.StandByTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(45) = Device.DevicePara(i).Value Mod 256
                    i = Device.DevicePara(i).Value \ 256
                    ParaSend(46) = i Mod 256
                    i = i \ 256
                    ParaSend(47) = i Mod 256
                    ParaSend(48) = i \ 256
                End If

                'Gebläsezeit
                i = ParaNames.BlowerTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(49) = Device.DevicePara(i).Value Mod 256
                    i = Device.DevicePara(i).Value \ 256
                    ParaSend(50) = i Mod 256
                    i = i \ 256
                    ParaSend(51) = i Mod 256
                    ParaSend(52) = i \ 256
                End If

                'Gesamttherapiezeit
                i = ParaNames.TherapyTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(53) = Device.DevicePara(i).Value Mod 256
                    i = Device.DevicePara(i).Value \ 256
                    ParaSend(54) = i Mod 256
                    i = i \ 256
                    ParaSend(55) = i Mod 256
                    ParaSend(56) = i \ 256
                End If

                'Blower On
                i = ParaNames.BlowerCycle
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(65) = Device.DevicePara(i).Value Mod 256
                    i = Device.DevicePara(i).Value \ 256
                    ParaSend(66) = i Mod 256
                    i = i \ 256
                    ParaSend(67) = i Mod 256
                    ParaSend(68) = i \ 256
                End If

                'FilterCycle
                i = ParaNames.FilterCycle
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(69) = Device.DevicePara(i).Value Mod 256
                    i = Device.DevicePara(i).Value \ 256
                    ParaSend(70) = i Mod 256
                    i = i \ 256
                    ParaSend(71) = i Mod 256
                    ParaSend(72) = i \ 256
                End If

                'Standby-Servicetime
                i = ParaNames.StandByServiceTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(145) = Device.DevicePara(i).Value Mod 256
                    i = Device.DevicePara(i).Value \ 256
                    ParaSend(146) = i Mod 256
                    i = i \ 256
                    ParaSend(147) = i Mod 256
                    ParaSend(148) = i \ 256
                End If

                'Blower-Servicetime
                i = ParaNames.BlowerServiceTime
                If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                    ParaSend(149) = Device.DevicePara(i).Value Mod 256
                    i = Device.DevicePara(i).Value \ 256
                    ParaSend(150) = i Mod 256
                    i = i \ 256
                    ParaSend(151) = i Mod 256
                    ParaSend(152) = i \ 256
                End If

                'SerialNumber should be allways changed
                If Deklarationen.prFrmTimesCounters.PnlSNSerivce.Visible Then
                    i = ParaNames.SerialNumber
                    ' The serial number fills bytes 113 to 144 one character per byte, left to
                    ' right. A shorter text is padded with 0 and a longer one is cut at 32
                    ' characters. Here the copy happens only while the serial-number panel on
                    ' prFrmTimesCounters is visible.
                    If Device.DevicePara(i).Changed = "1" Then
                        adress = 113

                        SerialNumberText = Device.DevicePara(i).Value
                        Do While adress < 145
                            If Len(SerialNumberText) > 0 Then
                                ParaSend(adress) = Asc(Left(SerialNumberText, 1))
                                SerialNumberText = Mid(SerialNumberText, 2)
                            Else
                                ParaSend(adress) = 0
                            End If
                            adress = adress + 1
                        Loop
                    End If
                End If

                ' Both menu parameters are handed to saveRCIParameter together with the buffer.
                ' WriteParaSend makes the same two calls, so in SendFactorySettings they run twice
                ' on the same ParaSend.
                saveRCIParameter(ParaNames.MenuType, ParaSend)
                saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                ' Display flags 16 to 20, the counters at 61, 73 and 77, and a second copy of the
                ' serial-number block are written only in this mode. This serial copy does not
                ' depend on the panel being visible; with the panel visible, the same bytes get
                ' the same text twice.
                If Deklarationen.ServiceMode = ServiceModes.PHTController Then
                    'display intro visible
                    i = ParaNames.DisplayIntro
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(16) = Device.DevicePara(i).Value
                    End If

                    'display software version visible
                    i = ParaNames.DisplaySWVersion
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(17) = Device.DevicePara(i).Value
                    End If

                    'display therapy
                    i = ParaNames.DisplayTherapy
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(18) = Device.DevicePara(i).Value
                    End If

                    'display EEPROM storage
                    i = ParaNames.EEPROMStorage
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(19) = Device.DevicePara(i).Value
                    End If

                    'display parameters
                    i = ParaNames.DisplayParameter
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                        ParaSend(20) = Device.DevicePara(i).Value
                    End If

                    'Standbytime
                    i = ParaNames.StandByCycle
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(61) = Device.DevicePara(i).Value Mod 256
                        i = Device.DevicePara(i).Value \ 256
                        ParaSend(62) = i Mod 256
                        i = i \ 256
                        ParaSend(63) = i Mod 256
                        ParaSend(64) = i \ 256
                    End If

                    'Standbytime
                    i = ParaNames.StandByRealTime
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(73) = Device.DevicePara(i).Value Mod 256
                        i = Device.DevicePara(i).Value \ 256
                        ParaSend(74) = i Mod 256
                        i = i \ 256
                        ParaSend(75) = i Mod 256
                        ParaSend(76) = i \ 256
                    End If

                    'Blowertime
                    i = ParaNames.BlowerRealTime
                    If Device.DevicePara(i).Changed = ParaChangedState.Changed Then

                        ParaSend(77) = Device.DevicePara(i).Value Mod 256
                        i = Device.DevicePara(i).Value \ 256
                        ParaSend(78) = i Mod 256
                        i = i \ 256
                        ParaSend(79) = i Mod 256
                        ParaSend(80) = i \ 256
                    End If

                    'SerialNumber should be allways changed
                    i = ParaNames.SerialNumber
                    If Device.DevicePara(i).Changed = "1" Then
                        adress = 113

                        SerialNumberText = Device.DevicePara(i).Value
                        Do While adress < 145
                            If Len(SerialNumberText) > 0 Then
                                ParaSend(adress) = Asc(Left(SerialNumberText, 1))
                                SerialNumberText = Mid(SerialNumberText, 2)
                            Else
                                ParaSend(adress) = 0
                            End If
                            adress = adress + 1
                        Loop
                    End If
                End If
            End If

        Catch ex As Exception
            ' Exceptions are logged only when Debugvar is set and are otherwise dropped. Fields
            ' written before the exception stay in ParaSend.
            If Deklarationen.Debugvar = True Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Decodes a raw block into Device.DevicePara using the same offsets that the two
    ''' Write...ParaSend methods encode. werks = 99, as passed by SendFactorySettings, skips
    ''' StandByCycle, the standby, blower, therapy, filter and service counters, and the intro text,
    ''' so those keep their current values. The block must hold at least 159 bytes because index 158
    ''' is read. A shorter array throws, and the Catch then leaves every later parameter and all
    ''' Saved copies unchanged.
    ''' </summary>
    Public Overrides Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData As Byte())
        Dim i As Integer
        Dim Value As Integer
        Dim IntroChar As String
        Dim adress As Long
        Dim Data() As Byte

        Try
            Data = ParameterRawData
            'Zeit schreiben
            Device.DevicePara(ParaNames.TimeSecond).Value = Data(1)
            Device.DevicePara(ParaNames.TimeMinute).Value = Data(2)
            Device.DevicePara(ParaNames.TimeHour).Value = Data(3)
            Device.DevicePara(ParaNames.DateDay).Value = Data(5)
            Device.DevicePara(ParaNames.DateMonth).Value = Data(6)
            Device.DevicePara(ParaNames.DateYear).Value = Data(7)
            ' The seconds counter is reset right after the device clock is stored and before
            ' updateTime runs. The timer on prFrmTimesCounters is enabled only when Online is set,
            ' and this method never disables it.
            Deklarationen.prFrmTimesCounters.TotalSecondCounter = 0

            devicelog.DeviceModel.getInstance.CurrentDevice.updateTime()

            If Deklarationen.Online = True Then Deklarationen.prFrmTimesCounters.TimerNow.Enabled = True

            'Static Parameters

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
            ' AutoTime is capped at 10, so a raw byte of 15 is stored as 10.
            If Device.DevicePara(ParaNames.AutoTime).Value > 10 Then Device.DevicePara(ParaNames.AutoTime).Value = 10

            Device.DevicePara(ParaNames.MaskAlarmTime).Value = Data(22)
            Device.DevicePara(ParaNames.AlarmClockSlumber).Value = Data(23)
            Device.DevicePara(ParaNames.PressStep).Value = Data(24)

            Device.DevicePara(ParaNames.PressCPAP).Value = Data(26)
            ' Two-byte values are little-endian: the high byte is stored first, then multiplied by
            ' 256 and the low byte added. Bytes 25 = 44 and 26 = 1 give 300.
            Device.DevicePara(ParaNames.PressCPAP).Value = (Device.DevicePara(ParaNames.PressCPAP).Value * 256) + Data(25)

            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Data(28)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = (Device.DevicePara(ParaNames.SoftPressCPAP).Value * 256) + Data(27)

            Device.DevicePara(ParaNames.MinPress).Value = Data(30)
            Device.DevicePara(ParaNames.MinPress).Value = (Device.DevicePara(ParaNames.MinPress).Value * 256) + Data(29)

            Device.DevicePara(ParaNames.MaxPress).Value = Data(32)
            Device.DevicePara(ParaNames.MaxPress).Value = (Device.DevicePara(ParaNames.MaxPress).Value * 256) + Data(31)

            Device.DevicePara(ParaNames.StartPress).Value = Data(34)
            Device.DevicePara(ParaNames.StartPress).Value = (Device.DevicePara(ParaNames.StartPress).Value * 256) + Data(33)

            Device.DevicePara(ParaNames.SoftPressAPAP).Value = Data(36)
            Device.DevicePara(ParaNames.SoftPressAPAP).Value = (Device.DevicePara(ParaNames.SoftPressAPAP).Value * 256) + Data(35)

            ' PIN state and code are decoded by helpers that receive the whole block.
            ' WriteParaSend encodes them into bytes 37 and 38.
            Device.DevicePara(ParaNames.PinState).Value = devicedef.DeviceParameters.getPinState(Data)
            Device.DevicePara(ParaNames.PinCode).Value = devicedef.DeviceParameters.getPinCode(Data)

            Device.DevicePara(ParaNames.AlarmClockState).Value = Data(39) \ 128
            Device.DevicePara(ParaNames.AlarmClockMinute).Value = Data(39) Mod 128
            Device.DevicePara(ParaNames.AlarmClockHour).Value = Data(40)

            Device.DevicePara(ParaNames.AutoPress).Value = Data(42)
            Device.DevicePara(ParaNames.AutoPress).Value = (Device.DevicePara(ParaNames.AutoPress).Value * 256) + Data(41)

            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Data(44)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = (Device.DevicePara(ParaNames.MaskAlarmPress).Value * 256) + Data(43)

            'Air Apnoea Mask-Alarm Level to invisible if p = 0
            If Device.DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                ' A mask-alarm pressure of 0 is stored as state 0 with pressure 300. WriteParaSend
                ' sends 0 and 0 whenever the state is 0, so the 300 never goes out while the state
                ' stays 0.
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 0
                Device.DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            ' The factory-settings read-back passes 99, so these counters keep the values already
            ' in the table.
            If werks <> 99 Then

                Device.DevicePara(ParaNames.StandByTime).Value = Data(45)
                Value = Data(46)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (Value * 256)
                Value = Data(47)
                ' 2 ^ 16 and 2 ^ 24 are Double powers; with Option Strict Off the sum is converted
                ' back on assignment. Bytes 45 to 48 of 112, 17, 1, 0 give 112 + 17*256 + 1*65536
                ' = 70000.
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (Value * 2 ^ 16)
                Value = Data(48)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (Value * 2 ^ 24)

                Device.DevicePara(ParaNames.BlowerTime).Value = Data(49)
                Value = Data(50)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (Value * 256)
                Value = Data(51)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (Value * 2 ^ 16)
                Value = Data(52)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (Value * 2 ^ 24)

                Device.DevicePara(ParaNames.TherapyTime).Value = Data(53)
                Value = Data(54)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (Value * 256)
                Value = Data(55)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (Value * 2 ^ 16)
                Value = Data(56)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (Value * 2 ^ 24)

                Device.DevicePara(ParaNames.FilterTime).Value = Data(57)
                Value = Data(58)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (Value * 256)
                Value = Data(59)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (Value * 2 ^ 16)
                Value = Data(60)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (Value * 2 ^ 24)

                Device.DevicePara(ParaNames.StandByCycle).Value = Data(61)
                Value = Data(62)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (Value * 256)
                Value = Data(63)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (Value * 2 ^ 16)
                Value = Data(64)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (Value * 2 ^ 24)
            End If
            ' BlowerCycle and FilterCycle are decoded regardless of werks, unlike the counters
            ' around them.
            Device.DevicePara(ParaNames.BlowerCycle).Value = Data(65)
            Value = Data(66)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (Value * 256)
            Value = Data(67)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (Value * 2 ^ 16)
            Value = Data(68)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (Value * 2 ^ 24)

            Device.DevicePara(ParaNames.FilterCycle).Value = Data(69)
            Value = Data(70)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (Value * 256)
            Value = Data(71)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (Value * 2 ^ 16)
            Value = Data(72)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (Value * 2 ^ 24)

            If werks <> 99 Then
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Data(145)
                Value = Data(146)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (Value * 256)
                Value = Data(147)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (Value * 2 ^ 16)
                Value = Data(148)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (Value * 2 ^ 24)

                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Data(149)
                Value = Data(150)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (Value * 256)
                Value = Data(151)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (Value * 2 ^ 16)
                Value = Data(152)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (Value * 2 ^ 24)

            End If

            ' ExistingLanguage is decoded as a full four-byte value, but WriteParaSend only ever
            ' sends 2, 0, 0, 0 for it.
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Data(153)
            Value = Data(154)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (Value * 256)
            Value = Data(155)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (Value * 2 ^ 16)
            Value = Data(156)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (Value * 2 ^ 24)

            initializeRCIParameter(ParaNames.MenuType, Data)


            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, Data)

            ' FlexLevel comes from byte 158, which is also the last index IniParaSend allocates
            ' for ParaSend.
            Device.DevicePara(ParaNames.FlexLevel).Value = Data(158)

            ' The two real-time counters are decoded even when werks is 99.
            Device.DevicePara(ParaNames.StandByRealTime).Value = Data(73)
            Value = Data(74)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (Value * 256)
            Value = Data(75)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (Value * 2 ^ 16)
            Value = Data(76)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (Value * 2 ^ 24)

            Device.DevicePara(ParaNames.BlowerRealTime).Value = Data(77)
            Value = Data(78)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (Value * 256)
            Value = Data(79)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (Value * 2 ^ 16)
            Value = Data(80)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (Value * 2 ^ 24)

            'Intro Text
            If werks <> 99 Then
                ' The intro text runs from byte 81 for at most 32 bytes and stops early at the
                ' first 0 or 255, so the result carries no padding.
                adress = 81

                Device.DevicePara(ParaNames.IntroText).Value = ""
                Do While adress < 113 And Data(adress) <> 0 And Data(adress) <> 255

                    ' These seven recodings are the exact reverse of the mapping in WriteParaSend,
                    ' and any other byte becomes the character with that code through Chr.
                    ' Changing one table without the other breaks the round trip for those
                    ' characters.
                    Select Case Data(adress)

                        'separate Umcodierung für Umlaute und Sonderzeichen (wegen A6-Maske)
                        Case 132 'ä
                            IntroChar = Chr(228)
                        Case 142 'Ä
                            IntroChar = Chr(196)
                        Case 129 'ü
                            IntroChar = Chr(252)
                        Case 154 'Ü
                            IntroChar = Chr(220)
                        Case 148 'ö
                            IntroChar = Chr(246)
                        Case 153 'Ö
                            IntroChar = Chr(214)
                        Case 224 'ß
                            IntroChar = Chr(223)
                        Case Else
                            IntroChar = Chr(Data(adress))
                    End Select

                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & IntroChar
                    adress = adress + 1
                Loop
                Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value
            End If

            'Seriennummer
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            ' Unlike the intro text, the serial number always gets 32 characters, because each 0
            ' or 255 becomes a space rather than ending the text. When WriteServiceParaSend sends
            ' it back, a space goes out as its character code, not as 0.
            adress = 113
            Do While adress < 145
                If Data(adress) <> 0 And Data(adress) <> 255 Then
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(Data(adress))
                Else
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & " "
                End If
                adress = adress + 1
            Loop

            ' Every parameter gets Saved = Value, including any skipped for werks 99, so Saved
            ' matches the table as it now stands.
            For i = 0 To UBound(Device.DevicePara)
                Device.DevicePara(i).Saved = Device.DevicePara(i).Value
            Next

        Catch ex As Exception
            ' An exception here leaves earlier fields updated and later ones untouched, including
            ' all Saved copies.
            If Deklarationen.Debugvar = True Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' No device read happens. PatientData is cleared and the fixed code 2 is returned for the
    ''' caller to interpret.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer
        PatientData = Nothing
        Return 2
    End Function

    ''' <summary>
    ''' CMD is ignored. Each call builds a new three-byte array with the same contents, which
    ''' SendFactorySettings passes to WriteData.
    ''' </summary>
    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Try
            Dim BlockNumber(2) As Byte
            BlockNumber(0) = 61
            BlockNumber(1) = 52
            BlockNumber(2) = 46
            GetBlockNumber = BlockNumber

        Catch ex As Exception
            If Deklarationen.Debugvar = True Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Must run before WriteParaSend and WriteServiceParaSend, because ReDim replaces ParaSend and
    ''' discards anything they wrote. Indices 0 to 158 give 159 bytes. Fields the Write methods
    ''' leave alone keep these filler values when the buffer is sent.
    ''' </summary>
    Public Overrides Sub IniParaSend()
        Dim adress As Long
        Dim GesAdr As Long
        Try
            GesAdr = 158

            ReDim Deklarationen.ParaSend(GesAdr)

            adress = 0
            While adress <= 44
                Deklarationen.ParaSend(adress) = &HFF
                adress = adress + 1
            End While

            adress = 45

            Do While adress <= 80
                ' The four-byte fields start at 45, so each multiple of 4 holds a field's top
                ' byte. Every untouched four-byte field therefore reads little-endian as 7F FF FF
                ' FF; bytes 45 to 48 are FF, FF, FF, 7F.
                If adress Mod 4 = 0 Then
                    Deklarationen.ParaSend(adress) = &H7F
                Else
                    Deklarationen.ParaSend(adress) = &HFF
                End If
                adress = adress + 1
            Loop

            adress = 81
            While adress <= 144
                Deklarationen.ParaSend(adress) = &HFF
                adress = adress + 1
            End While

            adress = 145
            Do While adress <= GesAdr
                ' The fields from 145 follow the same pattern, with top bytes on 148, 152 and 156.
                ' Bytes 157 and 158 stay FF.
                If adress Mod 4 = 0 Then
                    Deklarationen.ParaSend(adress) = &H7F
                Else
                    Deklarationen.ParaSend(adress) = &HFF
                End If
                adress = adress + 1
            Loop

        Catch ex As Exception
            If Deklarationen.Debugvar = True Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the therapy, PIN, mask-alarm, intro-text, language and flex fields of ParaSend for
    ''' parameters marked changed. Pressures are treated as one group: a change to any of the seven
    ''' listed parameters causes mode and all six pressures to be written.
    ''' </summary>
    Public Overrides Sub WriteParaSend()
        Dim PressureChanged As Boolean
        Dim adress As Long
        Dim IntroText As String
        Dim [Char] As Byte

        Try
            PressureChanged = False

            ' The loop checks every parameter index against the seven pressure-related names. Only
            ' the Changed flags of those seven can set PressureChanged.
            For adress = 0 To UBound(Device.DevicePara)
                Select Case adress
                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP
                        If Device.DevicePara(adress).Changed = ParaChangedState.Changed Then
                            PressureChanged = True
                        End If
                    Case Else
                End Select
            Next

            If PressureChanged = True Then
                ParaSend(9) = Device.DevicePara(ParaNames.Mode).Value

                ' The low byte goes first, so 300 becomes 44 in byte 25 and 1 in byte 26.
                ParaSend(25) = Device.DevicePara(ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = Device.DevicePara(ParaNames.PressCPAP).Value \ 256

                ParaSend(27) = Device.DevicePara(ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = Device.DevicePara(ParaNames.SoftPressCPAP).Value \ 256

                ParaSend(29) = Device.DevicePara(ParaNames.MinPress).Value Mod 256
                ParaSend(30) = Device.DevicePara(ParaNames.MinPress).Value \ 256

                ParaSend(31) = Device.DevicePara(ParaNames.MaxPress).Value Mod 256
                ParaSend(32) = Device.DevicePara(ParaNames.MaxPress).Value \ 256

                ParaSend(33) = Device.DevicePara(ParaNames.StartPress).Value Mod 256
                ParaSend(34) = Device.DevicePara(ParaNames.StartPress).Value \ 256

                ParaSend(35) = Device.DevicePara(ParaNames.SoftPressAPAP).Value Mod 256
                ParaSend(36) = Device.DevicePara(ParaNames.SoftPressAPAP).Value \ 256
            End If

            'Special Parameters
            If Device.DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed Then
                ParaSend(8) = Device.DevicePara(ParaNames.Language).Value
            End If

            If Device.DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then
                ParaSend(10) = Device.DevicePara(ParaNames.AutoState).Value
            End If

            If Device.DevicePara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then
                ParaSend(11) = Device.DevicePara(ParaNames.MaskTestTime).Value
            End If

            If Device.DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then
                ParaSend(12) = Device.DevicePara(ParaNames.SoftStartTime).Value
            End If

            If Device.DevicePara(ParaNames.HeatingStep).Changed = ParaChangedState.Changed Then
                ParaSend(13) = Device.DevicePara(ParaNames.HeatingStep).Value
            End If

            If Device.DevicePara(ParaNames.AutoTime).Changed = ParaChangedState.Changed Then
                ParaSend(21) = Device.DevicePara(ParaNames.AutoTime).Value
            End If

            If Device.DevicePara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then
                ParaSend(22) = Device.DevicePara(ParaNames.MaskAlarmTime).Value
            End If

            If Device.DevicePara(ParaNames.PressStep).Changed = ParaChangedState.Changed Then
                ParaSend(24) = Device.DevicePara(ParaNames.PressStep).Value
            End If

            ' A change to either the code or the state rewrites both bytes. Byte 38 carries the
            ' code's high byte plus 64 when PinState is 0. PinCode 1234 gives 210 and 68 with
            ' state 0, and 210 and 4 with state 1.
            If Device.DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.PinState).Changed = ParaChangedState.Changed Then
                ParaSend(37) = Device.DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = Device.DevicePara(ParaNames.PinCode).Value \ 256
                ParaSend(38) = ParaSend(38) + ((1 - Device.DevicePara(ParaNames.PinState).Value) * 64)
            End If

            If Device.DevicePara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then
                ParaSend(41) = Device.DevicePara(ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = Device.DevicePara(ParaNames.AutoPress).Value \ 256
            End If

            'Air Apnoea Mask Alarm
            If Device.DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                ' State 0 sends pressure 0, which WriteDeviceParameters reads back as state 0.
                If Device.DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = Device.DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = Device.DevicePara(ParaNames.MaskAlarmPress).Value \ 256
                End If
            End If

            'Intro Text
            If Device.DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                ' Only the first CR LF pair is removed. "AB" & vbCrLf & "CD" becomes "ABCD", but a
                ' second line break would be sent as the characters 13 and 10.
                adress = InStr(Device.DevicePara(ParaNames.IntroText).Value, vbCrLf)

                If adress = 0 Then
                    IntroText = Device.DevicePara(ParaNames.IntroText).Value
                Else
                    IntroText = Left(Device.DevicePara(ParaNames.IntroText).Value, adress - 1)
                    IntroText = IntroText & Mid(Device.DevicePara(ParaNames.IntroText).Value, adress + 2)
                End If

                adress = 81

                ' The text fills bytes 81 to 112, and anything past 32 characters is dropped. A
                ' shorter text is padded with 0, the byte at which WriteDeviceParameters stops
                ' reading.
                Do While adress < 113
                    If Len(IntroText) > 0 Then
                        ParaSend(adress) = Asc(Left(IntroText, 1))
                        [Char] = ParaSend(adress)

                        ' Asc gives the character code; the seven characters listed are then
                        ' replaced by the bytes that WriteDeviceParameters maps back. Any other
                        ' code is sent as it is.
                        Select Case [Char]

                            'separate Umcodierung für Umlaute und Sonderzeichen (wegen A6-Maske)
                            Case 228 'ä
                                ParaSend(adress) = 132

                            Case 196 'Ä
                                ParaSend(adress) = 142
                            Case 252 'ü
                                ParaSend(adress) = 129

                            Case 220 'Ü
                                ParaSend(adress) = 154

                            Case 246 'ö
                                ParaSend(adress) = 148

                            Case 214 'Ö
                                ParaSend(adress) = 153
                            Case 223 'ß
                                ParaSend(adress) = 224
                        End Select

                        IntroText = Mid(IntroText, 2)
                    Else
                        ParaSend(adress) = 0
                    End If

                    adress = adress + 1
                Loop
            End If

            If Device.DevicePara(ParaNames.ExistingLanguage).Changed = ParaChangedState.Changed Then
                ' The value of ExistingLanguage is not used here: any change sends the fixed bytes
                ' 2, 0, 0, 0.
                ParaSend(153) = 2
                ParaSend(154) = &H0
                ParaSend(155) = &H0
                ParaSend(156) = &H0
            End If

            ' The two menu parameters go through saveRCIParameter on every call, not only when
            ' they are changed.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            'Flex Level
            If Device.DevicePara(ParaNames.FlexLevel).Changed = ParaChangedState.Changed Then
                ' Byte 158 is the last element of ParaSend as sized by IniParaSend.
                ParaSend(158) = Device.DevicePara(ParaNames.FlexLevel).Value
            End If

        Catch ex As Exception
            If Deklarationen.Debugvar = True Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Commits patient edits: each changed entry gets Saved = Value and its flag is reset.
    ''' PatDataSave ends True only when no entry was changed. The patient view is then refreshed,
    ''' and the patient buffer is rebuilt and filled through prDeviceHandle. No return value is
    ''' assigned, so the function returns Nothing.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked() As Object
        Dim i As Integer

        Try
            PatDataSave = True

            For i = 0 To UBound(PatientPara)
                If PatientPara(i).Changed = ParaChangedState.Changed Then
                    PatientPara(i).Saved = PatientPara(i).Value

                    PatDataSave = False
                    PatientPara(i).Changed = ParaChangedState.NotChanged
                End If
            Next

            ' DesignView runs after the flags are cleared, so it sees every patient entry as not
            ' changed.
            DesignView(prFrmPatient)
            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()

        Catch ex As Exception
            If Deklarationen.Debugvar = True Then ErrorMessage("AcceptPatientDataClicked, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Resets every parameter flagged Factory to its default, then builds and writes the whole
    ''' block with command 16 and reads it back with command 0. The read-back is decoded with werks
    ''' 99, and each factory parameter is compared with its default. Problems are reported in
    ''' message boxes, with the write error code or the fixed codes 1060, 1070 and 1080. A write or
    ''' read failure ends the method before decoding, and the views are refreshed only when the end
    ''' is reached.
    ''' </summary>
    Public Overrides Sub SendFactorySettings()

        Dim i As Integer
        Dim ErrCode As Integer
        Dim ErrorFlag As Boolean

        Dim Value As Integer

        Try
            ' Marking each factory parameter changed is what makes WriteParaSend and
            ' WriteServiceParaSend copy it into the buffer, within the service modes those methods
            ' allow.
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Factory = True Then
                    Device.DevicePara(i).Changed = ParaChangedState.Changed
                    Device.DevicePara(i).Value = Device.DevicePara(i).Def
                End If
            Next

            ' The order matters: IniParaSend recreates the buffer, so calling it after the Write
            ' methods would wipe their fields.
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()

            'Send Time-Date
            Deklarationen.ParaSend(0) = 0
            ' One snapshot of Now is taken so that seconds, minutes, hours and date all come from
            ' the same moment. These bytes overwrite whatever WriteServiceParaSend put there,
            ' whether or not the clock parameters were changed.
            Dim dtNow As Date = Now
            Value = DateAndTime.Second(dtNow)
            ParaSend(1) = Value
            Value = DateAndTime.Minute(dtNow)
            ParaSend(2) = Value
            Value = DateAndTime.Hour(dtNow)
            ParaSend(3) = Value
            ParaSend(4) = &HFF
            Value = DateAndTime.Day(dtNow)
            ParaSend(5) = Value
            Value = DateAndTime.Month(dtNow)
            ParaSend(6) = Value
            Value = DateAndTime.Year(dtNow)
            ' The year is cut to its last two digits, as in WriteServiceParaSend.
            Value = Value Mod 100
            ParaSend(7) = Value

            ' The block number is fetched through prDeviceHandle rather than directly from this
            ' instance.
            ErrCode = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            ErrorFlag = False
            ' A failed write still falls through to the read-back. ErrorFlag only stops a second
            ' message and ends the method before any parsing.
            If ErrCode <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & ErrCode & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                ErrorFlag = True
            End If

            ' A 50 ms pause separates the write from the read-back.
            Threading.Thread.Sleep(50)

            Dim waitText As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(waitText)

            ' Command 0 reads the block back. The 1070 message appears only if the write had not
            ' already reported an error.
            If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If ErrorFlag = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ErrorFlag = True
            End If

            If ErrorFlag = True Then
                Exit Sub
            End If

            ' The read-back is kept in DeviceParameterData and decoded with werks 99, so the
            ' counters and intro text in the table are not overwritten.
            Deklarationen.DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data

            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance.PortCommunication.Data)

            ' A failed plausibility check shows 1060 but does not stop the comparison below.
            If PlausibilityPara() = False Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' Each factory parameter still marked changed is compared with its default. A match
            ' clears the flag, while a mismatch leaves it set and leads to the 1080 message. For
            ' index 18, a mismatch is ignored and the flag stays as it was.
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Changed = ParaChangedState.Changed And Device.DevicePara(i).Factory = True Then
                    If Device.DevicePara(i).Def = Device.DevicePara(i).Value Then
                        Device.DevicePara(i).Changed = ParaChangedState.NotChanged
                    Else
                        If i <> 18 Then
                            ErrorFlag = True
                            Device.DevicePara(i).Changed = ParaChangedState.Changed
                        End If
                    End If
                End If
            Next

            ' ErrorFlag is False on arrival because of the earlier exit, so only the comparison
            ' loop can have set it.
            If ErrorFlag = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            i = 0
            ' Or does not short-circuit, so GetRealtimeDataRCI is called even on the check where i
            ' > 2 is already true. That makes up to four calls, at i = 0, 1, 2 and 3, stopping
            ' early on the first True.
            Do Until GetRealtimeDataRCI() Or i > 2
                i = i + 1
            Loop

            ' The three views are refreshed from the table even when the plausibility check or the
            ' comparison failed.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            If Deklarationen.Debugvar = True Then ErrorMessage("SendFactorySettings, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub


End Class
