' Maps this device model's raw parameter block to and from the Device.DevicePara table.
' WriteDeviceParameters decodes a block read from the port into Value fields and copies them into
' Saved. IniParaSend fills the outgoing ParaSend buffer with filler bytes; WriteParaSend and
' WriteServiceParaSend then overwrite only the slots whose parameter is marked Changed, so
' IniParaSend must run first. SendFactorySettings chains these steps, writes the buffer with
' command &H10, reads it back with command &H00 and decodes it again to verify it. Multi-byte
' numbers are little-endian on both sides, and the larger methods catch their own exceptions and
' log them only when Debugvar is set.
Imports ObdeRa.devicecom

Public Class AutoTREND1302
    Inherits AutoCPAP

    ''' <summary>
    ''' Sets base-class tuning values and replaces Device.RealTimeData with a fresh 22-by-1 array
    ''' (indices 0 to 21 and 0), which drops any earlier contents; the default property indexes this
    ''' array.
    ''' </summary>
    Public Sub New()
        Bound = &H9D
        ReDim Device.RealTimeData(21, 0)
        WaitTime = 50
        WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' Default property, so instance(i, j) reads or writes Device.RealTimeData directly; there is
    ''' no extra range check, so an index outside the array raises IndexOutOfRangeException to the
    ''' caller.
    ''' </summary>
    Default Public Property PrRealTimeData(ByVal index1 As Integer, ByVal index2 As Integer) As Object
        Get
            Return Device.RealTimeData(index1, index2)
        End Get
        Set(ByVal Value As Object)
            Device.RealTimeData(index1, index2) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 1 when any of bits 2 to 5 of the status byte is set, 0 when none is, and -1 when
    ''' ReadData fails or an exception is caught.
    ''' </summary>
    Public Function CheckDevicePower() As Integer
        Dim PowerBits(7) As Byte 'Power[Supply,Battery,OK,nok,Warning,Lo,Diag]
        Dim i As Integer
        Dim Result As Integer
        Dim data() As Byte
        Try
            ' Sends command &H40 with the empty subcommand; only on a zero result is the reply
            ' taken from PortCommunication.Data, whose byte 2 holds the status bits tested below.
            Result = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H40, RCISubCommand.EMPTY_COMMAND)
            data = devicelog.DeviceModel.getInstance.PortCommunication.Data

            ' Splits data(2) into bits, lowest first, so PowerBits(i) is bit i. For example, &H14 sets
            ' PowerBits(2) and PowerBits(4) and returns 1. data(2) is 0 after the loop.
            If Result = 0 Then
                For i = 0 To 7
                    PowerBits(i) = data(2) Mod 2
                    data(2) = data(2) \ 2
                Next i
                If PowerBits(2) = 1 Or PowerBits(3) = 1 Or PowerBits(4) = 1 Or PowerBits(5) = 1 Then
                    'error
                    CheckDevicePower = 1
                Else
                    'no error
                    CheckDevicePower = 0
                End If
            Else
                'interface board not found
                CheckDevicePower = -1
            End If
        Catch ex As Exception
            CheckDevicePower = -1
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Adds counters, clock, alarm clock and service fields to ParaSend, touching only slots whose
    ''' parameter is Changed, so untouched slots keep the IniParaSend filler. FilterTime, alarm
    ''' clock, slumber and date/time are written in every service mode; the other counters need
    ''' ServiceMode at least CONTROLLER, and the display flags, StandByCycle and the two real-time
    ''' counters need exactly PHTController.
    ''' </summary>
    Public Overrides Sub WriteServiceParaSend()
        Dim k As Integer
        Dim n As Integer
        Dim SerialNumber As String
        Try
            k = ParaNames.FilterTime
            If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                ' Each four-byte counter is stored little-endian by peeling bytes off with Mod 256
                ' and \ 256. For example, 70000 gives 112, then n = 273 gives 17, then n = 1 gives
                ' 1 and 0, so bytes 57 to 60 are 112, 17, 1, 0; WriteDeviceParameters rebuilds 112
                ' + 17*256 + 1*65536 = 70000.
                ParaSend(57) = CByte(Device.DevicePara(k).Value Mod 256)
                n = CInt(Device.DevicePara(k).Value \ 256)
                ParaSend(58) = CByte(n Mod 256)
                n = n \ 256
                ParaSend(59) = CByte(n Mod 256)
                ParaSend(60) = CByte(n \ 256)
            End If

            ' State, hour and minute share bytes 39 and 40, so a change to any one of them
            ' rewrites all three together.
            If Device.DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or _
               Device.DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or _
               Device.DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then
                ' Packs the state into bit 7 above the minute: state 1 and minute 30 give 158,
                ' which WriteDeviceParameters splits back with \ 128 and Mod 128. The minute must
                ' stay below 128 for this split to give the same values back.
                ParaSend(39) = CByte(Device.DevicePara(ParaNames.AlarmClockState).Value * 128 + Device.DevicePara(ParaNames.AlarmClockMinute).Value)
                ParaSend(40) = Device.DevicePara(ParaNames.AlarmClockHour).Value
            End If

            If Device.DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then
                ParaSend(23) = Device.DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            ' The clock block is rewritten when minute, hour, day, month or year changed; a change
            ' to the seconds alone does not trigger it, though the current seconds value is sent
            ' along with the rest.
            If Device.DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or _
               Device.DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or _
               Device.DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or _
               Device.DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or _
               Device.DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                ' Byte 0 is set to zero and byte 4 to &HFF here and in SendFactorySettings;
                ' WriteDeviceParameters reads neither byte back.
                ParaSend(0) = 0
                ParaSend(1) = Device.DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = Device.DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = Device.DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = &HFF
                ParaSend(5) = Device.DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = Device.DevicePara(ParaNames.DateMonth).Value
                ' Only the last two digits of the year are sent: 2024 Mod 100 gives 24.
                n = Device.DevicePara(ParaNames.DateYear).Value
                n = n Mod 100
                ParaSend(7) = CByte(n)
            End If

            'Daten Service Parameter
            If ServiceMode >= ServiceModes.CONTROLLER Then
                ' StandByTime, BlowerTime, TherapyTime, BlowerCycle and FilterCycle use the same
                ' four-byte little-endian split as FilterTime, at slots 45, 49, 53, 65 and 69.
                k = ParaNames.StandByTime
                If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                    ParaSend(45) = CByte(Device.DevicePara(k).Value Mod 256)
                    n = CInt(Device.DevicePara(k).Value \ 256)
                    ParaSend(46) = CByte(n Mod 256)
                    n = n \ 256
                    ParaSend(47) = CByte(n Mod 256)
                    ParaSend(48) = CByte(n \ 256)
                End If
                'BlowerTime
                k = ParaNames.BlowerTime
                If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                    ParaSend(49) = CByte(Device.DevicePara(k).Value Mod 256)
                    n = CInt(Device.DevicePara(k).Value \ 256)
                    ParaSend(50) = CByte(n Mod 256)
                    n = n \ 256
                    ParaSend(51) = CByte(n Mod 256)
                    ParaSend(52) = CByte(n \ 256)
                End If
                'Therapy Time
                k = ParaNames.TherapyTime
                If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                    ParaSend(53) = CByte(Device.DevicePara(k).Value Mod 256)
                    n = CInt(Device.DevicePara(k).Value \ 256)
                    ParaSend(54) = CByte(n Mod 256)
                    n = n \ 256
                    ParaSend(55) = CByte(n Mod 256)
                    ParaSend(56) = CByte(n \ 256)
                End If

                'BlowerCycle
                k = ParaNames.BlowerCycle
                If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                    ParaSend(65) = CByte(Device.DevicePara(k).Value Mod 256)
                    n = CInt(Device.DevicePara(k).Value \ 256)
                    ParaSend(66) = CByte(n Mod 256)
                    n = n \ 256
                    ParaSend(67) = CByte(n Mod 256)
                    ParaSend(68) = CByte(n \ 256)
                End If
                'FilterCycle
                k = ParaNames.FilterCycle
                If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                    ParaSend(69) = CByte(Device.DevicePara(k).Value Mod 256)
                    n = CInt(Device.DevicePara(k).Value \ 256)
                    ParaSend(70) = CByte(n Mod 256)
                    n = n \ 256
                    ParaSend(71) = CByte(n Mod 256)
                    ParaSend(72) = CByte(n \ 256)
                End If

                ' The serial number is written here only while the serial-number panel on the
                ' times form is visible.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    k = ParaNames.SerialNumber
                    ' Fills the 32 bytes &H71 to &H90 with the serial number's character codes,
                    ' one per byte, padding with 0 after the text ends and dropping any characters
                    ' beyond 32. For example, "AB" puts the codes of A and B at &H71 and &H72 and
                    ' zeros in the other 30 bytes.
                    If Device.DevicePara(k).Changed = "1" Then
                        Dim j As Long
                        j = &H71&
                        SerialNumber = Device.DevicePara(k).Value
                        While j < &H91&
                            If Len(SerialNumber) > 0 Then
                                ParaSend(j) = Asc(Left(SerialNumber, 1))
                                SerialNumber = Mid(SerialNumber, 2)
                            Else
                                ParaSend(j) = 0
                            End If
                            j = j + 1
                        End While
                    End If
                End If


                ' PHTController is a further check inside the CONTROLLER-or-higher branch. It adds
                ' the display flags, the StandByCycle and real-time counters, and the serial
                ' number without the panel-visibility check.
                If ServiceMode = ServiceModes.PHTController Then
                    k = ParaNames.DisplayIntro
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ParaSend(16) = Device.DevicePara(k).Value
                    End If
                    k = ParaNames.DisplaySWVersion
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ParaSend(17) = Device.DevicePara(k).Value
                    End If
                    k = ParaNames.DisplayTherapy
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ParaSend(18) = Device.DevicePara(k).Value
                    End If
                    k = ParaNames.EEPROMStorage
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ParaSend(19) = Device.DevicePara(k).Value
                    End If
                    k = ParaNames.DisplayParameter
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ParaSend(20) = Device.DevicePara(k).Value
                    End If

                    'StandBy Cycle
                    k = ParaNames.StandByCycle
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ' StandByCycle and the two real-time counters at 61, 73 and 77 use the
                        ' same four-byte layout, so together the counters cover slots 45 to 80,
                        ' whose filler IniParaSend set.
                        ParaSend(61) = CByte(Device.DevicePara(k).Value Mod 256)
                        n = CInt(Device.DevicePara(k).Value \ 256)
                        ParaSend(62) = CByte(n Mod 256)
                        n = n \ 256
                        ParaSend(63) = CByte(n Mod 256)
                        ParaSend(64) = CByte(n \ 256)
                    End If


                    'StandByRealTime
                    k = ParaNames.StandByRealTime
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ParaSend(73) = CByte(Device.DevicePara(k).Value Mod 256)
                        n = CInt(Device.DevicePara(k).Value \ 256)
                        ParaSend(74) = CByte(n Mod 256)
                        n = n \ 256
                        ParaSend(75) = CByte(n Mod 256)
                        ParaSend(76) = CByte(n \ 256)
                    End If

                    'BlowerRealTime
                    k = ParaNames.BlowerRealTime
                    If Device.DevicePara(k).Changed = ParaChangedState.Changed Then
                        ParaSend(77) = CByte(Device.DevicePara(k).Value Mod 256)
                        n = CInt(Device.DevicePara(k).Value \ 256)
                        ParaSend(78) = CByte(n Mod 256)
                        n = n \ 256
                        ParaSend(79) = CByte(n Mod 256)
                        ParaSend(80) = CByte(n \ 256)
                    End If

                    k = ParaNames.SerialNumber
                    ' Same 32-byte layout as the block above; SerialNumber is re-read from Value,
                    ' so when both branches run the second pass writes identical bytes.
                    If Device.DevicePara(k).Changed = "1" Then
                        Dim j As Long
                        j = &H71&
                        SerialNumber = Device.DevicePara(k).Value
                        While j < &H91&
                            If Len(SerialNumber) > 0 Then
                                ParaSend(j) = Asc(Left(SerialNumber, 1))
                                SerialNumber = Mid(SerialNumber, 2)
                            Else
                                ParaSend(j) = 0
                            End If
                            j = j + 1
                        End While
                    End If

                End If

            End If

        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Decodes a raw parameter block into Device.DevicePara values, then copies every Value into
    ''' Saved so the decoded state becomes the unchanged baseline. When werks is 99, the service
    ''' counters at 45 to 64 and 145 to 152 and the intro text keep their previous values; all other
    ''' fields are always decoded. The block must reach index 158; a shorter one throws at the first
    ''' missing index, keeps the fields already assigned and skips the Saved snapshot.
    ''' </summary>
    Public Overrides Sub WriteDeviceParameters(ByVal werks As Integer, _
                                               ByVal ParameterRawData() As Byte)
        Dim IntroChar As String
        Dim data() As Byte
        Dim i As Integer
        Dim j As Integer
        Try
            data = ParameterRawData
            'Daten Benutzer Parameter lesen für Anzeige
            Device.DevicePara(ParaNames.TimeSecond).Value = data(1)
            Device.DevicePara(ParaNames.TimeMinute).Value = data(2)
            Device.DevicePara(ParaNames.TimeHour).Value = data(3)
            Device.DevicePara(ParaNames.DateDay).Value = data(5)
            Device.DevicePara(ParaNames.DateMonth).Value = data(6)
            Device.DevicePara(ParaNames.DateYear).Value = data(7)

            ' The seconds counter reset and updateTime run only after all six clock fields are
            ' stored; the timer is re-enabled only when Online is true.
            prFrmTimesCounters.TotalSecondCounter = 0
            devicelog.DeviceModel.getInstance.CurrentDevice.updateTime()

            If Online = True Then
                prFrmTimesCounters.TimerNow.Enabled = True
            End If

            Device.DevicePara(ParaNames.Language).Value = data(8)
            Device.DevicePara(ParaNames.Mode).Value = data(9)
            Device.DevicePara(ParaNames.AutoState).Value = data(10)
            Device.DevicePara(ParaNames.MaskTestTime).Value = data(11)
            Device.DevicePara(ParaNames.SoftStartTime).Value = data(12)
            Device.DevicePara(ParaNames.HeatingStep).Value = data(13)
            Device.DevicePara(ParaNames.LCD).Value = data(14)
            Device.DevicePara(ParaNames.BlowerState).Value = data(15)
            Device.DevicePara(ParaNames.DisplayIntro).Value = data(16)
            Device.DevicePara(ParaNames.DisplaySWVersion).Value = data(17)
            Device.DevicePara(ParaNames.DisplayTherapy).Value = data(18)
            Device.DevicePara(ParaNames.EEPROMStorage).Value = data(19)
            Device.DevicePara(ParaNames.DisplayParameter).Value = data(20)
            Device.DevicePara(ParaNames.AutoTime).Value = data(21)
            ' AutoTime is capped at 10, so a stored byte of 25 reads back as 10.
            If Device.DevicePara(ParaNames.AutoTime).Value > 10 Then
                Device.DevicePara(ParaNames.AutoTime).Value = 10
            End If

            Device.DevicePara(ParaNames.MaskAlarmTime).Value = data(22)
            Device.DevicePara(ParaNames.AlarmClockSlumber).Value = data(23)
            Device.DevicePara(ParaNames.PressStep).Value = data(24)
            Device.DevicePara(ParaNames.PressCPAP).Value = data(26)
            ' Two-byte pressures are low byte first: data(25) = 44 and data(26) = 1 give 1*256 +
            ' 44 = 300; WriteParaSend splits them back with Mod 256 and \ 256.
            Device.DevicePara(ParaNames.PressCPAP).Value = Device.DevicePara(ParaNames.PressCPAP).Value * 256 + data(25)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = data(28)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Device.DevicePara(ParaNames.SoftPressCPAP).Value * 256 + data(27)
            Device.DevicePara(ParaNames.MinPress).Value = data(30)
            Device.DevicePara(ParaNames.MinPress).Value = Device.DevicePara(ParaNames.MinPress).Value * 256 + data(29)
            Device.DevicePara(ParaNames.MaxPress).Value = data(32)
            Device.DevicePara(ParaNames.MaxPress).Value = Device.DevicePara(ParaNames.MaxPress).Value * 256 + data(31)
            Device.DevicePara(ParaNames.StartPress).Value = data(34)
            Device.DevicePara(ParaNames.StartPress).Value = Device.DevicePara(ParaNames.StartPress).Value * 256 + data(33)
            Device.DevicePara(ParaNames.SoftPressAPAP).Value = data(36)
            Device.DevicePara(ParaNames.SoftPressAPAP).Value = Device.DevicePara(ParaNames.SoftPressAPAP).Value * 256 + data(35)
            Device.DevicePara(ParaNames.PinState).Value = devicedef.DeviceParameters.getPinState(data)
            Device.DevicePara(ParaNames.PinCode).Value = devicedef.DeviceParameters.getPinCode(data)
            ' Bit 7 of byte 39 is the alarm clock state and the lower seven bits are the minute:
            ' 158 gives state 1 and minute 30.
            Device.DevicePara(ParaNames.AlarmClockState).Value = data(39) \ 128
            Device.DevicePara(ParaNames.AlarmClockMinute).Value = data(39) Mod 128
            Device.DevicePara(ParaNames.AlarmClockHour).Value = data(40)
            Device.DevicePara(ParaNames.AutoPress).Value = data(42)
            Device.DevicePara(ParaNames.AutoPress).Value = Device.DevicePara(ParaNames.AutoPress).Value * 256 + data(41)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = data(44)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Device.DevicePara(ParaNames.MaskAlarmPress).Value * 256 + data(43)
            ' A stored pressure of 0 means the mask alarm is off, and the shown pressure is then
            ' set to 300 instead of 0; WriteParaSend sends 0 again for as long as the state stays
            ' 0.
            If Device.DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 0 'aus
                Device.DevicePara(ParaNames.MaskAlarmPress).Value = 300 'Wert in CM
            Else
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 1 'Ein
            End If

            'Service Parameter abrufen
            If werks <> 99 Then
                ' Each counter is rebuilt from four little-endian bytes by adding byte*256,
                ' byte*2^16 and byte*2^24, the reverse of the split in WriteServiceParaSend.
                Device.DevicePara(ParaNames.StandByTime).Value = data(45)
                j = data(46)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + j * &H100
                j = data(47)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + j * 2 ^ 16
                j = data(48)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + j * 2 ^ 24

                Device.DevicePara(ParaNames.BlowerTime).Value = data(49)
                j = data(50)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + j * &H100
                j = data(51)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + j * 2 ^ 16
                j = data(52)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + j * 2 ^ 24

                Device.DevicePara(ParaNames.TherapyTime).Value = data(53)
                j = data(54)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + j * &H100
                j = data(55)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + j * 2 ^ 16
                j = data(56)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + j * 2 ^ 24

                Device.DevicePara(ParaNames.FilterTime).Value = data(57)
                j = data(58)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + j * &H100
                j = data(59)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + j * 2 ^ 16
                j = data(60)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + j * 2 ^ 24

                Device.DevicePara(ParaNames.StandByCycle).Value = data(61)
                j = data(62)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + j * &H100
                j = data(63)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + j * 2 ^ 16
                j = data(64)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + j * 2 ^ 24
            End If

            ' BlowerCycle, FilterCycle, ExistingLanguage, the menu fields, FlexLevel and the two
            ' real-time counters are decoded for every werks value, 99 included.
            Device.DevicePara(ParaNames.BlowerCycle).Value = data(65)
            j = data(66)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + j * &H100
            j = data(67)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + j * 2 ^ 16
            j = data(68)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + j * 2 ^ 24

            Device.DevicePara(ParaNames.FilterCycle).Value = data(69)
            j = data(70)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + j * &H100
            j = data(71)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + j * 2 ^ 16
            j = data(72)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + j * 2 ^ 24

            'StandByService
            If werks <> 99 Then
                ' These service times sit at 145 to 152, past the 145-byte ParaSend buffer, so
                ' this class reads them but does not write them.
                Device.DevicePara(ParaNames.StandByServiceTime).Value = data(145)
                j = data(146)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + j * &H100
                j = data(147)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + j * 2 ^ 16
                j = data(148)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + j * 2 ^ 24

                'BlowerService
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = data(149)
                j = data(150)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + j * &H100
                j = data(151)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + j * 2 ^ 16
                j = data(152)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + j * 2 ^ 24
            End If
            Device.DevicePara(ParaNames.ExistingLanguage).Value = data(153)
            j = data(154)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + j * &H100
            j = data(155)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + j * 2 ^ 16
            j = data(156)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + j * 2 ^ 24

            initializeRCIParameter(ParaNames.MenuType, data)
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, data)
            Device.DevicePara(ParaNames.FlexLevel).Value = data(158)

            'StandByRealTime
            Device.DevicePara(ParaNames.StandByRealTime).Value = data(73)
            j = data(74)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + j * &H100
            j = data(75)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + j * 2 ^ 16
            j = data(76)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + j * 2 ^ 24
            'BlowerRealTime
            Device.DevicePara(ParaNames.BlowerRealTime).Value = data(77)
            j = data(78)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + j * &H100
            j = data(79)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + j * 2 ^ 16
            j = data(80)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + j * 2 ^ 24

            If werks <> 99 Then
                i = 81
                Device.DevicePara(ParaNames.IntroText).Value = ""
                ' Intro text occupies bytes 81 to 112 and ends at the first 0 or 255 byte or after
                ' 32 characters, whichever comes first; all three conditions are checked on each
                ' pass.
                While data(i) <> 0 And data(i) <> 255 And i < 113 '081 = 112
                    ' Seven byte values are replaced by other character codes, the reverse of the
                    ' table in WriteParaSend, so text written there reads back unchanged; any
                    ' other byte becomes Chr of itself.
                    Select Case data(i)
                        Case 132 : IntroChar = Chr(228)
                        Case 142 : IntroChar = Chr(196)
                        Case 129 : IntroChar = Chr(252)
                        Case 154 : IntroChar = Chr(220)
                        Case 148 : IntroChar = Chr(246)
                        Case 153 : IntroChar = Chr(214)
                        Case 224 : IntroChar = Chr(223)
                        Case Else : IntroChar = Chr(data(i))
                    End Select
                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & IntroChar
                    i = i + 1
                End While
                Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value
            End If

            ' Unlike the intro text, the serial number always yields 32 characters: each 0 or 255
            ' byte in 113 to 144 becomes a space and does not end the text, so a 4-character
            ' number followed by zero bytes reads back with 28 trailing spaces.
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            i = 113 '0x71
            While i < 145 '0x91
                If data(i) <> 0 And data(i) <> 255 Then
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(data(i))
                Else
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & " "
                End If
                i = i + 1
            End While

            'Daten abspeichern
            For i = 0 To UBound(Device.DevicePara)
                ' This copy of every Value into Saved, the intro text included, is the baseline
                ' that later change tracking compares against; it is skipped when an earlier step
                ' throws.
                Device.DevicePara(i).Saved = Device.DevicePara(i).Value
            Next i

        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Clears PatientData and returns the fixed status 2 without any port traffic.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer
        PatientData = Nothing
        ReadPatientData = 2
    End Function

    ''' <summary>
    ''' Ignores CMD and returns a new three-byte array holding the same fixed bytes for every
    ''' command.
    ''' </summary>
    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Dim BlockNumber(2) As Byte

        BlockNumber(0) = &H3D
        BlockNumber(1) = &H34
        BlockNumber(2) = &H20
        GetBlockNumber = BlockNumber
    End Function

    ''' <summary>
    ''' Resets ParaSend to 145 bytes (0 to 144) of filler, so that later writes overwrite only
    ''' changed slots. Bytes 0 to 44 and 81 to 144 get &amp;HFF. In 45 to 80, each index divisible
    ''' by 4 gets &amp;H7F; these are the top bytes of the four-byte counters (48, 52, … 80). The
    ''' other bytes there get &amp;HFF. Must run before WriteParaSend and WriteServiceParaSend,
    ''' since ReDim discards their earlier output.
    ''' </summary>
    Public Overrides Sub IniParaSend()
        Dim i As Long
        Dim Steps As Long

        'Parameter initialisieren
        Try
            Steps = 144 'Step
            ReDim ParaSend(Steps)
            'Benutzer Parameter & Datum / Uhrzeit mit leeren Werten beschreiben
            i = 0
            'Zeit
            While i < 45
                ParaSend(i) = &HFF
                i = i + 1
            End While

            i = 45
            While i < 81
                If i Mod 4 = 0 Then
                    ParaSend(i) = &H7F
                Else
                    ParaSend(i) = &HFF
                End If
                i = i + 1
            End While

            'Service Parameter
            i = 81
            While i < 145
                ParaSend(i) = &HFF
                i = i + 1
            End While

        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the user-parameter slots of ParaSend from Device.DevicePara, writing only parameters
    ''' marked Changed so unchanged slots keep their IniParaSend filler.
    ''' </summary>
    Public Overrides Sub WriteParaSend()
        Dim PressureChanged As Boolean
        Dim i As Long
        Dim IntroText As String
        Dim j As Byte
        Try
            'Aufbereiten der Daten; ParaSend füllen
            PressureChanged = False
            '///START///
            '//Reset andere Werte///
            For i = 0 To UBound(Device.DevicePara)
                ' If any one of the mode or six pressure parameters changed, the mode and all six
                ' pressures are written together below, not just the changed one.
                Select Case i
                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, _
                         ParaNames.PressCPAP, ParaNames.SoftPressCPAP
                        If Device.DevicePara(i).Changed = ParaChangedState.Changed Then PressureChanged = True
                End Select
            Next i

            If PressureChanged = True Then
                ParaSend(9) = Device.DevicePara(ParaNames.Mode).Value 'Mode
                ' Pressures are split low byte first, so 300 gives 44 and 1. A value of 65536 or
                ' more makes CByte throw on the high byte, and the catch then skips every later
                ' field of this method.
                ParaSend(25) = CByte(Device.DevicePara(ParaNames.PressCPAP).Value Mod 256)
                ParaSend(26) = CByte(Device.DevicePara(ParaNames.PressCPAP).Value \ 256)
                ParaSend(27) = CByte(Device.DevicePara(ParaNames.SoftPressCPAP).Value Mod 256)
                ParaSend(28) = CByte(Device.DevicePara(ParaNames.SoftPressCPAP).Value \ 256)
                ParaSend(29) = CByte(Device.DevicePara(ParaNames.MinPress).Value Mod 256)
                ParaSend(30) = CByte(Device.DevicePara(ParaNames.MinPress).Value \ 256)
                ParaSend(31) = CByte(Device.DevicePara(ParaNames.MaxPress).Value Mod 256)
                ParaSend(32) = CByte(Device.DevicePara(ParaNames.MaxPress).Value \ 256)
                ParaSend(33) = CByte(Device.DevicePara(ParaNames.StartPress).Value Mod 256)
                ParaSend(34) = CByte(Device.DevicePara(ParaNames.StartPress).Value \ 256)
                ParaSend(35) = CByte(Device.DevicePara(ParaNames.SoftPressAPAP).Value Mod 256)
                ParaSend(36) = CByte(Device.DevicePara(ParaNames.SoftPressAPAP).Value \ 256)
            End If

            'Language
            If Device.DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed Then ParaSend(8) = Device.DevicePara(ParaNames.Language).Value
            'AutoState
            If Device.DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then ParaSend(10) = Device.DevicePara(ParaNames.AutoState).Value
            'MaskTestTime
            If Device.DevicePara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then ParaSend(11) = Device.DevicePara(ParaNames.MaskTestTime).Value
            'SoftStartTime
            If Device.DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then ParaSend(12) = Device.DevicePara(ParaNames.SoftStartTime).Value
            'Heatingstep 
            If Device.DevicePara(ParaNames.HeatingStep).Changed = ParaChangedState.Changed Then ParaSend(13) = Device.DevicePara(ParaNames.HeatingStep).Value

            'AutoTime
            If Device.DevicePara(ParaNames.AutoTime).Changed = ParaChangedState.Changed Then
                ParaSend(21) = Device.DevicePara(ParaNames.AutoTime).Value
            End If
            'MaskAlarmTime
            If Device.DevicePara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then
                ParaSend(22) = Device.DevicePara(ParaNames.MaskAlarmTime).Value
            End If

            'PressStep
            If Device.DevicePara(ParaNames.PressStep).Changed = ParaChangedState.Changed Then
                ParaSend(24) = Device.DevicePara(ParaNames.PressStep).Value
            End If

            'PinCode
            If Device.DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.PinState).Changed = ParaChangedState.Changed Then
                ' Byte 38 carries the pin code's high byte plus 64 when PinState is 0. For PinCode
                ' 1234 the bytes are 210 and 4, and byte 38 becomes 68 with PinState 0 or stays 4
                ' with PinState 1.
                ParaSend(37) = CByte(Device.DevicePara(ParaNames.PinCode).Value Mod 256)
                ParaSend(38) = CByte(Device.DevicePara(ParaNames.PinCode).Value \ 256)
                ParaSend(38) = ParaSend(38) + (1 - Device.DevicePara(ParaNames.PinState).Value) * 64
            End If

            'AutoPress
            If Device.DevicePara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then
                ParaSend(41) = CByte(Device.DevicePara(ParaNames.AutoPress).Value Mod 256)
                ParaSend(42) = CByte(Device.DevicePara(ParaNames.AutoPress).Value \ 256)
            End If

            'Maske Lufverlusat
            If Device.DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                ' State 0 sends a zero pressure, which WriteDeviceParameters reads back as the
                ' alarm being off.
                If Device.DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = CByte(Device.DevicePara(ParaNames.MaskAlarmPress).Value Mod 256)
                    ParaSend(44) = CByte(Device.DevicePara(ParaNames.MaskAlarmPress).Value \ 256)
                End If
            End If

            'Anzeigetext
            If Device.DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                ' Only the first CrLf is removed, by joining the text before and after it: "AB" &
                ' vbCrLf & "CD" gives i = 3, Left 2 = "AB" and Mid from 5 = "CD", so "ABCD".
                i = InStr(Device.DevicePara(ParaNames.IntroText).Value, vbCrLf)
                If i = 0 Then
                    IntroText = Device.DevicePara(ParaNames.IntroText).Value
                Else
                    IntroText = Left(Device.DevicePara(ParaNames.IntroText).Value, i - 1)
                    IntroText = IntroText & Mid(Device.DevicePara(ParaNames.IntroText).Value, i + 2)
                End If

                ' Writes the 32 bytes &H51 to &H70 like the serial number: 0 pads after the text
                ' ends, and characters beyond 32 are dropped.
                i = &H51&
                While i < &H71&
                    If Len(IntroText) > 0 Then
                        ParaSend(i) = Asc(Left(IntroText, 1))
                        j = ParaSend(i)
                        ' Seven character codes are replaced by the device's byte values for them;
                        ' WriteDeviceParameters applies the reverse table when reading.
                        Select Case j 'umlaute
                            Case 228 : ParaSend(i) = 132
                            Case 196 : ParaSend(i) = 142
                            Case 252 : ParaSend(i) = 129
                            Case 220 : ParaSend(i) = 154
                            Case 246 : ParaSend(i) = 148
                            Case 214 : ParaSend(i) = 153
                            Case 223 : ParaSend(i) = 224
                        End Select
                        IntroText = Mid(IntroText, 2)
                    Else
                        ParaSend(i) = 0
                    End If
                    i = i + 1
                End While
            End If

        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets every parameter flagged Factory to its Def value, sends the whole block with the
    ''' current PC clock, reads it back and checks that each factory parameter arrived as Def. It
    ''' then refreshes real-time data and the three views. A port failure shows a message box and
    ''' returns before decoding; a failed write followed by a failed read shows only one message.
    ''' </summary>
    Public Overrides Sub SendFactorySettings()
        Dim ProgressComment As String
        Dim Result As Integer
        Dim ErrorFlag As Boolean
        Dim TimePart As Integer
        Dim i As Integer
        Try
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Factory = True Then
                    ' Marking these parameters Changed makes WriteParaSend and
                    ' WriteServiceParaSend put the defaults into ParaSend, and the check after the
                    ' read-back relies on the same flag.
                    Device.DevicePara(i).Changed = ParaChangedState.Changed
                    Device.DevicePara(i).Value = Device.DevicePara(i).Def
                End If
            Next i

            ' Order matters: IniParaSend allocates and fills the buffer, then the two writers
            ' overlay the changed values.
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()
            'Zeit einsetzen
            Dim dtNow As Date = Now
            ' The clock block is overwritten with the PC time whatever the clock parameters hold,
            ' in the layout WriteServiceParaSend uses, with the year cut to two digits.
            TimePart = Second(dtNow)
            ParaSend(0) = &H0
            ParaSend(1) = TimePart
            TimePart = Minute(dtNow)
            ParaSend(2) = TimePart
            TimePart = Hour(dtNow)
            ParaSend(3) = TimePart
            ParaSend(4) = &HFF
            TimePart = Microsoft.VisualBasic.DateAndTime.Day(dtNow)
            ParaSend(5) = TimePart
            TimePart = Microsoft.VisualBasic.DateAndTime.Month(dtNow)
            ParaSend(6) = TimePart
            TimePart = Microsoft.VisualBasic.DateAndTime.Year(dtNow)
            TimePart = TimePart Mod 100
            ParaSend(7) = TimePart

            ' A nonzero result is shown with its code and sets ErrorFlag, but the read-back is
            ' still attempted.
            Result = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(&H10, ParaSend, prDeviceHandle.GetBlockNumber(&H10))
            ErrorFlag = False
            If Result <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & Result & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                ErrorFlag = True
            End If
            ' Pauses the thread for 50 milliseconds between the write and the read-back.
            System.Threading.Thread.Sleep(50)
            'Checking parameters
            ProgressComment = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(ProgressComment)
            Result = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H0, RCISubCommand.EMPTY_COMMAND)
            If Result <> 0 Then
                If ErrorFlag = False Then
                    ' The fixed code 1070 is shown only when the write did not already report an
                    ' error.
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ErrorFlag = True
            End If

            If ErrorFlag = True Then Exit Sub

            DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data
            ' werks 99 decodes the read-back without the service counters and intro text, and the
            ' Saved snapshot at its end makes the read-back the new baseline.
            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance.PortCommunication.Data)
            'Parameter Überprüfen
            If PlausibilityPara() = False Then
                ' A failed plausibility check shows code 1060 but does not stop the rest of the
                ' method.
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)

            End If
            For i = 0 To UBound(Device.DevicePara)
                ' Each factory parameter still marked Changed is set to NotChanged when its
                ' read-back Value equals Def; a mismatch sets ErrorFlag and keeps it Changed,
                ' except for index 18, which never raises the error.
                If Device.DevicePara(i).Changed = ParaChangedState.Changed And Device.DevicePara(i).Factory Then
                    If Device.DevicePara(i).Def = Device.DevicePara(i).Value Then
                        Device.DevicePara(i).Changed = ParaChangedState.NotChanged
                    Else
                        If i <> 18 Then
                            ErrorFlag = True
                            Device.DevicePara(i).Changed = ParaChangedState.Changed
                        End If
                    End If
                End If
            Next i

            If ErrorFlag = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            i = 0
            ' Or evaluates both sides, so GetRealtimeDataRCI runs before i is tested each time.
            ' With repeated failures it is called at i = 0, 1, 2 and once more at i = 3, four
            ' calls in all; the loop ends on the first success.
            Do Until GetRealtimeDataRCI() Or i > 2
                i = i + 1
            Loop

            ' The three views are refreshed from the parameter table after verification, even when
            ' a mismatch was reported.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("SendFactorySettings, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try

     End Sub

    ''' <summary>
    ''' Commits patient parameter edits: each Changed entry has Value copied to Saved and is reset
    ''' to NotChanged, and PatDataSave ends True only when no entry was changed. It then redraws the
    ''' patient view and calls IniPatientSend before WritePatientSend. No return value is assigned,
    ''' so the function returns Nothing.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked()

        Dim i As Integer
        Try
            PatDataSave = True
            For i = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(i).Changed = ParaChangedState.Changed Then
                    'save value 
                    Device.PatientPara(i).Saved = Device.PatientPara(i).Value
                    PatDataSave = False
                    Device.PatientPara(i).Changed = ParaChangedState.NotChanged
                End If
            Next i

            DesignView(prFrmPatient)
            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("AcceptPatientDataClicked, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try

    End Function

End Class
