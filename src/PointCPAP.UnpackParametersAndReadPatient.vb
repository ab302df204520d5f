' Unpacks the device's raw parameter block into the Device.DevicePara entries, checks the patient
' parameters against their limits, and fetches the patient data block from the port.
' ReadPatientData sends command 112, checks that the reply is long enough, and keeps it as
' PatientData. It then passes the reply to WritePatientData twice, runs PlausibilityPatientPara
' and refreshes the patient view. WriteDeviceParameters reads fixed byte offsets, joining
' multi-byte values with the low byte first. Its last step copies every parameter's Value into
' Saved.
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports System


Partial Public Class PointCPAP
    Inherits ObdeRa.MonoLevel

    ''' <summary>
    ''' Each field is taken from a fixed offset in ParameterRawData, up to index 186, so the block
    ''' needs at least 187 bytes. A shorter block throws, and the Catch only reports the error when
    ''' Debugvar is set. The fields assigned before the failure keep their new values, and the final
    ''' Value-to-Saved copy is skipped. When werks is 99, the operating counters, service times and
    ''' intro text are not read and keep their previous values. Offsets 0 and 4 are not read.
    ''' </summary>
    Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As System.Byte)

        Try

            Dim x As Integer
            Dim i As Integer
            Dim data() As Byte
            Dim Ccode As String

            ' data refers to the caller's array, so the caller must not change it while this
            ' method runs.
            data = ParameterRawData
            Device.DevicePara(ParaNames.TimeSecond).Value = data(1)
            Device.DevicePara(ParaNames.TimeMinute).Value = data(2)
            Device.DevicePara(ParaNames.TimeHour).Value = data(3)

            Device.DevicePara(ParaNames.DateDay).Value = data(5)
            Device.DevicePara(ParaNames.DateMonth).Value = data(6)
            Device.DevicePara(ParaNames.DateYear).Value = data(7)

            ' The seconds counter is reset only after the clock fields have been loaded, so the
            ' counting restarts from the device time just read.
            prFrmTimesCounters.TotalSecondCounter = 0

            ' updateTime runs after all six date and time parameters are set, so it sees a
            ' complete time stamp from this block.
            devicelog.DeviceModel.getInstance.CurrentDevice.updateTime()

            ' The timer is restarted only when a device is online, so offline loading leaves it as
            ' it was.
            If Online = True Then
                prFrmTimesCounters.TimerNow.Enabled = True
            End If

            Device.DevicePara(ParaNames.Language).Value = data(8)
            Device.DevicePara(ParaNames.Mode).Value = data(9)
            Device.DevicePara(ParaNames.AutoState).Value = data(10)

            'maximal 5 Minuten durch den Aerzte-P-Designer einstellbar
            'Sicherheitsabfrage kann also entfallen
            Device.DevicePara(ParaNames.MaskTestTime).Value = data(11)

            Device.DevicePara(ParaNames.SoftStartTime).Value = data(12)
            Device.DevicePara(ParaNames.HeatingStep).Value = data(13)
            Device.DevicePara(ParaNames.LCD).Value = (data(14))
            Device.DevicePara(ParaNames.BlowerState).Value = data(15)
            Device.DevicePara(ParaNames.DisplayIntro).Value = data(16)
            Device.DevicePara(ParaNames.DisplaySWVersion).Value = data(17)
            Device.DevicePara(ParaNames.DisplayTherapy).Value = data(18)
            Device.DevicePara(ParaNames.EEPROMStorage).Value = data(19)
            Device.DevicePara(ParaNames.DisplayParameter).Value = data(20)

            Device.DevicePara(ParaNames.AutoTime).Value = data(21)
            ' AutoTime is capped at 10, so a stored 25 becomes 10. There is no lower bound.
            If Device.DevicePara(ParaNames.AutoTime).Value > 10 Then Device.DevicePara(ParaNames.AutoTime).Value = 10

            Device.DevicePara(ParaNames.MaskAlarmTime).Value = data(22)
            Device.DevicePara(ParaNames.AlarmClockSlumber).Value = data(23)
            Device.DevicePara(ParaNames.PressStep).Value = data(24)
            ' Two-byte values store the high byte at the higher offset. For example, data(25)=244
            ' and data(26)=1 give 1*256+244 = 500.
            Device.DevicePara(ParaNames.PressCPAP).Value = data(26)
            Device.DevicePara(ParaNames.PressCPAP).Value = Device.DevicePara(ParaNames.PressCPAP).Value * 256 + data(25)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = data(28)
            Device.DevicePara(ParaNames.SoftPressCPAP).Value = Device.DevicePara(ParaNames.SoftPressCPAP).Value * 256 + data(27)

            ' The PIN fields are decoded by DeviceParameters from the whole block rather than from
            ' fixed offsets here.
            Device.DevicePara(ParaNames.PinState).Value = DeviceParameters.getPinState(data)
            Device.DevicePara(ParaNames.PinCode).Value = DeviceParameters.getPinCode(data)

            ' One byte holds two fields: the top bit gives the alarm-clock state and the low seven
            ' bits give the minute. For example, 158 gives state 1 and minute 30.
            Device.DevicePara(ParaNames.AlarmClockState).Value = data(39) \ 128
            Device.DevicePara(ParaNames.AlarmClockMinute).Value = data(39) Mod 128
            Device.DevicePara(ParaNames.AlarmClockHour).Value = data(40)
            Device.DevicePara(ParaNames.AutoPress).Value = data(42)
            Device.DevicePara(ParaNames.AutoPress).Value = Device.DevicePara(ParaNames.AutoPress).Value * 256 + data(41)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = data(44)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = Device.DevicePara(ParaNames.MaskAlarmPress).Value * 256 + data(43)
            ' A stored mask-alarm pressure of 0 means the alarm is off. The state becomes 0 and
            ' the pressure is replaced by 300, so the view still shows a value. Any non-zero
            ' pressure sets the state to 1.
            If Device.DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 0
                Device.DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            'ab hier keine Aerztewerte
            'StandByTime BlowerTime TherapyTime FilterTime
            'StandByCycle BlowerCycle FilterCycle
            If Not (werks = 99) Then
                ' Four-byte counters are little-endian, with weights 1, 256, 65536 and 16777216.
                ' For example, bytes 10,0,1,0 give 10 + 65536 = 65546. The larger weights are
                ' Double literals, so those products are computed as Double.
                Device.DevicePara(ParaNames.StandByTime).Value = data(45)
                x = data(46)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (x * 256)
                x = data(47)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (x * 65536.0)
                x = data(48)
                Device.DevicePara(ParaNames.StandByTime).Value = Device.DevicePara(ParaNames.StandByTime).Value + (x * 16777216.0)

                Device.DevicePara(ParaNames.BlowerTime).Value = data(49)
                x = data(50)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (x * 256)
                x = data(51)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (x * 65536.0)
                x = data(52)
                Device.DevicePara(ParaNames.BlowerTime).Value = Device.DevicePara(ParaNames.BlowerTime).Value + (x * 16777216.0)

                Device.DevicePara(ParaNames.TherapyTime).Value = data(53)
                x = data(54)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (x * 256)
                x = data(55)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (x * 65536.0)
                x = data(56)
                Device.DevicePara(ParaNames.TherapyTime).Value = Device.DevicePara(ParaNames.TherapyTime).Value + (x * 16777216.0)

                Device.DevicePara(ParaNames.FilterTime).Value = data(57)
                x = data(58)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (x * 256)
                x = data(59)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (x * 65536.0)
                x = data(60)
                Device.DevicePara(ParaNames.FilterTime).Value = Device.DevicePara(ParaNames.FilterTime).Value + (x * 16777216.0)

                Device.DevicePara(ParaNames.StandByCycle).Value = data(61)
                x = data(62)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (x * 256)
                x = data(63)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (x * 65536.0)
                x = data(64)
                Device.DevicePara(ParaNames.StandByCycle).Value = Device.DevicePara(ParaNames.StandByCycle).Value + (x * 16777216.0)
            End If

            ' BlowerCycle and FilterCycle are read whatever werks is, unlike the counters just
            ' above them.
            Device.DevicePara(ParaNames.BlowerCycle).Value = data(65)
            x = data(66)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (x * 256)
            x = data(67)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (x * 65536.0)
            x = data(68)
            Device.DevicePara(ParaNames.BlowerCycle).Value = Device.DevicePara(ParaNames.BlowerCycle).Value + (x * 16777216.0)

            Device.DevicePara(ParaNames.FilterCycle).Value = data(69)
            x = data(70)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (x * 256)
            x = data(71)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (x * 65536.0)
            x = data(72)
            Device.DevicePara(ParaNames.FilterCycle).Value = Device.DevicePara(ParaNames.FilterCycle).Value + (x * 16777216.0)

            If Not (werks = 99) Then
                ' The service times sit at offsets 145 to 152, after the intro text and serial
                ' number areas, and are skipped when werks is 99.
                Device.DevicePara(ParaNames.StandByServiceTime).Value = data(145)
                x = data(146)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (x * 256)
                x = data(147)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (x * 65536.0)
                x = data(148)
                Device.DevicePara(ParaNames.StandByServiceTime).Value = Device.DevicePara(ParaNames.StandByServiceTime).Value + (x * 16777216.0)

                Device.DevicePara(ParaNames.BlowerServiceTime).Value = data(149)
                x = data(150)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (x * 256)
                x = data(151)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (x * 65536.0)
                x = data(152)
                Device.DevicePara(ParaNames.BlowerServiceTime).Value = Device.DevicePara(ParaNames.BlowerServiceTime).Value + (x * 16777216.0)
            End If

            'not in Eprom
            Device.DevicePara(ParaNames.ExistingLanguage).Value = data(153)
            ' ExistingLanguage is a four-byte little-endian value at offsets 153 to 156, built the
            ' same way as the counters.
            x = data(154)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (x * 256)
            x = data(155)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (x * 65536.0)
            x = data(156)
            Device.DevicePara(ParaNames.ExistingLanguage).Value = Device.DevicePara(ParaNames.ExistingLanguage).Value + (x * 16777216.0)

            ' Both menu parameters are filled by initializeRCIParameter from the whole block
            ' instead of from an offset here.
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, data)
            initializeRCIParameter(ParaNames.MenuType, data)

            ' FlexLevel is a single byte at offset 158. Offset 157 is not read in this method.
            Device.DevicePara(ParaNames.FlexLevel).Value = data(158)

            'Not in EEprom
            Device.DevicePara(ParaNames.StandByRealTime).Value = data(73)
            ' The real-time counters use offsets 73 to 80 and are read even when werks is 99.
            x = data(74)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (x * 256)
            x = data(75)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (x * 65536.0)
            x = data(76)
            Device.DevicePara(ParaNames.StandByRealTime).Value = Device.DevicePara(ParaNames.StandByRealTime).Value + (x * 16777216.0)

            Device.DevicePara(ParaNames.BlowerRealTime).Value = data(77)
            x = data(78)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (x * 256)
            x = data(79)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (x * 65536.0)
            x = data(80)
            Device.DevicePara(ParaNames.BlowerRealTime).Value = Device.DevicePara(ParaNames.BlowerRealTime).Value + (x * 16777216.0)


            If Not (werks = 99) Then

                'IntroText
                'ältere Versionen hatten Länge 45, aktuelle 32
                i = 81
                ' The intro text is rebuilt from empty on each call, so text from an earlier read
                ' never remains.
                Device.DevicePara(ParaNames.IntroText).Value = ""

                ' The text is read from offsets 81 to 112, at most 32 characters. It ends early at
                ' the first byte that is 0 or 255, so a text filling all 32 bytes has no
                ' terminator.
                While i < 113 And (Not data(i) = 0) And (Not data(i) = 255)
                    Select Case data(i)

                        ' Only the listed byte codes are translated to different character codes.
                        ' Every other byte goes through Chr unchanged.
                        Case 132     'ä
                            Ccode = Chr(228)
                        Case 142     'Ä
                            Ccode = Chr(196)
                        Case 129     'ü
                            Ccode = Chr(252)
                        Case 154     'Ü
                            Ccode = Chr(220)
                        Case 148     'ö
                            Ccode = Chr(246)
                        Case 153     'Ö
                            Ccode = Chr(214)
                        Case 224     'ß
                            Ccode = Chr(223)

                        Case Else
                            Ccode = Chr(CInt(data(i)))
                    End Select
                    Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & Ccode
                    i = i + 1
                End While
                ' The intro text's Saved copy is set as soon as the text is built.
                Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value

            End If

            '**************************************************************************
            'SerialNumber
            '**************************************************************************
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            ' The serial number always has exactly 32 characters taken from offsets 113 to 144. A
            ' byte of 0 or 255 does not end the loop; it adds a blank, so unused positions become
            ' trailing spaces.
            i = 113

            While i < 145

                If ((Not (data(i) = 0)) And (Not data(i) = 255)) Then

                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(data(i))
                Else
                    Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & " "  'ohne diese Blankmarke wird die Seriennummer nicht mehr in die patmaster-Tabelle geschrieben
                End If

                i = i + 1
            End While


            ' The flex pressures and AutoPress2 use the same two-byte, high-byte-second layout as
            ' PressCPAP.
            Device.DevicePara(ParaNames.PressFlex).Value = data(160)
            Device.DevicePara(ParaNames.PressFlex).Value = Device.DevicePara(ParaNames.PressFlex).Value * 256 + data(159)
            Device.DevicePara(ParaNames.SoftPressFlex).Value = data(162)
            Device.DevicePara(ParaNames.SoftPressFlex).Value = Device.DevicePara(ParaNames.SoftPressFlex).Value * 256 + data(161)


            Device.DevicePara(ParaNames.AutoPress2).Value = data(164)
            Device.DevicePara(ParaNames.AutoPress2).Value = Device.DevicePara(ParaNames.AutoPress2).Value * 256 + data(163)



            ' PressureUnit is the highest offset read, which is why the block must reach index
            ' 186.
            Device.DevicePara(ParaNames.PressureUnit).Value = data(186)   'Für Mbar und CM H20 ändern

            ' Runs only when every earlier step succeeded. Each parameter's Saved then equals the
            ' Value just read.
            For i = 0 To UBound(Device.DevicePara) Step 1
                Device.DevicePara(i).Saved = Device.DevicePara(i).Value
            Next i


        Catch ex As Exception
            ' Errors are only shown when Debugvar is set; otherwise the failure is silent.
            If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")

        End Try

    End Function

    ''' <summary>
    ''' Corrects each Int-typed patient parameter in place and returns False if any value had to be
    ''' changed. Entries of other data types are not checked.
    ''' </summary>
    Public Function PlausibilityPatientPara() As Boolean
        Dim AllPlausible As Boolean
        Dim Was_Error As Boolean

        Dim x As Integer
        Dim c As Integer

        Try

            AllPlausible = True
            Was_Error = False

            ' UBound is read once when the loop starts. Entries of other types are passed over.
            For x = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(x).DataTyp = DataTypes.Int Then

                    ' A value outside Min to Max is replaced by the default Def rather than
                    ' clamped to the nearest limit.
                    If Device.PatientPara(x).Value < Device.PatientPara(x).Min Then
                        Device.PatientPara(x).Value = Device.PatientPara(x).Def
                        Was_Error = True
                    End If
                    If Device.PatientPara(x).Value > Device.PatientPara(x).Max Then
                        Device.PatientPara(x).Value = Device.PatientPara(x).Def
                        Was_Error = True
                    End If

                    ' A value that is not a multiple of VStep is rounded down by integer division.
                    ' For example, Value 47 with VStep 5 gives c = 9 and a new value of 45. A
                    ' negative value is rounded toward zero.
                    If Device.PatientPara(x).Value Mod Device.PatientPara(x).VStep <> 0 Then
                        c = Device.PatientPara(x).Value \ Device.PatientPara(x).VStep
                        Device.PatientPara(x).Value = Device.PatientPara(x).VStep * c
                        Was_Error = True
                    End If

                    If Was_Error Then
                        ' Stepping x back makes the loop revisit the same entry, so a replaced or
                        ' rounded value is checked again. The flag is cleared so the next check
                        ' starts fresh.
                        x = x - 1
                        AllPlausible = False
                        Was_Error = False
                    End If

                End If
            Next x

        Catch ex As Exception
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString, "AutoTREND.vb")

        End Try

        ' If an exception stops the loop, the result reflects only the entries checked before it.
        Return AllPlausible
    End Function

    ''' <summary>
    ''' Returns 1 when a complete block was read and loaded, and 0 otherwise. If an exception
    ''' escapes before a value is set, the result is Integer's default, 0.
    ''' </summary>
    Public Overrides Function ReadPatientData() As Integer

        Dim Result As Integer
        Try


            ' A result of 0 means the read succeeded. Any other value is treated as an error code.
            Result = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(CByte(112), RCISubCommand.EMPTY_COMMAND)

            If Result = 0 Then

                ' UBound of 2603 or more means at least 2604 bytes. A shorter reply is rejected
                ' before any of it is loaded.
                If UBound(devicelog.DeviceModel.getInstance.PortCommunication.Data) >= 2603 Then

                    MonoLevel.log.Info("amount of parameterarray is correct " & UBound(devicelog.DeviceModel.getInstance.PortCommunication.Data).ToString)

                    ' Arrays are reference types, so PatientData refers to the same array as
                    ' PortCommunication.Data.
                    PatientData = devicelog.DeviceModel.getInstance.PortCommunication.Data

                    ' WritePatientData is called first with False and then with True, on the same
                    ' data.
                    WritePatientData(False, devicelog.DeviceModel.getInstance.PortCommunication.Data)
                    WritePatientData(True, devicelog.DeviceModel.getInstance.PortCommunication.Data)

                    ' The plausibility check runs after both WritePatientData calls. If any entry
                    ' was corrected, the user sees message code 1060.
                    If Not PlausibilityPatientPara() Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), ProgName)
                    End If

                    ' The view is refreshed after the corrections, so it shows the corrected
                    ' values.
                    prDeviceHandle.WriteValuesofView(prFrmPatient)
                    ReadPatientData = 1
                Else

                    MonoLevel.log.Error("amount of Parameterarray wrong = " & UBound(devicelog.DeviceModel.getInstance.PortCommunication.Data).ToString)

                    ' A reply that is too short is reported with code 1090, and the stored
                    ' PatientData is cleared.
                    Result = 1090
                    MsgBox(PRFrmMain.IniLng(4) & CStr(Result) & Chr(13) & Chr(10) & PRFrmMain.IniLng(5), CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), ProgName)
                    PatientData = Nothing
                    ReadPatientData = 0
                End If
            Else
                ' A result of 1111 clears PatientData and returns 0 without showing a message box.
                If Not (Result = 1111) Then
                    MsgBox(PRFrmMain.IniLng(4) & CStr(Result) & Chr(13) & Chr(10) & PRFrmMain.IniLng(5), CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), ProgName)
                End If
                ReadPatientData = 0
                PatientData = Nothing
            End If


        Catch ex As Exception

            ' The exception is only logged. No message is shown, and PatientData keeps whatever it
            ' held when the exception occurred.
            log.Error("Error in Method ReadPatientData", ex)
        End Try

    End Function

End Class
