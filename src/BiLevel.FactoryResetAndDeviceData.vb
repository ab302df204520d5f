Imports System.IO.Ports
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports ObdeRa.common.ResourceTools
Imports ObdeRa.common
Partial Public Class BiLevel
    Inherits Device

    ''' <summary>
    ''' Only ParaIndex 263, which is PatientPara(7), is handled; any other index does nothing. The
    ''' date is packed as day + month * 256 + year * 65536. For example, 2000-03-15 gives 15 + 768 +
    ''' 131072000 = 131072783, which is the same layout that WriteValuesOfView(FrmPatient) unpacks.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As DateTime)
        Dim PValue As Integer

        ' Indices below 256 are ignored. From 256 up, the index addresses PatientPara at ParaIndex
        ' - 256.
        If ParaIndex >= 256 Then
            Select Case ParaIndex - 256
                Case 7
                    PValue = dValue.Day + dValue.Month * 256 + dValue.Year * 65536
                    ' Changed is set against the last saved value, not the previous Value, so
                    ' re-entering the saved date clears the flag again.
                    If PatientPara(ParaIndex - 256).Saved = PValue Then
                        PatientPara(ParaIndex - 256).Changed = 0
                    Else
                        PatientPara(ParaIndex - 256).Changed = 1
                    End If
                    PatientPara(ParaIndex - 256).Value = PValue
            End Select
        End If
    End Function

    ''' <summary>
    ''' Sends a one-byte command and then loads a block with LoadBlock(0, 9). Results 0 and 100 both
    ''' count as success, and the received Data becomes CurrentValuesShort. Any other result, or an
    ''' exception, returns False and leaves CurrentValuesShort unchanged.
    ''' </summary>
    Public Function GetShortRealtimeData() As Boolean
        Dim response As Long
        Dim ret As Boolean
        Dim cmd() As Byte
        Try
            Dim tempdata(0) As Byte
            ' Data is reset to a one-byte buffer and the input buffer is flushed, so bytes left
            ' over from an earlier exchange are not taken as this reply.
            devicelog.DeviceModel.getInstance().PortCommunication.Data = tempdata
            devicelog.DeviceModel.getInstance().PortCommunication.ClearInputBuffer()
            ReDim cmd(0)
            cmd(0) = &H70

            devicelog.DeviceModel.getInstance().PortCommunication.write(cmd)
            response = devicelog.DeviceModel.getInstance().PortCommunication.LoadBlock(0, 9)

            If response = 0 Or response = 100 Then

                ret = True
                ReDim CurrentValuesShort(0)
                CurrentValuesShort = devicelog.DeviceModel.getInstance().PortCommunication.Data
            Else
                ret = False
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetShortRealTimeData, " + ex.ToString(), "BiLevel.vb")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Runs the factory reset in a fixed order. It clears device memory, sets factory parameters to
    ''' their defaults, builds and writes the ParaSend block, reads the parameter block back and
    ''' decodes it, and then checks that every reset parameter really arrived. Each failure before
    ''' the read-back exits without refreshing any view.
    ''' </summary>
    Public Overridable Function DeleteFactory()

        Dim CD_Code As Integer
        Dim response As Integer
        Dim ModeFlag As Boolean = False
        Dim HandleFlag As Boolean = False
        Try
            ' If the memory delete fails, nothing is sent and no progress text is changed.
            If Not prDeviceHandle.DeleteMemory() Then Exit Function
            Dim text As String = getResourceString(PRFrmMain.IniLng, 36, "Data Export")
            ChangeProgressCaption(text)
            Dim comment As String = getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(comment)

            Dim i As Integer
            ' Only parameters flagged Factory are touched. Each one is set to Def and marked
            ' Changed, so the check after the read-back knows which ones to verify.
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Factory Then
                    DevicePara(i).Changed = 1
                    DevicePara(i).Value = DevicePara(i).Def
                End If
            Next

            ' IniParaSend(79) re-creates ParaSend with 80 zeroed bytes, and WriteParaSend then
            ' fills it from the current DevicePara values, including the defaults just set.
            IniParaSend(79)
            WriteParaSend()
            'write new settings into device (without progress bar)

            For i = 0 To 79
                ' The 80 bytes are mirrored into DeviceParameterData at offsets 16 to 95, so the
                ' local copy matches what is being sent before WriteServiceParaSend runs.
                DeviceParameterData(i + 16) = ParaSend(i)
            Next
            WriteServiceParaSend()
            System.Threading.Thread.Sleep(3000)

            ' A non-zero result is a write error. Its code is shown and the method exits before
            ' any read-back, so DevicePara keeps the defaults, still marked Changed.
            response = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(65, ParaSend)
            Dim loadindata As Boolean = False
            If response <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & response & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Exit Function
            End If
            System.Threading.Thread.Sleep(1000)


            comment = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(comment)

            ' Block 97 is read back with Bound + 1 bytes. loadindata is never set to True, so
            ' every non-zero code shows error 1070 and aborts.
            CD_Code = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(97, Bound + 1)
            If CD_Code <> 0 Then
                If loadindata = False Then  ' Abbruch
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                Exit Function
            Else
                DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data   'Geräte-Parameterdaten auslesen
                ' WriteDeviceParameters overwrites Value and Saved from the device bytes but
                ' leaves Changed alone. That is why the flags set before the write still mark
                ' which parameters must be compared below.
                WriteDeviceParameters(99, devicelog.DeviceModel.getInstance().PortCommunication.Data)
            End If

            ' A failed plausibility check only warns with 1060; the comparison and view refresh
            ' still run.
            If Not PlausibilityPara() Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If


            ' A factory parameter still marked Changed counts as reset only if its read-back Value
            ' equals Def; its flag is then cleared. Any mismatch keeps the flag and raises warning
            ' 1080 once after the loop. FilterTime is always skipped.
            Dim changedParameter As Boolean = False
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Changed = 1 And DevicePara(i).Factory And Not i = ParaNames.FilterTime Then

                    If DevicePara(i).Value = DevicePara(i).Def And Not i = ParaNames.FilterTime Then


                        ' HandleFlag and ModeFlag tell updateCurrentDeviceData that the serial
                        ' number or the mode came back at its default, so it can refresh those
                        ' parts of the main form.
                        If i = ParaNames.SerialNumber Then HandleFlag = True
                        If i = ParaNames.SerialNumber Then HandleFlag = True

                        If i = ParaNames.Mode Then
                            ModeFlag = True
                        End If
                        DevicePara(i).Changed = 0

                        Continue For
                    End If
                    changedParameter = True
                    DevicePara(i).Changed = 1

                End If
            Next

            If changedParameter Then MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            ' The main form and the three views are refreshed even when warning 1060 or 1080 was
            ' shown.
            PRFrmMain.updateCurrentDeviceData(HandleFlag, ModeFlag)
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)


        Catch ex As Exception
            ' Any exception is logged and shown. Parameters already written to the device are not
            ' rolled back.
            log.Error("error, while tried to delete memory and send factory settings", ex)
            MsgBox(ex.Message & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
        End Try

    End Function


    'Return values: 0: device is off, 2: device is on, -1: couldn't determine the state
    Public Overridable Function CheckDevicePower() As Integer
        ' Reads parameter block 97 after a one-second wait and splits byte 16 into bits, least
        ' significant first, using cmd as the bit array. Bit 4 is the same bit that
        ' WriteDeviceParameters stores as BlowerState. For example, byte 16 = 16 gives cmd(4) = 1,
        ' so the result is 2.
        Dim cmd(7) As Byte
        Dim j As Integer
        Dim i As Integer


        Dim parameterstate As Integer
        Dim ParaData() As Byte
        Try
            System.Threading.Thread.Sleep(1000)
            ' Any non-zero read code, like an exception, gives -1.
            j = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(97, Bound + 1)
            ParaData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            If j = 0 Then
                For i = 0 To 7
                    cmd(i) = ParaData(16) Mod 2
                    ' Byte 16 of the received buffer is divided down to 0 in place, so later code
                    ' must not read it from this buffer.
                    ParaData(16) = ParaData(16) \ 2
                Next
                If cmd(4) = 1 Then
                    parameterstate = 2     'Gerät ist an
                Else
                    parameterstate = 0    'Gerät ist aus
                End If
            Else
                parameterstate = -1
            End If

        Catch ex As Exception
            parameterstate = -1
            If Debugvar Then ErrorMessage("CheckDevicePower, " + ex.ToString(), "AutoTREND.vb")
        End Try

        Return parameterstate

    End Function

    ''' <summary>
    ''' Decodes the raw parameter block into DevicePara by fixed byte offsets and then copies every
    ''' Value into Saved, so the device state becomes the baseline for later change detection.
    ''' Changed flags are not touched. An exception part-way leaves the fields before it updated and
    ''' Saved not synced.
    ''' </summary>
    Public Overridable Function WriteDeviceParameters(ByVal werks As Integer,
        ByVal ParameterRawData() As Byte)

        Dim b(7) As Byte, i As Integer
        Dim DeviceParaData() As Byte

        Dim DeviceIDStr As String, DeviceIDPosition As Integer, substr As String
        Try
            DeviceParaData = ParameterRawData 'geräteparameter
            ' Clock fields are packed decimal: Hex turns byte 0x59 into "59" and CInt gives 59. A
            ' byte with a digit above 9 makes CInt throw, which jumps to the Catch.
            DevicePara(ParaNames.TimeMinute).Value = CInt(Hex(DeviceParaData(32)))
            DevicePara(ParaNames.TimeHour).Value = CInt(Hex(DeviceParaData(31)))
            DevicePara(ParaNames.WeekDay).Value = CInt(Hex(DeviceParaData(33)))
            DevicePara(ParaNames.DateDay).Value = CInt(Hex(DeviceParaData(34)))
            DevicePara(ParaNames.DateMonth).Value = CInt(Hex(DeviceParaData(35)))
            DevicePara(ParaNames.DateYear).Value = CInt(Hex(DeviceParaData(36)))
            'Therapielaufzeit
            prFrmTimesCounters.TotalSecondCounter = 0
            ' The time counter is zeroed before updateTime, and the running timer is only enabled
            ' while Online.
            devicelog.DeviceModel.getInstance().CurrentDevice.updateTime()
            If Online Then prFrmTimesCounters.TimerNow.Enabled = True
            ' The counters are 16-bit values with the high byte first. For example, bytes 0 and 1
            ' = 1, 44 give 44 + 256 = 300.
            DevicePara(ParaNames.FilterTime).Value = DeviceParaData(1) + DeviceParaData(0) * 256
            DevicePara(ParaNames.BlowerTime).Value = DeviceParaData(3) + DeviceParaData(2) * 256
            DevicePara(ParaNames.StandByTime).Value = DeviceParaData(5) + DeviceParaData(4) * 256
            DevicePara(ParaNames.TherapyTime).Value = DeviceParaData(7) + DeviceParaData(6) * 256
            DevicePara(ParaNames.StandByRealTime).Value = DeviceParaData(13) + DeviceParaData(12) * 256
            DevicePara(ParaNames.BlowerRealTime).Value = DeviceParaData(15) + DeviceParaData(14) * 256
            '1/4 AutoTrend

            Dim hexvalue As Byte

            ' Byte 16 is split least significant bit first into b(0) to b(7), one flag per bit.
            ' MaskAlarmState stores the inverse of its bit.
            hexvalue = DeviceParaData(16)
            For i = 0 To 7
                b(i) = hexvalue Mod 2
                hexvalue = hexvalue \ 2
            Next
            DevicePara(ParaNames.AutoState).Value = b(0)
            DevicePara(ParaNames.MaskAlarmState).Value = 1 - b(1)
            DevicePara(ParaNames.LCD).Value = b(2)
            DevicePara(ParaNames.AlarmClockState).Value = b(3)
            DevicePara(ParaNames.BlowerState).Value = b(4)
            DevicePara(ParaNames.SoftStartState).Value = b(5)
            DevicePara(ParaNames.DisplayAccuracy).Value = b(6)
            DevicePara(ParaNames.HeatingState).Value = b(7)
            If devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.BILEVELST25.ID Then
                ' Only BILEVELST25 converts pressures through getVisiblePressure and divides by
                ' 10; every other device keeps the raw byte.
                DevicePara(ParaNames.PressureInsp).Value = (devicedef.CIRealtimeData.getVisiblePressure(DeviceParaData(17)) / 10.0)  'druck
                DevicePara(ParaNames.PressureExsp).Value = (devicedef.CIRealtimeData.getVisiblePressure(DeviceParaData(22)) / 10.0)
            Else
                DevicePara(ParaNames.PressureInsp).Value = DeviceParaData(17)  'druck
                DevicePara(ParaNames.PressureExsp).Value = DeviceParaData(22)
            End If

            DevicePara(ParaNames.SoftStartTime).Value = DeviceParaData(18)
            DevicePara(ParaNames.MaskTestTime).Value = DeviceParaData(19)
            ' MaskAlarmTime is stored in half units, so a byte of 15 becomes 7.5.
            DevicePara(ParaNames.MaskAlarmTime).Value = DeviceParaData(20) / 2.0
            DevicePara(ParaNames.BlockGate).Value = DeviceParaData(21)
            '3/4 Autotrend
            hexvalue = DeviceParaData(23)
            For i = 0 To 7
                b(i) = hexvalue Mod 2
                hexvalue = hexvalue \ 2
            Next
            ' The low nibble of byte 23 gives SlopeInsp (0 to 15); bits 4 to 7 are single flags.
            DevicePara(ParaNames.SlopeInsp).Value = b(0) + b(1) * 2 + b(2) * 4 + b(3) * 8
            DevicePara(ParaNames.BlockTMode).Value = b(4)
            DevicePara(ParaNames.MenuType).Value = b(5)
            DevicePara(ParaNames.MenuScroll).Value = b(6)
            DevicePara(ParaNames.IsBiLevel).Value = b(7)
            ' Unlike the counters, TxtOffset takes byte 24 as the low byte. Language is only set
            ' for byte 24 values 242 or 248 and otherwise keeps its previous value.
            DevicePara(ParaNames.TxtOffset).Value = DeviceParaData(24) + DeviceParaData(25) * 256
            If DeviceParaData(24) = 242 Then
                DevicePara(ParaNames.Language).Value = 0
            ElseIf DeviceParaData(24) = 248 Then
                DevicePara(ParaNames.Language).Value = 1
            End If

            ' Hex without CInt stores the alarm clock fields as text, e.g. byte 0x07 gives "7".
            DevicePara(ParaNames.AlarmClockHour).Value = Hex(DeviceParaData(26))
            DevicePara(ParaNames.AlarmClockMinute).Value = Hex(DeviceParaData(27))

            DevicePara(ParaNames.Frequency).Value = DeviceParaData(37)
            DevicePara(ParaNames.InspirationPerCent).Value = DeviceParaData(38)
            DevicePara(ParaNames.MaskAlarmPress).Value = DeviceParaData(39)
            DevicePara(ParaNames.AlarmClockSlumber).Value = DeviceParaData(40)
            'autotrend 4
            If DeviceParaData(41) < DevicePara(ParaNames.Trigger).Min Or _
                DeviceParaData(41) > DevicePara(ParaNames.Trigger).Max Then
                ' A Trigger byte outside Min to Max falls back to Def instead of being stored.
                DevicePara(ParaNames.Trigger).Value = DevicePara(ParaNames.Trigger).Def
            Else
                DevicePara(ParaNames.Trigger).Value = DeviceParaData(41)
            End If

            initializeCIParameter(ParaNames.MenuTypeChangeBlocked, DeviceParaData)
            If DeviceParaData(44) = 255 Then
                ' A byte of 255 means no delay is stored, so the default is used.
                DevicePara(ParaNames.DelayTime).Value = DevicePara(ParaNames.DelayTime).Def
            Else
                DevicePara(ParaNames.DelayTime).Value = DeviceParaData(44)
            End If
            DevicePara(ParaNames.FilterCycle).Value = DeviceParaData(46) + DeviceParaData(45) * 256
            DevicePara(ParaNames.BlowerCycle).Value = DeviceParaData(48) + DeviceParaData(47) * 256
            DevicePara(ParaNames.StandByCycle).Value = DeviceParaData(50) + DeviceParaData(49) * 256
            'autotrend 5
            hexvalue = DeviceParaData(51)
            For i = 0 To 7
                b(i) = hexvalue Mod 2
                hexvalue = hexvalue \ 2
            Next
            DevicePara(ParaNames.SlopeExsp).Value = b(0) + b(1) * 2 + b(2) * 4 + b(3) * 8

            ' Bits 5 and 6 of byte 51 pick the mode. Both clear gives BIPAPS; bit 5 set gives
            ' BIPAPST whatever bit 6 is; only bit 6 set gives BIPAPT.
            If b(5) = 0 And b(6) = 0 Then
                DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value
            ElseIf b(5) = 1 Then
                DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value
            Else
                DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value
            End If
            ' The PIN is built from the four bytes 52 to 55, each taken as one character.
            DevicePara(ParaNames.PinCode).Value = Chr(DeviceParaData(52)) &
                Chr(DeviceParaData(53)) & Chr(DeviceParaData(54)) & Chr(DeviceParaData(55))


            'seriennummer

            DevicePara(ParaNames.SerialNumber).Value = ""
            ' The serial number is the eight bytes 56 to 63, one character each, with no trimming.
            For i = 56 To 56 + 7
                DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value &
                    Chr(DeviceParaData(i))
            Next

            'device text
            DevicePara(ParaNames.IntroText).Value = ""
            ' The intro text is the 32 bytes 64 to 95. Seven byte values are swapped for other
            ' characters; every other byte passes straight through Chr.
            For i = 64 To 64 + 31
                Select Case DeviceParaData(i)
                    Case 132
                        substr = Chr(228)
                    Case 142
                        substr = Chr(196)
                    Case 129
                        substr = Chr(252)
                    Case 154
                        substr = Chr(220)
                    Case 148
                        substr = Chr(246)
                    Case 153
                        substr = Chr(214)
                    Case 224
                        substr = Chr(223)
                    Case Else
                        substr = Chr(DeviceParaData(i))
                End Select
                DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value &
                substr
            Next
            DeviceIDStr = ""
            DeviceIDPosition = InStr(DevicePara(ParaNames.IntroText).Value, DeviceIDStr, CompareMethod.Text)
            If DeviceIDPosition > 0 Then
                DevicePara(ParaNames.IntroText).Value = Replace(DevicePara(ParaNames.IntroText).Value,
                    DeviceIDStr, "SydaRia", 1, -1)
            End If
            DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value

            ' Every parameter's Saved now equals its Value, so nothing read here counts as a
            ' pending change.
            For i = 0 To UBound(DevicePara)
                DevicePara(i).Saved = DevicePara(i).Value
            Next

        Catch ex As Exception
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " + ex.ToString(),
                "AutoTREND.vb")
        End Try
    End Function


    ''' <summary>
    ''' No data is read: PatientData is cleared and the result is always 2.
    ''' </summary>
    Public Overridable Function ReadPatientData() As Integer
        PatientData = Nothing

        Return 2
    End Function

    ''' <summary>
    ''' The CMD argument is ignored; the same three bytes are returned on every call.
    ''' </summary>
    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Dim BlockNumber(2) As Byte
        Try
            BlockNumber(0) = &H3D
            BlockNumber(1) = &H34
            BlockNumber(2) = &H2E

            Return BlockNumber
        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetBlockNumber, " + ex.ToString(), "AutoTREND.vb")
        End Try
    End Function


    ''' <summary>
    ''' ReDim without Preserve gives max + 1 zeroed bytes and drops any earlier contents, so
    ''' IniParaSend(79) yields indices 0 to 79.
    ''' </summary>
    Public Overridable Function IniParaSend(ByVal max As Integer)
        Try
            ReDim ParaSend(max)
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniParaSend, " + ex.ToString(), "AutoTREND.vb")
        End Try
    End Function

End Class
