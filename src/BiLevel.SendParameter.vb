' Resets each factory-marked device parameter to its default, sends the result to the device,
' reads the parameters back and checks them. SendFactorySettings runs the steps in a fixed order:
' defaults are written into DevicePara, IniParaSend and WriteParaSend run, ParaSend is copied into
' DeviceParameterData at offset 16, WriteServiceParaSend rebuilds ParaSend from that copy, and
' then the buffer is written and read back. WriteServiceParaSend packs changed service values
' (alarm clock, time and date in BCD, 16-bit cycle counters, serial number) into fixed byte
' positions of ParaSend. The two methods share DevicePara, ParaSend, DeviceParameterData and the
' Changed flags, which mark what still needs to reach or be confirmed by the device.
Imports ObdeRa.devicelog
Imports ObdeRa.common.ResourceTools

Partial Public Class BiLevel
    Inherits Device

    Public Overridable Function SendFactorySettings()
        Try
            Dim para As Integer

            ' Each Factory parameter gets its default and Changed = 1, so the packing steps below
            ' pick it up and the verification loop checks it later.
            For para = 0 To UBound(DevicePara)
                If (DevicePara(para).Factory = True) Then
                    DevicePara(para).Changed = 1
                    DevicePara(para).Value = DevicePara(para).Def
                End If
            Next

            IniParaSend(79)
            WriteParaSend()

            ' WriteServiceParaSend refills ParaSend from DeviceParameterData(para + 16), so
            ' ParaSend is stored there first; otherwise the old device image would overwrite it.
            ' ParaSend(0) lands in DeviceParameterData(16), and ParaSend(79) lands in
            ' DeviceParameterData(95).
            For para = 0 To 79
                DeviceParameterData(para + 16) = ParaSend(para)
            Next
            WriteServiceParaSend()

            ' Senden der Parameter an das Gerät
            Dim retval As Integer
            ' A non-zero return is treated as an error code and shown in the message.
            retval = DeviceModel.getInstance.PortCommunication.WriteData(65, ParaSend)
            Dim Fehler As Boolean = False
            If (retval <> 0) Then
                MsgBox(PRFrmMain.IniLng(4) + CStr(retval) + vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Fehler = True
            End If

            Threading.Thread.Sleep(50)
            Dim buffer As String = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters") 'Überprüfung der Parameter
            ChangeProgressComment(buffer)

            ' The "1070" message appears only if the write did not already report an error, so the
            ' user sees one message; either failure exits before DeviceParameterData is replaced.
            If (DeviceModel.getInstance.PortCommunication.ReadData(97, Bound + 1) <> 0) Then
                If (Fehler = False) Then
                    MsgBox(PRFrmMain.IniLng(4) + "1070" + vbCrLf + PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                Fehler = True
            End If
            If (Fehler = True) Then
                Exit Function
            End If

            ' kopieren des Parameterdaten aus Empfangspuffer nach DeviceParameterData
            DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data

            ' schreiben der Parameterdaten in die Register der Structure DevicePara
            WriteDeviceParameters(99, DeviceModel.getInstance.PortCommunication.Data)
            ' A failed plausibility check only warns with code 1060; verification still goes on.
            If (PlausibilityPara() = False) Then ' Plausibilität nicht ok
                MsgBox(PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(34) + vbCrLf + PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' Each changed factory parameter other than FilterTime must now read back as its
            ' default. A match clears Changed, while a mismatch keeps Changed = 1 and leads to
            ' message 1080.
            For para = 0 To UBound(DevicePara)
                If ((DevicePara(para).Changed = 1) And (para <> ParaNames.FilterTime) And DevicePara(para).Factory) Then  'FilterTime darf nicht verglichen werden, da Gerätewert un Slider nie gleich
                    If ((DevicePara(para).Value = DevicePara(para).Def) And (para <> ParaNames.FilterTime)) Then
                        DevicePara(para).Changed = 0
                    Else
                        Fehler = True
                        DevicePara(para).Changed = 1
                    End If
                End If
            Next

            If (Fehler = True) Then
                MsgBox(PRFrmMain.IniLng(4) + "1080" + vbCrLf + PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' aktualisieren der sichtbaren Werte im Frame
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            ' The views are refreshed even after a 1080 mismatch, so they show what the device
            ' returned.
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            ' Exceptions are logged and swallowed, and the Function returns Nothing in every case.
            log.Error("error in Method SendFactorySettings", ex)
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds ParaSend from the current device image and then overlays only the parameters whose
    ''' Changed flag is 1, so unchanged bytes go back to the device as they were.
    ''' </summary>
    Public Overridable Function WriteServiceParaSend()
        Try
            Dim ignoreBits As Integer
            Dim para As Integer
            Dim Buffer As String

            ' If DeviceParameterData is Nothing, ParaSend keeps its previous contents.
            For para = 0 To UBound(ParaSend)
                If (DeviceParameterData IsNot Nothing) Then
                    ParaSend(para) = DeviceParameterData(para + 16)
                End If
            Next

            If (DevicePara(ParaNames.AlarmClockState).Changed = 1) Then
                ' Bit value 8 of byte 0 is cleared and then set from the state; "-" binds tighter
                ' than Or. For example, 13 with state 0 becomes 13 - 8 = 5, and with state 1 it
                ' becomes 5 Or 8 = 13.
                ignoreBits = ParaSend(0) And 8
                ParaSend(0) = ParaSend(0) - ignoreBits Or 8 * DevicePara(ParaNames.AlarmClockState).Value
            End If

            If (DevicePara(ParaNames.BlowerState).Changed = 1) Then
                ignoreBits = ParaSend(0) And 16
                ' This works like the alarm bit, but uses mask 16 and MasterMode.TURBINE_STATUS_ON
                ' times the value.
                ParaSend(0) = ParaSend(0) - ignoreBits Or MasterMode.TURBINE_STATUS_ON * DevicePara(ParaNames.BlowerState).Value
            End If

            If (DevicePara(ParaNames.AlarmClockHour).Changed = 1) Then
                ' Decimal values are stored as packed BCD by reading the digits as hex, so hour 23
                ' becomes &H23 = 35.
                ParaSend(10) = CByte(Val("&H" & DevicePara(ParaNames.AlarmClockHour).Value))
            End If

            If (DevicePara(ParaNames.AlarmClockMinute).Changed = 1) Then
                ParaSend(11) = CByte(Val("&H" & DevicePara(ParaNames.AlarmClockMinute).Value))
            End If

            If (DevicePara(ParaNames.AlarmClockSlumber).Changed = 1) Then
                ParaSend(24) = DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            'Zeiten x_bit=1
            If (DevicePara(ParaNames.TimeMinute).Changed = 1 Or DevicePara(ParaNames.TimeHour).Changed = 1 Or DevicePara(ParaNames.DateDay).Changed = 1 Or DevicePara(ParaNames.DateMonth).Changed = 1 Or DevicePara(ParaNames.DateYear).Changed = 1) Then
                ' A change to any of the five time and date fields rewrites all of them together,
                ' weekday included, as BCD.
                ParaSend(16) = CByte(Val("&H" & DevicePara(ParaNames.TimeMinute).Value))
                ParaSend(15) = CByte(Val("&H" & DevicePara(ParaNames.TimeHour).Value))
                ParaSend(17) = DevicePara(ParaNames.WeekDay).Value
                ' Weekday 0 is sent as 7. The hex reparse leaves the single digits 1 to 7
                ' unchanged.
                If (ParaSend(17) = 0) Then
                    ParaSend(17) = 7
                End If
                ParaSend(17) = Val("&H" & ParaSend(17))
                ParaSend(18) = CByte(Val("&H" & DevicePara(ParaNames.DateDay).Value))
                ParaSend(19) = CByte(Val("&H" & DevicePara(ParaNames.DateMonth).Value))
                ignoreBits = CInt(DevicePara(ParaNames.DateYear).Value)
                ' Only the last two digits of the year are sent; for example, 45 becomes &H45 =
                ' 69.
                ignoreBits = ignoreBits Mod 100
                ParaSend(20) = CByte(Val("&H" & ignoreBits))
                ' Byte 12 holds flag bits. 16 marks the new time and date, and 64 and 128 are
                ' set below for counters and standby time.
                ParaSend(12) = 16
            End If

            saveCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            'Byte16-Byte19
            If (ServiceMode >= 1) Then

                ' This is ORed so that flag 16 from the time block survives. Without a time
                ' change, byte 12 keeps the value copied from the device image.
                If (DevicePara(ParaNames.FilterTime).Changed = 1 Or DevicePara(ParaNames.BlowerTime).Changed = 1 Or DevicePara(ParaNames.StandByTime).Changed = 1 Or DevicePara(ParaNames.TherapyTime).Changed = 1) Then
                    ParaSend(12) = ParaSend(12) Or 64
                End If

                Dim paraIndex As Integer
                paraIndex = ParaNames.BlowerCycle
                If (DevicePara(paraIndex).Changed = 1) Then
                    ' Values above 65535 are clamped in DevicePara itself, then split big-endian.
                    ' For example, 1000 gives 232 in byte 32 and 3 in byte 31.
                    If (DevicePara(paraIndex).Value > 65535) Then 'redirect overflow to max value
                        DevicePara(paraIndex).Value = 65535
                    End If
                    ParaSend(32) = DevicePara(paraIndex).Value Mod 256
                    ignoreBits = DevicePara(paraIndex).Value \ 256
                    ParaSend(31) = ignoreBits Mod 256
                End If

                ' FilterCycle uses the same split, with the high byte in 29 and the low byte in
                ' 30.
                paraIndex = ParaNames.FilterCycle
                If (DevicePara(paraIndex).Changed = 1) Then
                    If (DevicePara(paraIndex).Value > 65535) Then 'redirect overflow to max value
                        DevicePara(paraIndex).Value = 65535
                    End If
                    ParaSend(30) = DevicePara(paraIndex).Value Mod 256
                    ignoreBits = DevicePara(paraIndex).Value \ 256
                    ParaSend(29) = ignoreBits Mod 256
                End If
                ' StandByCycle uses the same split, with the high byte in 33 and the low byte in
                ' 34.
                paraIndex = ParaNames.StandByCycle
                If (DevicePara(paraIndex).Changed = 1) Then
                    If (DevicePara(paraIndex).Value > 65535) Then 'redirect overflow to max value
                        DevicePara(paraIndex).Value = 65535
                    End If
                    ParaSend(34) = DevicePara(paraIndex).Value Mod 256
                    ignoreBits = DevicePara(paraIndex).Value \ 256
                    ParaSend(33) = ignoreBits Mod 256
                End If
                ' The serial number fills bytes 40 to 47, one character each; longer text is cut
                ' off after 8 characters and shorter text is padded with spaces.
                If (prFrmTimesCounters.PnlSNSerivce.Visible = True) Then
                    paraIndex = ParaNames.SerialNumber
                    If (DevicePara(paraIndex).Changed = "1") Then
                        Dim pos As Int64 = 40
                        Buffer = DevicePara(paraIndex).Value
                        Do Until (pos >= 48)
                            If Len(Buffer) > 0 Then
                                ParaSend(pos) = Asc(Left(Buffer, 1))
                                Buffer = Mid(Buffer, 2)
                            Else
                                ParaSend(pos) = Asc(" ")
                            End If
                            pos += 1
                        Loop

                    End If
                End If
                ' ServiceMode 2 adds flag 128 for standby real time and writes the serial number
                ' even when the panel is hidden.
                If (ServiceMode = 2) Then
                    paraIndex = ParaNames.StandByRealTime
                    If (DevicePara(paraIndex).Changed = 1) Then
                        ParaSend(12) = ParaSend(12) Or 128
                    End If

                    paraIndex = ParaNames.SerialNumber
                    If (DevicePara(paraIndex).Changed = "1") Then
                        Dim pos As Int64 = 40
                        Buffer = DevicePara(paraIndex).Value
                        Do Until (pos >= 48)
                            If Len(Buffer) > 0 Then
                                ParaSend(pos) = Asc(Left(Buffer, 1))
                                Buffer = Mid(Buffer, 2)
                            Else
                                ParaSend(pos) = Asc(" ")
                            End If
                            pos += 1
                        Loop

                    End If

                End If
            End If

        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise ParaSend may be left partly
            ' updated with no notice.
            If (Debugvar = True) Then
                ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function


End Class
