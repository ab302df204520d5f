' Device handler for one CPAP model that converts between the device's raw byte blocks and the
' shared DevicePara and PatientPara arrays, and runs the read, write and verify cycles over
' PortCommunication. Incoming blocks are decoded by WriteDeviceParameters and WritePatientData
' into the Saved fields, and from there into Value. Outgoing blocks are built in the shared
' ParaSend buffer: IniParaSend or IniPatientSend fills it first, then WriteParaSend,
' WriteServiceParaSend or WritePatientSend overwrite only the positions of changed parameters.
' SendPatientData and SendFactory1502 write a block, read it back and compare the decoded values
' with the requested ones, clearing Changed flags only where they match. Multi-byte numbers are
' little-endian, and patient text uses two bytes per character.
Imports log4net


Public Class AutoTREND1502
    Inherits AutoCPAP

    ''' <summary>
    ''' Logger named after this class. ReadPatientData, AcceptPatientDataClicked and SendFactory1502
    ''' report exceptions through it; the other methods use ErrorMessage, which they call only when
    ''' Debugvar is True.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Replaces the base class defaults of three inherited fields for this device model before any
    ''' communication uses them.
    ''' </summary>
    Sub New()
        Bound = 157
        WaitTime = 0 'variables wait time nicht verwenden
        WaitTimeBetween = 200
    End Sub
    ' *** DESIGNVIEW ****************************************************************************


    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)
        ' The base layout runs first, so the button sizes and positions set below override
        ' whatever it chose.
        MyBase.DesignView(Frm)

        With Frm

            ' Keeps the current width so the Else branch can restore it unchanged after the label
            ' text has been replaced.
            Dim AcceptWidth As Integer = .BtnAccept.Width
            .LblTest.Text = PRFrmMain.PatLng(19)
            ' LblTest serves only as a measure of the caption's width. Example: with a label width
            ' of 60 and an accept button of 100, the button grows to 150, its right edge is
            ' aligned with TxtComment, and the reset button moves 300 to the left of it.
            If AcceptWidth < .LblTest.Width * 2.5 Then
                .BtnAccept.Width = CInt(.LblTest.Width * 2.5)
                .BtnAccept.Left = .TxtComment.Left + .TxtComment.Width - .BtnAccept.Width
                .BtnReset.Left = .BtnAccept.Left - 2 * .BtnAccept.Width
            Else
                .BtnAccept.Width = AcceptWidth
            End If
            .BtnAccept.Text = PRFrmMain.PatLng(19)
        End With

    End Function

    ''' <summary>
    ''' Reads status block &amp;H40 and returns 1 if any of bits 2 to 5 of its byte 2 is set, 0 if
    ''' none is set, and -1 if the read reports an error or throws.
    ''' </summary>
    Public Function CheckDevicePower() As Integer
        Dim Power(7) As Byte
        Dim i As Integer
        Dim Parameter() As Byte
        Dim ReadFehler As Integer

        Try
            ' ReadData returns 0 on success and leaves the received block in
            ' PortCommunication.Data, which is fetched on the next line before the result is
            ' checked.
            ReadFehler = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H40S, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND)

            Parameter = devicelog.DeviceModel.getInstance().PortCommunication.Data
            If ReadFehler = 0 Then
                ' Splits byte 2 into bits, least significant first, by repeated Mod 2 and \ 2, so
                ' Power(i) holds bit i. Example: 20 (binary 00010100) gives Power(2)=1 and
                ' Power(4)=1, so the method returns 1, while 3 sets only bits 0 and 1 and returns
                ' 0. The loop also divides Parameter(2) in place until it reaches 0.
                For i = 0 To 7
                    Power(i) = CByte(Parameter(2) Mod 2)
                    Parameter(2) = CByte(Parameter(2) \ 2)
                Next i

                If Power(2) = 1 Or Power(3) = 1 Or Power(4) = 1 Or Power(5) = 1 Then
                    CheckDevicePower = 1
                Else
                    CheckDevicePower = 0
                End If
            Else
                CheckDevicePower = -1
            End If
        Catch ex As Exception
            CheckDevicePower = -1
            If Debugvar = True Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Decodes a parameter block read from the device into DevicePara. The fixed byte offsets here
    ''' must match those WriteParaSend and WriteServiceParaSend write. When werks is 99, as
    ''' SendFactory1502 passes, the time counters, service times and intro text are skipped and keep
    ''' their previous values. If the block is too short, an index error stops decoding partway
    ''' through, leaving earlier fields updated and Saved not refreshed.
    ''' </summary>
    Public Overrides Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)
        Dim IntroChar As String
        Dim ParaData() As Byte
        Dim tmp, ByteIndex, Def As Integer

        Try
            ParaData = ParameterRawData

            ' The clock uses bytes 1 to 7. Byte 0 and byte 4 are not decoded; the write side sets
            ' them to 0 and &HFF.
            DevicePara(ParaNames.TimeSecond).Value = ParaData(1)
            DevicePara(ParaNames.TimeMinute).Value = ParaData(2)
            DevicePara(ParaNames.TimeHour).Value = ParaData(3)
            DevicePara(ParaNames.DateDay).Value = ParaData(5)
            DevicePara(ParaNames.DateMonth).Value = ParaData(6)
            DevicePara(ParaNames.DateYear).Value = ParaData(7)
            ' A new device time has just been loaded, so the seconds counter restarts and the
            ' local clock display is resynchronised. The timer runs again only while online.
            prFrmTimesCounters.TotalSecondCounter = 0
            devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()
            If Online = True Then prFrmTimesCounters.TimerNow.Enabled = True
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
            ' Values read above 10 are clamped to 10, so a larger byte from the device never
            ' reaches the settings view.
            If DevicePara(ParaNames.AutoTime).Value > 10 Then
                DevicePara(ParaNames.AutoTime).Value = 10
            End If
            DevicePara(ParaNames.MaskAlarmTime).Value = ParaData(22)
            DevicePara(ParaNames.AlarmClockSlumber).Value = ParaData(23)
            DevicePara(ParaNames.PressStep).Value = ParaData(24)
            ' Two-byte values arrive low byte first: the high byte is stored, then multiplied by
            ' 256 and the low byte is added. Example: byte 25 = 44 and byte 26 = 1 give 1*256 + 44
            ' = 300.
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
            ' Pin state and pin code come from a shared helper that is given the whole block, not
            ' fixed bytes here.
            DevicePara(ParaNames.PinState).Value = ObdeRa.devicedef.DeviceParameters.getPinState(ParaData)
            DevicePara(ParaNames.PinCode).Value = ObdeRa.devicedef.DeviceParameters.getPinCode(ParaData)
            ' Byte 39 packs two values: the top bit is the alarm state and the low seven bits are
            ' the minute. Example: 158 gives state 158\128 = 1 and minute 158 Mod 128 = 30.
            ' WriteServiceParaSend rebuilds the byte as state*128 + minute.
            DevicePara(ParaNames.AlarmClockState).Value = ParaData(39) \ 128
            DevicePara(ParaNames.AlarmClockMinute).Value = ParaData(39) Mod 128
            DevicePara(ParaNames.AlarmClockHour).Value = ParaData(40)
            DevicePara(ParaNames.AutoPress).Value = ParaData(42)
            DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress).Value * 256 + ParaData(41)
            DevicePara(ParaNames.MaskAlarmPress).Value = ParaData(44)
            DevicePara(ParaNames.MaskAlarmPress).Value = DevicePara(ParaNames.MaskAlarmPress).Value * 256 + ParaData(43)
            ' A stored mask alarm pressure of 0 means the alarm is off. The state becomes 0 and
            ' the pressure shown is set to 300, so the view has a usable value. WriteParaSend
            ' sends 0 again whenever the state is 0.
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                DevicePara(ParaNames.MaskAlarmState).Value = 0
                DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            ' The counters from byte 45 to byte 64 are read only for a normal read; a werks of 99
            ' leaves them untouched.
            If werks <> 99 Then
                ' Each counter is four little-endian bytes, added as b0 + b1*256 + b2*65536 +
                ' b3*16777216. Example: 112, 17, 1, 0 gives 112 + 4352 + 65536 = 70000. The same
                ' pattern repeats for every four-byte field below.
                DevicePara(ParaNames.StandByTime).Value = ParaData(45)
                tmp = ParaData(46)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + tmp * &H100S
                tmp = ParaData(47)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + tmp * 65536.0
                tmp = ParaData(48)
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + tmp * 16777216.0

                DevicePara(ParaNames.BlowerTime).Value = ParaData(49)
                tmp = ParaData(50)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + tmp * &H100S
                tmp = ParaData(51)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + tmp * 65536.0
                tmp = ParaData(52)
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + tmp * 16777216.0

                DevicePara(ParaNames.TherapyTime).Value = ParaData(53)
                tmp = ParaData(54)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + tmp * &H100S
                tmp = ParaData(55)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + tmp * 65536.0
                tmp = ParaData(56)
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + tmp * 16777216.0

                DevicePara(ParaNames.FilterTime).Value = ParaData(57)
                tmp = ParaData(58)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + tmp * &H100S
                tmp = ParaData(59)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + tmp * 65536.0
                tmp = ParaData(60)
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + tmp * 16777216.0

                DevicePara(ParaNames.StandByCycle).Value = ParaData(61)
                tmp = ParaData(62)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + tmp * &H100S
                tmp = ParaData(63)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + tmp * 65536.0
                tmp = ParaData(64)
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + tmp * 16777216.0
            End If

            ' The blower and filter cycle counters are decoded for every werks value, unlike the
            ' counters in the blocks above.
            DevicePara(ParaNames.BlowerCycle).Value = ParaData(65)
            tmp = ParaData(66)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + tmp * &H100S
            tmp = ParaData(67)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + tmp * 65536.0
            tmp = ParaData(68)
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + tmp * 16777216.0

            DevicePara(ParaNames.FilterCycle).Value = ParaData(69)
            tmp = ParaData(70)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + tmp * &H100S
            tmp = ParaData(71)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + tmp * 65536.0
            tmp = ParaData(72)
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + tmp * 16777216.0

            ' The two service times at bytes 145 to 152 follow the same werks 99 rule as the
            ' counters above.
            If werks <> 99 Then
                DevicePara(ParaNames.StandByServiceTime).Value = ParaData(145)
                tmp = ParaData(146)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + tmp * &H100S
                tmp = ParaData(147)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + tmp * 65536.0
                tmp = ParaData(148)
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + tmp * 16777216.0

                DevicePara(ParaNames.BlowerServiceTime).Value = ParaData(149)
                tmp = ParaData(150)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + tmp * &H100S
                tmp = ParaData(151)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + tmp * 65536.0
                tmp = ParaData(152)
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + tmp * 16777216.0
            End If

            ' Decoded as a four-byte value like the counters. WriteParaSend does not write this
            ' value back; when it is changed, fixed bytes are sent instead.
            DevicePara(ParaNames.ExistingLanguage).Value = ParaData(153)
            tmp = ParaData(154)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + tmp * &H100S
            tmp = ParaData(155)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + tmp * 65536.0
            tmp = ParaData(156)
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + tmp * 16777216.0

            ' Menu type and its change lock are read by a shared helper that takes the whole
            ' block.
            initializeRCIParameter(ParaNames.MenuType, ParaData)
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaData)
            ' Byte 158 is the last byte of the 159-byte block that IniParaSend allocates.
            DevicePara(ParaNames.FlexLevel).Value = ParaData(158)

            ' The real-time counters at bytes 73 to 80 are decoded for every werks value, although
            ' they sit before the intro text in the block.
            DevicePara(ParaNames.StandByRealTime).Value = ParaData(73)
            tmp = ParaData(74)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + tmp * &H100S
            tmp = ParaData(75)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + tmp * 65536.0
            tmp = ParaData(76)
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + tmp * 16777216.0

            DevicePara(ParaNames.BlowerRealTime).Value = ParaData(77)
            tmp = ParaData(78)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + tmp * &H100S
            tmp = ParaData(79)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + tmp * 65536.0
            tmp = ParaData(80)
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + tmp * 16777216.0

            ' The intro text at bytes 81 to 112 is rebuilt from empty only on a normal read.
            If werks <> 99 Then
                ByteIndex = 81
                DevicePara(ParaNames.IntroText).Value = ""
                ' Reading stops at the first 0 or 255 byte or after 32 bytes, whichever comes
                ' first, so the text is at most 32 characters long.
                Do While ByteIndex < 113 And ParaData(ByteIndex) <> 0 And ParaData(ByteIndex) <> 255

                    ' Seven device byte codes are replaced with other character codes, and every
                    ' other byte is used as is. WriteParaSend applies the reverse of this table
                    ' when sending, so the text survives a round trip.
                    Select Case ParaData(ByteIndex)
                        Case &H84S
                            IntroChar = Chr(&HE4)
                        Case &H8ES
                            IntroChar = Chr(&HC4)
                        Case &H81S
                            IntroChar = Chr(&HFC)
                        Case &H9AS
                            IntroChar = Chr(&HDC)
                        Case &H94S
                            IntroChar = Chr(&HF6)
                        Case &H99S
                            IntroChar = Chr(&HD6)
                        Case &HE0S
                            IntroChar = Chr(&HDF)
                        Case Else
                            IntroChar = Chr(ParaData(ByteIndex))
                    End Select

                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & IntroChar

                    ByteIndex = ByteIndex + 1
                Loop
                DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value
            End If

            ' The serial number always has exactly 32 characters, because every 0 or 255 byte in
            ' bytes 113 to 144 becomes a space instead of ending the text.
            DevicePara(ParaNames.SerialNumber).Value = ""
            ByteIndex = 113
            Do While ByteIndex < 145
                If ParaData(ByteIndex) <> 0 And ParaData(ByteIndex) <> 255 Then
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & Chr(ParaData(ByteIndex))
                Else
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & " "
                End If
                ByteIndex = ByteIndex + 1
            Loop

            ' Saved becomes the baseline that later reads and verifications compare with Value.
            ' With werks 99 this also re-baselines the skipped fields from their previous values.
            For Def = 0 To UBound(DevicePara)
                DevicePara(Def).Saved = DevicePara(Def).Value
            Next Def

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Checks each integer patient parameter against Min, Max and VStep and corrects it in place.
    ''' It returns False if any value had to be changed, True if none did, and the value reached so
    ''' far if an exception is caught.
    ''' </summary>
    Public Overrides Function PlausibilityPatientPara() As Boolean
        Dim i As Integer
        Dim tmValue As Integer
        Dim IsOK, IsOKTmp As Boolean

        Try
            IsOK = True

            IsOKTmp = False
            For i = 0 To UBound(PatientPara)
                If PatientPara(i).DataTyp = DataTypes.Int Then
                    ' A value outside Min to Max is replaced by the default Def, not clamped to
                    ' the nearer limit.
                    If PatientPara(i).Value < PatientPara(i).Min Then
                        PatientPara(i).Value = PatientPara(i).Def
                        IsOKTmp = True
                    End If
                    If PatientPara(i).Value > PatientPara(i).Max Then
                        PatientPara(i).Value = PatientPara(i).Def
                        IsOKTmp = True
                    End If
                    ' A value that is not a multiple of VStep is rounded down with integer
                    ' division. Example: Value 47 with VStep 5 gives 47\5 = 9, and 9*5 = 45.
                    If PatientPara(i).Value Mod PatientPara(i).VStep <> 0 Then
                        tmValue = PatientPara(i).Value \ PatientPara(i).VStep
                        PatientPara(i).Value = PatientPara(i).VStep * tmValue
                        IsOKTmp = True
                    End If
                    If IsOKTmp = True Then
                        ' Stepping back makes the next pass of the loop recheck the same entry, so
                        ' a replacement value such as Def that is itself off-step or out of range
                        ' is corrected again before the loop moves on.
                        i = i - 1
                        IsOK = False
                        IsOKTmp = False
                    End If
                End If
            Next i

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString, "AutoTREND.vb")
        End Try

        Return IsOK

    End Function

    ''' <summary>
    ''' Reads the patient block with command &amp;H70 and loads it into PatientPara. It returns 1 on
    ''' success and 0 when the data is too short or the read fails; the result is 0 whenever no
    ''' Return statement is reached.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer
        Dim Parameter() As String
        Dim ReadFehler As Integer

        Try
            ReadFehler = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(&H70S, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND)
            If ReadFehler = 0 Then

                ' The block must reach index &HA2B (2603), the last byte of the 1024-character
                ' comment field that WritePatientData decodes from byte 556.
                If UBound(devicelog.DeviceModel.getInstance().PortCommunication.Data) >= &HA2BS Then

                    PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                    ' The order matters: the False call decodes the bytes into Saved, and the True
                    ' call then copies every Saved into Value so the view starts with no pending
                    ' edits.
                    WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                    WritePatientData(True, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                    ' The corrections are already applied to Value; the message only tells the
                    ' user that stored data was out of range.
                    If PlausibilityPatientPara() = False Then
                        ReDim Parameter(4)
                        Parameter(0) = PRFrmMain.IniLng(4)
                        Parameter(1) = &H424S & vbCrLf
                        Parameter(2) = PRFrmMain.IniLng(34)
                        Parameter(3) = vbCrLf
                        Parameter(4) = PRFrmMain.IniLng(35)
                        MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' The patient layout is redrawn only when view 0 is the one selected.
                    If PRFrmMain.CurrentSelectedView = 0 Then DesignView(prFrmPatient)
                    Return 1
                Else
                    PatientData = Nothing
                    If ReadFehler = &H457S Then
                        Return 0
                    Else
                        ReadFehler = &H442S
                        MsgBox(PRFrmMain.IniLng(4) & ReadFehler & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                        Return 0
                    End If
                End If
            Else
                ' A failed read shows a message for every error code except &H457, and PatientData
                ' is cleared in both cases.
                If ReadFehler <> &H457S Then
                    MsgBox(PRFrmMain.IniLng(4) & ReadFehler & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                Else
                End If
                PatientData = Nothing
            End If
        Catch ex As Exception
            log.Error("Error in Method ReadPatientData", ex)
        End Try
    End Function

    ''' <summary>
    ''' Decodes the patient block when ChangeSavedValues is False, writing only Saved so that Value
    ''' still holds what the user requested; SendPatientData relies on this when it verifies. When
    ''' ChangeSavedValues is True it ignores the data and copies Saved into Value for every entry.
    ''' </summary>
    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData() As Byte)
        Dim ParaData() As Byte
        Dim Pos, i, Tmp, Tmp1 As Long
        Dim Time As Long
        Dim TmpString As String

        Try

            If ChangeSavedValues = False Then
                ' String Saved fields are cleared first because the loops below append characters
                ' to them one at a time.
                For i = 0 To UBound(PatientPara)
                    If PatientPara(i).DataTyp = DataTypes.Str Then
                        PatientPara(i).Saved = ""
                    End If
                Next i

                ParaData = PatientRawData

                ' Layout: ID, last name, first name, street and city take 32 characters (64 bytes)
                ' each from offset 0; zip takes 16 characters at 320. Then come sex 352, birthday
                ' 353-356, weight 357-358, height 359, blood pressure 360-363, phone 364,
                ' insurance 428, physician 492 and comment 556.
                Pos = 0
                For i = 0 To 31
                    ' Each character is two bytes, low byte first. Example: 65, 0 gives 65 and
                    ' appends "A"; 65, 1 gives 321.
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    ' A zero character is skipped rather than ending the text, so characters after
                    ' a zero still get appended.
                    If Tmp <> 0 Then PatientPara(PatientNames.ID).Saved = PatientPara(PatientNames.ID).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                ' Trailing spaces are trimmed so that Saved matches the trimmed Value that
                ' WritePatientSend sends.
                PatientPara(PatientNames.ID).Saved = RTrim(PatientPara(PatientNames.ID).Saved)

                Pos = 64
                For i = 0 To 31
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.LastName).Saved = PatientPara(PatientNames.LastName).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.LastName).Saved = RTrim(PatientPara(PatientNames.LastName).Saved)

                Pos = 128
                For i = 0 To 31
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.FirstName).Saved = PatientPara(PatientNames.FirstName).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.FirstName).Saved = RTrim(PatientPara(PatientNames.FirstName).Saved)

                Pos = 192
                For i = 0 To 31
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.Street).Saved = PatientPara(PatientNames.Street).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.Street).Saved = RTrim(PatientPara(PatientNames.Street).Saved)

                Pos = 256
                For i = 0 To 31
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.City).Saved = PatientPara(PatientNames.City).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.City).Saved = RTrim(PatientPara(PatientNames.City).Saved)

                Pos = 320
                For i = 0 To 15
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.Zip).Saved = PatientPara(PatientNames.Zip).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.Zip).Saved = RTrim(PatientPara(PatientNames.Zip).Saved)

                Pos = 352
                ' Sex is one byte; RefreshPatientData treats 1 and 2 as the two radio buttons and
                ' anything else as no selection.
                PatientPara(PatientNames.Sex).Saved = CLng(ParaData(Pos))

                Pos = 353
                Tmp = ParaData(Pos)
                Tmp1 = ParaData(Pos + 1)
                Time = ParaData(Pos + 2) + ParaData(Pos + 3) * 256
                ' Four zero bytes mean no birthday, which is stored as 0. Otherwise the year,
                ' month and day bytes are packed into one number.
                If Tmp = 0 And Tmp1 = 0 And Time = 0 Then
                    PatientPara(PatientNames.Birthday).Saved = 0
                Else
                    ' The packing is year*65536 + month*256 + day, which RefreshPatientData
                    ' reverses for DateSerial. Example: month 3 and day 15 add 3*256 + 15 = 783 to
                    ' year*65536.
                    PatientPara(PatientNames.Birthday).Saved = Time * &H10000 + Tmp1 * &H100 + Tmp
                End If

                Pos = 357
                ' Weight is a two-byte little-endian value; RefreshPatientData divides it by
                ' Convert for display. Height at byte 359 is a single byte.
                PatientPara(PatientNames.Weight).Saved = ParaData(Pos) + ParaData(Pos + 1) * 256

                Pos = 359
                PatientPara(PatientNames.Height).Saved = ParaData(Pos)

                Pos = 360
                Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                PatientPara(PatientNames.BPsys).Saved = Tmp

                Pos = 362
                Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                PatientPara(PatientNames.BPdias).Saved = Tmp

                Pos = 364
                For i = 0 To 31
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.Phone).Saved = PatientPara(PatientNames.Phone).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.Phone).Saved = RTrim(PatientPara(PatientNames.Phone).Saved)

                Pos = 428
                For i = 0 To 31
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.Insurance).Saved = PatientPara(PatientNames.Insurance).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.Insurance).Saved = RTrim(PatientPara(PatientNames.Insurance).Saved)

                Pos = 492
                For i = 0 To 31
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.Physician).Saved = PatientPara(PatientNames.Physician).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.Physician).Saved = RTrim(PatientPara(PatientNames.Physician).Saved)

                ' The comment takes 1024 characters, so it covers bytes 556 to 2603, the last byte
                ' that the length check in ReadPatientData requires.
                Pos = 556
                For i = 0 To 1023
                    Tmp = ParaData(Pos) + ParaData(Pos + 1) * 256
                    If Tmp <> 0 Then PatientPara(PatientNames.Comment).Saved = PatientPara(PatientNames.Comment).Saved & ChrW(Tmp)
                    Pos = Pos + 2
                Next i
                PatientPara(PatientNames.Comment).Saved = RTrim(PatientPara(PatientNames.Comment).Saved)
            Else
                ' Copies the decoded Saved values into Value; callers first make a False call so
                ' that Saved is current.
                For i = 0 To UBound(PatientPara)
                    PatientPara(i).Value = PatientPara(i).Saved
                Next i
            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the fixed block-number array that WriteData needs for each write command. Command
    ''' &amp;H10 gets a three-byte array and &amp;H80 gets a 41-byte array; any other command
    ''' returns Nothing.
    ''' </summary>
    Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Dim BlockNumber1(), BlockNumber3() As Byte
        Dim i As Integer
        Try
            If CMD = &H10S Then
                ReDim BlockNumber1(2)
                BlockNumber1(0) = &H3DS
                BlockNumber1(1) = &H34S
                BlockNumber1(2) = &H2ES
                Return BlockNumber1
            End If

            If CMD = &H80S Then

                ' All 41 entries get the same byte, and then entry 5 alone is changed.
                ReDim BlockNumber3(40)
                For i = 0 To 40
                    BlockNumber3(i) = &H40S
                Next i
                BlockNumber3(5) = &H2CS
                Return BlockNumber3
            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Prepares ParaSend for a parameter write. Every byte receives a fill value first, so any byte
    ''' that WriteParaSend or WriteServiceParaSend does not overwrite is sent with that fill value.
    ''' </summary>
    Overrides Sub IniParaSend()
        Dim Pos, Pos1 As Integer

        Try

            Pos1 = &H9E  '158

            ' ReDim without Preserve discards the previous contents and gives indexes 0 to 158,
            ' the last one being the FlexLevel byte.
            ReDim ParaSend(Pos1)

            For Pos = 0 To &H2C  '44
                ParaSend(Pos) = &HFFS
            Next Pos

            ' Inside the counter area from 45 to 80 and the service area from 145 to 158, bytes
            ' whose index is divisible by 4 get &H7F instead of &HFF. In the four-byte fields
            ' WriteDeviceParameters reads, such as 45 to 48, these are the most significant bytes.
            For Pos = &H2D To 80
                If (Pos Mod 4) = 0 Then
                    ParaSend(Pos) = &H7FS
                Else
                    ParaSend(Pos) = &HFFS
                End If
            Next Pos

            For Pos = 81 To &H90 ' 144
                ParaSend(Pos) = &HFFS
            Next Pos

            For Pos = &H91 To Pos1 '145
                If (Pos Mod 4) = 0 Then
                    ParaSend(Pos) = &H7FS
                Else
                    ParaSend(Pos) = &HFFS
                End If
            Next Pos
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares ParaSend for a patient write. It reuses the same shared buffer as parameter writes
    ''' and resizes it to 2604 bytes, so it must run again after any parameter write has reallocated
    ''' the buffer.
    ''' </summary>
    Overrides Function IniPatientSend()
        Dim Pos As Long
        Dim EndPos As Long

        Try
            EndPos = &HA2BS  '2603

            ReDim ParaSend(EndPos)

            For Pos = 0 To &H160  '352
                ParaSend(Pos) = &HFFS
            Next Pos

            ' Only byte 356 is divisible by 4 in the range 353 to 356, so it alone gets &H7F; it
            ' is the high byte of the birthday year field.
            For Pos = &H161 To &H164
                If (Pos Mod 4) = 0 Then
                    ParaSend(Pos) = &H7FS
                Else
                    ParaSend(Pos) = &HFFS
                End If
            Next Pos

            For Pos = &H165 To EndPos
                ParaSend(Pos) = &HFFS
            Next Pos

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("IniPatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function


    ''' <summary>
    ''' Writes the changed user settings into ParaSend at the offsets WriteDeviceParameters reads
    ''' from. IniParaSend must run first, because this method only overwrites the bytes of changed
    ''' parameters and depends on the 159-byte size.
    ''' </summary>
    Overrides Sub WriteParaSend()
        Dim PressureChanged As Boolean
        Dim Pos As Long
        Dim IntroText As String
        Dim Pos1 As Integer
        Dim CharCode As Byte

        Try
            'to prevent that case mda and case mdccpap send the data that exists in case mda, but not in case mdcpap
            'This procedure writes first the data to ParaSend and second this version would send that data to the device again
            'We don't want that!
            PressureChanged = False
            ' Scans every parameter for a changed Mode or pressure value, so that the whole
            ' pressure group is sent together below.
            For Pos = 0 To UBound(DevicePara)
                Select Case Pos
                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP
                        If DevicePara(Pos).Changed = ParaChangedState.Changed Then PressureChanged = True
                End Select
            Next
            ' Only if the Pressure in case buildermode mdccpap is changed, change and safe the data that existed only in mdccpap
            ' This is exacterly what this version does with just a smal adaptation
            If PressureChanged Then
                ' If any one of the seven values changed, all seven are written, so the device
                ' always receives a consistent set of mode and pressures.
                ParaSend(9) = CByte(DevicePara(ParaNames.Mode).Value)
                ' Pressures are split low byte first. Example: 300 gives 300 Mod 256 = 44 at &H19
                ' and 300\256 = 1 at &H1A.
                ParaSend(&H19S) = CByte(DevicePara(ParaNames.PressCPAP).Value Mod 256)
                ParaSend(&H1AS) = CByte(DevicePara(ParaNames.PressCPAP).Value \ 256)
                ParaSend(&H1BS) = CByte(DevicePara(ParaNames.SoftPressCPAP).Value Mod 256)
                ParaSend(&H1CS) = CByte(DevicePara(ParaNames.SoftPressCPAP).Value \ 256)
                ParaSend(&H1DS) = CByte(DevicePara(ParaNames.MinPress).Value Mod 256)
                ParaSend(&H1ES) = CByte(DevicePara(ParaNames.MinPress).Value \ 256)
                ParaSend(&H1FS) = CByte(DevicePara(ParaNames.MaxPress).Value Mod 256)
                ParaSend(&H20S) = CByte(DevicePara(ParaNames.MaxPress).Value \ 256)
                ParaSend(&H21S) = CByte(DevicePara(ParaNames.StartPress).Value Mod 256)
                ParaSend(&H22S) = CByte(DevicePara(ParaNames.StartPress).Value \ 256)
                ParaSend(&H23S) = CByte(DevicePara(ParaNames.SoftPressAPAP).Value Mod 256)
                ParaSend(&H24S) = CByte(DevicePara(ParaNames.SoftPressAPAP).Value \ 256)
            End If

            If DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed Then
                ParaSend(8) = CByte(DevicePara(ParaNames.Language).Value)
            End If

            If DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then
                ParaSend(&HAS) = CByte(DevicePara(ParaNames.AutoState).Value)
            End If

            If DevicePara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then
                ParaSend(&HBS) = CByte(DevicePara(ParaNames.MaskTestTime).Value)
            End If

            If DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then
                ParaSend(&HCS) = CByte(DevicePara(ParaNames.SoftStartTime).Value)
            End If

            If DevicePara(ParaNames.HeatingStep).Changed = ParaChangedState.Changed Then
                ParaSend(&HDS) = CByte(DevicePara(ParaNames.HeatingStep).Value)
            End If

            If DevicePara(ParaNames.AutoTime).Changed = ParaChangedState.Changed Then
                ParaSend(21) = CByte(DevicePara(ParaNames.AutoTime).Value)
            End If

            If DevicePara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then
                ParaSend(22) = CByte(DevicePara(ParaNames.MaskAlarmTime).Value)
            End If

            If DevicePara(ParaNames.PressStep).Changed = ParaChangedState.Changed Then
                ParaSend(24) = CByte(DevicePara(ParaNames.PressStep).Value)
            End If

            ' A change to either the pin code or the pin state rewrites both pin bytes.
            If DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.PinState).Changed = ParaChangedState.Changed Then
                ParaSend(&H25S) = CByte(DevicePara(ParaNames.PinCode).Value Mod 256)
                ParaSend(&H26S) = CByte(DevicePara(ParaNames.PinCode).Value \ 256)
                ' Bit 6 of byte &H26 carries the inverse of the pin state. Example: pin code 1234
                ' with state 0 gives 210 and 4 + 64 = 68; with state 1 the bytes are 210 and 4.
                ParaSend(&H26S) = ParaSend(&H26S) + (1 - DevicePara(ParaNames.PinState).Value) * &H40S  '64
            End If

            If DevicePara(ParaNames.AutoPress).Changed = ParaChangedState.Changed Then
                ParaSend(41) = CByte(DevicePara(ParaNames.AutoPress).Value Mod 256)
                ParaSend(&H2AS) = CByte(DevicePara(ParaNames.AutoPress).Value \ 256)
            End If

            If DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                ' A disabled mask alarm is sent as pressure 0, which WriteDeviceParameters reads
                ' back as state 0 with a displayed pressure of 300.
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(&H2BS) = 0
                    ParaSend(&H2CS) = 0
                Else
                    ParaSend(&H2BS) = CByte(DevicePara(ParaNames.MaskAlarmPress).Value Mod 256)
                    ParaSend(&H2CS) = CByte(DevicePara(ParaNames.MaskAlarmPress).Value \ 256)
                End If
            End If

            If DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                ' Only the first line break is removed, joining the two lines. Any later line
                ' breaks stay in the text and are sent as characters.
                Pos1 = InStr(DevicePara(ParaNames.IntroText).Value, vbCrLf)
                If Pos1 = 0 Then
                    IntroText = DevicePara(ParaNames.IntroText).Value
                Else
                    IntroText = Left(DevicePara(ParaNames.IntroText).Value, Pos1 - 1)
                    IntroText = IntroText & Mid(DevicePara(ParaNames.IntroText).Value, Pos1 + 2)
                End If

                ' The intro text fills bytes 81 to 112. Characters beyond 32 are dropped, and
                ' unused bytes are set to 0, which ends the text on the next read.
                For Pos = &H51S To &H70S 'Start 81  -  La 112
                    If Len(IntroText) > 0 Then
                        ' Each character's code is mapped back to the device code by the reverse
                        ' of the table in WriteDeviceParameters.
                        ParaSend(Pos) = Asc(Left(IntroText, 1))
                        CharCode = ParaSend(Pos)
                        If CharCode = &HE4S Then
                            ParaSend(Pos) = &H84S
                        ElseIf CharCode = &HC4S Then
                            ParaSend(Pos) = &H8ES
                        ElseIf CharCode = &HFCS Then
                            ParaSend(Pos) = &H81S
                        ElseIf CharCode = &HDCS Then
                            ParaSend(Pos) = &H9AS
                        ElseIf CharCode = &HF6S Then
                            ParaSend(Pos) = &H94S
                        ElseIf CharCode = &HD6S Then
                            ParaSend(Pos) = &H99S
                        ElseIf CharCode = &HDFS Then
                            ParaSend(Pos) = &HE0S
                        End If

                        IntroText = Mid(IntroText, 2)
                    Else
                        ParaSend(Pos) = 0
                    End If
                Next Pos
            End If

            ' A change to this value always sends the fixed bytes 2, 0, 0, 0 at &H99 to &H9C,
            ' whatever the value itself is.
            If DevicePara(ParaNames.ExistingLanguage).Changed = ParaChangedState.Changed Then
                ParaSend(&H99S) = 2
                ParaSend(&H9AS) = 0
                ParaSend(&H9BS) = 0
                ParaSend(&H9CS) = 0
            End If

            ' Menu type and its change lock are written by a shared helper that receives the whole
            ' buffer.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            If DevicePara(ParaNames.FlexLevel).Changed = ParaChangedState.Changed Then
                ParaSend(&H9ES) = CByte(DevicePara(ParaNames.FlexLevel).Value)
            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Writes clock, alarm clock, filter time and the service counters into ParaSend after
    ''' WriteParaSend. Which fields are written depends on ServiceMode: the time and alarm fields
    ''' always, the counters from CONTROLLER up, and display flags and real-time counters only in
    ''' PHTController mode.
    ''' </summary>
    Overrides Sub WriteServiceParaSend()
        Dim SerialNumberText As String
        Dim ByteIndex As Long
        Dim Value As Integer
        Dim Pos As Integer

        Try
            Pos = ParaNames.FilterTime
            ' Four-byte values are split by repeated Mod 256 and \ 256. Example: 70000 gives 112,
            ' 17, 1, 0, the same bytes WriteDeviceParameters adds back up to 70000.
            If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                ParaSend(57) = CByte(DevicePara(Pos).Value Mod 256)
                Value = DevicePara(Pos).Value \ 256
                ParaSend(58) = CByte(Value Mod 256)
                Value = Value \ 256
                ParaSend(59) = CByte(Value Mod 256)
                ParaSend(60) = CByte(Value \ 256)
            End If

            If DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed Then
                ' Packs the state into the top bit and the minute below it. Example: state 1 and
                ' minute 30 give 128 + 30 = 158.
                ParaSend(39) = CByte((DevicePara(ParaNames.AlarmClockState).Value * &H80S) + DevicePara(ParaNames.AlarmClockMinute).Value)
                ParaSend(&H28S) = CByte(DevicePara(ParaNames.AlarmClockHour).Value)
            End If

            If DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed Then
                ParaSend(23) = CByte(DevicePara(ParaNames.AlarmClockSlumber).Value)
            End If

            ' A change to the seconds alone does not trigger this write. When it runs, the whole
            ' clock block from 0 to 7 is written, including the fixed bytes 0 and 4.
            If DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                ParaSend(0) = 0
                ParaSend(1) = CByte(DevicePara(ParaNames.TimeSecond).Value)
                ParaSend(2) = CByte(DevicePara(ParaNames.TimeMinute).Value)
                ParaSend(3) = CByte(DevicePara(ParaNames.TimeHour).Value)
                ParaSend(4) = &HFFS
                ParaSend(5) = CByte(DevicePara(ParaNames.DateDay).Value)
                ParaSend(6) = CByte(DevicePara(ParaNames.DateMonth).Value)
                Value = DevicePara(ParaNames.DateYear).Value
                ' Only the last two decimal digits of the year fit in the byte.
                Value = Value Mod 100
                ParaSend(7) = CByte(Value)
            End If

            ' The counters below are written only from the controller service level upward.
            If ServiceMode >= ServiceModes.CONTROLLER Then

                Pos = ParaNames.StandByTime
                If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                    ParaSend(&H2DS) = CByte(DevicePara(Pos).Value Mod 256)
                    Value = DevicePara(Pos).Value \ 256
                    ParaSend(&H2ES) = CByte(Value Mod 256)
                    Value = Value \ 256
                    ParaSend(&H2FS) = CByte(Value Mod 256)
                    ParaSend(&H30S) = CByte(Value \ 256)
                End If

                Pos = ParaNames.BlowerTime
                If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                    ParaSend(&H31S) = CByte(DevicePara(Pos).Value Mod 256)
                    Value = DevicePara(Pos).Value \ 256
                    ParaSend(&H32S) = CByte(Value Mod 256)
                    Value = Value \ 256
                    ParaSend(&H33S) = CByte(Value Mod 256)
                    ParaSend(&H34S) = CByte(Value \ 256)
                End If

                Pos = ParaNames.TherapyTime
                If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                    ParaSend(&H35S) = CByte(DevicePara(Pos).Value Mod 256)
                    Value = DevicePara(Pos).Value \ 256
                    ParaSend(&H36S) = CByte(Value Mod 256)
                    Value = Value \ 256
                    ParaSend(&H37S) = CByte(Value Mod 256)
                    ParaSend(&H38S) = CByte(Value \ 256)
                End If

                Pos = ParaNames.BlowerCycle
                If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                    ParaSend(&H41S) = CByte(DevicePara(Pos).Value Mod 256)
                    Value = DevicePara(Pos).Value \ 256
                    ParaSend(&H42S) = CByte(Value Mod 256)
                    Value = Value \ 256
                    ParaSend(&H43S) = CByte(Value Mod 256)
                    ParaSend(&H44S) = CByte(Value \ 256)
                End If

                Pos = ParaNames.FilterCycle
                If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                    ParaSend(&H45S) = CByte(DevicePara(Pos).Value Mod 256)
                    Value = DevicePara(Pos).Value \ 256
                    ParaSend(&H46S) = CByte(Value Mod 256)
                    Value = Value \ 256
                    ParaSend(&H47S) = CByte(Value Mod 256)
                    ParaSend(&H48S) = CByte(Value \ 256)
                End If

                Pos = ParaNames.StandByServiceTime
                If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                    ParaSend(&H91S) = CByte(DevicePara(Pos).Value Mod 256)
                    Value = DevicePara(Pos).Value \ 256
                    ParaSend(&H92S) = CByte(Value Mod 256)
                    Value = Value \ 256
                    ParaSend(&H93S) = CByte(Value Mod 256)
                    ParaSend(&H94S) = CByte(Value \ 256)
                End If

                Pos = ParaNames.BlowerServiceTime
                If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                    ParaSend(&H95S) = CByte(DevicePara(Pos).Value Mod 256)
                    Value = DevicePara(Pos).Value \ 256
                    ParaSend(&H96S) = CByte(Value Mod 256)
                    Value = Value \ 256
                    ParaSend(&H97S) = CByte(Value Mod 256)
                    ParaSend(&H98S) = CByte(Value \ 256)
                End If

                ' At this level the serial number is written only while its service panel is
                ' visible.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    Pos = ParaNames.SerialNumber
                    If DevicePara(Pos).Changed = "1" Then
                        ' The serial number fills bytes 113 to 144 (&H71 to &H90). Text beyond 32
                        ' characters is dropped, and unused bytes are set to 0, which
                        ' WriteDeviceParameters reads back as spaces.
                        ByteIndex = &H71S
                        SerialNumberText = CStr(DevicePara(Pos).Value)
                        Do While ByteIndex < &H91S
                            If Len(SerialNumberText) > 0 Then
                                ParaSend(ByteIndex) = Asc(Left(SerialNumberText, 1))

                                SerialNumberText = Mid(SerialNumberText, 2)
                            Else
                                ParaSend(ByteIndex) = 0
                            End If
                            ByteIndex = ByteIndex + 1
                        Loop
                    End If
                End If

                saveRCIParameter(ParaNames.MenuType, ParaSend)
                saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                ' The display flags, standby cycle and real-time counters are written only at the
                ' highest service level.
                If ServiceMode = ServiceModes.PHTController Then

                    Pos = ParaNames.DisplayIntro
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(&H10S) = CByte(DevicePara(Pos).Value)
                    End If

                    Pos = ParaNames.DisplaySWVersion
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(17) = CByte(DevicePara(Pos).Value)
                    End If

                    Pos = ParaNames.DisplayTherapy
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(&H12S) = CByte(DevicePara(Pos).Value)
                    End If

                    Pos = ParaNames.EEPROMStorage
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(&H13S) = CByte(DevicePara(Pos).Value)
                    End If

                    Pos = ParaNames.DisplayParameter
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(20) = CByte(DevicePara(Pos).Value)
                    End If

                    Pos = ParaNames.StandByCycle
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(&H3DS) = CByte(DevicePara(Pos).Value Mod 256)
                        Value = DevicePara(Pos).Value \ 256
                        ParaSend(&H3ES) = CByte(Value Mod 256)
                        Value = Value \ 256
                        ParaSend(&H3FS) = CByte(Value Mod 256)
                        ParaSend(&H40S) = CByte(Value \ 256)
                    End If

                    Pos = ParaNames.StandByRealTime
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(&H49S) = CByte(DevicePara(Pos).Value Mod 256)
                        Value = DevicePara(Pos).Value \ 256
                        ParaSend(&H4AS) = CByte(Value Mod 256)
                        Value = Value \ 256
                        ParaSend(&H4BS) = CByte(Value Mod 256)
                        ParaSend(&H4CS) = CByte(Value \ 256)
                    End If

                    Pos = ParaNames.BlowerRealTime
                    If DevicePara(Pos).Changed = ParaChangedState.Changed Then
                        ParaSend(&H4DS) = CByte(DevicePara(Pos).Value Mod 256)
                        Value = DevicePara(Pos).Value \ 256
                        ParaSend(&H4ES) = CByte(Value Mod 256)
                        Value = Value \ 256
                        ParaSend(&H4FS) = CByte(Value Mod 256)
                        ParaSend(&H50S) = CByte(Value \ 256)
                    End If

                    ' At this level the serial number is written whether or not the panel is
                    ' visible.
                    Pos = ParaNames.SerialNumber
                    If DevicePara(Pos).Changed = "1" Then
                        ByteIndex = &H71S
                        SerialNumberText = CStr(DevicePara(Pos).Value)
                        Do While ByteIndex < &H91S
                            If Len(SerialNumberText) > 0 Then
                                ParaSend(ByteIndex) = Asc(Left(SerialNumberText, 1))

                                SerialNumberText = Mid(SerialNumberText, 2)
                            Else
                                ParaSend(ByteIndex) = 0
                            End If
                            ByteIndex = ByteIndex + 1
                        Loop
                    End If

                End If

            End If
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the changed patient fields into ParaSend at the offsets WritePatientData reads from.
    ''' IniPatientSend must run first; unchanged fields keep its fill bytes.
    ''' </summary>
    Overrides Function WritePatientSend()
        Dim EditText As String
        Dim i As Integer
        Dim Pos, TmpInt As Long
        Dim ErrMsg As Boolean
        Dim ConvertSection, ConvertChar As Long
        Dim ac As String
        Dim ad As Long
        Dim Value As Integer
        Dim Pos1 As Long
        Dim Lv, Hv, Tm As Integer
        Dim Tmp, Tmp1 As Long
        Dim Time As Long
        Dim ParaIndex As Integer

        Try
            ' Trailing spaces are removed before encoding, so that the read-back value, which
            ' WritePatientData also trims, compares equal in SendPatientData.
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

            Pos1 = 0
            ' PatientPara entries 0 to 2 (ID, last name, first name) go into consecutive 64-byte
            ' slots at 0, 64 and 128.
            For Pos = 0 To 2
                Select Case Pos
                    Case 0
                        ParaIndex = 0
                    Case 1
                        ParaIndex = 1
                    Case 2
                        ParaIndex = 2
                End Select

                If PatientPara(ParaIndex).Changed = ParaChangedState.Changed Then

                    i = 0
                    EditText = CStr(PatientPara(ParaIndex).Value)
                    ' First write the valid characters into ParaSend(), this set the length of the name
                    For TmpInt = 0 To Len(EditText) - 1
                        If TmpInt = 0 Then
                            ' Each character is stored as its AscW code, low byte first. Example:
                            ' "A" (65) gives 65, 0, and code 321 gives 65, 1.
                            Tmp = AscW(Left(EditText, 1))
                            ParaSend(Pos1 + i) = Tmp Mod &H100S
                            ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                        Else
                            Tmp = AscW(Mid(EditText, TmpInt + 1, 1))
                            ParaSend(Pos1 + i) = Tmp Mod &H100S
                            ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                        End If

                        i = i + 2
                    Next TmpInt
                    ' The From here everything up to the 32* 2 characters is filled with \0, reset what wasn't overwrittzen  
                    ' This does not change the length of the name but gives the possibility to overwrite crapped bytes in sended para send
                    ' The crap don't seems to be in the lenght, only in the unused part of the name, to prevent comming back on that
                    For TmpInt = Len(EditText) To 31
                        ParaSend(Pos1 + i) = 0
                        ParaSend(Pos1 + i + 1) = 0
                        i = i + 2
                    Next TmpInt
                End If

                Pos1 = Pos1 + 64
            Next Pos

            Pos1 = &HC0S
            ' Entries 3 to 5 (street, city, zip) follow at 192, 256 and 320.
            For Pos = 5 To 7
                Select Case Pos
                    Case 5
                        ParaIndex = 3
                    Case 6
                        ParaIndex = 4
                    Case 7
                        ParaIndex = 5
                End Select

                If PatientPara(ParaIndex).Changed = ParaChangedState.Changed Then

                    i = 0
                    EditText = CStr(PatientPara(ParaIndex).Value)
                    For TmpInt = 0 To Len(EditText) - 1

                        If TmpInt = 0 Then
                            Tmp = AscW(Left(EditText, 1))
                            ParaSend(Pos1 + i) = Tmp Mod &H100S
                            ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                        Else
                            Tmp = AscW(Mid(EditText, TmpInt + 1, 1))
                            ParaSend(Pos1 + i) = Tmp Mod &H100S
                            ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                        End If

                        i = i + 2
                    Next TmpInt

                    ' The zip slot holds only 16 characters, so its zero fill stops at 15, and the
                    ' offset then advances by 32 instead of 64.
                    If Pos <> 7 Then
                        For TmpInt = Len(EditText) To 31
                            ParaSend(Pos1 + i) = 0
                            ParaSend(Pos1 + i + 1) = 0
                            i = i + 2
                        Next TmpInt
                    Else
                        For TmpInt = Len(EditText) To 15
                            ParaSend(Pos1 + i) = 0
                            ParaSend(Pos1 + i + 1) = 0
                            i = i + 2
                        Next TmpInt
                    End If
                End If

                If Pos <> 7 Then
                    Pos1 = Pos1 + 64
                Else
                    Pos1 = Pos1 + 32
                End If
            Next Pos

            Pos1 = &H160S
            Pos = 6
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then
                ' Sex is sent only if it lies within Min to Max; otherwise the default Def is
                ' written to byte 352.
                ErrMsg = PatientPara(Pos).Value >= PatientPara(Pos).Min And PatientPara(Pos).Value <= PatientPara(Pos).Max
                If ErrMsg = True Then
                    ParaSend(Pos1) = CLng(PatientPara(Pos).Value)
                Else
                    ParaSend(Pos1) = PatientPara(Pos).Def
                End If
            End If

            Pos1 = &H161S
            Pos = 7
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then
                ' Unpacks the birthday packed by WritePatientData. Example: year*65536 + 783 gives
                ' Lv = 15 (day), Hv = 3 (month) and Tm = year, which is split into two bytes. A
                ' value of 0 sends four zero bytes, meaning no birthday.
                If PatientPara(Pos).Value <> 0 Then
                    Lv = PatientPara(Pos).Value And &HFFS
                    Hv = (PatientPara(Pos).Value \ &H100S) And &HFFS
                    Tm = PatientPara(Pos).Value \ &H10000

                    ParaSend(Pos1) = CByte(Lv)
                    ParaSend(Pos1 + 1) = CByte(Hv)
                    ParaSend(Pos1 + 2) = CByte(Tm Mod 256)
                    ParaSend(Pos1 + 3) = CByte(Tm \ 256)
                Else
                    ParaSend(Pos1) = 0
                    ParaSend(Pos1 + 1) = 0
                    ParaSend(Pos1 + 2) = 0
                    ParaSend(Pos1 + 3) = 0
                End If
            End If

            Pos1 = &H165S
            Pos = 8
            ' Weight at 357, height at 359 (one byte) and blood pressure at 360 and 362 are sent
            ' directly; 0 is written as zero bytes.
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then
                If PatientPara(Pos).Value = 0 Then
                    ParaSend(Pos1) = 0
                    ParaSend(Pos1 + 1) = 0
                Else
                    Tmp = PatientPara(Pos).Value
                    ParaSend(Pos1) = Tmp Mod &H100S
                    ParaSend(Pos1 + 1) = Tmp \ &H100S
                End If
            End If

            Pos1 = &H167S
            Pos = 9
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then
                If PatientPara(Pos).Value = 0 Then
                    ParaSend(Pos1) = 0
                Else
                    ParaSend(Pos1) = PatientPara(Pos).Value
                End If
            End If

            Pos1 = &H168S
            Pos = 10
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then
                If PatientPara(Pos).Value = 0 Then
                    ParaSend(Pos1) = 0
                    ParaSend(Pos1 + 1) = 0
                Else
                    Tmp = PatientPara(Pos).Value
                    ParaSend(Pos1) = Tmp Mod &H100S
                    ParaSend(Pos1 + 1) = Tmp \ &H100S
                End If
            End If

            Pos1 = &H16AS
            Pos = 11
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then
                If PatientPara(Pos).Value = 0 Then
                    ParaSend(Pos1) = 0
                    ParaSend(Pos1 + 1) = 0
                Else
                    Tmp = PatientPara(Pos).Value
                    ParaSend(Pos1) = Tmp Mod &H100S
                    ParaSend(Pos1 + 1) = Tmp \ &H100S
                End If
            End If

            ' Phone, entry 12, uses one 32-character slot at 364.
            Pos1 = &H16CS
            Pos = 12
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then

                i = 0
                EditText = CStr(PatientPara(Pos).Value)
                For TmpInt = 0 To Len(EditText) - 1

                    If TmpInt = 0 Then
                        Tmp = AscW(Left(EditText, 1))
                        ParaSend(Pos1 + i) = Tmp Mod &H100S
                        ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                    Else
                        Tmp = AscW(Mid(EditText, TmpInt + 1, 1))
                        ParaSend(Pos1 + i) = Tmp Mod &H100S
                        ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                    End If
                    i = i + 2
                Next TmpInt

                For TmpInt = Len(EditText) To 31
                    ParaSend(Pos1 + i) = 0
                    ParaSend(Pos1 + i + 1) = 0
                    i = i + 2
                Next TmpInt
            End If

            ' Insurance and physician, entries 13 and 14, use consecutive 64-byte slots at 428 and
            ' 492.
            Pos1 = &H1AC
            For Pos = 13 To 14

                Select Case Pos
                    Case 13, 14

                        If PatientPara(Pos).Changed = ParaChangedState.Changed Then

                            i = 0
                            EditText = PatientPara(Pos).Value
                            For TmpInt = 0 To Len(EditText) - 1

                                If TmpInt = 0 Then
                                    Tmp = AscW(Left(EditText, 1))
                                    ParaSend(Pos1 + i) = Tmp Mod &H100S
                                    ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                                Else
                                    Tmp = AscW(Mid(EditText, TmpInt + 1, 1))
                                    ParaSend(Pos1 + i) = Tmp Mod &H100S
                                    ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                                End If
                                i = i + 2
                            Next TmpInt

                            For TmpInt = Len(EditText) To 31
                                ParaSend(Pos1 + i) = 0
                                ParaSend(Pos1 + i + 1) = 0
                                i = i + 2
                            Next TmpInt
                        End If
                End Select

                Pos1 = Pos1 + 64
            Next Pos

            ' The comment, entry 15, is zero-filled up to 1024 characters, ending at byte 2603.
            Pos1 = &H22CS
            i = 0
            Pos = 15
            If PatientPara(Pos).Changed = ParaChangedState.Changed Then

                EditText = CStr(PatientPara(Pos).Value)
                For TmpInt = 0 To Len(EditText) - 1

                    If TmpInt = 0 Then
                        Tmp = AscW(Left(EditText, 1))
                        ParaSend(Pos1 + i) = Tmp Mod &H100S
                        ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                    Else
                        Tmp = AscW(Mid(EditText, TmpInt + 1, 1))
                        ParaSend(Pos1 + i) = Tmp Mod &H100S
                        ParaSend(Pos1 + i + 1) = Tmp \ &H100S
                    End If
                    i = i + 2
                Next TmpInt

                For TmpInt = Len(EditText) To 1023
                    ParaSend(Pos1 + i) = 0
                    ParaSend(Pos1 + i + 1) = 0
                    i = i + 2
                Next TmpInt
            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("WritePatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Handles the accept button on the patient view. When online it sends the patient data unless
    ''' realtime polling is running; when offline it asks whether to start a device search.
    ''' </summary>
    Overrides Function AcceptPatientDataClicked()
        Dim Answer As Boolean
        Try
            If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then
                ' Sending is refused while realtime data is being requested, and a message is
                ' shown instead.
                If devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning = True Then
                    Call MsgBox(PRFrmMain.DataLng(23), , ProgName)
                    Exit Function
                End If
                SendPatientData()
            Else
                ' Only a Yes answer starts the device search.
                Answer = MsgBox(PRFrmMain.IniLng(7) & vbCrLf & PRFrmMain.IniLng(25), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes
                If Answer = True Then Call PRFrmMain.MnuASearch_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the edited patient data with command &amp;H80, reads it back with &amp;H70 and checks
    ''' every changed field against the stored result. Fields that match lose their Changed flag;
    ''' fields that differ keep it and an error message is shown.
    ''' </summary>
    Sub SendPatientData()

        Dim a(&HA2BS) As Byte
        Dim WriteFehler As Long
        Dim Fehler As Boolean
        Dim Pos As Long
        Dim Last_rLengh(15) As Long
        Dim TmpString As String
        Dim Parameter() As String

        Try
            Fehler = False
            ' The buffer must be reset and sized before WritePatientSend fills in the changed
            ' fields.
            Call IniPatientSend()
            Call WritePatientSend()

            WriteFehler = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(&H80S, Deklarationen.ParaSend, prDeviceHandle.GetBlockNumber(&H80))

            ' Any result other than 0 or &H1869F is reported. The read-back below still runs, but
            ' its own error message is then suppressed.
            If WriteFehler <> 0 And WriteFehler <> &H1869F Then
                MsgBox(PRFrmMain.IniLng(4) & WriteFehler & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Fehler = True
            End If
            ' For result &H1869F the data is read back and reloaded into Saved, the view is
            ' redrawn, and the method returns without the per-field comparison.
            If WriteFehler = &H1869F Then

                For Pos = 0 To 15
                    Last_rLengh(Pos) = 0
                Next Pos
                Threading.Thread.Sleep(50)
                If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(&H70S, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND) = 0 Then
                    For Pos = 0 To &H28S
                        If Pos <= Deklarationen.LastReadSequenz Then
                            Select Case Pos
                                Case 0, 1, 2, 3, 4
                                    If Pos <= 2 Then Last_rLengh(Pos) = 1
                                    If Pos = 3 Then Last_rLengh(5) = 1
                                    If Pos = 4 Then Last_rLengh(6) = 1
                                Case 5
                                    Last_rLengh(7) = 1
                                    Last_rLengh(3) = 1
                                    Last_rLengh(4) = 1
                                    Last_rLengh(9) = 1
                                    Last_rLengh(10) = 1
                                    Last_rLengh(11) = 1
                                    Last_rLengh(12) = 1
                                Case 6, 7, 8
                                    If Pos = 6 Then Last_rLengh(8) = 1
                                    If Pos = 7 Then Last_rLengh(13) = 1
                                    If Pos = 8 Then Last_rLengh(14) = 1
                                Case &H28S
                                    Last_rLengh(15) = 1
                            End Select
                        End If
                    Next Pos
                End If

                PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                If PlausibilityPatientPara() = False Then
                    ReDim Parameter(4)
                    Parameter(0) = PRFrmMain.IniLng(4)
                    Parameter(1) = &H424S & vbCrLf
                    Parameter(2) = PRFrmMain.IniLng(5)
                    Parameter(3) = vbCrLf
                    Parameter(4) = PRFrmMain.IniLng(39)
                    MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation, ProgName)
                End If

                DesignView(prFrmPatient)

                Exit Sub
            End If

            ' The short pause comes before the read-back of the written block.
            Threading.Thread.Sleep(50)
            TmpString = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
            ChangeProgressComment(TmpString)

            ' A failed read-back ends the method; a message is shown only if the write had not
            ' already shown one.
            If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(&H70S, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Fehler = False Then
                    ReDim Parameter(4)
                    Parameter(0) = PRFrmMain.IniLng(4)
                    Parameter(1) = &H42ES & vbCrLf
                    Parameter(2) = PRFrmMain.IniLng(5)
                    Parameter(3) = vbCrLf
                    Parameter(4) = PRFrmMain.IniLng(39)
                    MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation, ProgName)
                End If
                Fehler = True
            End If
            If Fehler = True Then Exit Sub

            PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            ' Only Saved is updated from the device here, so Value still holds what was requested
            ' and the loop below can compare the two.
            WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
            If PlausibilityPatientPara() = False Then
                ReDim Parameter(4)
                Parameter(0) = PRFrmMain.IniLng(4)
                Parameter(1) = &H424S & vbCrLf
                Parameter(2) = PRFrmMain.IniLng(5)
                Parameter(3) = vbCrLf
                Parameter(4) = PRFrmMain.IniLng(39)
                MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' A changed field whose requested Value equals the read-back Saved is marked
            ' NotChanged; any difference keeps it Changed and sets Fehler.
            For Pos = 0 To UBound(PatientPara)
                If PatientPara(Pos).Changed = ParaChangedState.Changed Then
                    If PatientPara(Pos).Value = PatientPara(Pos).Saved Then
                        PatientPara(Pos).Changed = ParaChangedState.NotChanged
                    Else
                        Fehler = True
                        PatientPara(Pos).Changed = ParaChangedState.Changed
                    End If
                End If
            Next Pos
            If Fehler = True Then
                ReDim Parameter(4)
                Parameter(0) = PRFrmMain.IniLng(4)
                Parameter(1) = &H438S & vbCrLf
                Parameter(2) = PRFrmMain.IniLng(5)
                Parameter(3) = vbCrLf
                Parameter(4) = PRFrmMain.IniLng(39)
                MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' The patient view is refreshed from PatientPara after verification, whatever its
            ' outcome.
            Call prDeviceHandle.WriteValuesOfView(prFrmPatient)

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("SendParameters, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Resets every patient field to its default, marks all of them Changed so that
    ''' WritePatientSend writes every slot, and sends them.
    ''' </summary>
    Function DeletePatientData()
        Dim i As Integer
        Try
            For i = 0 To UBound(PatientPara)
                PatientPara(i).Value = PatientPara(i).Def
                PatientPara(i).Saved = PatientPara(i).Def
                PatientPara(i).Changed = ParaChangedState.Changed
            Next
            SendPatientData()
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("DeletePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Sends the factory parameters and then refreshes the patient, settings and times views from
    ''' the updated arrays.
    ''' </summary>
    Overrides Sub SendFactorySettings()
        Try
            SendFactory1502()
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("SendFactorySettings, " & ex.ToString, "AutoTREND1502.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the patient form from PatientPara.Value. It walks the entries by the running index i,
    ''' so it depends on the entry order 0 to 15 that WritePatientSend also uses.
    ''' </summary>
    Function RefreshPatientData()
        Dim i As Integer
        Dim BMIValueH As Single
        Dim BMIValueW As Single

        Try

            i = 0

            With prFrmPatient

                .TxtPatID.ForeColor = Color.Black
                .TxtPatID.Text = CStr(PatientPara(i).Value)
                i = i + 1

                .TxtLName.ForeColor = Color.Black
                .TxtLName.Text = CStr(PatientPara(i).Value)
                i = i + 1

                .TxtFName.ForeColor = Color.Black
                .TxtFName.Text = CStr(PatientPara(i).Value)
                i = i + 1

                .TxtStreet.ForeColor = Color.Black
                .TxtStreet.Text = PatientPara(i).Value
                i = i + 1

                .TxtCity.ForeColor = Color.Black
                .TxtCity.Text = PatientPara(i).Value
                i = i + 1

                .TxtZipCode.ForeColor = Color.Black
                .TxtZipCode.Text = PatientPara(i).Value
                i = i + 1

                .RBtnMale.ForeColor = Color.Black
                .RBtnMale.Text = PRFrmMain.PatLng(16)

                .RBtnFemale.ForeColor = Color.Black
                .RBtnFemale.Text = PRFrmMain.PatLng(17)

                ' 1 selects male, 2 selects female, and any other value clears both buttons.
                If PatientPara(i).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf PatientPara(i).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If
                i = i + 1

                ' Reverses the birthday packing into year, month and day. Example: year*65536 +
                ' 783 gives month 3 and day 15.
                If PatientPara(i).Value <> 0 Then
                    .TxtBirthday.Text = DateSerial(
                    PatientPara(i).Value \ &H10000, (PatientPara(i).Value \ &H100S) And &HFFS, PatientPara(i).Value And &HFFS).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                i = i + 1

                .TxtWeight.ForeColor = Color.Black
                If PatientPara(i).Value <> 0 Then
                    ' The stored weight is divided by Convert before it is shown; for example 755
                    ' with a Convert of 10 is shown as 75.5.
                    .TxtWeight.Text = Format(PatientPara(i).Value / PatientPara(i).Convert, "0.0")
                Else
                    .TxtWeight.Text = ""
                End If
                .RBtnKg.Checked = True
                i = i + 1

                If PatientPara(i).Value <> 0 Then
                    .TxtHeight.Text = CStr(PatientPara(i).Value)
                Else
                    .TxtHeight.Text = ""
                End If
                .RBtnCm.Checked = True
                i = i + 1
                .TxtMax.ForeColor = Color.Black
                If PatientPara(i).Value <> 0 Then
                    .TxtMax.Text = PatientPara(i).Value
                Else
                    .TxtMax.Text = ""
                End If
                i = i + 1
                .TxtMin.ForeColor = Color.Black
                If PatientPara(i).Value <> 0 Then
                    .TxtMin.Text = PatientPara(i).Value
                Else
                    .TxtMin.Text = ""
                End If
                i = i + 1

                .TxtPhone.ForeColor = Color.Black
                .TxtPhone.Text = CStr(PatientPara(i).Value)
                i = i + 1

                .TxtInsurance.ForeColor = Color.Black
                .TxtInsurance.Text = CStr(PatientPara(i).Value)
                i = i + 1

                .TxtGP.ForeColor = Color.Black
                .TxtGP.Text = CStr(PatientPara(i).Value)
                i = i + 1

                .TxtComment.ForeColor = Color.Black
                .TxtComment.Text = CStr(PatientPara(i).Value)

                ' BMI is weight in kilograms divided by height in metres squared. Example: 75.5 kg
                ' and 180 cm give 75.5 / 1.8^2 = 23.3. Pound and inch values are converted first
                ' if those units are selected.
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    If PatientPara(PatientNames.Height).Value <> 0 Then

                        BMIValueW = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                        BMIValueH = PatientPara(PatientNames.Height).Value

                        If .RBtnLb.Checked = True Then
                            BMIValueW = BMIValueW * 0.45359237
                        End If

                        If .RBtnIn.Checked = True Then
                            BMIValueH = BMIValueH * 0.0254
                        Else
                            BMIValueH = BMIValueH / 100 ' Height is in cm
                        End If

                        .LblBMIValue.Text = Format(BMIValueW / (BMIValueH ^ 2), "0.0")

                    End If
                Else
                    .LblBMIValue.Text = ""
                End If

            End With
        Catch ex As Exception
            If Debugvar = True Then Deklarationen.ErrorMessage("RefreshPatientData, " & ex.ToString, "AutoTREND1502.vb")
        End Try
    End Function

    ''' <summary>
    ''' Restores factory settings. It deletes the patient data, sets every Factory parameter to its
    ''' default and marks it Changed, builds the block, stamps it with the PC clock, writes it with
    ''' &amp;H10, reads it back with &amp;H0 and checks that each factory parameter now equals its
    ''' default.
    ''' </summary>
    Function SendFactory1502()
        Dim Pos As Integer
        Dim Fehler As Boolean
        Dim WriteFehler As Integer
        Dim ServiceDate, FlashMem As Boolean
        Dim Parameter() As String
        Dim TmpString As String

        ServiceDate = False
        FlashMem = False

        Try

            ' Patient data is cleared and sent first, through its own write and verify cycle.
            prDeviceHandle.DeletePatientData()

            TmpString = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(TmpString)

            ' Only parameters flagged Factory are reset and marked Changed, so only their bytes
            ' leave the fill values.
            For Pos = 0 To UBound(DevicePara)
                If DevicePara(Pos).Factory = True Then
                    DevicePara(Pos).Changed = ParaChangedState.Changed
                    DevicePara(Pos).Value = DevicePara(Pos).Def
                End If
            Next Pos

            ' The order matters: IniParaSend sizes and fills the buffer, and the two Write methods
            ' then overwrite the changed fields.
            Call IniParaSend()
            Call WriteParaSend()
            Call WriteServiceParaSend()

            ' The clock bytes 0 to 7 are always overwritten with the PC's current local time,
            ' whatever the Changed flags say. The year keeps only its last two digits, as in
            ' WriteServiceParaSend.
            ParaSend(0) = 0

            Dim dtNow As Date = Now
            Pos = Second(dtNow)
            ParaSend(1) = Pos

            Pos = Minute(dtNow)
            ParaSend(2) = Pos

            Pos = Hour(dtNow)
            ParaSend(3) = Pos

            ParaSend(4) = &HFFS

            Pos = DateAndTime.Day(dtNow)
            ParaSend(5) = Pos

            Pos = Month(dtNow)
            ParaSend(6) = Pos

            Pos = Year(dtNow)
            Pos = Pos Mod 100
            ParaSend(7) = Pos

            WriteFehler = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(&H10S, ParaSend, prDeviceHandle.GetBlockNumber(&H10))

            Fehler = False
            If WriteFehler <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & WriteFehler & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                Fehler = True
            End If

            Threading.Thread.Sleep(50)
            TmpString = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(TmpString)

            ' After the pause the parameter block is read back with command &H0; a message is
            ' shown only if the write had not already reported an error.
            If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(&H0S, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Fehler = False Then
                    ReDim Parameter(4)
                    Parameter(0) = PRFrmMain.IniLng(4)
                    Parameter(1) = &H42ES & vbCrLf
                    Parameter(2) = PRFrmMain.IniLng(5)
                    Parameter(3) = vbCrLf
                    Parameter(4) = PRFrmMain.IniLng(39)
                    MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation)
                End If
                Fehler = True
            End If
            ' Exit Try leaves the Try block, so on any error the method ends without decoding or
            ' verifying.
            If Fehler = True Then Exit Try

            DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            ' werks 99 decodes the read-back without the counters, service times and intro text,
            ' which keep their previous values.
            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance().PortCommunication.Data)
            If PlausibilityPara() = False Then
                ReDim Parameter(4)
                Parameter(0) = PRFrmMain.IniLng(4)
                Parameter(1) = &H424S & vbCrLf
                Parameter(2) = PRFrmMain.IniLng(34)
                Parameter(3) = vbCrLf
                Parameter(4) = PRFrmMain.IniLng(35)
                MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation)
            End If

            ' Each factory parameter that reads back as its default is marked NotChanged; a match
            ' on the serial number sets ServiceDate and a match on Mode sets FlashMem, and both
            ' are passed to updateCurrentDeviceData.
            For Pos = 0 To UBound(DevicePara)
                If (DevicePara(Pos).Changed = ParaChangedState.Changed And DevicePara(Pos).Factory = True) Then
                    If DevicePara(Pos).Def = DevicePara(Pos).Value Then
                        If Pos = ParaNames.SerialNumber Then ServiceDate = True
                        If Pos = ParaNames.SerialNumber Then ServiceDate = True
                        If Pos = ParaNames.Mode Then FlashMem = True
                        DevicePara(Pos).Changed = ParaChangedState.NotChanged
                    Else
                        ' Index 18 is excluded: a mismatch there neither sets Fehler nor is
                        ' reported.
                        If Pos <> 18 Then
                            Fehler = True
                            DevicePara(Pos).Changed = ParaChangedState.Changed
                        End If
                    End If
                End If
            Next Pos
            If Fehler = True Then
                ReDim Parameter(4)
                Parameter(0) = PRFrmMain.IniLng(4)
                Parameter(1) = &H438S & vbCrLf
                Parameter(2) = PRFrmMain.IniLng(5)
                Parameter(3) = vbCrLf
                Parameter(4) = PRFrmMain.IniLng(39)
                MsgBox(Parameter(0) & Parameter(1) & Parameter(2) & Parameter(3) & Parameter(4), MsgBoxStyle.Exclamation)
            Else
                Pos = 0
                ' Or does not short-circuit, so GetRealtimeDataRCI runs on every check. It is
                ' called up to four times while it returns False, and the loop stops at the first
                ' True.
                Do Until GetRealtimeDataRCI() Or Pos > 2
                    Pos = Pos + 1
                Loop
                PRFrmMain.updateCurrentDeviceData(ServiceDate, FlashMem)
            End If

        Catch ex As Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try
    End Function


End Class
