' Reads, checks and writes the settings, counters and patient record of one CPAP-type device over
' the shared port link from DeviceModel, and lays out the related forms. Incoming parameter blocks
' are decoded field by field into DevicePara by WriteDeviceParameters, and patient blocks into
' PatientPara by WritePatientData; Saved mirrors what the device holds and Value what the user
' edits. Outgoing data is built in the shared ParaSend buffer in a set order: an Ini method
' resizes and fills it, the Write...Send methods copy in chiefly the parameters whose Changed flag
' is set, and WriteData sends it with the bytes from GetBlockNumber. After each send the block is
' read back, decoded again and compared with the edited values, so a mismatch keeps Changed set
' and raises a message.
Imports log4net
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.gui

Public Class TRENDevent
    Inherits AutoCPAP

    ''' <summary>
    ''' Logger named after the declaring type. ReadPatientData, AcceptPatientDataClicked,
    ''' SendPatientData, SendFactorySettings and SendFactory1502 log caught errors through it; most
    ''' other methods report them with ErrorMessage, and only when Debugvar is set.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The base constructor runs first, so the three inherited settings assigned below replace
    ''' anything it may have set for them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Bound = 163
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' Lays out the patient form. The base layout runs first, then the accept button gets the same
    ''' caption as LblTest and is widened to at least 2.5 times that label's width. The function
    ''' returns nothing; callers use it only for its effect on the form.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)
        MyBase.DesignView(Frm)
        With Frm
            Dim TempWidth As Integer = .BtnAccept.Width
            .LblTest.Text = prFrmMain.PatLng(19)
            ' With LblTest 60 wide the threshold is 150. A 120-wide button becomes 150 wide and
            ' its right edge lines up with TxtComment's right edge. BtnReset then starts 300 (two
            ' button widths) left of the button's new left edge.
            If TempWidth < .LblTest.Width * 2.5 Then
                .BtnAccept.Width = .LblTest.Width * 2.5
                .BtnAccept.Left = .TxtComment.Left + .TxtComment.Width - .BtnAccept.Width
                .BtnReset.Left = .BtnAccept.Left - 2 * .BtnAccept.Width
            Else
                .BtnAccept.Width = TempWidth
            End If
            .BtnAccept.Text = prFrmMain.PatLng(19)
        End With
    End Function

    ''' <summary>
    ''' Returns 1 if any of bits 2-5 of status byte 2 is set, 0 if none is, and -1 if the read
    ''' fails or an exception is caught.
    ''' </summary>
    Function CheckDevicePower() As Integer
        Dim statusBits As Byte()
        ReDim statusBits(7)

        Try
            'Zuletzt 3 Fehler
            Dim checkErg As Integer = DeviceModel.getInstance.PortCommunication.ReadData(64, RCISubCommand.EMPTY_COMMAND)
            ' Only the byte at index 2 of the reply in PortCommunication.Data is used.
            Dim tmp As Byte() = DeviceModel.getInstance.PortCommunication.Data
            ' ReadData returns 0 on success. Any other result skips decoding and yields -1, the
            ' same value a caught exception gives, so callers cannot tell the two apart.
            If checkErg = 0 Then
                Dim bitIndex As Integer
                ' Byte 2 is split into bits, least significant first, so statusBits(k) is bit k. A
                ' byte of 20 sets bits 2 and 4 and the method returns 1. Only bits 2-5 are tested.
                For bitIndex = 0 To 7
                    statusBits(bitIndex) = tmp(2) Mod 2
                    tmp(2) = tmp(2) \ 2
                Next
                If statusBits(2) = 1 Or statusBits(3) = 1 Or statusBits(4) = 1 Or statusBits(5) = 1 Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return -1
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Decodes a raw parameter block, as read from the device, into DevicePara.Value, then copies
    ''' every Value into Saved. Single-byte fields are taken as they are. Two-byte values and
    ''' four-byte counters are little-endian. werks 99, as passed by SendFactory1502, skips the
    ''' operating counters, the service times and the intro text; any other number decodes them too.
    ''' An exception, such as a block shorter than 165 bytes, abandons the rest of the decoding and
    ''' the Saved copy, and fields decoded before it stay updated.
    ''' </summary>
    Public Overrides Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData As Byte())
        Dim DeviceParameterData As Byte() = ParameterRawData
        Try

            ' Bytes 1-3 hold second, minute and hour, and bytes 5-7 hold day, month and year.
            ' Bytes 0 and 4 are not read here; they are the bytes WriteServiceParaSend and
            ' SendFactory1502 set to 0 and &HFF.
            DevicePara(ParaNames.TimeSecond).Value = DeviceParameterData(1)
            DevicePara(ParaNames.TimeMinute).Value = DeviceParameterData(2)
            DevicePara(ParaNames.TimeHour).Value = DeviceParameterData(3)

            DevicePara(ParaNames.DateDay).Value = DeviceParameterData(5)
            DevicePara(ParaNames.DateMonth).Value = DeviceParameterData(6)
            DevicePara(ParaNames.DateYear).Value = DeviceParameterData(7)
            ' TotalSecondCounter is zeroed before updateTime runs and before TimerNow is started
            ' again.
            prFrmTimesCounters.TotalSecondCounter = 0

            DeviceModel.getInstance.CurrentDevice.updateTime()

            ' The timer is only re-enabled while the program is online.
            If Online Then prFrmTimesCounters.TimerNow.Enabled = True

            ' Bytes 8-24 are single-byte settings stored as they are. Most of them are sent back
            ' at the same positions by WriteParaSend or WriteServiceParaSend.
            DevicePara(ParaNames.Language).Value = DeviceParameterData(8)
            DevicePara(ParaNames.Mode).Value = DeviceParameterData(9)
            DevicePara(ParaNames.AutoState).Value = DeviceParameterData(10)

            DevicePara(ParaNames.MaskTestTime).Value = DeviceParameterData(11)
            DevicePara(ParaNames.SoftStartTime).Value = DeviceParameterData(12)
            DevicePara(ParaNames.HeatingStep).Value = DeviceParameterData(13)

            DevicePara(ParaNames.LCD).Value = DeviceParameterData(14)
            DevicePara(ParaNames.BlowerState).Value = DeviceParameterData(15)
            DevicePara(ParaNames.DisplayIntro).Value = DeviceParameterData(16)
            DevicePara(ParaNames.DisplaySWVersion).Value = DeviceParameterData(17)
            DevicePara(ParaNames.DisplayTherapy).Value = DeviceParameterData(18)
            DevicePara(ParaNames.EEPROMStorage).Value = DeviceParameterData(19)
            DevicePara(ParaNames.DisplayParameter).Value = DeviceParameterData(20)
            DevicePara(ParaNames.AutoTime).Value = DeviceParameterData(21)
            ' AutoTime is capped at 10, so a stored byte of 14 is kept as 10. Saved later receives
            ' the capped value, so the cap does not count as a user change.
            If DevicePara(ParaNames.AutoTime).Value > 10 Then
                DevicePara(ParaNames.AutoTime).Value = 10
            End If

            DevicePara(ParaNames.MaskAlarmTime).Value = DeviceParameterData(22)
            DevicePara(ParaNames.AlarmClockSlumber).Value = DeviceParameterData(23)
            DevicePara(ParaNames.PressStep).Value = DeviceParameterData(24)

            ' Two-byte values are little-endian: the high byte times 256 plus the low byte. Bytes
            ' 25 = 44 and 26 = 4 give 4 * 256 + 44 = 1068.
            DevicePara(ParaNames.PressCPAP).Value = DeviceParameterData(26)
            DevicePara(ParaNames.PressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value * 256 + DeviceParameterData(25)
            DevicePara(ParaNames.SoftPressCPAP).Value = DeviceParameterData(28)
            DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.SoftPressCPAP).Value * 256 + DeviceParameterData(27)
            DevicePara(ParaNames.MinPress).Value = DeviceParameterData(30)
            DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.MinPress).Value * 256 + DeviceParameterData(29)
            DevicePara(ParaNames.MaxPress).Value = DeviceParameterData(32)
            DevicePara(ParaNames.MaxPress).Value = DevicePara(ParaNames.MaxPress).Value * 256 + DeviceParameterData(31)
            DevicePara(ParaNames.StartPress).Value = DeviceParameterData(34)
            DevicePara(ParaNames.StartPress).Value = DevicePara(ParaNames.StartPress).Value * 256 + DeviceParameterData(33)
            DevicePara(ParaNames.SoftPressAPAP).Value = DeviceParameterData(36)
            DevicePara(ParaNames.SoftPressAPAP).Value = DevicePara(ParaNames.SoftPressAPAP).Value * 256 + DeviceParameterData(35)

            ' DeviceParameters helpers extract the pin state and code from the whole block.
            ' WriteParaSend packs both back into bytes 37 and 38.
            DevicePara(ParaNames.PinState).Value = DeviceParameters.getPinState(DeviceParameterData)
            DevicePara(ParaNames.PinCode).Value = DeviceParameters.getPinCode(DeviceParameterData)

            ' Byte 39 holds the alarm-clock switch in its top bit and the minute in the low seven
            ' bits. A byte of 158 gives state 158 \ 128 = 1 and minute 158 Mod 128 = 30.
            ' WriteServiceParaSend rebuilds the byte as state * 128 + minute.
            DevicePara(ParaNames.AlarmClockState).Value = DeviceParameterData(39) \ 128
            DevicePara(ParaNames.AlarmClockMinute).Value = DeviceParameterData(39) Mod 128
            DevicePara(ParaNames.AlarmClockHour).Value = DeviceParameterData(40)

            DevicePara(ParaNames.AutoPress).Value = DeviceParameterData(42)
            DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress).Value * 256 + DeviceParameterData(41)

            DevicePara(ParaNames.MaskAlarmPress).Value = DeviceParameterData(44)
            DevicePara(ParaNames.MaskAlarmPress).Value = DevicePara(ParaNames.MaskAlarmPress).Value * 256 + DeviceParameterData(43)

            ' A mask-alarm pressure of 0 from the device sets the state to 0 and replaces the
            ' pressure with 300. Any nonzero pressure sets the state to 1. WriteParaSend sends a
            ' pressure of 0 whenever the state is 0, so this reads back the same way.
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                DevicePara(ParaNames.MaskAlarmState).Value = 0
                DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If


            ' Each four-byte counter adds its bytes times 1, 256, 2^16 and 2^24, so bytes 16, 14,
            ' 0, 0 give 16 + 14 * 256 = 3600. The ^ terms are Doubles, so those two additions are
            ' done in floating point before being stored in Value.
            If werks <> 99 Then
                DevicePara(ParaNames.StandByTime).Value = DeviceParameterData(45)
                Dim tempValue As Integer = DeviceParameterData(46)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + tempValue * 256
                tempValue = DeviceParameterData(47)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + CDbl(tempValue * 2 ^ 16)
                tempValue = DeviceParameterData(48)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + CDbl(tempValue * 2 ^ 24)

                DevicePara(ParaNames.BlowerTime).Value = DeviceParameterData(49)
                tempValue = DeviceParameterData(50)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + tempValue * 256
                tempValue = DeviceParameterData(51)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + CDbl(tempValue * 2 ^ 16)
                tempValue = DeviceParameterData(52)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + CDbl(tempValue * 2 ^ 24)

                DevicePara(ParaNames.TherapyTime).Value = DeviceParameterData(53)
                tempValue = DeviceParameterData(54)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + tempValue * 256
                tempValue = DeviceParameterData(55)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + CDbl(tempValue * 2 ^ 16)
                tempValue = DeviceParameterData(56)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + CDbl(tempValue * 2 ^ 24)


                DevicePara(ParaNames.FilterTime).Value = DeviceParameterData(57)
                tempValue = DeviceParameterData(58)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + tempValue * 256
                tempValue = DeviceParameterData(59)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + CDbl(tempValue * 2 ^ 16)
                tempValue = DeviceParameterData(60)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + CDbl(tempValue * 2 ^ 24)

                DevicePara(ParaNames.StandByCycle).Value = DeviceParameterData(61)
                tempValue = DeviceParameterData(62)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + tempValue * 256
                tempValue = DeviceParameterData(63)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + CDbl(tempValue * 2 ^ 16)
                tempValue = DeviceParameterData(64)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + CDbl(tempValue * 2 ^ 24)


            End If

            ' BlowerCycle and FilterCycle at bytes 65-72 are decoded for every werks value, unlike
            ' the counters above.
            DevicePara(ParaNames.BlowerCycle).Value = DeviceParameterData(65)
            Dim tempValue2 As Integer = DeviceParameterData(66)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + tempValue2 * 256
            tempValue2 = DeviceParameterData(67)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + CDbl(tempValue2 * 2 ^ 16)
            tempValue2 = DeviceParameterData(68)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + CDbl(tempValue2 * 2 ^ 24)

            DevicePara(ParaNames.FilterCycle).Value = DeviceParameterData(69)
            tempValue2 = DeviceParameterData(70)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + tempValue2 * 256
            tempValue2 = DeviceParameterData(71)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + CDbl(tempValue2 * 2 ^ 16)
            tempValue2 = DeviceParameterData(72)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + CDbl(tempValue2 * 2 ^ 24)


            If werks <> 99 Then
                ' The service times sit at bytes 145-152, after the serial-number area. The fields
                ' are independent, so the order of these reads does not matter.
                DevicePara(ParaNames.StandByServiceTime).Value = DeviceParameterData(145)
                tempValue2 = DeviceParameterData(146)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + tempValue2 * 256
                tempValue2 = DeviceParameterData(147)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + CDbl(tempValue2 * 2 ^ 16)
                tempValue2 = DeviceParameterData(148)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + CDbl(tempValue2 * 2 ^ 24)


                DevicePara(ParaNames.BlowerServiceTime).Value = DeviceParameterData(149)
                tempValue2 = DeviceParameterData(150)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + tempValue2 * 256
                tempValue2 = DeviceParameterData(151)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + CDbl(tempValue2 * 2 ^ 16)
                tempValue2 = DeviceParameterData(152)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + CDbl(tempValue2 * 2 ^ 24)
            End If


            ' ExistingLanguage is the four-byte value at 153-156. When it is marked changed,
            ' WriteParaSend sends the constant bytes 2, 0, 0, 0 rather than this value.
            DevicePara(ParaNames.ExistingLanguage).Value = DeviceParameterData(153)
            tempValue2 = DeviceParameterData(154)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + tempValue2 * 256
            tempValue2 = DeviceParameterData(155)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + CDbl(tempValue2 * 2 ^ 16)
            tempValue2 = DeviceParameterData(156)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + CDbl(tempValue2 * 2 ^ 24)

            ' The two menu settings are decoded from the same block by initializeRCIParameter.
            ' saveRCIParameter puts them back in WriteParaSend and WriteServiceParaSend.
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, DeviceParameterData)
            initializeRCIParameter(ParaNames.MenuType, DeviceParameterData)

            ' The flex level is the single byte 158. The two flex pressures follow as
            ' little-endian pairs at 159-160 and 161-162, the positions WriteParaSend writes them
            ' to.
            DevicePara(ParaNames.FlexLevel).Value = DeviceParameterData(158)

            DevicePara(ParaNames.PressFlex).Value = DeviceParameterData(160)
            DevicePara(ParaNames.PressFlex).Value = DevicePara(ParaNames.PressFlex).Value * 256 + DeviceParameterData(159)

            DevicePara(ParaNames.SoftPressFlex).Value = DeviceParameterData(162)
            DevicePara(ParaNames.SoftPressFlex).Value = DevicePara(ParaNames.SoftPressFlex).Value * 256 + DeviceParameterData(161)


            ' The real-time counters at 73-80 are decoded even when werks is 99.
            DevicePara(ParaNames.StandByRealTime).Value = DeviceParameterData(73)
            tempValue2 = DeviceParameterData(74)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + tempValue2 * 256
            tempValue2 = DeviceParameterData(75)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + CDbl(tempValue2 * 2 ^ 16)
            tempValue2 = DeviceParameterData(76)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + CDbl(tempValue2 * 2 ^ 24)


            DevicePara(ParaNames.BlowerRealTime).Value = DeviceParameterData(77)
            tempValue2 = DeviceParameterData(78)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + tempValue2 * 256
            tempValue2 = DeviceParameterData(79)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + CDbl(tempValue2 * 2 ^ 16)
            tempValue2 = DeviceParameterData(80)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + CDbl(tempValue2 * 2 ^ 24)

            ' The intro text fills at most bytes 81-112, 32 characters. Reading stops at the first
            ' 0 or 255 byte, so an area filled with 255 yields an empty text. Seven device byte
            ' values are turned into other characters through Chr, and WriteParaSend maps the same
            ' seven back, so the text survives a round trip.
            If werks <> 99 Then
                Dim tempString1 As String
                Dim Counter1 As Integer
                DevicePara(ParaNames.IntroText).Value = ""
                Counter1 = 81
                Do Until Counter1 >= 113 Or DeviceParameterData(Counter1) = 0 Or DeviceParameterData(Counter1) = 255
                    Select Case DeviceParameterData(Counter1)
                        Case 132
                            tempString1 = Chr(228)
                        Case 142
                            tempString1 = Chr(196)
                        Case 129
                            tempString1 = Chr(252)
                        Case 154
                            tempString1 = Chr(220)
                        Case 148
                            tempString1 = Chr(246)
                        Case 153
                            tempString1 = Chr(214)
                        Case 224
                            tempString1 = Chr(223)

                        Case Else
                            tempString1 = Chr(DeviceParameterData(Counter1))
                    End Select
                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & tempString1
                    Counter1 = Counter1 + 1
                Loop
                DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value
            End If


            ' The serial number always comes out 32 characters long. Bytes 113-144 are read in
            ' full and each 0 or 255 byte becomes a space, so a number written with zero padding
            ' by WriteServiceParaSend reads back with trailing spaces.
            DevicePara(ParaNames.SerialNumber).Value = ""
            Dim Counter As Integer
            Counter = 113
            Do Until Counter >= 145
                If (DeviceParameterData(Counter) <> 0 And DeviceParameterData(Counter) <> 255) Then
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & Chr(DeviceParameterData(Counter))
                Else
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & " "
                End If
                Counter = Counter + 1
            Loop

            ' AutoPress2 uses bytes 163-164, the last two of the block, so the block must reach
            ' index 164.
            DevicePara(ParaNames.AutoPress2).Value = DeviceParameterData(164)
            DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress2).Value * 256 + DeviceParameterData(163)

            ' Saved is set to Value for every parameter. This includes the fields skipped when
            ' werks is 99, which keep their earlier Value. SendFactory1502 relies on these
            ' read-back Values when it compares them with the defaults.
            For loopVar As Integer = 0 To UBound(DevicePara)
                DevicePara(loopVar).Saved = DevicePara(loopVar).Value
            Next


        Catch ex As Exception
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Checks every integer patient parameter against its Min, Max and VStep and corrects Value in
    ''' place; string parameters are not checked and Saved is never touched. An out-of-range value
    ''' is replaced by Def. A value off the step grid is rounded down to a multiple of VStep, so 37
    ''' with a step of 5 becomes 37 \ 5 * 5 = 35. The function returns False if any correction was
    ''' needed. An exception ends the scan and keeps the result built so far.
    ''' </summary>
    Public Overrides Function PlausibilityPatientPara() As Boolean
        PlausibilityPatientPara = True
        Dim ParaChanged As Boolean = False
        Try
            For loopVar As Integer = 0 To UBound(PatientPara)
                If PatientPara(loopVar).DataTyp = DataTypes.Int Then
                    If PatientPara(loopVar).Value < PatientPara(loopVar).Min Then
                        PatientPara(loopVar).Value = PatientPara(loopVar).Def
                        ParaChanged = True
                    End If

                    If PatientPara(loopVar).Value > PatientPara(loopVar).Max Then
                        PatientPara(loopVar).Value = PatientPara(loopVar).Def
                        ParaChanged = True
                    End If

                    If (PatientPara(loopVar).Value Mod PatientPara(loopVar).VStep) <> 0 Then
                        Dim Temp As Integer
                        Temp = CInt(PatientPara(loopVar).Value \ PatientPara(loopVar).VStep)
                        PatientPara(loopVar).Value = PatientPara(loopVar).VStep * Temp
                        ParaChanged = True
                    End If

                    If ParaChanged Then
                        ' Decrementing the For variable cancels the Next increment, so the next
                        ' pass checks this same parameter again. The checks repeat until a pass
                        ' changes nothing. ParaChanged is reset so the recheck starts clean.
                        loopVar = loopVar - 1
                        PlausibilityPatientPara = False
                        ParaChanged = False
                    End If
                End If
            Next loopVar
        Catch ex As Exception
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Reads the patient block from the device, loads it into PatientPara (first into Saved, then
    ''' copied into Value), checks it and refreshes the patient form. Returns 1 on success and 0
    ''' when the reply is shorter than 2604 bytes. After a failed read or an exception nothing is
    ''' returned explicitly, so the result is the Integer default 0 as well. A read result of 1111
    ''' clears PatientData without a message; any other nonzero result is shown to the user with its
    ''' number.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer
        Try
            ' This is the same read that SendPatientData uses to check a patient block after
            ' sending it.
            Dim ergebnis As Integer = DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND)
            If ergebnis = 0 Then
                ' The last field, the comment, starts at 556 and holds 1024 two-byte characters.
                ' The block must therefore reach index 556 + 2048 - 1 = 2603.
                If UBound(DeviceModel.getInstance.PortCommunication.Data, 1) >= 2603 Then
                    PatientData = DeviceModel.getInstance.PortCommunication.Data

                    ' The False call decodes the bytes into Saved, and the True call then copies
                    ' Saved into Value. In the other order, Value would be filled from the
                    ' previous Saved contents.
                    WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                    WritePatientData(True, DeviceModel.getInstance.PortCommunication.Data)

                    ' Plausibility corrections act on Value only, after the copy. The form shows
                    ' the corrected values while Saved still holds what the device sent.
                    If PlausibilityPatientPara() = False Then
                        'Fehler Patientdaten werden ersetzt
                        Dim messagestr As String = prFrmMain.IniLng(4) & "1060" & vbCrLf & prFrmMain.IniLng(34) & vbCrLf & prFrmMain.IniLng(35)
                        MsgBox(messagestr, MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.WriteValuesofView(prFrmPatient)
                    Return 1
                Else
                    PatientData = Nothing
                    ergebnis = 1090
                    MsgBox(prFrmMain.IniLng(4) & ergebnis & vbCrLf & prFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    Return 0
                End If

            Else
                If Not ergebnis = 1111 Then
                    MsgBox(prFrmMain.IniLng(4) & ergebnis & vbCrLf & prFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                End If
                PatientData = Nothing
            End If
        Catch ex As Exception
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try
    End Function

    ''' <summary>
    ''' With ChangeSavedValues False, decodes the patient block into PatientPara.Saved; with True,
    ''' ignores the bytes and copies each Saved into Value. Text fields are two-byte little-endian
    ''' UTF-16 units. The layout is ID at 0, LastName 64, FirstName 128, Street 192, City 256 (32
    ''' characters each), Zip 320 (16 characters), Sex 352, Birthday 353-356, Weight 357-358, Height
    ''' 359, BPsys 360-361, BPdias 362-363, Phone 364, Insurance 428, Physician 492 (32 characters
    ''' each) and Comment 556 (1024 characters).
    ''' </summary>
    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData As Byte())
        ' This local hides the PatientData member of the same name. The method reads only the
        ' bytes passed in and leaves that member unchanged.
        Dim PatientData As Byte() = PatientRawData
        Try
            If Not ChangeSavedValues Then
                Dim loopVar As Long
                For loopVar = 0 To UBound(PatientPara)
                    ' String Saved values are cleared first because the loops below append to
                    ' them. Numeric Saved values are simply overwritten.
                    If PatientPara(loopVar).DataTyp = DataTypes.Str Then PatientPara(loopVar).Saved = ""
                Next

                Dim index As Long
                Dim character As Long
                Dim tempvalue As Long
                index = 0
                'First Parameter Fname
                For character = 0 To 31
                    ' Each unit is the low byte plus the high byte times 256. Bytes 65, 0 give 65,
                    ' and bytes 44, 1 give 300.
                    tempvalue = PatientData(index) + PatientData(index + 1) * 256
                    ' A zero unit is skipped rather than ending the field, wherever it occurs. An
                    ' all-zero field decodes to an empty string, and RTrim then drops trailing
                    ' spaces.
                    If Not tempvalue = 0 Then PatientPara(PatientNames.ID).Saved = PatientPara(PatientNames.ID).Saved & Microsoft.VisualBasic.ChrW(tempvalue)
                    index = index + 2
                Next
                PatientPara(PatientNames.ID).Saved = RTrim(PatientPara(PatientNames.ID).Saved)
                'Second Parameter Lname
                index = 64
                For character = 0 To 31
                    tempvalue = PatientData(index) + PatientData(index + 1) * 256
                    If Not tempvalue = 0 Then PatientPara(PatientNames.LastName).Saved = PatientPara(PatientNames.LastName).Saved & Microsoft.VisualBasic.ChrW(tempvalue)
                    index = index + 2
                Next
                PatientPara(PatientNames.LastName).Saved = RTrim(PatientPara(PatientNames.LastName).Saved)
                index = 128
                'Street Street
                For character = 0 To 31
                    tempvalue = PatientData(index) + PatientData(index + 1) * 256
                    If Not tempvalue = 0 Then PatientPara(PatientNames.FirstName).Saved = PatientPara(PatientNames.FirstName).Saved & Microsoft.VisualBasic.ChrW(tempvalue)
                    index = index + 2
                Next
                PatientPara(PatientNames.FirstName).Saved = RTrim(PatientPara(PatientNames.FirstName).Saved)
                index = 192
                'City Place
                For character = 0 To 31
                    tempvalue = PatientData(index) + PatientData(index + 1) * 256
                    If Not tempvalue = 0 Then PatientPara(PatientNames.Street).Saved = PatientPara(PatientNames.Street).Saved & Microsoft.VisualBasic.ChrW(tempvalue)
                    index = index + 2
                Next
                PatientPara(PatientNames.Street).Saved = RTrim(PatientPara(PatientNames.Street).Saved)
                index = 256
                'zip code
                For character = 0 To 31
                    tempvalue = PatientData(index) + PatientData(index + 1) * 256
                    If Not tempvalue = 0 Then PatientPara(PatientNames.City).Saved = PatientPara(PatientNames.City).Saved & Microsoft.VisualBasic.ChrW(tempvalue)
                    index = index + 2
                Next
                PatientPara(PatientNames.City).Saved = RTrim(PatientPara(PatientNames.City).Saved)
                index = 320
                'PatientID
                For character = 0 To 15
                    tempvalue = PatientData(index) + PatientData(index + 1) * 256
                    If Not tempvalue = 0 Then PatientPara(PatientNames.Zip).Saved = PatientPara(PatientNames.Zip).Saved & Microsoft.VisualBasic.ChrW(tempvalue)
                    index = index + 2
                Next
                PatientPara(PatientNames.Zip).Saved = RTrim(PatientPara(PatientNames.Zip).Saved)

                'Bytenumber 352
                'Gender
                index = 352
                ' Sex is a single byte stored as a number. RefreshPatientData shows 1 as male, 2
                ' as female and anything else as unset.
                PatientPara(PatientNames.Sex).Saved = CLng(PatientData(index))

                'Bytenumber 353
                'Birthday
                Dim Day, Month, Year As Long
                index = 353
                Day = PatientData(index)
                Month = PatientData(index + 1)
                Year = PatientData(index + 2) + PatientData(index + 3) * 256

                ' The birthday is packed as Year * 65536 + Month * 256 + Day. Day 15, month 3 and
                ' year bytes 188, 7 (1980) give 129762063. All-zero bytes give 0, which
                ' RefreshPatientData shows as an empty field.
                If Day = 0 And Month = 0 And Year = 0 Then
                    PatientPara(PatientNames.Birthday).Saved = 0
                Else
                    PatientPara(PatientNames.Birthday).Saved = Year * 65536 + Month * 256 + Day
                End If

                ' Weight is two bytes and Height a single byte (0-255). The two blood-pressure
                ' values that follow are two-byte little-endian.
                index = 357
                'Weight
                PatientPara(PatientNames.Weight).Saved = PatientData(index) + PatientData(index + 1) * 256

                index = 359
                'Size
                PatientPara(PatientNames.Height).Saved = PatientData(index)

                index = 360
                'Maximum
                Dim value As Long
                value = PatientData(index) + PatientData(index + 1) * 256
                PatientPara(PatientNames.BPsys).Saved = value

                index = 362
                'Minimum
                value = PatientData(index) + PatientData(index + 1) * 256
                PatientPara(PatientNames.BPdias).Saved = value


                index = 364
                'Telefone Phone
                For character = 0 To 31
                    value = PatientData(index) + PatientData(index + 1) * 256
                    If Not value = 0 Then PatientPara(PatientNames.Phone).Saved = PatientPara(PatientNames.Phone).Saved & ChrW(value)
                    index = index + 2
                Next
                PatientPara(PatientNames.Phone).Saved = RTrim(PatientPara(PatientNames.Phone).Saved)

                index = 428
                'Insurance
                For character = 0 To 31
                    value = PatientData(index) + PatientData(index + 1) * 256
                    If Not value = 0 Then PatientPara(PatientNames.Insurance).Saved = PatientPara(PatientNames.Insurance).Saved & ChrW(value)
                    index = index + 2
                Next
                PatientPara(PatientNames.Insurance).Saved = RTrim(PatientPara(PatientNames.Insurance).Saved)

                index = 492
                'Docter
                For character = 0 To 31
                    value = PatientData(index) + PatientData(index + 1) * 256
                    If Not value = 0 Then PatientPara(PatientNames.Physician).Saved = PatientPara(PatientNames.Physician).Saved & ChrW(value)
                    index = index + 2
                Next
                PatientPara(PatientNames.Physician).Saved = RTrim(PatientPara(PatientNames.Physician).Saved)

                ' The comment field runs from 556 to 2603 and is the last field of the block.
                index = 556
                'Comment
                For character = 0 To 1023
                    value = PatientData(index) + PatientData(index + 1) * 256
                    If Not value = 0 Then PatientPara(PatientNames.Comment).Saved = PatientPara(PatientNames.Comment).Saved & ChrW(value)
                    index = index + 2
                Next
                PatientPara(PatientNames.Comment).Saved = RTrim(PatientPara(PatientNames.Comment).Saved)
            Else
                ' Copies every Saved into Value, numeric and string alike, so any pending patient
                ' edits are replaced by the device's values.
                For loopVar2 As Long = 0 To UBound(PatientPara)
                    PatientPara(loopVar2).Value = PatientPara(loopVar2).Saved
                Next
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the block bytes that WriteData sends with a command: three bytes for &amp;H10, used
    ''' by SendFactory1502, and 41 bytes for &amp;H80, used by SendPatientData. Any other command
    ''' falls through, and the function returns Nothing.
    ''' </summary>
    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Dim BlockNumber As Byte()

        Try
            If CMD = &H10 Then
                ReDim BlockNumber(2)
                BlockNumber(0) = &H3D
                BlockNumber(1) = &H34
                BlockNumber(2) = &H34
                Return BlockNumber
            End If

            If CMD = &H80 Then
                ' All 41 bytes are set to &H40 first, then index 5 is overwritten with &H2C.
                ReDim BlockNumber(40)
                Dim i As Integer
                For i = 0 To 40
                    BlockNumber(i) = &H40
                Next
                BlockNumber(5) = &H2C

                Return BlockNumber
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Resizes ParaSend to 165 bytes (0-164) and fills it with &amp;HFF. Inside 45-80 and 145-156,
    ''' every index divisible by 4 gets &amp;H7F instead. These indices (48, 52, ... 80 and 148,
    ''' 152, 156) are the top bytes of the four-byte little-endian fields starting at 45, 49, ... 77
    ''' and 145, 149, 153, so an untouched field reads &amp;H7FFFFFFF. ReDim discards the old
    ''' contents, so WriteParaSend and WriteServiceParaSend must run after this.
    ''' </summary>
    Public Overrides Sub IniParaSend()
        Dim lastindex As Long
        Dim index As Long
        Try
            lastindex = 164
            ReDim ParaSend(lastindex)
            For index = 0 To 44
                ParaSend(index) = &HFF
            Next
            For index = 45 To 80
                Dim empty As Boolean
                empty = (index Mod 4) = 0
                If empty Then
                    ParaSend(index) = &H7F
                Else
                    ParaSend(index) = &HFF
                End If
            Next
            For index = 81 To 144
                ParaSend(index) = &HFF
            Next
            For index = 145 To 156
                Dim empty As Boolean
                empty = (index Mod 4) = 0
                If empty Then
                    ParaSend(index) = &H7F
                Else
                    ParaSend(index) = &HFF
                End If
            Next
            For index = 157 To lastindex
                ParaSend(index) = &HFF
            Next
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares ParaSend for a patient block: 2604 bytes (0-2603) of &amp;HFF, except index 356,
    ''' which gets &amp;H7F. Index 356 is the only one divisible by 4 in 353-356 and is the high
    ''' byte of the birthday year. It shares ParaSend with IniParaSend, so a parameter block and a
    ''' patient block cannot be built at the same time. The function returns Nothing.
    ''' </summary>
    Public Overrides Function IniPatientSend()
        Dim lastindex As Long
        Dim index As Long
        Try
            lastindex = 2603
            ReDim ParaSend(lastindex)
            For index = 0 To 352
                ParaSend(index) = &HFF
            Next
            For index = 353 To 356
                Dim empty As Boolean
                empty = (index Mod 4) = 0
                If empty Then
                    ParaSend(index) = &H7F
                Else
                    ParaSend(index) = &HFF
                End If
            Next
            For index = 357 To 2603
                ParaSend(index) = &HFF
            Next
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniPatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Copies edited user settings from DevicePara into ParaSend, at the positions
    ''' WriteDeviceParameters reads them from, mostly guarded by each parameter's Changed flag.
    ''' IniParaSend must size the buffer first, and bytes not written keep its fill. Two-byte values
    ''' go low byte first, so 1250 becomes 1250 Mod 256 = 226 and 1250 \ 256 = 4.
    ''' </summary>
    Public Overrides Sub WriteParaSend()

        Try
            Dim Changes As Boolean = False
            Dim loopVar As Long
            ' Mode and the eight pressure settings are sent as one group. If any of the nine is
            ' changed, all nine are written, so no member of the group stays at the &HFF fill
            ' while another is sent.
            For loopVar = 0 To UBound(DevicePara)
                Select Case loopVar
                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP, ParaNames.SoftPressFlex, ParaNames.PressFlex
                        If DevicePara(loopVar).Changed = ParaChangedState.Changed Then Changes = True
                End Select
            Next

            If Changes = True Then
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

                ParaSend(159) = DevicePara(ParaNames.PressFlex).Value Mod 256
                ParaSend(160) = DevicePara(ParaNames.PressFlex).Value \ 256

                ParaSend(161) = DevicePara(ParaNames.SoftPressFlex).Value Mod 256
                ParaSend(162) = DevicePara(ParaNames.SoftPressFlex).Value \ 256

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

            ' Pin code and state share bytes 37-38. The code is split into low and high bytes,
            ' then 64 is added to byte 38 when PinState is 0 and nothing when it is 1. Code 1234
            ' with state 0 gives bytes 210 and 4 + 64 = 68. A change to either parameter rewrites
            ' both bytes.
            If DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.PinState).Changed = ParaChangedState.Changed Then
                ParaSend(37) = DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = DevicePara(ParaNames.PinCode).Value \ 256
                ParaSend(38) = ParaSend(38) + (1 - DevicePara(ParaNames.PinState).Value) * 64
            End If

            If DevicePara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then
                ParaSend(41) = DevicePara(ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = DevicePara(ParaNames.AutoPress).Value \ 256
            End If

            ' With the alarm state 0, both pressure bytes are sent as 0. WriteDeviceParameters
            ' reads that back as state 0 with pressure 300.
            If DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = DevicePara(ParaNames.MaskAlarmPress).Value \ 256
                End If
            End If

            If DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                Dim temp As Long
                Dim Converted As String
                ' Only the first line break is cut out, and temp + 2 is the first character after
                ' it.
                temp = InStr(DevicePara(ParaNames.IntroText).Value, vbCrLf, CompareMethod.Binary)
                If temp = 0 Then
                    Converted = DevicePara(ParaNames.IntroText).Value
                Else
                    Converted = Left(DevicePara(ParaNames.IntroText).Value, temp - 1)
                    Converted = Converted & Mid(DevicePara(ParaNames.IntroText).Value, temp + 2)
                End If
                ' Up to 32 characters go into bytes 81-112, one Asc code each, and the remaining
                ' bytes are set to 0; characters after the 32nd are dropped. The seven remapped
                ' codes are the reverse of the table in WriteDeviceParameters.
                Dim index As Long
                index = 81
                Do Until index >= 113
                    If Len(Converted) > 0 Then
                        ParaSend(index) = Microsoft.VisualBasic.Asc(Microsoft.VisualBasic.Left(Converted, 1))
                        Select Case (ParaSend(index))
                            Case 228
                                ParaSend(index) = 132
                            Case 196
                                ParaSend(index) = 142
                            Case 252
                                ParaSend(index) = 129
                            Case 220
                                ParaSend(index) = 154
                            Case 246
                                ParaSend(index) = 148
                            Case 214
                                ParaSend(index) = 153
                            Case 223
                                ParaSend(index) = 224

                        End Select
                        Converted = Mid(Converted, 2)
                    Else
                        ParaSend(index) = 0
                    End If
                    index = index + 1
                Loop
            End If

            ' The bytes sent are always 2, 0, 0, 0, whatever ExistingLanguage holds. When it is
            ' not marked changed, bytes 153-156 keep the &HFF/&H7F fill.
            If DevicePara(ParaNames.ExistingLanguage).Changed = ParaChangedState.Changed Then
                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0
            End If
            ' Both menu settings are handed to saveRCIParameter on every call, with no Changed
            ' check here.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)
            If DevicePara(ParaNames.FlexLevel).Changed = ParaChangedState.Changed Then
                ParaSend(158) = DevicePara(ParaNames.FlexLevel).Value
            End If

            If DevicePara(ParaNames.AutoPress2).Changed = ParaChangedState.Changed Then
                ParaSend(163) = DevicePara(ParaNames.AutoPress2).Value Mod 256
                ParaSend(164) = DevicePara(ParaNames.AutoPress2).Value \ 256
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Adds service settings to ParaSend after WriteParaSend has run. The filter time, alarm clock
    ''' and clock are written in every service mode. The operating counters and service times are
    ''' written only when ServiceMode is at least UserType.DEV. The display flags, the remaining
    ''' counters and the serial number also need ServiceMode to equal ServiceModes.PHTController.
    ''' Four-byte values are split low byte first by repeated Mod and \ 256.
    ''' </summary>
    Public Overrides Sub WriteServiceParaSend()
        Try
            Dim temp As Integer
            Dim index As Long
            Dim Converted As String
            Dim temp2 As Integer

            temp = ParaNames.FilterTime
            If DevicePara(temp).Changed = ParaChangedState.Changed Then
                ' 100000 splits into 100000 Mod 256 = 160, then 390 Mod 256 = 134, then 1 and 0.
                ' WriteDeviceParameters adds these back as 160 + 134 * 256 + 1 * 65536 = 100000.
                ParaSend(57) = DevicePara(temp).Value Mod 256
                temp2 = DevicePara(temp).Value \ 256
                ParaSend(58) = temp2 Mod 256
                temp2 = temp2 \ 256
                ParaSend(59) = temp2 Mod 256
                ParaSend(60) = temp2 \ 256
            End If

            ' A change to any of the three alarm-clock parameters rewrites both bytes. Byte 39 is
            ' state * 128 + minute, so state 1 at minute 30 gives 158.
            If DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then
                ParaSend(39) = DevicePara(ParaNames.AlarmClockState).Value * 128 + DevicePara(ParaNames.AlarmClockMinute).Value
                ParaSend(40) = DevicePara(ParaNames.AlarmClockHour).Value
            End If

            If DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then
                ParaSend(23) = DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            ' A change to the seconds alone does not trigger this block. When it runs, all eight
            ' clock bytes are written: 0 in byte 0, &HFF in byte 4, and the year reduced to two
            ' digits with Mod 100, so 2034 becomes 34.
            If DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                ParaSend(0) = 0
                ParaSend(1) = DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = &HFF
                ParaSend(5) = DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = DevicePara(ParaNames.DateMonth).Value
                temp2 = DevicePara(ParaNames.DateYear).Value
                temp2 = temp2 Mod 100
                ParaSend(7) = temp2
            End If

            ' The operating counters and service times are written only when ServiceMode is
            ' UserType.DEV or higher. In lower modes their bytes keep the IniParaSend fill even if
            ' the parameters are marked changed.
            If (ServiceMode >= UserType.DEV) Then
                'Hersteller
                temp = ParaNames.StandByTime
                If DevicePara(temp).Changed = ParaChangedState.Changed Then
                    ParaSend(45) = DevicePara(temp).Value Mod 256
                    temp2 = DevicePara(temp).Value \ 256
                    ParaSend(46) = temp2 Mod 256
                    temp2 = temp2 \ 256
                    ParaSend(47) = temp2 Mod 256
                    ParaSend(48) = temp2 \ 256
                End If

                temp = ParaNames.BlowerTime
                If DevicePara(temp).Changed = ParaChangedState.Changed Then
                    ParaSend(49) = DevicePara(temp).Value Mod 256
                    temp2 = DevicePara(temp).Value \ 256
                    ParaSend(50) = temp2 Mod 256
                    temp2 = temp2 \ 256
                    ParaSend(51) = temp2 Mod 256
                    ParaSend(52) = temp2 \ 256
                End If

                temp = ParaNames.TherapyTime
                If DevicePara(temp).Changed = ParaChangedState.Changed Then
                    ParaSend(53) = DevicePara(temp).Value Mod 256
                    temp2 = DevicePara(temp).Value \ 256
                    ParaSend(54) = temp2 Mod 256
                    temp2 = temp2 \ 256
                    ParaSend(55) = temp2 Mod 256
                    ParaSend(56) = temp2 \ 256
                End If

                temp = ParaNames.BlowerCycle
                If DevicePara(temp).Changed = ParaChangedState.Changed Then
                    ParaSend(65) = DevicePara(temp).Value Mod 256
                    temp2 = DevicePara(temp).Value \ 256
                    ParaSend(66) = temp2 Mod 256
                    temp2 = temp2 \ 256
                    ParaSend(67) = temp2 Mod 256
                    ParaSend(68) = temp2 \ 256
                End If


                temp = ParaNames.FilterCycle
                If DevicePara(temp).Changed = ParaChangedState.Changed Then
                    ParaSend(69) = DevicePara(temp).Value Mod 256
                    temp2 = DevicePara(temp).Value \ 256
                    ParaSend(70) = temp2 Mod 256
                    temp2 = temp2 \ 256
                    ParaSend(71) = temp2 Mod 256
                    ParaSend(72) = temp2 \ 256
                End If

                temp = ParaNames.StandByServiceTime
                If DevicePara(temp).Changed = ParaChangedState.Changed Then
                    ParaSend(145) = DevicePara(temp).Value Mod 256
                    temp2 = DevicePara(temp).Value \ 256
                    ParaSend(146) = temp2 Mod 256
                    temp2 = temp2 \ 256
                    ParaSend(147) = temp2 Mod 256
                    ParaSend(148) = temp2 \ 256
                End If


                temp = ParaNames.BlowerServiceTime
                If DevicePara(temp).Changed = ParaChangedState.Changed Then
                    ParaSend(149) = DevicePara(temp).Value Mod 256
                    temp2 = DevicePara(temp).Value \ 256
                    ParaSend(150) = temp2 Mod 256
                    temp2 = temp2 \ 256
                    ParaSend(151) = temp2 Mod 256
                    ParaSend(152) = temp2 \ 256
                End If

                ' Here the serial number is written only while the serial-number panel on the
                ' timers form is visible; the PHTController block below writes it regardless of
                ' the panel. Its 32 bytes at 113-144 take one Asc code per character and are
                ' zero-padded. WriteDeviceParameters reads those zeros back as spaces.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    temp = ParaNames.SerialNumber
                    If DevicePara(temp).Changed = "1" Then
                        index = 113
                        Converted = DevicePara(temp).Value
                        Do Until index >= 145
                            If Len(Converted) > 0 Then
                                ParaSend(index) = Microsoft.VisualBasic.Asc(Microsoft.VisualBasic.Left(Converted, 1))
                                Converted = Mid(Converted, 2)
                            Else
                                ParaSend(index) = 0
                            End If
                            index = index + 1
                        Loop

                    End If
                End If
                saveRCIParameter(ParaNames.MenuType, ParaSend)
                saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                ' This block sits inside the DEV check, so it runs only when ServiceMode passes
                ' both tests.
                If ServiceMode = ServiceModes.PHTController Then
                    temp = ParaNames.DisplayIntro
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then ParaSend(16) = DevicePara(temp).Value
                    temp = ParaNames.DisplaySWVersion
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then ParaSend(17) = DevicePara(temp).Value
                    temp = ParaNames.DisplayTherapy
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then ParaSend(18) = DevicePara(temp).Value
                    temp = ParaNames.EEPROMStorage
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then ParaSend(19) = DevicePara(temp).Value
                    temp = ParaNames.DisplayParameter
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then ParaSend(20) = DevicePara(temp).Value


                    temp = ParaNames.StandByCycle
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then
                        ParaSend(61) = DevicePara(temp).Value Mod 256
                        temp2 = DevicePara(temp).Value \ 256
                        ParaSend(62) = temp2 Mod 256
                        temp2 = temp2 \ 256
                        ParaSend(63) = temp2 Mod 256
                        ParaSend(64) = temp2 \ 256
                    End If

                    temp = ParaNames.StandByRealTime
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then
                        ParaSend(73) = DevicePara(temp).Value Mod 256
                        temp2 = DevicePara(temp).Value \ 256
                        ParaSend(74) = temp2 Mod 256
                        temp2 = temp2 \ 256
                        ParaSend(75) = temp2 Mod 256
                        ParaSend(76) = temp2 \ 256
                    End If

                    temp = ParaNames.BlowerRealTime
                    If DevicePara(temp).Changed = ParaChangedState.Changed Then
                        ParaSend(77) = DevicePara(temp).Value Mod 256
                        temp2 = DevicePara(temp).Value \ 256
                        ParaSend(78) = temp2 Mod 256
                        temp2 = temp2 \ 256
                        ParaSend(79) = temp2 Mod 256
                        ParaSend(80) = temp2 \ 256
                    End If

                    temp = ParaNames.SerialNumber
                    If DevicePara(temp).Changed = "1" Then
                        index = 113
                        Converted = DevicePara(temp).Value
                        Do Until index >= 145
                            If Len(Converted) > 0 Then
                                ParaSend(index) = Microsoft.VisualBasic.Asc(Microsoft.VisualBasic.Left(Converted, 1))
                                Converted = Mid(Converted, 2)
                            Else
                                ParaSend(index) = 0
                            End If
                            index = index + 1
                        Loop

                    End If
                End If
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")

        End Try
    End Sub

    ''' <summary>
    ''' Copies changed patient parameters from PatientPara.Value into the ParaSend buffer prepared
    ''' by IniPatientSend, at the offsets WritePatientData decodes; unchanged fields keep the
    ''' &amp;HFF fill. Parameters are addressed by position 0-15 rather than by PatientNames. The
    ''' order is ID, LastName, FirstName, Street, City, Zip, Sex, Birthday, Weight, Height, BPsys,
    ''' BPdias, Phone, Insurance, Physician, Comment, the same order RefreshPatientData uses.
    ''' </summary>
    Public Overrides Function WritePatientSend()
        Try
            ' Trailing spaces are trimmed from Value itself because WritePatientData trims Saved
            ' on read-back. SendPatientData compares the two, and untrimmed text would never
            ' match.
            PatientPara(PatientNames.ID).Value = RTrim(PatientPara(PatientNames.ID).Value)
            PatientPara(PatientNames.LastName).Value = RTrim(PatientPara(PatientNames.LastName).Value)
            PatientPara(PatientNames.FirstName).Value = RTrim(PatientPara(PatientNames.FirstName).Value)
            PatientPara(PatientNames.Street).Value = RTrim(PatientPara(PatientNames.Street).Value)
            PatientPara(PatientNames.City).Value = RTrim(PatientPara(PatientNames.City).Value)
            PatientPara(PatientNames.Zip).Value = RTrim(PatientPara(PatientNames.Zip).Value)

            PatientPara(PatientNames.Phone).Value = RTrim(PatientPara(PatientNames.Phone).Value)
            PatientPara(PatientNames.Insurance).Value = RTrim(PatientPara(PatientNames.Insurance).Value)
            PatientPara(PatientNames.Physician).Value = RTrim(PatientPara(PatientNames.Physician).Value)
            PatientPara(PatientNames.Comment).Value = RTrim(PatientPara(PatientNames.Comment).Value)

            Dim para As Long
            Dim index0 As Long
            index0 = 0
            ' Positions 0-2 are 32-character fields at offsets 0, 64 and 128. index0 advances by
            ' 64 even for unchanged fields, so each field keeps its offset.
            For number As Long = 0 To 2
                Select Case (number)
                    Case 0
                        para = 0
                    Case 1
                        para = 1
                    Case 2
                        para = 2
                    Case Else
                End Select
                If PatientPara(para).Changed = ParaChangedState.Changed Then

                    Dim index As Long
                    index = 0

                    Dim Name As String
                    Name = Microsoft.VisualBasic.Left(PatientPara(para).Value, 32)
                    Dim len As Long
                    Dim temp As Long
                    ' Each character goes out as two bytes of its UTF-16 code, low byte first.
                    ' Names are cut to the field's 32 characters, so no text runs into the next
                    ' field.
                    For len = 0 To Microsoft.VisualBasic.Len(Name) - 1
                        If len = 0 Then
                            temp = AscW(Microsoft.VisualBasic.Left(Name, 1))
                            ParaSend(index0 + index) = temp Mod 256
                            ParaSend(index0 + index + 1) = temp \ 256
                        Else
                            temp = AscW(Microsoft.VisualBasic.Mid(Name, len + 1, 1))
                            ParaSend(index0 + index) = temp Mod 256
                            ParaSend(index0 + index + 1) = temp \ 256
                        End If
                        index = index + 2
                    Next
                    ' Padding fills the rest of the field with zero units. A 5-character name uses
                    ' 10 bytes, and 27 zero pairs fill the other 54, 64 bytes in all.
                    For len = Microsoft.VisualBasic.Len(Name) To 31
                        ParaSend(index0 + index) = 0
                        ParaSend(index0 + index + 1) = 0
                        index = index + 2
                    Next
                End If
                index0 = index0 + 64
            Next number
            index0 = 192
            ' Loop values 5-7 select positions 3-5: Street at 192, City at 256 and Zip at 320. Zip
            ' is limited to 16 characters and advances index0 by 32 instead of 64, ending at 352,
            ' where Sex starts.
            For number As Long = 5 To 7
                Select Case (number)
                    Case 5
                        para = 3
                    Case 6
                        para = 4
                    Case 7
                        para = 5
                    Case Else
                End Select
                If PatientPara(para).Changed = ParaChangedState.Changed Then

                    Dim index As Long
                    index = 0

                    Dim Name As String
                    Dim len As Long
                    Dim temp As Long

                    Name = Microsoft.VisualBasic.Left(PatientPara(para).Value, If(number <> 7, 32, 16))
                    For len = 0 To Microsoft.VisualBasic.Len(Name) - 1
                        If len = 0 Then
                            temp = AscW(Microsoft.VisualBasic.Left(Name, 1))
                            ParaSend(index0 + index) = temp Mod 256
                            ParaSend(index0 + index + 1) = temp \ 256
                        Else
                            temp = AscW(Microsoft.VisualBasic.Mid(Name, len + 1, 1))
                            ParaSend(index0 + index) = temp Mod 256
                            ParaSend(index0 + index + 1) = temp \ 256
                        End If
                        index = index + 2
                    Next
                    If number <> 7 Then
                        For len = Microsoft.VisualBasic.Len(Name) To 31
                            ParaSend(index0 + index) = 0
                            ParaSend(index0 + index + 1) = 0
                            index = index + 2
                        Next
                    Else
                        For len = Microsoft.VisualBasic.Len(Name) To 15
                            ParaSend(index0 + index) = 0
                            ParaSend(index0 + index + 1) = 0
                            index = index + 2
                        Next
                    End If

                End If
                If number <> 7 Then
                    index0 = index0 + 64
                Else
                    index0 = index0 + 32
                End If
            Next number
            index0 = 352

            para = 6
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                ' An out-of-range gender is replaced by its default in the outgoing byte only;
                ' PatientPara(PatientNames.Sex).Value itself is not corrected.
                If PatientPara(para).Value >= PatientPara(para).Min And PatientPara(para).Value <= PatientPara(para).Max Then
                    ParaSend(index0) = CLng(PatientPara(para).Value)
                Else
                    ParaSend(index0) = PatientPara(para).Def
                End If

            End If

            index0 = 353
            para = 7
            ' The birthday unpacks Year * 65536 + Month * 256 + Day. 129762063 gives day 15, month
            ' 3 and year 1980, and the year is sent as bytes 188 and 7. A value of 0 sends four
            ' zero bytes, which read back as 0.
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                Dim dayValue, monthValue, yearValue As Integer
                If Not (PatientPara(para).Value = 0) Then
                    dayValue = PatientPara(para).Value And &HFF
                    monthValue = (PatientPara(para).Value \ &H100) And &HFF
                    yearValue = (PatientPara(para).Value \ &H10000)
                    ParaSend(index0) = dayValue
                    ParaSend(index0 + 1) = monthValue
                    ParaSend(index0 + 2) = yearValue Mod (&H100)
                    ParaSend(index0 + 3) = yearValue \ &H100
                Else
                    ParaSend(index0) = 0
                    ParaSend(index0 + 1) = 0
                    ParaSend(index0 + 2) = 0
                    ParaSend(index0 + 3) = 0
                End If
            End If

            index0 = 357
            para = 8
            ' Weight is sent as two bytes at 357-358 and Height as one byte at 359, matching
            ' WritePatientData.
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                If PatientPara(para).Value = 0 Then
                    ParaSend(index0) = 0
                    ParaSend(index0 + 1) = 0
                Else
                    Dim temp As Long
                    temp = PatientPara(para).Value
                    ParaSend(index0) = temp Mod 256
                    ParaSend(index0 + 1) = temp \ 256
                End If
            End If
            index0 = 359
            para = 9
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                If PatientPara(para).Value = 0 Then
                    ParaSend(index0) = 0
                Else
                    ParaSend(index0) = PatientPara(para).Value
                End If
            End If
            index0 = 360
            para = 10
            ' The two blood-pressure values go to 360-361 and 362-363, low byte first.
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                If PatientPara(para).Value = 0 Then
                    ParaSend(index0) = 0
                    ParaSend(index0 + 1) = 0
                Else
                    Dim temp As Long
                    temp = PatientPara(para).Value
                    ParaSend(index0) = temp Mod 256
                    ParaSend(index0 + 1) = temp \ 256
                End If


            End If
            index0 = 362
            para = 11
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                If PatientPara(para).Value = 0 Then
                    ParaSend(index0) = 0
                    ParaSend(index0 + 1) = 0
                Else
                    Dim temp As Long
                    temp = PatientPara(para).Value
                    ParaSend(index0) = temp Mod 256
                    ParaSend(index0 + 1) = temp \ 256
                End If
            End If

            index0 = 364
            para = 12
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                Dim index As Long
                index = 0
                Dim Name As String
                Dim len As Long
                Dim temp As Long

                Name = Microsoft.VisualBasic.Left(PatientPara(para).Value, 32)
                For len = 0 To Microsoft.VisualBasic.Len(Name) - 1
                    If len = 0 Then
                        temp = AscW(Microsoft.VisualBasic.Left(Name, 1))
                        ParaSend(index0 + index) = temp Mod 256
                        ParaSend(index0 + index + 1) = temp \ 256
                    Else
                        temp = AscW(Microsoft.VisualBasic.Mid(Name, len + 1, 1))
                        ParaSend(index0 + index) = temp Mod 256
                        ParaSend(index0 + index + 1) = temp \ 256
                    End If
                    index = index + 2
                Next
                For len = Microsoft.VisualBasic.Len(Name) To 31
                    ParaSend(index0 + index) = 0
                    ParaSend(index0 + index + 1) = 0
                    index = index + 2
                Next
            End If

            ' Positions 13 and 14, Insurance and Physician, are 32-character fields at 428 and
            ' 492.
            index0 = 428
            For number As Long = 13 To 14
                Select Case (number)
                    Case 13
                        para = 13
                    Case 14
                        para = 14
                    Case Else
                End Select
                If PatientPara(para).Changed = ParaChangedState.Changed Then

                    Dim index As Long
                    index = 0

                    Dim Name As String
                    Name = Microsoft.VisualBasic.Left(PatientPara(para).Value, 32)
                    Dim len As Long
                    Dim temp As Long
                    For len = 0 To Microsoft.VisualBasic.Len(Name) - 1
                        If len = 0 Then
                            temp = AscW(Microsoft.VisualBasic.Left(Name, 1))
                            ParaSend(index0 + index) = temp Mod 256
                            ParaSend(index0 + index + 1) = temp \ 256
                        Else
                            temp = AscW(Microsoft.VisualBasic.Mid(Name, len + 1, 1))
                            ParaSend(index0 + index) = temp Mod 256
                            ParaSend(index0 + index + 1) = temp \ 256
                        End If
                        index = index + 2
                    Next
                    For len = Microsoft.VisualBasic.Len(Name) To 31
                        ParaSend(index0 + index) = 0
                        ParaSend(index0 + index + 1) = 0
                        index = index + 2
                    Next
                End If
                index0 = index0 + 64
            Next number

            ' The comment is not cut to the field length. Zero padding runs up to the 1024th
            ' character, so the field ends at 556 + 2048 - 1 = 2603, the last byte of the buffer.
            index0 = 556
            para = 15
            Dim name1 As String
            If PatientPara(para).Changed = ParaChangedState.Changed Then
                Dim index As Long
                index = 0

                name1 = PatientPara(para).Value
                Dim len As Long
                Dim temp As Long
                For len = 0 To Microsoft.VisualBasic.Len(name1) - 1
                    If len = 0 Then
                        temp = AscW(Microsoft.VisualBasic.Left(name1, 1))
                        ParaSend(index0 + index) = temp Mod 256
                        ParaSend(index0 + index + 1) = temp \ 256
                    Else
                        temp = AscW(Microsoft.VisualBasic.Mid(name1, len + 1, 1))
                        ParaSend(index0 + index) = temp Mod 256
                        ParaSend(index0 + index + 1) = temp \ 256
                    End If
                    index = index + 2
                Next
                For len = Microsoft.VisualBasic.Len(name1) To 1023
                    ParaSend(index0 + index) = 0
                    ParaSend(index0 + index + 1) = 0
                    index = index + 2
                Next
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("WritePatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Handles the accept action on the patient form. When online, it refuses while realtime data
    ''' is running; otherwise it sends the patient data and refreshes the form. When offline, it
    ''' offers a device search and runs the main form's search menu handler if the user answers Yes.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked()
        Try
            If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE Then
                If DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning = True Then
                    Dim messagestr As String = prFrmMain.DataLng(23)
                    MsgBox(messagestr, MsgBoxStyle.OkOnly, ProgName)
                    Exit Function
                End If


                ' SendPatientData shows its own error messages, so the form is refreshed
                ' afterwards unless an exception occurs.
                SendPatientData()
                prDeviceHandle.WriteValuesofView(prFrmPatient)
            Else
                Dim messagestr As String = prFrmMain.IniLng(7) & vbCrLf & prFrmMain.IniLng(25)
                If MsgBox(messagestr, MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                    prFrmMain.MnuASearch_Click(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try

    End Function


    ''' <summary>
    ''' Builds the patient block with IniPatientSend then WritePatientSend, sends it with command
    ''' &amp;H80 and reads it back with ReadData(112). The read-back is decoded into Saved only, so
    ''' each Changed parameter's Value still holds what was sent and can be compared with what the
    ''' device returned. Matching parameters are marked NotChanged. A mismatch keeps Changed set and
    ''' shows error 1080.
    ''' </summary>
    Public Sub SendPatientData()
        Dim Result As Long
        Dim Messagestr As String
        Dim index As Long
        Dim KeyIndex As Long

        Dim SWError As Boolean
        Try
            SWError = False
            IniPatientSend()
            WritePatientSend()
            Result = DeviceModel.getInstance.PortCommunication.WriteData(&H80, ParaSend, prDeviceHandle.GetBlockNumber(&H80))
            ' WriteData results other than 0 and 99999 are shown to the user. 99999 takes its own
            ' read-back path below and is not treated as an error.
            If Not Result = 0 And Not Result = 99999 Then
                Messagestr = prFrmMain.IniLng(4) & Result & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                MsgBox(Messagestr, MsgBoxStyle.Exclamation, ProgName)
                SWError = True
            End If
            ' On 99999 the block is read back, decoded into Saved and checked, and the form is
            ' refreshed. The method then exits before the Changed comparison further down, so the
            ' Changed flags stay as they were.
            If Result = 99999 Then
                Dim checked(15) As Long
                For index = 0 To 15
                    checked(index) = 0
                Next
                Threading.Thread.Sleep(50)
                If DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 Then
                    'Laeuft weiter
                    For KeyIndex = 0 To 40
                        If (KeyIndex <= LastReadSequenz) Then

                            Select Case KeyIndex
                                Case 0, 1, 2, 3, 4
                                    If KeyIndex <= 2 Then checked(KeyIndex) = 1
                                    If KeyIndex = 3 Then checked(5) = 1
                                    If KeyIndex = 4 Then checked(6) = 1
                                Case 5
                                    checked(7) = 1
                                    checked(3) = 1
                                    checked(4) = 1
                                    checked(9) = 1
                                    checked(10) = 1
                                    checked(11) = 1
                                    checked(12) = 1
                                Case 6, 7, 8
                                    If KeyIndex = 6 Then checked(8) = 1
                                    If KeyIndex = 7 Then checked(13) = 1
                                    If KeyIndex = 8 Then checked(14) = 1
                                Case 40
                                    checked(15) = 1
                            End Select
                        End If

                    Next KeyIndex
                Else
                    Messagestr = prFrmMain.IniLng(4) & "1070" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                    MsgBox(Messagestr, MsgBoxStyle.Exclamation, ProgName)
                    Exit Sub
                End If
                PatientData = DeviceModel.getInstance.PortCommunication.Data
                WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                If PlausibilityPatientPara() = False Then
                    Messagestr = prFrmMain.IniLng(4) & "1060" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                    MsgBox(Messagestr, MsgBoxStyle.Exclamation, ProgName)
                End If

                prDeviceHandle.WriteValuesofView(prFrmPatient)


                Exit Sub
            Else
                Threading.Thread.Sleep(50)
                Dim stateInfo1 As String = common.ResourceTools.getResourceString(prFrmMain.IniLng, 45, "Checking Patient Data")
                ChangeProgressComment(stateInfo1)
                ' ReadData's Integer result is used as a Boolean here, so any nonzero result
                ' counts as a failed read. If the write had already failed, its message is not
                ' shown a second time.
                If DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) Then
                    If SWError = False Then
                        Messagestr = prFrmMain.IniLng(4) & "1070" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                        MsgBox(Messagestr, MsgBoxStyle.Exclamation, ProgName)
                    End If
                    SWError = True
                End If
                If SWError = True Then Exit Sub

                PatientData = DeviceModel.getInstance.PortCommunication.Data
                WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                If PlausibilityPatientPara() = False Then
                    Messagestr = prFrmMain.IniLng(4) & "1060" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                    MsgBox(Messagestr, MsgBoxStyle.Exclamation, ProgName)
                End If
            End If


            Dim scanVar As Long
            ' A Changed parameter whose sent Value equals the read-back Saved is cleared. One that
            ' differs stays Changed and sets SWError, so the next WritePatientSend includes it
            ' again.
            For scanVar = 0 To UBound(PatientPara)
                If PatientPara(scanVar).Changed = ParaChangedState.Changed Then
                    If PatientPara(scanVar).Value = PatientPara(scanVar).Saved Then
                        PatientPara(scanVar).Changed = ParaChangedState.NotChanged
                    Else
                        SWError = True
                        PatientPara(scanVar).Changed = ParaChangedState.Changed
                    End If
                End If
            Next scanVar

            If SWError = True Then
                Messagestr = prFrmMain.IniLng(4) & "1080" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                MsgBox(Messagestr, MsgBoxStyle.Exclamation, ProgName)
            End If
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
        Catch ex As Exception
            log.Error("error in Method SendPatientData", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Resets every patient parameter's Value and Saved to its default and marks all of them
    ''' Changed. SendPatientData then sends every field, and its read-back comparison expects the
    ''' defaults.
    ''' </summary>
    Public Function DeletePatientData()
        Try
            Dim loopVar As Integer
            For loopVar = 0 To UBound(PatientPara)
                PatientPara(loopVar).Value = PatientPara(loopVar).Def
                PatientPara(loopVar).Saved = PatientPara(loopVar).Def
                PatientPara(loopVar).Changed = ParaChangedState.Changed
            Next
            SendPatientData()
        Catch ex As Exception
            If Debugvar Then ErrorMessage("DeletePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Sends the factory settings, then refreshes the patient, settings and timers forms. Errors
    ''' from either step are logged.
    ''' </summary>
    Public Overrides Sub SendFactorySettings()
        Try
            SendFactory1502()
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmSettings)
            prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
        Catch ex As Exception
            log.Error("error in Method SendFactorySettings", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies PatientPara.Value into the patient form's controls by position, 0 through 15, in the
    ''' same order as WritePatientSend, and recomputes the BMI label. Zero numbers show as empty
    ''' boxes, and the unit selectors are set to kilograms and centimetres.
    ''' </summary>
    Public Function RefreshPatientData()
        Dim ParaIndex As Integer
        Dim weightValue As Single
        Dim heightValue As Single
        Try
            ParaIndex = 0
            With prFrmPatient
                .TxtPatID.ForeColor = Color.Black
                .TxtPatID.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtLName.ForeColor = Color.Black
                .TxtLName.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtFName.ForeColor = Color.Black
                .TxtFName.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtStreet.ForeColor = Color.Black
                .TxtStreet.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtCity.ForeColor = Color.Black
                .TxtCity.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtZipCode.ForeColor = Color.Black
                .TxtZipCode.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1

                .RBtnMale.ForeColor = Color.Black
                .RBtnMale.Text = prFrmMain.PatLng(16)
                .RBtnFemale.ForeColor = Color.Black
                .RBtnFemale.Text = prFrmMain.PatLng(17)
                If PatientPara(ParaIndex).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf PatientPara(ParaIndex).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If
                ParaIndex = ParaIndex + 1

                ' The packed birthday splits back into year (\ 65536), month (\ 256 And 255) and
                ' day (And 255) for DateSerial, so 129762063 gives 1980, 3 and 15.
                If PatientPara(ParaIndex).Value <> 0 Then
                    .TxtBirthday.Text = DateSerial(PatientPara(ParaIndex).Value \ 65536, (PatientPara(ParaIndex).Value \ 256) And 255, PatientPara(ParaIndex).Value And 255).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                ParaIndex = ParaIndex + 1

                .TxtWeight.ForeColor = Color.Black
                If PatientPara(ParaIndex).Value <> 0 Then
                    ' The displayed weight is Value divided by the parameter's Convert factor,
                    ' with one decimal.
                    .TxtWeight.Text = Format(PatientPara(ParaIndex).Value / PatientPara(ParaIndex).Convert, "0.0")
                Else
                    .TxtWeight.Text = ""
                End If
                .RBtnKg.Checked = True
                ParaIndex = ParaIndex + 1

                If PatientPara(ParaIndex).Value <> 0 Then
                    .TxtHeight.Text = PatientPara(ParaIndex).Value
                Else
                    .TxtHeight.Text = ""
                End If
                .RBtnCm.Checked = True
                ParaIndex = ParaIndex + 1

                .TxtMax.ForeColor = Color.Black
                If PatientPara(ParaIndex).Value <> 0 Then
                    .TxtMax.Text = PatientPara(ParaIndex).Value
                Else
                    .TxtMax.Text = ""
                End If
                ParaIndex = ParaIndex + 1

                .TxtMin.ForeColor = Color.Black
                If PatientPara(ParaIndex).Value <> 0 Then
                    .TxtMin.Text = PatientPara(ParaIndex).Value
                Else
                    .TxtMin.Text = ""
                End If
                ParaIndex = ParaIndex + 1

                .TxtPhone.ForeColor = Color.Black
                .TxtPhone.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtInsurance.ForeColor = Color.Black
                .TxtInsurance.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtGP.ForeColor = Color.Black
                .TxtGP.Text = PatientPara(ParaIndex).Value
                ParaIndex = ParaIndex + 1
                .TxtComment.ForeColor = Color.Black
                .TxtComment.Text = PatientPara(ParaIndex).Value

                ' BMI is weight / (height in metres)^2, using the Weight and Height values as
                ' stored. It is computed only when both boxes are filled: Weight 80 and Height 180
                ' give 80 / 1.8 ^ 2 = 24.7. The pound and inch conversions apply only if those
                ' buttons are checked at this point.
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    If PatientPara(PatientNames.Height).Value <> 0 Then
                        weightValue = PatientPara(PatientNames.Weight).Value
                        heightValue = PatientPara(PatientNames.Height).Value
                        If .RBtnLb.Checked Then weightValue = weightValue * 0.45359237
                        If .RBtnIn.Checked Then
                            heightValue = heightValue * 0.0254
                        Else
                            heightValue = heightValue / 100
                        End If
                        .LblBMIValue.Text = Format(weightValue / heightValue ^ 2, "0.0")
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
    ''' Restores the factory settings. It deletes the patient data, resets every parameter flagged
    ''' Factory to its default and marks it Changed, builds the parameter block, sets the clock
    ''' bytes to the PC's current time, sends the block with command &amp;H10 and reads it back with
    ''' ReadData(0). The read-back is decoded with werks 99, and each factory parameter is compared
    ''' with its default. Any mismatch other than at position 18 shows error 1080 and skips the
    ''' final steps. On success, realtime data is requested and the main form is told whether
    ''' SerialNumber or Mode matched their defaults.
    ''' </summary>
    Public Function SendFactory1502()
        Dim Para As Integer
        Dim Result As Integer
        Dim Messagestr As String
        Dim Day As Integer
        Dim SWError As Boolean
        Dim SerialNumberChangedwarning As Boolean = False
        Dim ModeChangedwarnig As Boolean = False
        SWError = False
        Try
            ' The patient data is deleted through prDeviceHandle before any parameter is reset.
            prDeviceHandle.DeletePatientData()

            Dim actionString As String = common.ResourceTools.getResourceString(prFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(actionString)

            ' Only parameters flagged Factory are reset and marked Changed. All others keep their
            ' values and flags, so they are written only if they were already marked Changed.
            For Para = 0 To UBound(DevicePara)
                If DevicePara(Para).Factory Then
                    DevicePara(Para).Changed = ParaChangedState.Changed
                    DevicePara(Para).Value = DevicePara(Para).Def
                End If
            Next Para
            ' The order matters. IniParaSend sizes and fills the buffer, WriteParaSend and
            ' WriteServiceParaSend add the Changed parameters, and only then are the clock bytes
            ' overwritten, so the PC time replaces any clock values those methods wrote.
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()
            'Uhr
            ParaSend(0) = 0
            ' The clock bytes follow WriteServiceParaSend's layout: 0, second, minute, hour, 255,
            ' day, month and the year Mod 100.
            Day = Now.Second
            ParaSend(1) = Day
            Day = Now.Minute
            ParaSend(2) = Day
            Day = Now.Hour
            ParaSend(3) = Day
            'Daten
            ParaSend(4) = 255
            Day = Now.Day
            ParaSend(5) = Day
            Day = Now.Month
            ParaSend(6) = Day
            Day = Now.Year Mod 100
            ParaSend(7) = Day


            Result = DeviceModel.getInstance.PortCommunication.WriteData(&H10, ParaSend, prDeviceHandle.GetBlockNumber(&H10))
            SWError = False
            If Not Result = 0 Then
                Messagestr = prFrmMain.IniLng(4) & Result & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                MsgBox(Messagestr, MsgBoxStyle.Exclamation)
                SWError = True
            End If


            Threading.Thread.Sleep(50)
            actionString = common.ResourceTools.getResourceString(prFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(actionString)
            ' As in SendPatientData, a nonzero read result is a failure. The error message appears
            ' only once if the write had already failed.
            If DeviceModel.getInstance.PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) Then
                If SWError = False Then
                    Messagestr = prFrmMain.IniLng(4) & "1070" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                    MsgBox(Messagestr, MsgBoxStyle.Exclamation)
                End If
                SWError = True
            End If

            If SWError = True Then GoTo LeaveFunction

            DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data
            ' With werks 99, the counters, service times and intro text are not overwritten by
            ' this read-back.
            WriteDeviceParameters(99, DeviceModel.getInstance.PortCommunication.Data)
            If PlausibilityPara() = False Then
                Messagestr = prFrmMain.IniLng(4) & "1060" & vbCrLf & prFrmMain.IniLng(34) & vbCrLf & prFrmMain.IniLng(35)
                MsgBox(Messagestr, MsgBoxStyle.Exclamation)
            End If

            Dim loopVar As Integer
            For loopVar = 0 To UBound(DevicePara)
                If DevicePara(loopVar).Changed = ParaChangedState.Changed And DevicePara(loopVar).Factory Then
                    If Not DevicePara(loopVar).Def = DevicePara(loopVar).Value Then
                        ' The parameter at position 18 is exempt from the mismatch check and keeps
                        ' its Changed flag.
                        If loopVar <> 18 Then
                            SWError = True
                            DevicePara(loopVar).Changed = ParaChangedState.Changed
                        End If
                    Else
                        ' For matching parameters the Changed flag is cleared. A match on
                        ' SerialNumber or Mode sets the warning flags passed to
                        ' updateCurrentDeviceData.
                        If loopVar = ParaNames.SerialNumber Then
                            SerialNumberChangedwarning = True
                        End If

                        If loopVar = ParaNames.SerialNumber Then
                            SerialNumberChangedwarning = True
                        End If

                        If loopVar = ParaNames.Mode Then
                            ModeChangedwarnig = True
                        End If
                        DevicePara(loopVar).Changed = ParaChangedState.NotChanged
                    End If
                End If
            Next
            If SWError = True Then
                Messagestr = prFrmMain.IniLng(4) & "1080" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39)
                MsgBox(Messagestr, MsgBoxStyle.Exclamation)
                GoTo LeaveFunction
            End If

            Dim loopVar2 As Integer
            loopVar2 = 0
            ' Or evaluates both sides, so GetRealtimeDataRCI runs on every test. That gives at
            ' most four calls (loopVar2 0, 1, 2 and 3), stopping early at the first that returns
            ' True.
            Do Until GetRealtimeDataRCI() Or loopVar2 > 2
                loopVar2 = loopVar2 + 1
            Loop

            prFrmMain.updateCurrentDeviceData(SerialNumberChangedwarning, ModeChangedwarnig)
        Catch ex As Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try
' Reached by GoTo after a failed write, read-back or comparison. The realtime request and
' updateCurrentDeviceData are skipped on those paths.
LeaveFunction:

    End Function

#Region "Parameter and Patientparameterdefinition"

    ''' <summary>
    ''' Builds the parameter table in the base class, then raises the upper limit of both flex
    ''' pressures to 1800 and sets the default of Mode to 2. These changes act on the table the base
    ''' call has just built.
    ''' </summary>
    Public Overrides Function DefStructPara()
        MyBase.DefStructPara()

        DevicePara(ParaNames.PressFlex).Max = 1800
        DevicePara(ParaNames.SoftPressFlex).Max = 1800

        DevicePara(ParaNames.Mode).Def = 2
    End Function

    ''' <summary>
    ''' Sets up the parameter popup for this device. It hides the mode and pressure rows, restores
    ''' the saved size and position, fills the mode list, shows the pressure for the current mode
    ''' and, in FPAP mode, the flex level. IsInitialized is False during setup and True afterwards.
    ''' Control listeners are unregistered during setup and registered again in the Finally block,
    ''' even after an error.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        Frm.IsInitialized = False
        Try
            Try
                Frm.BtnSend.Text = prFrmMain.DeviceLng(31)
                Frm.BtnReset.Text = prFrmMain.DeviceLng(30)
                Frm.BtnBlower.Text = prFrmMain.PatLng(30) & prFrmMain.DeviceLng(20)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, False)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, False)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, False)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, False)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, False)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, False)

                ' An empty FrmParaSize or FrmParaLocation leaves the form's own size or position.
                If Not FrmParaSize.IsEmpty Then
                    Frm.Size = FrmParaSize
                End If
                If Not FrmParaLocation.IsEmpty Then

                    Frm.Location = FrmParaLocation
                End If

                'unregister Listeners to avoid unintended recursion
                Frm.unregisterCtrlListener()

                Dim visibleModes() As DeviceMode
                Dim visibleModeEntryList As IList

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
                Frm.LblMode.Text = prFrmMain.DeviceLng(9) 'Mode:

                ' The mode list depends on PrSWVersion: from 1.7 on it offers CPAP, APAP and FPAP,
                ' below that CPAP and APAP.
                If PrSWVersion >= 1.7F Then
                    ReDim visibleModes(2)
                    visibleModes(0) = DeviceMode.CPAP
                    visibleModes(1) = DeviceMode.APAP
                    visibleModes(2) = DeviceMode.FPAP
                    visibleModeEntryList = DeviceMode.getParameterEntryList(visibleModes)

                    ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), visibleModeEntryList)
                    ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
                Else
                    ReDim visibleModes(1)
                    visibleModes(0) = DeviceMode.CPAP
                    visibleModes(1) = DeviceMode.APAP
                    visibleModeEntryList = DeviceMode.getParameterEntryList(visibleModes)

                    ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), visibleModeEntryList)
                    ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
                End If

                ' The mode combo is initialized once more with CPAP and FPAP. This runs after the
                ' version check, so this list is the one the combo holds when the method ends.
                ReDim visibleModes(1)
                visibleModes(0) = DeviceMode.CPAP
                visibleModes(1) = DeviceMode.FPAP
                visibleModeEntryList = DeviceMode.getParameterEntryList(visibleModes)

                ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), visibleModeEntryList)
                ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)


                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                ' Only CPAP and FPAP bind CboPress1, to PressCPAP and PressFlex respectively. In
                ' any other mode CboPress1 is not bound here.
                If DevicePara(ParaNames.Mode).Value = DeviceMode.CPAP.Value Then

                    Frm.LblPress1.Text = prFrmMain.DeviceLng(7) 'Druck:
                    ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                    ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
                ElseIf DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value Then

                    Frm.LblPress1.Text = prFrmMain.DeviceLng(7) 'Druck:
                    ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressFlex), False)
                    ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)

                End If

                ' In FPAP the ESlope row is made visible and CboPress4 is bound to FlexLevel under
                ' the flex label. Other modes hide that row.
                If DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)


                    Frm.LblPress4.Text = prFrmMain.DeviceLng(53) 'Flex Text
                    ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.FlexLevel), False)
                    ViewUtils.colorControl(Frm.CboPress4, ParaNames.FlexLevel)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If
                ' alignControls runs after all visibility changes, so the layout uses the final
                ' set of rows.
                Frm.alignControls()

            Catch ex As Exception
                If Debugvar = True Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "AutoTREND")
            End Try

        Finally
            'enable listeners again
            Frm.registerCtrlListener()
        End Try

        ' Reached on every path, because the inner Catch absorbs errors from the setup.
        Frm.IsInitialized = True

    End Sub


#End Region

End Class
