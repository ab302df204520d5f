Imports ObdeRa.common.ResourceTools
Imports ObdeRa.devicelog
Imports log4net
Partial Public Class MonoLevel
    Inherits Device

#Region "Kommunikation Ger獅ewerte: Ger酹e auf Standardeinstellungen setzen"

    ''' <summary>
    ''' Restores the device to its factory values and checks the result. If DeleteMemory succeeds,
    ''' it waits 8 seconds and sets every Factory-flagged parameter back to its Def value. It then
    ''' packs and sends the buffer, reads the device back, decodes the reply with
    ''' WriteDeviceParameters and compares each flagged parameter with Def. Only matches are
    ''' cleared. The function never assigns a return value. The Catch shows a message, so exceptions
    ''' do not reach the caller.
    ''' </summary>
    Overridable Function DeleteFactory()

        Dim Fehler As Integer
        Dim Messagebox As Boolean
        Dim i As Integer
        Dim Progress As String
        Dim ProgressComment As String
        Dim ParameterResponse As Boolean = False
        Dim ParameterFilter As Boolean = False

        Try

            ' A False result ends the call before any parameter, buffer or progress text is
            ' touched.
            If Not Deklarationen.prDeviceHandle.DeleteMemory Then Exit Function

            System.Threading.Thread.Sleep(8000)

            Progress = getResourceString(PRFrmMain.IniLng, 36, "Data Export")

            ChangeProgressCaption(Progress)

            ProgressComment = getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")

            ChangeProgressComment(ProgressComment)

            ' Only parameters marked Factory are reset. Each is also flagged Changed, because the
            ' pack methods write only flagged fields.
            For i = 0 To UBound(DevicePara)

                If DevicePara(i).Factory Then

                    DevicePara(i).Changed = ParaChangedState.Changed

                    DevicePara(i).Value = DevicePara(i).Def

                End If

            Next i

            ' The buffer is reallocated as bytes 0 to 79, all zero, without Preserve. Any byte
            ' that no pack method writes is therefore sent as 0.
            Call IniParaSend(79)

            Call WriteParaSend()


            ' This copy runs after WriteParaSend and before WriteServiceParaSend, so it holds only
            ' the settings fields. ParaSend(0) lands in DeviceParameterData(16), and ParaSend(79)
            ' lands in DeviceParameterData(95).
            For i = 0 To 79

                DeviceParameterData(i + 16) = ParaSend(i)

            Next i

            ' Service fields are packed after the copy above. They reach the device through
            ' ParaSend but not the copy.
            Call WriteServiceParaSend()

            ' A nonzero result is treated as an error code and shown in the message. Messagebox is
            ' a Boolean, so assigning 1 or 0 sets True or False.
            Fehler = DeviceModel.getInstance.PortCommunication.WriteData(65, ParaSend)

            Messagebox = 0

            If Fehler <> 0 Then

                MsgBox(PRFrmMain.IniLng(4) & Fehler & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

                Messagebox = 1

            End If

            System.Threading.Thread.Sleep(50)

            ProgressComment = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")

            ChangeProgressComment(ProgressComment)

            ' A failed read-back shows code 1070 only if the write error was not already shown, so
            ' the user sees at most one of the two messages.
            If DeviceModel.getInstance.PortCommunication.ReadData(CommandTypes.READ_DEVICEPARAMETER, Bound + 1) <> 0 Then

                If Messagebox = False Then

                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

                End If

                Messagebox = 1

            End If

            ' After either failure the method leaves before decoding. The factory values stay in
            ' DevicePara with their Changed flags, and the views are not refreshed.
            If Messagebox Then Exit Function

            DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data

            ' This decodes the reply into DevicePara and sets Saved to Value for every parameter.
            ' The comparison below therefore checks what the device actually holds.
            Call WriteDeviceParameters(&H63, DeviceModel.getInstance.PortCommunication.Data)

            ' A failed plausibility check shows code 1060 but does not stop verification.
            If Not Me.PlausibilityPara Then

                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)

            End If

            ' Every parameter still flagged Changed is compared with its Def, including flags set
            ' before this call, except FilterTime and TxtOffset. A match clears the flag. A
            ' mismatch keeps it and triggers the 1080 message. WriteDeviceParameters always sets
            ' Mode to 0, so Mode matches only when its Def is 0.
            For i = 0 To UBound(DevicePara)

                If DevicePara(i).Changed = ParaChangedState.Changed And i <> ParaNames.FilterTime And i <> ParaNames.FilterTime And i <> ParaNames.TxtOffset Then

                    If DevicePara(i).Value = DevicePara(i).Def Then

                        ' ParameterResponse and ParameterFilter are passed to
                        ' updateCurrentDeviceData. Each becomes True only when SerialNumber or
                        ' Mode, respectively, was flagged and read back equal to Def.
                        If i = ParaNames.SerialNumber Then ParameterResponse = True

                        If i = ParaNames.SerialNumber Then ParameterResponse = True

                        If i = ParaNames.Mode Then ParameterFilter = True

                        DevicePara(i).Changed = ParaChangedState.NotChanged

                    Else

                        Messagebox = 1

                        DevicePara(i).Changed = ParaChangedState.Changed

                    End If

                End If

            Next i

            If Messagebox Then

                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)


            End If

            ' The main form and the three views are refreshed even after a 1080 mismatch message.
            PRFrmMain.updateCurrentDeviceData(ParameterResponse, ParameterFilter)

            prDeviceHandle.WriteValuesOfView(prFrmPatient)

            prDeviceHandle.WriteValuesOfView(prFrmSettings)

            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            log.Error("error, while tried to delete memory and send factory settings", ex)
            MsgBox(PRFrmMain.IniLng(4) + ex.Message + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
        End Try
    End Function

    ''' <summary>
    ''' The Boolean result is set through 1 and 0. It is True only when DaysUsage(0, 0) is not empty
    ''' and every column passes: row 0 equals the column index, row 2 lies in 0-23, and rows 3 and 4
    ''' lie in 0-59. For example, column 2 holding "2", "", "23", "59", "0" passes, and changing row
    ''' 2 to "24" fails. A non-numeric cell throws in CDbl and yields False. TherapyData is set to 1
    ''' only when all columns pass, and to 0 only when the first cell is empty. An early failure
    ''' leaves it unchanged.
    ''' </summary>
    Overridable Function PlausibilityDeviceUsage() As Boolean
        PlausibilityDeviceUsage = 1

        Try

            Dim DeviceUsage As Long = 0

            If DaysUsage(0, 0) <> "" Then

                For DeviceUsage = 0 To UBound(DaysUsage, 2)

                    If CDbl(DaysUsage(0, DeviceUsage)) <> DeviceUsage Then
                        PlausibilityDeviceUsage = 0
                        Exit Function
                    End If

                    If CDbl(DaysUsage(2, DeviceUsage)) < 0 Or CDbl(DaysUsage(2, DeviceUsage)) > 23 Then
                        PlausibilityDeviceUsage = 0
                        Exit Function
                    End If

                    If CDbl(DaysUsage(3, DeviceUsage)) < 0 Or CDbl(DaysUsage(3, DeviceUsage)) > 59 Then
                        PlausibilityDeviceUsage = 0
                        Exit Function
                    End If

                    If CDbl(DaysUsage(4, DeviceUsage)) < 0 Or CDbl(DaysUsage(4, DeviceUsage)) > 59 Then
                        PlausibilityDeviceUsage = 0
                        Exit Function
                    End If
                Next DeviceUsage

                TherapyData = 1
                PlausibilityDeviceUsage = 1

            Else

                TherapyData = 0
                PlausibilityDeviceUsage = 0

            End If
        Catch ex As Exception
            PlausibilityDeviceUsage = 0
            If Debugvar = True Then Call ErrorMessage("PlausibilityDeviceUsage, " & ex.ToString, "AutoTREND")
        End Try
    End Function

    ''' <summary>
    ''' Reads the parameter block and splits byte 16 into bits, least significant first. The result
    ''' is 2 when bit 4 is set, 0 when it is clear, and -1 when the read fails or throws. Byte 16 =
    ''' 16 gives 2, and byte 16 = 15 gives 0. WriteDeviceParameters reads the same bit as
    ''' BlowerState.
    ''' </summary>
    Overridable Function CheckDevicePower() As Integer
        Dim RequestState As Integer
        Dim BitWiseArray(7) As Byte
        Dim i As Integer
        Dim BitWise As Integer
        Dim ParameterData() As Byte
        Try

            RequestState = DeviceModel.getInstance.PortCommunication.ReadData(CommandTypes.READ_DEVICEPARAMETER, Bound + 1)

            ParameterData = DeviceModel.getInstance.PortCommunication.Data

            If RequestState = 0 Then

                For i = 0 To 7
                    BitWiseArray(i) = ParameterData(16) Mod 2
                    ParameterData(16) = ParameterData(16) \ 2
                Next i

                If BitWiseArray(4) = 1 Then

                    CheckDevicePower = 2

                Else

                    CheckDevicePower = 0

                End If

            Else

                CheckDevicePower = -1

            End If
            Exit Function
        Catch ex As Exception
            CheckDevicePower = -1
            If Debugvar = True Then Call ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Decodes a raw parameter block into DevicePara and finally makes every decoded value the
    ''' Saved baseline. Time, date and alarm-clock bytes are BCD, and most counters are two bytes
    ''' with the high byte first.
    ''' </summary>
    Overridable Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)
        Dim i As Integer
        Dim BitWiseArray(7) As Byte
        Dim BitWise As Byte
        Dim Break As String
        Dim DString As String
        Dim Byte1 As Long
        Dim ParameterData() As Byte
        Try

            ParameterData = ParameterRawData

            ' Hex then CInt reads a BCD byte: 0x59 becomes "59" and then 59. A nibble above 9, as
            ' in 0x5A, makes CInt throw. The Catch then skips all remaining fields and the Saved
            ' update.
            DevicePara(ParaNames.TimeMinute).Value = CInt(Hex(ParameterData(32)))

            DevicePara(ParaNames.TimeHour).Value = CInt(Hex(ParameterData(31)))

            DevicePara(ParaNames.WeekDay).Value = CInt(Hex(ParameterData(33)))

            DevicePara(ParaNames.DateDay).Value = CInt(Hex(ParameterData(34)))

            DevicePara(ParaNames.DateMonth).Value = CInt(Hex(ParameterData(35)))

            DevicePara(ParaNames.DateYear).Value = CInt(Hex(ParameterData(36)))

            prFrmTimesCounters.TotalSecondCounter = 0

            DeviceModel.getInstance.CurrentDevice.updateTime()

            ' The clock timer is started only when Online. The displayed time itself is refreshed
            ' every time.
            If Online Then prFrmTimesCounters.TimerNow.Enabled = True

            ' High byte first: bytes 1 and 44 give 1*256 + 44 = 300.
            DevicePara(ParaNames.FilterTime).Value = ParameterData(1) + ParameterData(0) * 256

            DevicePara(ParaNames.BlowerTime).Value = ParameterData(3) + ParameterData(2) * 256

            DevicePara(ParaNames.StandByTime).Value = ParameterData(5) + ParameterData(4) * 256

            DevicePara(ParaNames.TherapyTime).Value = ParameterData(7) + ParameterData(6) * 256

            DevicePara(ParaNames.StandByRealTime).Value = ParameterData(13) + ParameterData(12) * 256

            DevicePara(ParaNames.BlowerRealTime).Value = ParameterData(15) + ParameterData(14) * 256

            ' Byte 16 holds eight flags, least significant first. Bit 1 is inverted into
            ' MaskAlarmState, so a set bit means the state is 0. A value of 17 sets AutoState and
            ' BlowerState, and leaves MaskAlarmState at 1.
            BitWise = ParameterData(16)

            For i = 0 To 7
                BitWiseArray(i) = BitWise Mod 2
                BitWise = BitWise \ 2
            Next i

            DevicePara(ParaNames.AutoState).Value = BitWiseArray(0)

            DevicePara(ParaNames.MaskAlarmState).Value = 1 - BitWiseArray(1)

            DevicePara(ParaNames.LCD).Value = BitWiseArray(2)

            DevicePara(ParaNames.AlarmClockState).Value = BitWiseArray(3)

            DevicePara(ParaNames.BlowerState).Value = BitWiseArray(4)

            DevicePara(ParaNames.SoftStartState).Value = BitWiseArray(5)

            DevicePara(ParaNames.DisplayAccuracy).Value = BitWiseArray(6)

            DevicePara(ParaNames.HeatingState).Value = BitWiseArray(7)

            DevicePara(ParaNames.PressureInsp).Value = ParameterData(17)

            DevicePara(ParaNames.SoftStartTime).Value = ParameterData(18)

            DevicePara(ParaNames.MaskTestTime).Value = ParameterData(19)

            ' The raw byte is halved: 20 gives 10, and 21 gives 10.5.
            DevicePara(ParaNames.MaskAlarmTime).Value = ParameterData(20) / 2

            DevicePara(ParaNames.BlockGate).Value = ParameterData(21)

            DevicePara(ParaNames.PressureExsp).Value = ParameterData(22)

            ' Only bits 4 to 7 of byte 23 are used.
            BitWise = ParameterData(23)

            For i = 0 To 7
                BitWiseArray(i) = BitWise Mod 2
                BitWise = BitWise \ 2
            Next i

            DevicePara(ParaNames.BlockTMode).Value = BitWiseArray(4)

            DevicePara(ParaNames.MenuType).Value = BitWiseArray(5)

            DevicePara(ParaNames.MenuScroll).Value = BitWiseArray(6)

            DevicePara(ParaNames.IsBiLevel).Value = BitWiseArray(7)

            ' TxtOffset is read low byte first, unlike the counters. Language depends only on byte
            ' 24: 242 gives 0, 248 gives 1, and any other value leaves Language as it was.
            DevicePara(ParaNames.TxtOffset).Value = ParameterData(24) + ParameterData(25) * 256

            If ParameterData(24) = 242 Then

                DevicePara(ParaNames.Language).Value = 0

            ElseIf ParameterData(24) = 248 Then

                DevicePara(ParaNames.Language).Value = 1

            End If

            DevicePara(ParaNames.AlarmClockHour).Value = CInt(Hex(ParameterData(26)))

            DevicePara(ParaNames.AlarmClockMinute).Value = CInt(Hex(ParameterData(27)))

            DevicePara(ParaNames.Frequency).Value = ParameterData(37)

            DevicePara(ParaNames.InspirationPerCent).Value = ParameterData(38)

            DevicePara(ParaNames.MaskAlarmPress).Value = ParameterData(39)

            ' A stored pressure of 0 is read as a switched-off alarm, and the pressure becomes 30.
            ' Any nonzero pressure sets the state to 1. In both cases this overrides the state
            ' decoded from bit 1 above.
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then

                DevicePara(ParaNames.MaskAlarmState).Value = 0

                DevicePara(ParaNames.MaskAlarmPress).Value = 30

            Else

                DevicePara(ParaNames.MaskAlarmState).Value = 1

            End If

            DevicePara(ParaNames.AlarmClockSlumber).Value = ParameterData(40)

            ' The byte 255 is read as unset, so the parameter takes its Def. The same rule applies
            ' to DelayTime below.
            If ParameterData(41) = 255 Then

                DevicePara(ParaNames.Trigger).Value = DevicePara(ParaNames.Trigger).Def

            Else

                DevicePara(ParaNames.Trigger).Value = ParameterData(41)

            End If

            Call initializeCIParameter(ParaNames.MenuTypeChangeBlocked, ParameterData)

            If ParameterData(44) = 255 Then

                DevicePara(ParaNames.DelayTime).Value = DevicePara(ParaNames.DelayTime).Def

            Else

                DevicePara(ParaNames.DelayTime).Value = ParameterData(44)

            End If

            DevicePara(ParaNames.FilterCycle).Value = ParameterData(46) + ParameterData(45) * 256

            DevicePara(ParaNames.BlowerCycle).Value = ParameterData(48) + ParameterData(47) * 256

            DevicePara(ParaNames.StandByCycle).Value = ParameterData(50) + ParameterData(49) * 256

            ' Mode is always 0 after decoding, whatever the block holds.
            DevicePara(ParaNames.Mode).Value = 0

            ' Zero bytes (no PIN set) are no characters, as the PIN box shows and saves them.
            DevicePara(ParaNames.PinCode).Value = (Chr(ParameterData(52)) & Chr(ParameterData(53)) & Chr(ParameterData(54)) & Chr(ParameterData(55))).TrimEnd(vbNullChar)

            ' The serial number is all 8 bytes, 56 to 63. Zero bytes are kept as characters,
            ' unlike the PIN.
            DevicePara(ParaNames.SerialNumber).Value = ""

            For i = 56 To 63

                DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & Chr(ParameterData(i))

            Next i

            DevicePara(ParaNames.IntroText).Value = ""

            ' The welcome text is bytes 64 to 95. It reverses the character mapping that
            ' MELODY2.WriteParaSend applies, for example turning 132 back into 228. Zero bytes are
            ' kept.
            For i = 64 To 95

                Select Case ParameterData(i)

                    Case 132
                        DString = Chr(228)

                    Case 142
                        DString = Chr(196)

                    Case 129
                        DString = Chr(252)

                    Case 154
                        DString = Chr(220)

                    Case 148
                        DString = Chr(246)

                    Case 153
                        DString = Chr(214)

                    Case 224
                        DString = Chr(223)

                    Case Else
                        DString = Chr(ParameterData(i))

                End Select

                DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & DString

            Next i

            Break = ""

            If InStr(DevicePara(ParaNames.IntroText).Value, Break, CompareMethod.Text) > 0 Then

                DevicePara(ParaNames.IntroText).Value = Replace(DevicePara(ParaNames.IntroText).Value, Break, "CarePartner")

            End If

            DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value

            ' Saved now equals Value for every parameter, so later changes are detected against
            ' the decoded device data.
            For i = 0 To UBound(DevicePara)

                DevicePara(i).Saved = DevicePara(i).Value

            Next i

        Catch ex As Exception
            If Debugvar = True Then Call ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Performs no device read. It clears PatientData and always returns 2.
    ''' </summary>
    Overridable Function ReadPatientData() As Integer

        PatientData = Nothing

        ReadPatientData = 2

    End Function

#End Region

    ''' <summary>
    ''' CMD is ignored. Each call returns a new three-byte array with the same fixed bytes.
    ''' </summary>
    Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()

        Dim ReadCommand(2) As Byte
        Try
            ReadCommand(0) = &H3D
            ReadCommand(1) = &H34
            ReadCommand(2) = &H2E

            GetBlockNumber = ReadCommand
        Catch ex As Exception
            If Debugvar = True Then Call ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function
    ''' <summary>
    ''' The buffer is reallocated with indexes 0 to max, so it holds max + 1 zero bytes and its old
    ''' contents are gone. A max of 79 gives 80 bytes. The function never assigns a return value.
    ''' </summary>
    Overridable Function IniParaSend(ByVal max As Integer)
        Dim i As Long
        Try
            ReDim ParaSend(0 To max)
        Catch ex As Exception
            If Debugvar Then Call ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

End Class
