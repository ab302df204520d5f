Option Strict Off
Option Explicit On

Imports ObdeRa.common

Public Class AutoTREND1700

    Inherits AutoCPAP

    ''' <summary>
    ''' Logger used by the catch blocks of the read, send and factory-reset methods; the other
    ''' methods report through ErrorMessage instead, and only when Debugvar is set, so their
    ''' exceptions otherwise pass without notice.
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Sets Bound to 163 and the shared Deklarationen timings (WaitTime 0, WaitTimeBetween 200).
    ''' Because these values are shared, constructing an instance changes the timing for all code
    ''' that reads them.
    ''' </summary>
    Public Sub New()

        Bound = 163

        Deklarationen.WaitTime = 0
        Deklarationen.WaitTimeBetween = 200

    End Sub

    ''' <summary>
    ''' Lays out the patient form. The base layout runs first, then the accept button gets the
    ''' PatLng(19) caption and is widened when that caption needs more room. LblTest receives the
    ''' same text only so that its width can serve as the measure. Declared as Function but never
    ''' assigns a result, so callers get Nothing.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)

        MyBase.DesignView(Frm)
        With Frm
            Dim BtnWidth As Integer = .BtnAccept.Width
            .LblTest.Text = Deklarationen.PRFrmMain.PatLng(19)
            ' The button must be at least 2.5 times the measured caption width. Example: a LblTest
            ' width of 40 gives a minimum of 100. A button of 80 becomes 100, its Left moves so
            ' its right edge stays on TxtComment's right edge, and BtnReset sits two new button
            ' widths to the left of it.
            If BtnWidth < .LblTest.Width * 2.5 Then
                .BtnAccept.Width = .LblTest.Width * 2.5
                .BtnAccept.Left = .TxtComment.Left + .TxtComment.Width - .BtnAccept.Width
                .BtnReset.Left = .BtnAccept.Left - 2 * .BtnAccept.Width
            Else
                ' A button that is already wide enough keeps its width and position.
                .BtnAccept.Width = BtnWidth
            End If

            .BtnAccept.Text = Deklarationen.PRFrmMain.PatLng(19)
        End With

    End Function

    ''' <summary>
    ''' Returns 1 if any of bits 2..5 of byte 2 in the realtime reply is set, 0 if none is, and -1
    ''' when the read fails or an exception is caught. Example: byte 2 = &amp;H14 has bits
    ''' 2 and 4 set and returns 1.
    ''' </summary>
    Function CheckDevicePower() As Integer

        Dim PowerBits(7) As Byte
        Dim result As Integer
        Dim i As Integer

        Dim ReplyData() As Byte

        Try

            ' Requests the realtime block with an empty subcommand. ReadData returns 0 on success;
            ' any other code gives -1 without the reply being examined.
            result = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(devicecom.RCIcommand.REALTIME_READ.CmdValue, devicecom.RCISubCommand.EMPTY_COMMAND)
            ' The reply bytes come from PortCommunication.Data, the same shared buffer the other
            ' read paths in this class take their replies from.
            ReplyData = devicelog.DeviceModel.getInstance().PortCommunication.Data


            If result = 0 Then

                ' Splits ReplyData(2) into bits, with PowerBits(0) as the lowest. The loop shifts ReplyData(2)
                ' down to 0.
                For i = 0 To 7
                    PowerBits(i) = ReplyData(2) Mod 2
                    ReplyData(2) = ReplyData(2) \ 2
                Next

                ' Bits 0, 1, 6 and 7 are ignored. For example, a byte 2 of &HC3 has only those
                ' bits set and returns 0.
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
            ' Any exception, including a reply too short to contain byte 2, also ends with -1 and
            ' is reported only when Debugvar is set.
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Unpacks a parameter reply block into the Value of each Device.DevicePara entry, then copies
    ''' every Value into Saved as the new unchanged baseline. Bytes 0 and 4 are not read. Pressures
    ''' are 16-bit and counters 32-bit, low byte first. A werks of 99, as SendFactory1502 passes,
    ''' skips the counters at 45-64 and 145-152 and the intro text, so those entries keep their
    ''' current Value; any other werks decodes them too.
    ''' </summary>
    Overrides Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)

        Try

            Dim Wert As Integer
            Dim s As String
            Dim i As Integer
            Dim PaData() As Byte

            ' PaData is only a second name for the caller's array; nothing in this method writes
            ' to it.
            PaData = ParameterRawData

            ' Bytes 1-3 hold second, minute and hour, and bytes 5-7 hold day, month and two-digit
            ' year. These are the same positions WriteServiceParaSend and SendFactory1502 fill
            ' when setting the clock.
            Device.DevicePara(ParaNames.TimeSecond).Value = PaData(1)
            Device.DevicePara(ParaNames.TimeMinute).Value = PaData(2)
            Device.DevicePara(ParaNames.TimeHour).Value = PaData(3)
            Device.DevicePara(ParaNames.DateDay).Value = PaData(5)
            Device.DevicePara(ParaNames.DateMonth).Value = PaData(6)
            Device.DevicePara(ParaNames.DateYear).Value = PaData(7)
            ' Once the device time is stored, the second counter on the times-and-counters form is
            ' reset and the current device's time is refreshed. The form's timer is re-enabled
            ' only while Online is set.
            prFrmTimesCounters.TotalSecondCounter = 0
            devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()
            If Online Then prFrmTimesCounters.TimerNow.Enabled = True

            ' Bytes 8-24 hold one byte per setting, at the same positions WriteParaSend and
            ' WriteServiceParaSend write them back to.
            Device.DevicePara(ParaNames.Language).Value = PaData(8)
            Device.DevicePara(ParaNames.Mode).Value = PaData(9)
            Device.DevicePara(ParaNames.AutoState).Value = PaData(10)
            Device.DevicePara(ParaNames.MaskTestTime).Value = PaData(11)
            Device.DevicePara(ParaNames.SoftStartTime).Value = PaData(12)
            Device.DevicePara(ParaNames.HeatingStep).Value = PaData(13)
            Device.DevicePara(ParaNames.LCD).Value = PaData(14)
            Device.DevicePara(ParaNames.BlowerState).Value = PaData(15)
            Device.DevicePara(ParaNames.DisplayIntro).Value = PaData(16)
            Device.DevicePara(ParaNames.DisplaySWVersion).Value = PaData(17)
            Device.DevicePara(ParaNames.DisplayTherapy).Value = PaData(18)
            Device.DevicePara(ParaNames.EEPROMStorage).Value = PaData(19)
            Device.DevicePara(ParaNames.DisplayParameter).Value = PaData(20)
            Device.DevicePara(ParaNames.AutoTime).Value = PaData(21)
            ' AutoTime is capped at 10 on read, so a stored 15 shows as 10. Saved also becomes 10
            ' at the end of the method, so the device keeps its 15 unless AutoTime is edited and
            ' sent.
            If Device.DevicePara(ParaNames.AutoTime).Value > 10 Then Device.DevicePara(ParaNames.AutoTime).Value = 10
            Device.DevicePara(ParaNames.MaskAlarmTime).Value = PaData(22)
            Device.DevicePara(ParaNames.AlarmClockSlumber).Value = PaData(23)
            Device.DevicePara(ParaNames.PressStep).Value = PaData(24)
            ' Each 16-bit pressure is built high byte first, as high*256 + low. Example: byte 25 =
            ' 88 and byte 26 = 2 give PressCPAP 600, which WriteParaSend splits back into 88 and
            ' 2.
            Device.DevicePara(ParaNames.PressCPAP).Value = PaData(26)
            Device.DevicePara(ParaNames.PressCPAP).Value = Device.DevicePara(ParaNames.PressCPAP).Value * 256 + PaData(25)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = PaData(28)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Device.DevicePara(ParaNames.SoftPressCPAP).Value * 256 + PaData(27)
            Device.DevicePara(ParaNames.MinPress).Value = PaData(30)
            Device.DevicePara(ParaNames.MinPress).Value = Device.DevicePara(ParaNames.MinPress).Value * 256 + PaData(29)
            Device.DevicePara(ParaNames.MaxPress).Value = PaData(32)
            Device.DevicePara(ParaNames.MaxPress).Value = Device.DevicePara(ParaNames.MaxPress).Value * 256 + PaData(31)
            Device.DevicePara(ParaNames.StartPress).Value = PaData(34)
            Device.DevicePara(ParaNames.StartPress).Value = Device.DevicePara(ParaNames.StartPress).Value * 256 + PaData(33)
            Device.DevicePara(ParaNames.SoftPressAPAP).Value = PaData(36)
            Device.DevicePara(ParaNames.SoftPressAPAP).Value = Device.DevicePara(ParaNames.SoftPressAPAP).Value * 256 + PaData(35)
            ' PinState and PinCode are extracted from the whole block by the DeviceParameters
            ' helpers. WriteParaSend writes them back into bytes 37 and 38.
            Device.DevicePara(ParaNames.PinState).Value = devicedef.DeviceParameters.getPinState(PaData)
            Device.DevicePara(ParaNames.PinCode).Value = devicedef.DeviceParameters.getPinCode(PaData)
            ' Byte 39 packs the alarm-clock switch into bit 7 and the minute into the low seven
            ' bits, so 158 gives state 1 and minute 30. WriteServiceParaSend rebuilds the byte as
            ' state*128 + minute.
            Device.DevicePara(ParaNames.AlarmClockState).Value = PaData(39) \ 128
            Device.DevicePara(ParaNames.AlarmClockMinute).Value = PaData(39) Mod 128
            Device.DevicePara(ParaNames.AlarmClockHour).Value = PaData(40)
            Device.DevicePara(ParaNames.AutoPress).Value = PaData(42)
            Device.DevicePara(ParaNames.AutoPress).Value = Device.DevicePara(ParaNames.AutoPress).Value * 256 + PaData(41)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = PaData(44)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Device.DevicePara(ParaNames.MaskAlarmPress).Value * 256 + PaData(43)
            ' A stored mask-alarm pressure of 0 means the alarm is off. The state is derived from
            ' that, and the pressure entry is set to 300 instead of 0. WriteParaSend reverses this
            ' by sending 0 whenever the state is 0.
            If Device.DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 0
                Device.DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            ' Each 32-bit counter is summed byte by byte, low byte first. The upper two bytes are
            ' multiplied by Double constants, so a top byte of 255 (255*16777216) does not
            ' overflow Integer arithmetic. Example: bytes 10, 0, 1, 0 give 10 + 65536 = 65546.
            If werks <> 99 Then
                Device.DevicePara(ParaNames.StandByTime).Value = PaData(45)
                Wert = PaData(46)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (Wert * 256)
                Wert = PaData(47)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (Wert * 65536.0)
                Wert = PaData(48)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (Wert * 16777216.0)
                Device.DevicePara(ParaNames.BlowerTime).Value = PaData(49)
                Wert = PaData(50)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (Wert * 256)
                Wert = PaData(51)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (Wert * 65536.0)
                Wert = PaData(52)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (Wert * 16777216.0)
                Device.DevicePara(ParaNames.TherapyTime).Value = PaData(53)
                Wert = PaData(54)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (Wert * 256)
                Wert = PaData(55)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (Wert * 65536.0)
                Wert = PaData(56)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (Wert * 16777216.0)
                Device.DevicePara(ParaNames.FilterTime).Value = PaData(57)
                Wert = PaData(58)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (Wert * 256)
                Wert = PaData(59)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (Wert * 65536.0)
                Wert = PaData(60)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (Wert * 16777216.0)
                Device.DevicePara(ParaNames.StandByCycle).Value = PaData(61)
                Wert = PaData(62)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (Wert * 256)
                Wert = PaData(63)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (Wert * 65536.0)
                Wert = PaData(64)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (Wert * 16777216.0)

            End If

            ' BlowerCycle and FilterCycle are decoded for every werks, so SendFactory1502 can
            ' compare them after a reset made in a controller service mode.
            Device.DevicePara(ParaNames.BlowerCycle).Value = PaData(65)
            Wert = PaData(66)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (Wert * 256)
            Wert = PaData(67)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (Wert * 65536.0)
            Wert = PaData(68)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (Wert * 16777216.0)
            Device.DevicePara(ParaNames.FilterCycle).Value = PaData(69)
            Wert = PaData(70)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (Wert * 256)
            Wert = PaData(71)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (Wert * 65536.0)
            Wert = PaData(72)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (Wert * 16777216.0)

            ' The two service counters at 145-152 are skipped for werks 99, like the counters
            ' above.
            If werks <> 99 Then
                Device.DevicePara(ParaNames.StandByServiceTime).Value = PaData(145)
                Wert = PaData(146)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (Wert * 256)
                Wert = PaData(147)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (Wert * 65536.0)
                Wert = PaData(148)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (Wert * 16777216.0)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = PaData(149)
                Wert = PaData(150)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (Wert * 256)
                Wert = PaData(151)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (Wert * 65536.0)
                Wert = PaData(152)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (Wert * 16777216.0)
            End If

            ' ExistingLanguage is a 32-bit field at 153-156. WriteParaSend only ever writes it
            ' back as the value 2.
            Device.DevicePara(ParaNames.ExistingLanguage).Value = PaData(153)
            Wert = PaData(154)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (Wert * 256)
            Wert = PaData(155)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (Wert * 65536.0)
            Wert = PaData(156)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (Wert * 16777216.0)

            ' MenuTypeChangeBlocked and MenuType are located and decoded by the
            ' initializeRCIParameter helper. saveRCIParameter, called in both send builders,
            ' writes them back.
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, PaData)
            initializeRCIParameter(ParaNames.MenuType, PaData)

            ' FlexLevel is one byte at 158, and the two flex pressures are 16-bit at 159-162.
            ' These are the bytes WriteParaSend writes for the flex settings.
            Device.DevicePara(ParaNames.FlexLevel).Value = PaData(158)
            Device.DevicePara(ParaNames.PressFlex).Value = PaData(160)
            Device.DevicePara(ParaNames.PressFlex).Value = Device.DevicePara(ParaNames.PressFlex).Value * 256 + PaData(159)
            Device.DevicePara(ParaNames.SoftPressFlex).Value = PaData(162)
            Device.DevicePara(ParaNames.SoftPressFlex).Value = Device.DevicePara(ParaNames.SoftPressFlex).Value * 256 + PaData(161)

            ' The realtime counters at 73-80 are read for every werks, unlike the counters at
            ' 45-64.
            Device.DevicePara(ParaNames.StandByRealTime).Value = PaData(73)
            Wert = PaData(74)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (Wert * 256)
            Wert = PaData(75)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (Wert * 65536.0)
            Wert = PaData(76)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (Wert * 16777216.0)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = PaData(77)
            Wert = PaData(78)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (Wert * 256)
            Wert = PaData(79)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (Wert * 65536.0)
            Wert = PaData(80)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (Wert * 16777216.0)

            If werks <> 99 Then
                ' The intro text occupies bytes 81 to 112 (&H71 is excluded) and ends early at the
                ' first 0 or 255. Example: bytes 72, 105, 0 give a two-character text and stop at
                ' the 0.
                i = 81

                Device.DevicePara(ParaNames.IntroText).Value = ""
                Do Until i >= &H71 Or PaData(i) = 0 Or PaData(i) = 255
                    ' Seven device byte values are translated to other character codes; every
                    ' other byte is used as its own character code. WriteParaSend applies the same
                    ' seven pairs in reverse, so the text round-trips.
                    Select Case PaData(i)
                        Case 132
                            s = Chr(228)
                        Case 142
                            s = Chr(196)
                        Case 129
                            s = Chr(252)
                        Case 154
                            s = Chr(220)
                        Case 148
                            s = Chr(246)
                        Case 153
                            s = Chr(214)
                        Case 224
                            s = Chr(223)
                        Case Else
                            s = Chr(PaData(i))
                    End Select
                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & s
                    i = i + 1
                Loop
                Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value
            End If

            ' The serial number is always 32 characters, taken from bytes 113 to 144. Every 0 or
            ' 255 byte becomes a space, so a serial written with 0 padding reads back with
            ' trailing spaces.
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            For i = &H71 To &H90
                If PaData(i) <> 0 And PaData(i) <> 255 Then
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(PaData(i))
                Else
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & " "
                End If
            Next

            ' AutoPress2 is 16-bit at 163-164, the last two bytes of the buffer IniParaSend builds
            ' (indices 0 to &HA4).
            Device.DevicePara(ParaNames.AutoPress2).Value = PaData(164)
            Device.DevicePara(ParaNames.AutoPress2).Value = Device.DevicePara(ParaNames.AutoPress2).Value * 256 + PaData(163)

            '*********************************************************

            For i = 0 To UBound(Device.DevicePara)
                Device.DevicePara(i).Saved = Device.DevicePara(i).Value
            Next

        Catch ex As Exception
            ' An exception, for example from a reply shorter than 165 bytes, leaves the entries
            ' decoded so far set, leaves the rest unchanged, and skips the Saved baseline.
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Checks every integer patient entry against Min, Max and VStep, correcting Value in place,
    ''' and returns False when any entry needed a correction. Text entries are not checked.
    ''' </summary>
    Overrides Function PlausibilityPatientPara() As Boolean

        Try

            PlausibilityPatientPara = True
            Dim Changed As Boolean = False

            Dim i As Integer

            For i = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(i).DataTyp = Device.DataTypes.Int Then
                    ' An out-of-range value is replaced by Def rather than clamped to the nearest
                    ' limit.
                    If Device.PatientPara(i).Value < Device.PatientPara(i).Min Then
                        Device.PatientPara(i).Value = Device.PatientPara(i).Def
                        Changed = True
                    End If
                    If Device.PatientPara(i).Value > Device.PatientPara(i).Max Then
                        Device.PatientPara(i).Value = Device.PatientPara(i).Def
                        Changed = True
                    End If
                    ' A value between steps is rounded down to a multiple of VStep. Example: 173
                    ' with step 5 gives 173 \ 5 = 34, so the value becomes 170.
                    If Device.PatientPara(i).Value Mod Device.PatientPara(i).VStep <> 0 Then
                        Dim temp As Integer
                        temp = Device.PatientPara(i).Value \ Device.PatientPara(i).VStep
                        Device.PatientPara(i).Value = Device.PatientPara(i).VStep * temp
                        Changed = True
                    End If
                    ' After any correction the index is stepped back, so the same entry is checked
                    ' again with its new value. Example: with Min 20, Def 22 and VStep 5, a value
                    ' of 10 becomes 22 and then 20 in one pass; the repeat pass finds 20 valid and
                    ' moves on.
                    If Changed Then
                        i = i - 1
                        PlausibilityPatientPara = False
                        Changed = False
                    End If
                End If
            Next i

        Catch ex As Exception
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Reads the patient block and loads it into both Saved and Value. Returns 1 on success and 0
    ''' when the reply is too short. A failed read, or any exception, ends without a Return and
    ''' therefore also yields 0.
    ''' </summary>
    Overrides Function ReadPatientData() As Integer

        Try

            Dim e, answer As Integer


            'Patientenparameter anfordern
            e = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(devicecom.RCIcommand.PATIENT_READ.CmdValue, devicecom.RCISubCommand.EMPTY_COMMAND)


            If e = 0 Then
                'Patientenparameter speichern
                If UBound(devicelog.DeviceModel.getInstance().PortCommunication.Data) >= 2603 Then
                    ' PatientData is set to the reply array; every failure path below sets it to
                    ' Nothing instead.
                    PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                    'Patientenparameter uebertragen

                    WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                    WritePatientData(True, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                    'Überprüfen ob Daten korrekt sind
                    If Not PlausibilityPatientPara() Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    ' The patient form is laid out again only when view 0 is the one selected.
                    If PRFrmMain.CurrentSelectedView = 0 Then DesignView(prFrmPatient)
                    Return 1
                Else
                    PatientData = Nothing
                    answer = 1090
                    MsgBox(PRFrmMain.IniLng(4) & answer & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    Return 0
                End If
            Else
                ' Return code &H457 produces no message, but PatientData is still cleared and the
                ' result is still 0.
                If e <> &H457 Then
                    MsgBox(PRFrmMain.IniLng(4) & e & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                Else
                    'kein Fehler

                End If
                PatientData = Nothing
            End If

        Catch ex As Exception
            log.Error("Error in Method ReadPatientData", ex)
        End Try

    End Function


    ''' <summary>
    ''' With ChangeSavedValues False, decodes the 2604-byte patient block into each entry's Saved;
    ''' with True, it only copies Saved into Value for every entry. ReadPatientData calls it both
    ''' ways in that order, while SendPatientData calls it only with False, so Value keeps what was
    ''' sent.
    ''' </summary>
    Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData() As Byte)

        Dim i As Long, j As Long, k As Long
        Dim Wert As Long
        Dim s As String

        Try

            If Not ChangeSavedValues Then
                For i = 0 To UBound(Device.PatientPara)
                    ' Text Saved values are cleared first because the loops below append to them.
                    If Device.PatientPara(i).DataTyp = Device.DataTypes.Str Then Device.PatientPara(i).Saved = ""
                Next

                Dim PaData() As Byte

                PaData = PatientRawData

                ' Text fields are UTF-16 code units, low byte first, stored in fixed 64-byte slots
                ' of 32 characters: ID at 0, LastName at 64, FirstName at 128, Street at 192 and
                ' City at 256. Example: bytes 65, 0 give character code 65. Zero units are skipped
                ' wherever they occur, not only at the end, and trailing spaces are trimmed.
                j = 0
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.ID).Saved = Device.PatientPara(PatientNames.ID).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.ID).Saved = RTrim(Device.PatientPara(PatientNames.ID).Saved)

                j = 64
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.LastName).Saved = Device.PatientPara(PatientNames.LastName).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.LastName).Saved = RTrim(Device.PatientPara(PatientNames.LastName).Saved)

                j = 128
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.FirstName).Saved = Device.PatientPara(PatientNames.FirstName).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.FirstName).Saved = RTrim(Device.PatientPara(PatientNames.FirstName).Saved)

                j = 192
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.Street).Saved = Device.PatientPara(PatientNames.Street).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.Street).Saved = RTrim(Device.PatientPara(PatientNames.Street).Saved)

                j = 256
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.City).Saved = Device.PatientPara(PatientNames.City).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.City).Saved = RTrim(Device.PatientPara(PatientNames.City).Saved)

                ' Zip at 320 has only 16 characters (32 bytes), which is why its loop stops at k >
                ' 15 and the next field starts at 352.
                j = 320
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.Zip).Saved = Device.PatientPara(PatientNames.Zip).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 15
                Device.PatientPara(PatientNames.Zip).Saved = RTrim(Device.PatientPara(PatientNames.Zip).Saved)

                ' Sex is a single byte at 352. RefreshPatientData treats 1 and 2 as the two radio
                ' choices and any other value as no selection.
                j = 352
                Device.PatientPara(PatientNames.Sex).Saved = PaData(j)

                ' Birthday is four bytes: day at 353, month at 354 and a 16-bit year at 355-356.
                ' They are packed as year*65536 + month*256 + day, the form RefreshPatientData
                ' unpacks with DateSerial and WritePatientSend splits again. All-zero bytes mean
                ' no birthday.
                j = 353
                Dim b1 As Long, b2 As Long, b3 As Long
                b1 = PaData(j)
                b2 = PaData(j + 1)
                b3 = PaData(j + 2) + PaData(j + 3) * 256
                If b1 = 0 And b2 = 0 And b3 = 0 Then
                    Device.PatientPara(PatientNames.Birthday).Saved = 0
                Else
                    Device.PatientPara(PatientNames.Birthday).Saved = (b3 * 65536) + (b2 * 256) + b1
                End If

                ' Weight is 16-bit at 357. RefreshPatientData divides it by the entry's Convert
                ' for display.
                j = 357
                Device.PatientPara(PatientNames.Weight).Saved = PaData(j) + PaData(j + 1) * 256

                ' Height is a single byte, so only values from 0 to 255 can be stored.
                j = 359
                Device.PatientPara(PatientNames.Height).Saved = PaData(j)

                ' The two 16-bit values at 360 and 362 are shown in TxtMax and TxtMin by
                ' RefreshPatientData.
                j = 360
                Wert = PaData(j) + PaData(j + 1) * 256
                Device.PatientPara(PatientNames.BPsys).Saved = Wert

                j = 362
                Wert = PaData(j) + PaData(j + 1) * 256
                Device.PatientPara(PatientNames.BPdias).Saved = Wert

                ' Phone starts at 364, followed by Insurance at 428 and Physician at 492, each 32
                ' characters.
                j = 364
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.Phone).Saved = Device.PatientPara(PatientNames.Phone).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.Phone).Saved = RTrim(Device.PatientPara(PatientNames.Phone).Saved)

                j = 428
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.Insurance).Saved = Device.PatientPara(PatientNames.Insurance).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.Insurance).Saved = RTrim(Device.PatientPara(PatientNames.Insurance).Saved)

                j = 492
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.Physician).Saved = Device.PatientPara(PatientNames.Physician).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 31
                Device.PatientPara(PatientNames.Physician).Saved = RTrim(Device.PatientPara(PatientNames.Physician).Saved)

                ' The comment slot holds 1024 characters (2048 bytes) from 556 to 2603, the end of
                ' the block.
                j = 556
                k = 0
                Do
                    Wert = PaData(j) + PaData(j + 1) * 256
                    If Wert <> 0 Then Device.PatientPara(PatientNames.Comment).Saved = Device.PatientPara(PatientNames.Comment).Saved & ChrW(Wert)
                    j = j + 2
                    k = k + 1
                Loop Until k > 1023
                Device.PatientPara(PatientNames.Comment).Saved = RTrim(Device.PatientPara(PatientNames.Comment).Saved)

            Else
                ' The True pass copies every entry, numeric ones included, so Value matches the
                ' last decoded block.
                For i = 0 To UBound(Device.PatientPara)
                    Device.PatientPara(i).Value = Device.PatientPara(i).Saved
                Next
            End If

        Catch ex As Exception
            ' An exception, such as from a reply shorter than 2604 bytes, stops decoding midway.
            ' Text Saved values not yet reached stay cleared, and numeric ones keep their previous
            ' value.
            If Debugvar Then ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the fixed header bytes passed to WriteData. Command &amp;H10, used with the
    ''' parameter write in SendFactory1502, gets three bytes. Command &amp;H80, used with the
    ''' patient write in SendPatientData, gets 41 bytes, all 64 except index 5, which is 44. Any
    ''' other command reaches the end without a Return and gives Nothing.
    ''' </summary>
    Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()

        Dim data(0) As Byte
        Dim i As Integer

        Try

            If CMD = &H10 Then
                ReDim data(2)
                data(0) = 61
                data(1) = 52
                data(2) = 52
                Return data
            End If
            If CMD = &H80 Then
                ReDim data(40)
                For i = 0 To 40
                    data(i) = 64
                Next
                data(5) = 44
                Return data
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Allocates ParaSend as 165 bytes (0 to &amp;HA4) and fills it with &amp;HFF, except that in
    ''' 45-80 and 145-156 every index divisible by 4 gets &amp;H7F. Those indices are the top bytes
    ''' of the 32-bit counter fields, so an untouched counter reads &amp;H7FFFFFFF and every other
    ''' untouched byte reads &amp;HFF. WriteParaSend and WriteServiceParaSend must run after this,
    ''' because they overwrite only changed fields.
    ''' </summary>
    Overrides Sub IniParaSend()

        Try

            Dim i As Long, max As Long

            max = &HA4

            ReDim ParaSend(max)

            For i = 0 To 44
                ParaSend(i) = &HFF
            Next
            For i = 45 To 80
                If i Mod 4 = 0 Then ParaSend(i) = &H7F Else ParaSend(i) = &HFF
            Next
            For i = 81 To 144
                ParaSend(i) = &HFF
            Next
            For i = 145 To 156
                If i Mod 4 = 0 Then ParaSend(i) = &H7F Else ParaSend(i) = &HFF
            Next
            For i = 157 To max
                ParaSend(i) = &HFF
            Next


        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Reallocates the same ParaSend as 2604 bytes for a patient write. Every byte is &amp;HFF
    ''' except 356, the top byte of the birthday field, which gets &amp;H7F. Because the buffer is
    ''' shared with the parameter path, each send must call its own initializer first. Declared as
    ''' Function but never assigns a result.
    ''' </summary>
    Overrides Function IniPatientSend()

        Try

            Dim i As Long, max As Long

            max = 2603
            ReDim ParaSend(max)

            For i = 0 To 352
                ParaSend(i) = &HFF
            Next i
            For i = 353 To 356
                'Inaktivstart in vier Byte
                If i Mod 4 = 0 Then ParaSend(i) = &H7F Else ParaSend(i) = &HFF
            Next i
            For i = 357 To max
                ParaSend(i) = &HFF
            Next i


        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniPatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function


    ''' <summary>
    ''' Copies changed device parameters into ParaSend at the positions WriteDeviceParameters reads
    ''' them from. Entries whose Changed flag is not set leave the fill bytes from IniParaSend in
    ''' place.
    ''' </summary>
    Overrides Sub WriteParaSend()

        Try

            Dim FlexModeChanged As Boolean = False
            Dim i As Long
            ' If any one of the mode or pressure entries changed, the mode byte and all eight
            ' pressures are written together, not just the changed one.
            For i = 0 To UBound(Device.DevicePara)
                Select Case i
                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, _
                         ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, _
                         ParaNames.SoftPressCPAP, ParaNames.SoftPressFlex, ParaNames.PressFlex
                        If Device.DevicePara(i).Changed = ParaChangedState.Changed Then FlexModeChanged = True
                End Select
            Next

            If FlexModeChanged Then
                ParaSend(9) = Device.DevicePara(ParaNames.Mode).Value
                'CPAP-Druck
                ParaSend(25) = Device.DevicePara(ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = Device.DevicePara(ParaNames.PressCPAP).Value \ 256
                'Soft-Start CPAP-Druck
                ParaSend(27) = Device.DevicePara(ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = Device.DevicePara(ParaNames.SoftPressCPAP).Value \ 256
                'Minimaldruck
                ParaSend(29) = Device.DevicePara(ParaNames.MinPress).Value Mod 256
                ParaSend(30) = Device.DevicePara(ParaNames.MinPress).Value \ 256
                'Maximaldruck
                ParaSend(31) = Device.DevicePara(ParaNames.MaxPress).Value Mod 256
                ParaSend(32) = Device.DevicePara(ParaNames.MaxPress).Value \ 256
                'Starttdruck
                ParaSend(33) = Device.DevicePara(ParaNames.StartPress).Value Mod 256
                ParaSend(34) = Device.DevicePara(ParaNames.StartPress).Value \ 256
                'Soft-Start APAP
                ParaSend(35) = Device.DevicePara(ParaNames.SoftPressAPAP).Value Mod 256
                ParaSend(36) = Device.DevicePara(ParaNames.SoftPressAPAP).Value \ 256
                'Flexlevel
                ParaSend(159) = Device.DevicePara(ParaNames.PressFlex).Value Mod 256
                ParaSend(160) = Device.DevicePara(ParaNames.PressFlex).Value \ 256
                'Soft-Start FLEX
                ParaSend(161) = Device.DevicePara(ParaNames.SoftPressFlex).Value Mod 256
                ParaSend(162) = Device.DevicePara(ParaNames.SoftPressFlex).Value \ 256
            End If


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
            ' The PIN code goes to byte 37 (low) and byte 38 (high), and 64, bit 6 of byte 38, is
            ' added when PinState is 0. Example: code 300 gives 44 and 1; with PinState 0, byte 38
            ' becomes 65. A change to either entry rewrites both bytes.
            If Device.DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.PinState).Changed = ParaChangedState.Changed Then
                ParaSend(37) = Device.DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = Device.DevicePara(ParaNames.PinCode).Value \ 256
                ParaSend(38) = ParaSend(38) + ((1 - Device.DevicePara(ParaNames.PinState).Value) * 64)
            End If
            If Device.DevicePara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then
                ParaSend(41) = Device.DevicePara(ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = Device.DevicePara(ParaNames.AutoPress).Value \ 256
            End If
            ' A change to either entry rewrites the pair. State 0 sends pressure 0, the value
            ' WriteDeviceParameters reads as alarm off.
            If Device.DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or Device.DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                If Device.DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = Device.DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = Device.DevicePara(ParaNames.MaskAlarmPress).Value \ 256
                End If
            End If
            If Device.DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                Dim s As String

                ' Only the first CRLF is removed, joining two lines, so "AB" & vbCrLf & "CD"
                ' becomes "ABCD". A second CRLF would be sent as two bytes.
                i = InStr(Device.DevicePara(ParaNames.IntroText).Value, vbCrLf)
                If i = 0 Then
                    s = Device.DevicePara(ParaNames.IntroText).Value
                Else
                    s = Left(Device.DevicePara(ParaNames.IntroText).Value, i - 1)
                    s = s & Mid(Device.DevicePara(ParaNames.IntroText).Value, i + 2)
                End If

                Dim j As Byte
                ' Fills the 32 bytes from 81 to 112 one character at a time. Characters after the
                ' 32nd are dropped, and unused bytes get 0, which WriteDeviceParameters treats as
                ' the end of the text.
                For i = &H51 To &H70
                    If Len(s) > 0 Then
                        ParaSend(i) = Asc(Left(s, 1))
                        j = ParaSend(i)
                        ' The seven character codes are mapped back to the device byte values that
                        ' WriteDeviceParameters translates from.
                        Select Case j
                            Case 228
                                ParaSend(i) = 132
                            Case 196
                                ParaSend(i) = 142
                            Case 252
                                ParaSend(i) = 129
                            Case 220
                                ParaSend(i) = 154
                            Case 246
                                ParaSend(i) = 148
                            Case 214
                                ParaSend(i) = 153
                            Case 223
                                ParaSend(i) = 224
                        End Select
                        s = Mid(s, 2)
                    Else
                        ParaSend(i) = 0
                    End If
                Next
            End If
            ' A changed ExistingLanguage always sends the 32-bit value 2, whatever the entry
            ' holds.
            If Device.DevicePara(ParaNames.ExistingLanguage).Changed = ParaChangedState.Changed Then

                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0

            End If
            ' The menu-type entries are passed to saveRCIParameter on every call, with no Changed
            ' check at this point.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            ' FlexLevel is a single byte, sent independently of the mode and pressure group above.
            If Device.DevicePara(ParaNames.FlexLevel).Changed = ParaChangedState.Changed Then
                ParaSend(158) = Device.DevicePara(ParaNames.FlexLevel).Value
            End If
            If Device.DevicePara(ParaNames.AutoPress2).Changed = ParaChangedState.Changed Then
                ParaSend(163) = Device.DevicePara(ParaNames.AutoPress2).Value Mod 256
                ParaSend(164) = Device.DevicePara(ParaNames.AutoPress2).Value \ 256
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Copies changed clock, alarm-clock and counter entries into ParaSend. FilterTime, the alarm
    ''' clock and the date are handled regardless of ServiceMode. The other counters need
    ''' ServiceMode at or above CONTROLLER, and the display flags, standby cycle and realtime
    ''' counters need PHTController.
    ''' </summary>
    Overrides Sub WriteServiceParaSend()

        Try
            Dim i As Long
            Dim para As Integer
            Dim Wert As Integer
            Dim s As String

            'Wechsel Filter in Tagen zu Minuten
            para = ParaNames.FilterTime
            ' Each 32-bit value is split by repeated Mod 256 and \ 256, low byte first. Example:
            ' 70000 gives 112 with 273 left over, then 17 with 1 left over, then 1 and 0, so the
            ' bytes are 112, 17, 1, 0.
            If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                ParaSend(57) = Device.DevicePara(para).Value Mod 256
                Wert = Device.DevicePara(para).Value \ 256
                ParaSend(58) = Wert Mod 256
                Wert = Wert \ 256
                ParaSend(59) = Wert Mod 256
                ParaSend(60) = Wert \ 256
            End If

            'Weckzeit

            If Device.DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or _
                    Device.DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or _
                    Device.DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then
                ' The alarm-clock state goes into bit 7 of byte 39 with the minute below it, so
                ' state 1 and minute 30 give 158. A change to any of the three entries rewrites
                ' both bytes.
                ParaSend(39) = Device.DevicePara(ParaNames.AlarmClockState).Value * 128 + _
                    Device.DevicePara(ParaNames.AlarmClockMinute).Value
                ParaSend(40) = Device.DevicePara(ParaNames.AlarmClockHour).Value
            End If
            If Device.DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then
                ParaSend(23) = Device.DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            ' The clock is written when the minute, hour, day, month or year changed. A changed
            ' TimeSecond alone does not trigger it, though its current value is sent along. Byte 0
            ' is set to 0 and byte 4 to 255.
            If Device.DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or _
                    Device.DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or _
                    Device.DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or _
                    Device.DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or _
                    Device.DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                ParaSend(0) = 0
                ParaSend(1) = Device.DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = Device.DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = Device.DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = 255
                ParaSend(5) = Device.DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = Device.DevicePara(ParaNames.DateMonth).Value
                Wert = Device.DevicePara(ParaNames.DateYear).Value
                ' Only the last two digits of the year fit in the byte, matching the two-digit
                ' year WriteDeviceParameters reads.
                Wert = Wert Mod 100
                ParaSend(7) = Wert
            End If

            ' The counter writes below require ServiceMode at or above CONTROLLER.
            If ServiceMode >= ServiceModes.CONTROLLER Then

                'Inaktivstart in Minuten
                para = ParaNames.StandByTime
                If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                    ParaSend(45) = Device.DevicePara(para).Value Mod 256
                    Wert = Device.DevicePara(para).Value \ 256
                    ParaSend(46) = Wert Mod 256
                    Wert = Wert \ 256
                    ParaSend(47) = Wert Mod 256
                    ParaSend(48) = Wert \ 256
                End If
                'Blower kurz seit
                para = ParaNames.BlowerTime
                If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                    ParaSend(49) = Device.DevicePara(para).Value Mod 256
                    Wert = Device.DevicePara(para).Value \ 256
                    ParaSend(50) = Wert Mod 256
                    Wert = Wert \ 256
                    ParaSend(51) = Wert Mod 256
                    ParaSend(52) = Wert \ 256
                End If
                'Therapiezeit
                para = ParaNames.TherapyTime
                If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                    ParaSend(53) = Device.DevicePara(para).Value Mod 256
                    Wert = Device.DevicePara(para).Value \ 256
                    ParaSend(54) = Wert Mod 256
                    Wert = Wert \ 256
                    ParaSend(55) = Wert Mod 256
                    ParaSend(56) = Wert \ 256
                End If
                'Blower-Module kurz
                para = ParaNames.BlowerCycle
                If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                    ParaSend(65) = Device.DevicePara(para).Value Mod 256
                    Wert = Device.DevicePara(para).Value \ 256
                    ParaSend(66) = Wert Mod 256
                    Wert = Wert \ 256
                    ParaSend(67) = Wert Mod 256
                    ParaSend(68) = Wert \ 256
                End If
                'Filter-Module
                para = ParaNames.FilterCycle
                If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                    ParaSend(69) = Device.DevicePara(para).Value Mod 256
                    Wert = Device.DevicePara(para).Value \ 256
                    ParaSend(70) = Wert Mod 256
                    Wert = Wert \ 256
                    ParaSend(71) = Wert Mod 256
                    ParaSend(72) = Wert \ 256
                End If
                'Service Inaktiv seit
                para = ParaNames.StandByServiceTime
                If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                    ParaSend(145) = Device.DevicePara(para).Value Mod 256
                    Wert = Device.DevicePara(para).Value \ 256
                    ParaSend(146) = Wert Mod 256
                    Wert = Wert \ 256
                    ParaSend(147) = Wert Mod 256
                    ParaSend(148) = Wert \ 256
                End If
                'Service Blower-Ein seit
                para = ParaNames.BlowerServiceTime
                If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                    ParaSend(149) = Device.DevicePara(para).Value Mod 256
                    Wert = Device.DevicePara(para).Value \ 256
                    ParaSend(150) = Wert Mod 256
                    Wert = Wert \ 256
                    ParaSend(151) = Wert Mod 256
                    ParaSend(152) = Wert \ 256
                End If

                'Seriennummer (Inbetriebnahme)
                If prFrmTimesCounters.PnlSNSerivce.Visible Then
                    para = ParaNames.SerialNumber
                    If Device.DevicePara(para).Changed = "1" Then
                        ' Writes exactly 32 bytes at 113-144. Characters after the 32nd are
                        ' dropped and the rest are padded with 0, which reads back as spaces.
                        i = &H71
                        s = Device.DevicePara(para).Value
                        Do Until i >= &H91
                            If Len(s) > 0 Then
                                ParaSend(i) = Asc(Left(s, 1))
                                s = Mid(s, 2)
                            Else
                                ParaSend(i) = 0
                            End If
                            i = i + 1
                        Loop
                    End If
                End If

                ' When this runs after WriteParaSend, as in SendFactory1502, these bytes are
                ' written a second time from the same entries.
                saveRCIParameter(ParaNames.MenuType, ParaSend)
                saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                ' The PHTController level also sends display flags 16-20, the standby cycle, the
                ' realtime counters and the serial number, the last without the panel check.
                If ServiceMode = ServiceModes.PHTController Then

                    'Displayanzeigen
                    para = ParaNames.DisplayIntro
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(16) = Device.DevicePara(para).Value
                    End If
                    para = ParaNames.DisplaySWVersion
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(17) = Device.DevicePara(para).Value
                    End If
                    para = ParaNames.DisplayTherapy
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(18) = Device.DevicePara(para).Value
                    End If
                    para = ParaNames.EEPROMStorage
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(19) = Device.DevicePara(para).Value
                    End If
                    para = ParaNames.DisplayParameter
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(20) = Device.DevicePara(para).Value
                    End If

                    'Inaktivierungszyklus
                    para = ParaNames.StandByCycle
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(61) = Device.DevicePara(para).Value Mod 256
                        Wert = Device.DevicePara(para).Value \ 256
                        ParaSend(62) = Wert Mod 256
                        Wert = Wert \ 256
                        ParaSend(63) = Wert Mod 256
                        ParaSend(64) = Wert \ 256
                    End If
                    'Echtzeit Inaktiv seit
                    para = ParaNames.StandByRealTime
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(73) = Device.DevicePara(para).Value Mod 256
                        Wert = Device.DevicePara(para).Value \ 256
                        ParaSend(74) = Wert Mod 256
                        Wert = Wert \ 256
                        ParaSend(75) = Wert Mod 256
                        ParaSend(76) = Wert \ 256
                    End If
                    'Echtzeit Blower-Ein seit
                    para = ParaNames.BlowerRealTime
                    If Device.DevicePara(para).Changed = ParaChangedState.Changed Then
                        ParaSend(77) = Device.DevicePara(para).Value Mod 256
                        Wert = Device.DevicePara(para).Value \ 256
                        ParaSend(78) = Wert Mod 256
                        Wert = Wert \ 256
                        ParaSend(79) = Wert Mod 256
                        ParaSend(80) = Wert \ 256
                    End If
                    'Seriennummer (Inbetriebnahme)
                    para = ParaNames.SerialNumber
                    If Device.DevicePara(para).Changed = "1" Then
                        i = &H71
                        s = Device.DevicePara(para).Value
                        Do Until i >= &H91
                            If Len(s) > 0 Then
                                ParaSend(i) = Asc(Left(s, 1))
                                s = Mid(s, 2)
                            Else
                                ParaSend(i) = 0
                            End If
                            i = i + 1
                        Loop
                    End If

                End If
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Encodes changed patient entries into the 2604-byte ParaSend at the offsets WritePatientData
    ''' reads; unchanged fields keep the &amp;HFF fill from IniPatientSend. Entries are addressed by
    ''' index 0 to 15, with each index written where WritePatientData decodes the matching field,
    ''' for example index 6 at 352. Never assigns a result.
    ''' </summary>
    Overrides Function WritePatientSend()

        Try

            Dim a As Long, b As Long, c As Long, d As Long, i As Long, j As Long, k As Long
            Dim l, pos As Long
            Dim s As String

            ' String values are right-trimmed first, the same trimming WritePatientData applies to
            ' Saved, so trailing spaces cannot disturb the read-back comparison in
            ' SendPatientData.
            Device.PatientPara(PatientNames.ID).Value = RTrim(Device.PatientPara(PatientNames.ID).Value)
            Device.PatientPara(PatientNames.LastName).Value = RTrim(Device.PatientPara(PatientNames.LastName).Value)
            Device.PatientPara(PatientNames.FirstName).Value = RTrim(Device.PatientPara(PatientNames.FirstName).Value)
            Device.PatientPara(PatientNames.Street).Value = RTrim(Device.PatientPara(PatientNames.Street).Value)
            Device.PatientPara(PatientNames.City).Value = RTrim(Device.PatientPara(PatientNames.City).Value)
            Device.PatientPara(PatientNames.Zip).Value = RTrim(Device.PatientPara(PatientNames.Zip).Value)
            Device.PatientPara(PatientNames.Phone).Value = RTrim(Device.PatientPara(PatientNames.Phone).Value)
            Device.PatientPara(PatientNames.Insurance).Value = RTrim(Device.PatientPara(PatientNames.Insurance).Value)
            Device.PatientPara(PatientNames.Physician).Value = RTrim(Device.PatientPara(PatientNames.Physician).Value)
            Device.PatientPara(PatientNames.Comment).Value = RTrim(Device.PatientPara(PatientNames.Comment).Value)

            'Alle Parameter mit Changed=1 Uebertragen
            '******************************************************************************************************
            'Patientennamen

            l = 0
            ' Entries 0-2 go to 0, 64 and 128, each as 32 UTF-16 code units, low byte first. The
            ' offset l advances 64 bytes per entry whether or not the entry changed.
            For i = 0 To 2
                Select Case i
                    Case 0
                        a = 0
                    Case 1
                        a = 1
                    Case 2
                        a = 2
                End Select
                If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                    k = 0
                    s = Device.PatientPara(a).Value
                    ' Each character's AscW code is split into two bytes: code 65 gives 65, 0, and
                    ' code &H20AC gives &HAC, &H20.
                    For j = 0 To Len(s) - 1
                        If j = 0 Then
                            c = AscW(Left(s, 1))
                            ParaSend(l + k) = c Mod 256
                            ParaSend(l + k + 1) = c \ 256
                        Else
                            c = AscW(Mid(s, j + 1, 1))
                            ParaSend(l + k) = c Mod 256
                            ParaSend(l + k + 1) = c \ 256
                        End If
                        k = k + 2
                    Next j
                    ' The remaining character slots up to 32 are zeroed, and WritePatientData
                    ' skips zero units when decoding.
                    For j = Len(s) To 31
                        ParaSend(l + k) = 0
                        ParaSend(l + k + 1) = 0
                        k = k + 2
                    Next j
                End If

                l = l + 64
            Next i

            ' Loop values 5-7 address entries 3-5 at 192, 256 and 320. Entry 5 is the 16-character
            ' field, so it pads only to 16 and advances l by 32, leaving l at 352 where the next
            ' fields start.
            For i = 5 To 7

                Select Case i
                    Case 5
                        a = 3
                    Case 6
                        a = 4
                    Case 7
                        a = 5
                End Select

                If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                    k = 0
                    s = Device.PatientPara(a).Value
                    For j = 0 To Len(s) - 1
                        If j = 0 Then
                            c = AscW(Left(s, 1))
                            ParaSend(l + k) = c Mod 256
                            ParaSend(l + k + 1) = c \ 256
                        Else
                            c = AscW(Mid(s, j + 1, 1))
                            ParaSend(l + k) = c Mod 256
                            ParaSend(l + k + 1) = c \ 256
                        End If
                        k = k + 2
                    Next j
                    If i <> 7 Then
                        For j = Len(s) To 31
                            ParaSend(l + k) = 0
                            ParaSend(l + k + 1) = 0
                            k = k + 2
                        Next j
                    Else
                        For j = Len(s) To 15
                            ParaSend(l + k) = 0
                            ParaSend(l + k + 1) = 0
                            k = k + 2
                        Next j
                    End If
                End If

                If i <> 7 Then
                    l = l + 64
                Else
                    l = l + 32
                End If

            Next i
            '******************************************************************************************************
            'Patientennummer
            l = 352
            ' Entry 6, the byte at 352, is sent only when it lies within Min..Max; otherwise Def
            ' is sent instead, while Value itself stays unchanged.
            a = 6
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                If Device.PatientPara(a).Value >= Device.PatientPara(a).Min And Device.PatientPara(a).Value <= Device.PatientPara(a).Max Then
                    ParaSend(l) = CLng(Device.PatientPara(a).Value)
                Else
                    ParaSend(l) = Device.PatientPara(a).Def
                End If
            End If

            ' Inaktivstart
            l = 353
            ' Entry 7 is split back into day, month and a 16-bit year: Value And 255 is the day,
            ' (Value \ 256) And 255 is the month, and Value \ 65536 is the year, sent low byte
            ' first.
            a = 7
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then

                If Device.PatientPara(a).Value <> 0 Then
                    b = Device.PatientPara(a).Value And 255
                    c = (Device.PatientPara(a).Value \ 256) And 255
                    d = Device.PatientPara(a).Value \ 65536

                    ParaSend(l) = b
                    ParaSend(l + 1) = c
                    ParaSend(l + 2) = d Mod 256
                    ParaSend(l + 3) = d \ 256
                Else
                    ParaSend(l) = 0
                    ParaSend(l + 1) = 0
                    ParaSend(l + 2) = 0
                    ParaSend(l + 3) = 0
                End If

            End If


            '------------------
            l = 357
            ' Entries 8, 10 and 11 are 16-bit values at 357, 360 and 362, and entry 9 is one byte
            ' at 359. A Value of 0 writes zeros.
            a = 8
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                If Device.PatientPara(a).Value = 0 Then
                    ParaSend(l) = 0
                    ParaSend(l + 1) = 0
                Else
                    b = Device.PatientPara(a).Value
                    ParaSend(l) = b Mod 256
                    ParaSend(l + 1) = b \ 256
                End If
            End If

            l = 359
            a = 9
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                If Device.PatientPara(a).Value = 0 Then
                    ParaSend(l) = 0
                Else
                    ParaSend(l) = Device.PatientPara(a).Value
                End If
            End If
            '------------------
            l = 360
            a = 10
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                If Device.PatientPara(a).Value = 0 Then
                    ParaSend(l) = 0
                    ParaSend(l + 1) = 0
                Else
                    b = Device.PatientPara(a).Value
                    ParaSend(l) = b Mod 256
                    ParaSend(l + 1) = b \ 256
                End If
            End If

            l = 362
            a = 11
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                If Device.PatientPara(a).Value = 0 Then
                    ParaSend(l) = 0
                    ParaSend(l + 1) = 0
                Else
                    b = Device.PatientPara(a).Value
                    ParaSend(l) = b Mod 256
                    ParaSend(l + 1) = b \ 256
                End If
            End If
            '------------------
            l = 364
            ' Entry 12 goes to 364 as 32 characters, padded the same way as the name fields.
            a = 12
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                k = 0
                s = Device.PatientPara(a).Value
                For j = 0 To Len(s) - 1
                    If j = 0 Then
                        c = AscW(Left(s, 1))
                        ParaSend(l + k) = c Mod 256
                        ParaSend(l + k + 1) = c \ 256
                    Else
                        c = AscW(Mid(s, j + 1, 1))
                        ParaSend(l + k) = c Mod 256
                        ParaSend(l + k + 1) = c \ 256
                    End If
                    k = k + 2
                Next j
                For j = Len(s) To 31
                    ParaSend(l + k) = 0
                    ParaSend(l + k + 1) = 0
                    k = k + 2
                Next j
            End If
            '******************************************************************************************************
            'Diagnose ICD 10-NCM
            l = 428
            ' Entries 13 and 14 go to 428 and 492, 64 bytes apart.
            For i = 13 To 14
                Select Case i
                    Case 13
                        a = 13
                    Case 14
                        a = 14
                End Select
                If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                    k = 0
                    s = Device.PatientPara(a).Value
                    For j = 0 To Len(s) - 1
                        If j = 0 Then
                            c = AscW(Left(s, 1))
                            ParaSend(l + k) = c Mod 256
                            ParaSend(l + k + 1) = c \ 256
                        Else
                            c = AscW(Mid(s, j + 1, 1))
                            ParaSend(l + k) = c Mod 256
                            ParaSend(l + k + 1) = c \ 256
                        End If
                        k = k + 2
                    Next j
                    For j = Len(s) To 31
                        ParaSend(l + k) = 0
                        ParaSend(l + k + 1) = 0
                        k = k + 2
                    Next j
                End If
                l = l + 64
            Next i

            '******************************************************************************************************
            'Adresse
            l = 556
            ' Entry 15, the comment, fills 1024 code units starting at 556, so a full pad ends at
            ' byte 2603, the last index IniPatientSend allocates.
            pos = 0
            a = 15
            If Device.PatientPara(a).Changed = ParaChangedState.Changed Then
                s = Device.PatientPara(a).Value
                For j = 0 To Len(s) - 1
                    If j = 0 Then
                        c = AscW(Left(s, 1))
                        ParaSend(l + pos) = c Mod 256
                        ParaSend(l + pos + 1) = c \ 256
                    Else
                        c = AscW(Mid(s, j + 1, 1))
                        ParaSend(l + pos) = c Mod 256
                        ParaSend(l + pos + 1) = c \ 256
                    End If
                    pos = pos + 2
                Next j
                For j = Len(s) To 1023
                    ParaSend(l + pos) = 0
                    ParaSend(l + pos + 1) = 0
                    pos = pos + 2
                Next j
            End If


        Catch ex As Exception
            If Debugvar Then ErrorMessage("WritePatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Sends patient data only when the device is online and no realtime request loop is running.
    ''' While realtime runs, a message is shown and nothing is sent. When the device is offline,
    ''' answering Yes starts the device search through the main form's menu handler.
    ''' </summary>
    Overrides Function AcceptPatientDataClicked()

        Try

            If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then
                If devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                    MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                    Exit Function
                Else
                    SendPatientData()
                End If
            Else
                If MsgBox(PRFrmMain.IniLng(7) & vbCrLf & PRFrmMain.IniLng(25), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    PRFrmMain.MnuASearch_Click(Nothing, Nothing)
                End If
            End If


        Catch ex As Exception
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try

    End Function

    ''' <summary>
    ''' Sends the patient block and verifies it in a fixed order: IniPatientSend, WritePatientSend,
    ''' WriteData, a short pause, a read-back decoded into Saved only, the plausibility check, and
    ''' finally a comparison of each changed entry's Value with the read-back Saved.
    ''' </summary>
    Sub SendPatientData()

        Dim n() As Long
        Dim [static](2603) As Byte

        Try
            Dim i As Long, j As Long, returnVal As Long
            Dim s As String
            Dim returnValState As Boolean = False


            Dim filter() As Object
            Dim ReadOk As Boolean
            IniPatientSend()
            WritePatientSend()

            ' The &H80 header comes from prDeviceHandle's GetBlockNumber. A return of 0 means
            ' success and 99999 takes a separate path below. Any other code shows an error; the
            ' read-back still runs with its own message suppressed, and the method then ends
            ' without decoding it.
            returnVal = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(devicecom.RCIcommand.PATIENT_WRITE.CmdValue, ParaSend, prDeviceHandle.GetBlockNumber(&H80))

            If returnVal <> 0 And returnVal <> 99999 Then
                MsgBox(PRFrmMain.IniLng(4) & returnVal & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                returnValState = True
            End If

            ' On 99999 the block is read back after 50 ms, loaded into Saved, checked and shown.
            ' The method then returns without clearing any Changed flags.
            If returnVal = 99999 Then
                ' n gets a 1 for each sequence number up to LastReadSequenz. Sequences 0-2 set
                ' n(0)-n(2), 3 sets n(5), 4 sets n(6), 5 sets n(3), n(4), n(7) and n(9)-n(12), 6-8
                ' set n(8), n(13) and n(14), and 40 sets n(15). Example: LastReadSequenz 3 sets
                ' n(0), n(1), n(2) and n(5).
                ReDim n(15)
                For i = 0 To 15
                    n(i) = 0
                Next i
                System.Threading.Thread.Sleep(50)
                ReadOk = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(devicecom.RCIcommand.PATIENT_READ.CmdValue, devicecom.RCISubCommand.EMPTY_COMMAND) = 0
                If ReadOk Then
                    j = 0
                    Do
                        If j <= LastReadSequenz Then
                            Select Case j
                                Case 0, 1, 2, 3, 4
                                    If j <= 2 Then
                                        n(j) = 1
                                    End If
                                    If j = 3 Then
                                        n(5) = 1
                                    End If
                                    If j = 4 Then
                                        n(6) = 1
                                    End If
                                Case 5
                                    n(7) = 1
                                    n(3) = 1
                                    n(4) = 1
                                    n(9) = 1
                                    n(10) = 1
                                    n(11) = 1
                                    n(12) = 1
                                Case 6, 7, 8
                                    If j = 6 Then
                                        n(8) = 1
                                    End If
                                    If j = 7 Then
                                        n(13) = 1
                                    End If
                                    If j = 8 Then
                                        n(14) = 1
                                    End If
                                Case 40
                                    n(15) = 1
                            End Select
                        End If
                        j = j + 1
                    Loop Until j > 40
                End If
                If Not ReadOk Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    Exit Sub
                End If

                PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                If Not PlausibilityPatientPara() Then
                    MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If

                DesignView(prFrmPatient)


                Exit Sub
            End If
            ' The same 50 ms pause as on the 99999 path comes before the verification read, and
            ' the progress text is updated to show the check.
            System.Threading.Thread.Sleep(50)
            s = ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
            ChangeProgressComment(s)

            Dim ReadResult As Integer
            ' If the read-back fails, error 1070 is shown only when no write error was shown
            ' already. Either failure ends the method at the returnValState check.
            ReadResult = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(devicecom.RCIcommand.PATIENT_READ.CmdValue, devicecom.RCISubCommand.EMPTY_COMMAND)
            If ReadResult <> 0 Then
                If Not returnValState Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                returnValState = True
            End If
            If returnValState Then Exit Sub

            ' Only Saved is refreshed (False), so Value still holds what was sent and the loop
            ' below can compare the two.
            PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)

            If Not PlausibilityPatientPara() Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' A changed entry whose Value equals the read-back Saved becomes NotChanged. Any
            ' mismatch keeps Changed and leads to error 1080 after the loop.
            For i = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(i).Changed = ParaChangedState.Changed Then
                    If Device.PatientPara(i).Value = Device.PatientPara(i).Saved Then
                        Device.PatientPara(i).Changed = ParaChangedState.NotChanged
                    Else
                        returnValState = True
                        Device.PatientPara(i).Changed = ParaChangedState.Changed
                    End If
                End If
            Next i
            If returnValState Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If
            ' The patient view is refreshed whether or not a mismatch was reported.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)

        Catch ex As Exception
            log.Error("error while tried to send Patientdata", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Resets every patient entry to Def in both Value and Saved and flags them all as Changed, so
    ''' SendPatientData writes the whole record rather than only edited fields. Never assigns a
    ''' result.
    ''' </summary>
    Function DeletePatientData()

        Try
            Dim i As Integer

            For i = 0 To UBound(Device.PatientPara)
                Device.PatientPara(i).Value = Device.PatientPara(i).Def
                Device.PatientPara(i).Saved = Device.PatientPara(i).Def
                Device.PatientPara(i).Changed = ParaChangedState.Changed
            Next i

            SendPatientData()

        Catch ex As Exception
            If Debugvar Then ErrorMessage("DeletePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function


    ''' <summary>
    ''' Runs the factory reset, then refreshes the patient, settings and times-and-counters views,
    ''' even when the reset ended early with an error message.
    ''' </summary>
    Overrides Sub SendFactorySettings()

        Try
            SendFactory1502()
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            log.Error("error in Method SendFactorySettings", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the patient entries into the patient form in index order 0 to 15: the text fields,
    ''' the sex radio buttons, birthday, weight, height, the two 16-bit values as TxtMax and TxtMin,
    ''' phone, insurance, GP and comment. It then recomputes the BMI. A numeric value of zero shows
    ''' as an empty field.
    ''' </summary>
    Function RefreshPatientData()

        Try
            Dim i As Integer


            With prFrmPatient

                i = 0
                .TxtPatID.ForeColor = Color.Black
                .TxtPatID.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtLName.ForeColor = Color.Black
                .TxtLName.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtFName.ForeColor = Color.Black
                .TxtFName.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtStreet.ForeColor = Color.Black
                .TxtStreet.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtCity.ForeColor = Color.Black
                .TxtCity.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtZipCode.ForeColor = Color.Black
                .TxtZipCode.Text = Device.PatientPara(i).Value

                i = i + 1
                .RBtnMale.ForeColor = Color.Black
                .RBtnMale.Text = PRFrmMain.PatLng(16)
                .RBtnFemale.ForeColor = Color.Black
                .RBtnFemale.Text = PRFrmMain.PatLng(17)
                ' Value 1 checks the male button and 2 the female button; any other value clears
                ' both.
                If Device.PatientPara(i).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf Device.PatientPara(i).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If

                i = i + 1
                If Device.PatientPara(i).Value <> 0 Then
                    ' The packed birthday (year*65536 + month*256 + day) is unpacked with
                    ' DateSerial and shown in the culture's short date format.
                    .TxtBirthday.Text = DateSerial(Device.PatientPara(i).Value \ 65536, (Device.PatientPara(i).Value \ 256) And 255, Device.PatientPara(i).Value And 255).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If

                i = i + 1
                .TxtWeight.ForeColor = Color.Black
                If Device.PatientPara(i).Value <> 0 Then
                    ' Weight is stored scaled by Convert; with a Convert of 10, a stored 755 would
                    ' show as 75.5.
                    .TxtWeight.Text = Format(Device.PatientPara(i).Value / Device.PatientPara(i).Convert, "0.0")
                Else
                    .TxtWeight.Text = ""
                End If

                ' The unit buttons are set to kilograms and centimetres every time the form is
                ' refreshed.
                .RBtnKg.Checked = True

                i = i + 1
                If Device.PatientPara(i).Value <> 0 Then
                    .TxtHeight.Text = Device.PatientPara(i).Value
                Else
                    .TxtHeight.Text = ""
                End If

                .RBtnCm.Checked = True

                i = i + 1
                .TxtMax.ForeColor = Color.Black
                If Device.PatientPara(i).Value <> 0 Then
                    .TxtMax.Text = Device.PatientPara(i).Value
                Else
                    .TxtMax.Text = ""
                End If

                i = i + 1
                .TxtMin.ForeColor = Color.Black
                If Device.PatientPara(i).Value <> 0 Then
                    .TxtMin.Text = Device.PatientPara(i).Value
                Else
                    .TxtMin.Text = ""
                End If

                i = i + 1
                .TxtPhone.ForeColor = Color.Black
                .TxtPhone.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtInsurance.ForeColor = Color.Black
                .TxtInsurance.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtGP.ForeColor = Color.Black
                .TxtGP.Text = Device.PatientPara(i).Value

                i = i + 1
                .TxtComment.ForeColor = Color.Black
                .TxtComment.Text = Device.PatientPara(i).Value

                'BMI: Körpergewicht/(Körpergrösse(M))^2
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    Dim gewicht As Single, groesse As Single
                    If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                        gewicht = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert
                        groesse = Device.PatientPara(PatientNames.Height).Value
                        If .RBtnLb.Checked = True Then
                            gewicht = (gewicht * 0.45359237)
                        End If
                        If .RBtnIn.Checked = True Then
                            groesse = groesse * 0.0254
                        Else
                            groesse = groesse / 100.0
                        End If
                        .LblBMIValue.Text = Format(gewicht / groesse ^ 2, "0.0")
                    End If
                Else
                    .LblBMIValue.Text = ""
                End If

            End With

        Catch ex As Exception
            If Debugvar Then ErrorMessage("RefreshPatientData, " & ex.ToString, "AutoTREND1502.vb")
        End Try

    End Function

    ''' <summary>
    ''' Factory reset. Clears the patient record, sets every Factory parameter it sends to Def and
    ''' marks it changed, then writes the full block with the PC clock. It reads the block back and
    ''' checks each of those entries against Def.
    ''' </summary>
    Function SendFactory1502()

        Try

            Dim i, j As Long

            Dim returnValState As Boolean = False
            Dim serialChanged As Boolean = False
            Dim ModeChanged As Boolean = False

            ' Patient data is cleared first. That path leaves ParaSend at patient size, so
            ' IniParaSend below has to reallocate it for the parameter block.
            prDeviceHandle.DeletePatientData()

            Dim s As String
            s = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(s)

            ' LCD (byte 14) is written by none of the family's write paths, FilterCycle and
            ' BlowerCycle only from ServiceMode 1 on (WriteServiceParaSend): they are not reset, so
            ' the check below does not cover them.
            For j = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(j).Factory And j <> ParaNames.LCD And (ServiceMode >= ServiceModes.CONTROLLER Or (j <> ParaNames.FilterCycle And j <> ParaNames.BlowerCycle)) Then
                    Device.DevicePara(j).Changed = ParaChangedState.Changed
                    Device.DevicePara(j).Value = Device.DevicePara(j).Def
                End If
            Next j

            ' The three builders run in this order on a fresh buffer. The clock bytes 0-7 are then
            ' overwritten with the PC's current time, replacing anything WriteServiceParaSend put
            ' there.
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            i = Second(dtNow)
            ParaSend(1) = i
            i = Minute(dtNow)
            ParaSend(2) = i
            i = Hour(dtNow)
            ParaSend(3) = i
            ParaSend(4) = 255
            i = DateAndTime.Day(dtNow)
            ParaSend(5) = i
            i = Month(dtNow)
            ParaSend(6) = i
            i = Year(dtNow)
            i = i Mod 100
            ParaSend(7) = i

            ' Any non-zero return shows its code; the read-back still runs, with a second message
            ' suppressed.
            Dim returnValue As Integer = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, ParaSend, prDeviceHandle.GetBlockNumber(&H10))
            returnValState = False
            If returnValue <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & returnValue & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), 48)
                returnValState = True
            End If

            ' After a 50 ms pause the progress text changes to the check message before the block
            ' is read back.
            System.Threading.Thread.Sleep(50)
            s = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(s)

            If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(devicecom.RCIcommand.PARAMETER_READ_CPAP.CmdValue, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Not returnValState Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), 48)
                End If
                returnValState = True
            End If
            If returnValState = True Then Exit Function

            ' Decoding with werks 99 leaves the counters, service times and intro text as they
            ' were, and rebuilds every Saved from the read-back.
            DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance().PortCommunication.Data)

            ' The inherited PlausibilityPara only triggers a warning here; the comparison still
            ' follows.
            If Not PlausibilityPara() Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), 48)
            End If

            ' For each Factory entry still flagged Changed, a read-back equal to Def clears the
            ' flag. Any other value keeps Changed and leads to error 1080, except at index &H12,
            ' which is never counted as a mismatch.
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Changed = ParaChangedState.Changed And Device.DevicePara(i).Factory Then
                    If Device.DevicePara(i).Def = Device.DevicePara(i).Value Then
                        ' serialChanged and ModeChanged are set when SerialNumber or Mode was part of the
                        ' reset and read back as Def. Both flags go to updateCurrentDeviceData.
                        If i = ParaNames.SerialNumber Then serialChanged = True

                        If i = ParaNames.Mode Then ModeChanged = True

                        Device.DevicePara(i).Changed = ParaChangedState.NotChanged
                    Else
                        If i <> &H12 Then
                            returnValState = True
                            Device.DevicePara(i).Changed = ParaChangedState.Changed
                        End If
                    End If
                End If
            Next i

            If returnValState Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), 48)
                Exit Function
            Else
                ' On success, realtime data is requested until GetRealtimeDataRCI returns True.
                ' The Or does not short-circuit, so with constant failure the call runs four times
                ' (i = 0 to 3) before i > 2 ends the loop.
                i = 0
                Do Until GetRealtimeDataRCI() = True Or i > 2
                    i = i + 1
                Loop
            End If

            ' Reached only when the write, the read-back and the comparison all succeeded.
            PRFrmMain.updateCurrentDeviceData(serialChanged, ModeChanged)

        Catch ex As Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try
    End Function

    ''' <summary>
    ''' Draws the axes and scale labels for the selected settings diagram: grid lines go onto the
    ''' PicDrawCanvas image, and labels go onto a Graphics created from PnlGraphic. The vertical
    ''' pressure scale runs from 0 to the maximum of the pressure entry used by the current mode, in
    ''' display units.
    ''' </summary>
    Overrides Sub UpdateSettingsGraphicDisplay()

        Try


            Dim i As Integer, Wert As Integer
            Dim d As Drawing.Graphics
            Dim StepSizeTemp As Integer

            Dim weightY As Single
            Dim Font As New Font(FontFamily.GenericSansSerif, 8.0!, FontStyle.Regular)
            Dim pen As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
            '**********
            Dim newWidth As Single

            With prFrmSettings
                ' The Font just created is disposed and replaced by the shared FontNormal, so
                ' every label uses that font.
                Font.Dispose()
                Font = FontNormal
                Dim GraphicIndex As Integer = .SelectedCurveIndex

                Select Case GraphicIndex
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select


                ' Without a canvas image there is nothing to draw into, so only the pen is
                ' released before leaving.
                If .PicDrawCanvas.Image Is Nothing Then
                    pen.Dispose()
                    Exit Sub
                End If

                d = Drawing.Graphics.FromImage(.PicDrawCanvas.Image)
                ' The previous panel Graphics is disposed before a new one is created, and the
                ' panel is cleared before the labels are redrawn.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))

                d.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))
                'zunächst einmal wird die Anzahl der Linien/Pixel-Abstand berechnet

                If Device.DevicePara(ParaNames.Mode).Value = 0 Then Wert = Device.DevicePara(ParaNames.PressCPAP).Max / Device.DevicePara(ParaNames.PressCPAP).Convert
                If Device.DevicePara(ParaNames.Mode).Value = 1 Then Wert = Device.DevicePara(ParaNames.StartPress).Max / Device.DevicePara(ParaNames.StartPress).Convert
                If Device.DevicePara(ParaNames.Mode).Value = 2 Then Wert = Device.DevicePara(ParaNames.PressFlex).Max / Device.DevicePara(ParaNames.PressFlex).Convert

                ' Wert is the mode's maximum pressure in display units: mode 0 uses PressCPAP, 1
                ' uses StartPress and 2 uses PressFlex, so 1800 / 100 gives 18. StepSizeTemp is 5
                ' when Wert is divisible by 5 and 3 otherwise.
                If Wert Mod 5 = 0 Then
                    StepSizeTemp = 5
                Else
                    If Wert Mod 3 = 0 Then
                        StepSizeTemp = 3
                    Else
                        StepSizeTemp = 3
                    End If
                End If

                Select Case GraphicIndex
                    Case 1

                        ' The pressure diagram has six columns and one row per pressure unit.
                        ' Example: PicHeight 360 and Wert 18 give a StepY of 20. Labels run from
                        ' 18 at the top to 0 at the bottom, and grid lines are drawn only for the
                        ' 17 inner rows.
                        .StepX = .PicWidth / 6
                        .StepY = .PicHeight / Wert

                        'Senkrechte Achse mit Druckangaben
                        weightY = 0

                        newWidth = .LblGraphic.Top + .LblGraphic.Height

                        .LblTest.Text = "hPa"
                        With Brush
                            .Color = Color.Black
                        End With
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY, newWidth)

                        weightY = .PicLeft
                        newWidth = .PicTop
                        pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To Wert
                            .LblTest.Text = Wert - i
                            newWidth = .PicTop + (i * .StepY)

                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY - .LblTest.Width, newWidth - .LblTest.Height / 2)

                            ' Canvas coordinates start at the canvas, so the panel offset PicTop
                            ' is subtracted from the label position.
                            If i <> 0 And i <> Wert Then d.DrawLine(pen, 0, newWidth - .PicTop, (.PicWidth), newWidth - .PicTop)
                        Next i
                        ' The mode decides which aux image becomes each vertical bitmap; in mode 1
                        ' all three share PicAux1's image.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = .PicAux1.Image
                        Else
                            If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 1 Then
                                .VerBitmap1 = .PicAux1.Image
                                .VerBitmap2 = .PicAux1.Image
                                .VerBitmap3 = .PicAux1.Image
                            Else
                                If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 2 Then
                                    .VerBitmap1 = .PicAux1.Image
                                End If
                            End If
                        End If
                    Case 2

                    Case 3
                        ' The soft-start diagram has 20 columns and the same pressure scale as the
                        ' pressure diagram.
                        .StepX = .PicWidth / 20
                        .StepY = .PicHeight / Wert

                        'Senkrechte Achse mit Druckangaben
                        weightY = 0

                        newWidth = .LblGraphic.Top + .LblGraphic.Height

                        .LblTest.Text = "hPa"
                        With Brush
                            .Color = Color.Black
                        End With
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY, newWidth)

                        weightY = .PicLeft
                        newWidth = .PicTop
                        pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        For i = 0 To Wert
                            .LblTest.Text = Wert - i
                            newWidth = .PicTop + (i * .StepY)

                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY - .LblTest.Width, newWidth - .LblTest.Height / 2)

                            If i <> 0 And i <> Wert Then d.DrawLine(pen, 0, newWidth - .PicTop, (.PicWidth), newWidth - .PicTop)
                        Next i

                        'Waagerechte Achse mit Zeitangaben
                        weightY = .PicLeft
                        newWidth = .PicTop + .PicHeight

                        With Brush
                            .Color = ColorTranslator.FromOle(COLOR_RED)
                        End With
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY, newWidth)
                        With Brush
                            .Color = Color.Black
                        End With
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY + .PicWidth - .LblTest.Width, newWidth)


                        ' The time axis labels columns 4, 6 and 8 in red as -60, -40 and -20,
                        ' column 10 as 0 with a black grid line, and columns 12, 14 and 16 in
                        ' black as 20, 40 and 60. Every column from 1 to 19 gets a grid line.
                        For i = 1 To 19
                            weightY = .PicLeft + (i * .StepX)
                            If i < 10 And i >= 4 And i Mod 2 = 0 Then
                                .LblTest.Text = ((10 - i) * -10)
                                With Brush
                                    .Color = ColorTranslator.FromOle(COLOR_RED)
                                End With
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY - .LblTest.Width / 2, newWidth)
                            Else
                                If i > 10 And i <= 16 And i Mod 2 = 0 Then
                                    .LblTest.Text = ((i - 10) * 10)
                                    With Brush
                                        .Color = Color.Black
                                    End With
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY - .LblTest.Width / 2, newWidth)
                                Else
                                    If i = 10 Then
                                        .LblTest.Text = 0
                                        With Brush
                                            .Color = Color.Black
                                        End With
                                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY - .LblTest.Width / 2, newWidth)
                                    End If
                                End If
                            End If
                            If i = 10 Then
                                pen.Color = Color.Black
                            Else
                                pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If

                            d.DrawLine(pen, weightY - .PicLeft, 0, weightY - .PicLeft, (.PicHeight))
                        Next i

                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image

                        .VerBitmap1 = .PicAux1.Image
                    Case 4
                        ' The mask-alarm diagram has 14 columns and 10 rows. Odd rows are labelled
                        ' i - 5, giving -4, -2, 0, 2 and 4 from bottom to top, and row 5, labelled
                        ' 0, gets a red line.
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 10

                        weightY = .PicLeft
                        newWidth = .PicTop
                        For i = 1 To 9
                            newWidth = (.PicTop + .PicHeight) - (i * .StepY)

                            If i Mod 2 = 1 Then
                                .LblTest.Text = i - 5
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY - .LblTest.Width, newWidth - .LblTest.Height / 2)
                            End If
                            If i = 5 Then
                                pen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            d.DrawLine(pen, 0, newWidth - .PicTop, (.PicWidth), newWidth - .PicTop)
                        Next i

                        weightY = .PicLeft
                        newWidth = .PicTop + .PicHeight

                        With Brush
                            .Color = Color.Black
                        End With
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY + .PicWidth - .LblTest.Width, newWidth)
                        pen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Time labels 0, 10, ... 60 go on the even columns below 14, and vertical
                        ' lines are drawn for columns 1 to 12.
                        For i = 0 To 14
                            weightY = .PicLeft + (i * .StepX)
                            If i < 14 And i Mod 2 = 0 Then
                                .LblTest.Text = i * 5
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, weightY - .LblTest.Width / 2, newWidth)
                            End If

                            If i <> 0 And i < 13 Then d.DrawLine(pen, weightY - .PicLeft, 0, weightY - .PicLeft, (.PicHeight))
                        Next i

                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image
                End Select
                ' Afterwards all aux pictures and the aux panel are hidden, the drawing objects
                ' are released, and the canvas is invalidated so it repaints with the new grid.
                .SelectedBitmapIndex = 0

                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False
                d.Dispose()
                pen.Dispose()
                .PicDrawCanvas.Invalidate()
            End With
        Catch ex As Exception
            If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "AutoCPAP.vb")
        End Try

    End Sub

    ''' <summary>
    ''' After the base definitions, sets FlexLevel's minimum to 1 and defines the three entries this
    ''' model adds. Each starts with Value and Saved equal to Def and flagged NotChanged, so nothing
    ''' is sent until the entry is edited; Factory True puts each one into the SendFactory1502
    ''' reset.
    ''' </summary>
    Overrides Function DefStructPara()

        MyBase.DefStructPara()

        Device.DevicePara(ParaNames.FlexLevel).Min = 1

        Device.DevicePara(ParaNames.PressFlex).Name = "PressFlex"
        ' Stored values are the display value times Convert, so 400 to 1800 in steps of 50 means
        ' 4.0 to 18.0 hPa in 0.5 steps, with a default of 6.0.
        Device.DevicePara(ParaNames.PressFlex).Min = 400
        Device.DevicePara(ParaNames.PressFlex).Max = 1800
        Device.DevicePara(ParaNames.PressFlex).VStep = 50
        Device.DevicePara(ParaNames.PressFlex).Convert = 100
        Device.DevicePara(ParaNames.PressFlex).Def = 600
        Device.DevicePara(ParaNames.PressFlex).Unit = "hPa"
        Device.DevicePara(ParaNames.PressFlex).Mode = "All"
        Device.DevicePara(ParaNames.PressFlex).Changed = ParaChangedState.NotChanged
        Device.DevicePara(ParaNames.PressFlex).Saved = 600
        Device.DevicePara(ParaNames.PressFlex).Value = 600
        Device.DevicePara(ParaNames.PressFlex).DataTyp = Device.DataTypes.Int
        Device.DevicePara(ParaNames.PressFlex).Form = 0
        Device.DevicePara(ParaNames.PressFlex).Factory = True

        Device.DevicePara(ParaNames.SoftPressFlex).Name = "SoftPressFlex"
        Device.DevicePara(ParaNames.SoftPressFlex).Min = 400
        Device.DevicePara(ParaNames.SoftPressFlex).Max = 1800
        Device.DevicePara(ParaNames.SoftPressFlex).VStep = 50
        Device.DevicePara(ParaNames.SoftPressFlex).Convert = 100
        Device.DevicePara(ParaNames.SoftPressFlex).Def = 400
        Device.DevicePara(ParaNames.SoftPressFlex).Unit = "hPa"
        Device.DevicePara(ParaNames.SoftPressFlex).Mode = "All"
        Device.DevicePara(ParaNames.SoftPressFlex).Changed = ParaChangedState.NotChanged
        Device.DevicePara(ParaNames.SoftPressFlex).Saved = 400
        Device.DevicePara(ParaNames.SoftPressFlex).Value = 400
        Device.DevicePara(ParaNames.SoftPressFlex).DataTyp = Device.DataTypes.Int
        Device.DevicePara(ParaNames.SoftPressFlex).Form = 0
        Device.DevicePara(ParaNames.SoftPressFlex).Factory = True

        Device.DevicePara(ParaNames.AutoPress2).Name = "AutoPress2"
        ' AutoPress2 covers 1.0 to 4.0 hPa in 0.2 steps with a default of 2.0, and is sent as a
        ' 16-bit value at 163-164.
        Device.DevicePara(ParaNames.AutoPress2).Min = 100
        Device.DevicePara(ParaNames.AutoPress2).Max = 400
        Device.DevicePara(ParaNames.AutoPress2).VStep = 20
        Device.DevicePara(ParaNames.AutoPress2).Convert = 100
        Device.DevicePara(ParaNames.AutoPress2).Def = 200
        Device.DevicePara(ParaNames.AutoPress2).Unit = "hPa"
        Device.DevicePara(ParaNames.AutoPress2).Mode = "All"
        Device.DevicePara(ParaNames.AutoPress2).Changed = ParaChangedState.NotChanged
        Device.DevicePara(ParaNames.AutoPress2).Saved = 200
        Device.DevicePara(ParaNames.AutoPress2).Value = 200
        Device.DevicePara(ParaNames.AutoPress2).DataTyp = Device.DataTypes.Int
        Device.DevicePara(ParaNames.AutoPress2).Form = 0
        Device.DevicePara(ParaNames.AutoPress2).Factory = True

    End Function

    ''' <summary>
    ''' Configures the parameter popup for this model: a mode selector offering CPAP, APAP and FPAP,
    ''' plus pressure controls that depend on the current mode. IsInitialized is False and the
    ''' control listeners are detached while the controls are filled. The Finally reattaches the
    ''' listeners even if the layout fails.
    ''' </summary>
    Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)

        Frm.IsInitialized = False
        Try
            Try
                MyBase.DesignView(Frm)

                Frm.unregisterCtrlListener()

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
                Frm.LblMode.Text = PRFrmMain.DeviceLng(9)
                ' Only these three modes are offered; their display entries come from
                ' DeviceMode.getParameterEntryList.
                Dim modeParameters() As devicedef.DeviceMode = {devicedef.DeviceMode.CPAP, devicedef.DeviceMode.APAP, devicedef.DeviceMode.FPAP}
                Dim ModeEntries As System.Collections.IList = devicedef.DeviceMode.getParameterEntryList(modeParameters)
                gui.ViewUtils.initParameterControl(Frm.CboMode, Device.DevicePara(ParaNames.Mode), ModeEntries)
                gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                ' The first pressure control shows StartPress in APAP, PressCPAP in CPAP and
                ' PressFlex in FPAP, each with its own label text.
                If Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(1)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.StartPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.StartPress)
                ElseIf Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressCPAP), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
                ElseIf Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)
                End If

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                ' The second control shows MinPress in APAP and FlexLevel in FPAP, and is hidden
                ' for CPAP and any other mode.
                If Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then
                    Frm.LblPress2.Text = PRFrmMain.DeviceLng(2)
                    gui.ViewUtils.initParameterControl(Frm.CboPress2, Device.DevicePara(ParaNames.MinPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.MinPress)
                ElseIf Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then
                    Frm.LblPress2.Text = PRFrmMain.DeviceLng(53)
                    gui.ViewUtils.initParameterControl(Frm.CboPress2, Device.DevicePara(ParaNames.FlexLevel), False)
                    gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.FlexLevel)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
                End If

                ' The ISlope and ESlope rows hold MaxPress and PressStep, and are shown only in
                ' APAP.
                If Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                    Frm.LblPress3.Text = PRFrmMain.DeviceLng(3)
                    gui.ViewUtils.initParameterControl(Frm.CboPress3, Device.DevicePara(ParaNames.MaxPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress3, ParaNames.MaxPress)

                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
                End If

                If Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                    Frm.LblPress4.Text = PRFrmMain.DeviceLng(4)
                    gui.ViewUtils.initParameterControl(Frm.CboPress4, Device.DevicePara(ParaNames.PressStep), False)
                    gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.PressStep)

                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If

                ' Aligns the visible controls after the show and hide decisions above.
                Frm.alignControls()

            Catch ex As Exception
                If Debugvar Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "AutoTREND")
            End Try
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

End Class
