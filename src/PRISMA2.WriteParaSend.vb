' Copies changed settings from Device.DevicePara into fixed byte positions of the ParaSend array,
' leaving a position untouched when its parameter's Changed flag is not 1. Values wider than one
' byte are split into a low byte followed by a high byte. The mode and the five pressure settings
' form one group that is written as a whole if any member changed. The intro text is flattened to
' one line, converted character by character and padded with zeros. Any exception stops the
' remaining writes and is reported only when Debugvar is set.
Imports Tools


Partial Public Class PRISMA2
    Inherits BiLevel


    ''' <summary>
    ''' Hereby are different parameters collected and put into the correct field in the ParaSend-array, from which they can be send to the device
    ''' </summary>



    Public Overrides Function WriteParaSend()
        ' If an exception occurs partway through, bytes already written stay in ParaSend and the
        ' later blocks are skipped.
        Try

            Dim flag_for_changes As Boolean = False
            Dim temp_value As Long
            Dim para_text As String
            Dim char_number As Long
            Dim TempChar As Byte

            ' Walks every parameter index but reacts only to the six pressure and mode entries
            ' listed below, setting the flag if any one of them has Changed equal to 1.
            For temp_value = 0 To UBound(Device.DevicePara)
                Select Case temp_value
                    'Pressure
                    Case Deklarationen.ParaNames.PressCPAP, Deklarationen.ParaNames.SoftPressCPAP, Deklarationen.ParaNames.Mode, Deklarationen.ParaNames.PressureInsp, Deklarationen.ParaNames.PressureExsp, Deklarationen.ParaNames.SoftPressBIPAP
                        If Device.DevicePara(temp_value).Changed = 1 Then
                            flag_for_changes = True
                        End If
                End Select
            Next

            ' The whole group is rewritten even when only one member changed, so the unchanged
            ' members are refreshed from their current Value as well.
            If flag_for_changes Then
                ParaSend(9) = Device.DevicePara(Deklarationen.ParaNames.Mode).Value
                ' Low byte first, then high byte; for example a value of 1000 gives 1000 Mod 256 =
                ' 232 at position 25 and 1000 \ 256 = 3 at position 26.
                ParaSend(25) = Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value \ 256
                ParaSend(27) = Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value \ 256

                ParaSend(165) = Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value Mod 256
                ParaSend(166) = Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value \ 256

                ParaSend(167) = Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value Mod 256
                ParaSend(168) = Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value \ 256

                ParaSend(169) = Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value Mod 256
                ParaSend(170) = Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value \ 256
            End If

            ' Single-byte settings are copied directly, each into its own fixed position, with no
            ' splitting.
            If Device.DevicePara(Deklarationen.ParaNames.Language).Changed = 1 Then
                ParaSend(8) = Device.DevicePara(Deklarationen.ParaNames.Language).Value
            End If


            If Device.DevicePara(Deklarationen.ParaNames.AutoState).Changed = 1 Then
                ParaSend(10) = Device.DevicePara(Deklarationen.ParaNames.AutoState).Value
            End If
            If Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Changed = 1 Then
                ParaSend(11) = Device.DevicePara(Deklarationen.ParaNames.MaskTestTime).Value
            End If
            If Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Changed = 1 Then
                ParaSend(12) = Device.DevicePara(Deklarationen.ParaNames.SoftStartTime).Value
            End If
            If Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Changed = 1 Then
                ParaSend(13) = Device.DevicePara(Deklarationen.ParaNames.HeatingStep).Value
            End If
            If Device.DevicePara(Deklarationen.ParaNames.AutoTime).Changed = 1 Then
                ParaSend(21) = Device.DevicePara(Deklarationen.ParaNames.AutoTime).Value
            End If

            If Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Changed = 1 Then
                ParaSend(22) = Device.DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Value
            End If
            ' A change to either the code or the state rewrites both bytes, because the state is
            ' packed into the same high byte as the code.
            If Device.DevicePara(Deklarationen.ParaNames.PinCode).Changed = 1 Or Device.DevicePara(Deklarationen.ParaNames.PinState).Changed = 1 Then
                ParaSend(37) = Device.DevicePara(Deklarationen.ParaNames.PinCode).Value Mod 256
                ParaSend(38) = Device.DevicePara(Deklarationen.ParaNames.PinCode).Value \ 256
                ' Adds 64 to the high byte when PinState.Value is 0 and nothing when it is 1; for
                ' example code 1234 with state 0 gives 210 at position 37 and 4 + 64 = 68 at
                ' position 38.
                ParaSend(38) = ParaSend(38) + ((1 - Device.DevicePara(Deklarationen.ParaNames.PinState).Value) * 64)
            End If

            If Device.DevicePara(Deklarationen.ParaNames.AutoPress).Changed = 1 Then
                ParaSend(41) = Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value \ 256
            End If

            ' When MaskAlarmState.Value is 0, both bytes are written as zero whatever
            ' MaskAlarmPress holds; otherwise the pressure is split low and high as usual.
            If Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Changed = 1 Or Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Changed = 1 Then
                If Device.DevicePara(Deklarationen.ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value \ 256
                End If
            End If

            If Device.DevicePara(Deklarationen.ParaNames.IntroText).Changed = 1 Then
                ' InStr returns the 1-based position of the first CRLF, or 0 when there is none.
                char_number = InStr(Device.DevicePara(Deklarationen.ParaNames.IntroText).Value, vbCrLf)
                If char_number = 0 Then
                    para_text = Device.DevicePara(Deklarationen.ParaNames.IntroText).Value
                Else
                    ' Removes only the first CRLF: "AB" & vbCrLf & "CD" gives position 3, Left
                    ' keeps "AB" and Mid from position 5 adds "CD", giving "ABCD". Any later CRLF
                    ' stays in the text.
                    para_text = Left(Device.DevicePara(Deklarationen.ParaNames.IntroText).Value, char_number - 1)
                    para_text = para_text & Mid(Device.DevicePara(Deklarationen.ParaNames.IntroText).Value, char_number + 2)
                End If


                ' char_number is reused here as the byte index, giving 32 positions (81 to 112);
                ' text longer than 32 characters is cut off and shorter text is padded with 0.
                For char_number = 81 To 112

                    If Len(para_text) > 0 Then
                        ' Asc takes the code of the first remaining character, and the Select
                        ' below replaces the codes of the listed umlauts and ß with the byte
                        ' values the device expects; any other code is stored unchanged.
                        ParaSend(char_number) = Asc(Left(para_text, 1))
                        Select Case ParaSend(char_number)
                            Case 228 'ä
                                ParaSend(char_number) = 132
                            Case 196 'Ä
                                ParaSend(char_number) = 142
                            Case 252 'ü
                                ParaSend(char_number) = 129
                            Case 220 'Ü
                                ParaSend(char_number) = 154
                            Case 246 'ö
                                ParaSend(char_number) = 148
                            Case 214 'Ö
                                ParaSend(char_number) = 153
                            Case 223 'ß
                                ParaSend(char_number) = 224
                        End Select
                        ' Drops the character just written, so the next position takes the
                        ' following one.
                        para_text = Mid(para_text, 2)
                    Else
                        ParaSend(char_number) = 0
                    End If

                Next char_number

            End If

            ' Writes the fixed bytes 2, 0, 0, 0 at positions 153 to 156 whenever this parameter
            ' changed, without reading its Value.
            If Device.DevicePara(Deklarationen.ParaNames.ExistingLanguage).Changed = 1 Then
                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0
            End If

            If Device.DevicePara(Deklarationen.ParaNames.MenuType).Changed = 1 Then
                ' This setting is not written inline; ParaSend itself is passed to
                ' saveRCIParameter together with the parameter index.
                saveRCIParameter(Deklarationen.ParaNames.MenuType, ParaSend)
            End If

            ' Split low and high into positions 163 and 164, just before the pressure group that
            ' begins at 165.
            If Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Changed = 1 Then
                ParaSend(163) = Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value Mod 256
                ParaSend(164) = Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value \ 256
            End If

            ' The inspiration and expiration slopes each take two bytes, low then high, at
            ' positions 171 to 174.
            If Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Changed = 1 Then
                ParaSend(171) = Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value Mod 256
                ParaSend(172) = Device.DevicePara(Deklarationen.ParaNames.SlopeInsp).Value \ 256
            End If
            If Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Changed = 1 Then
                ParaSend(173) = Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value Mod 256
                ParaSend(174) = Device.DevicePara(Deklarationen.ParaNames.SlopeExsp).Value \ 256
            End If

            ' Trigger, frequency, inspiration percentage and delay time each take a single byte,
            ' at positions 175 to 178.
            If Device.DevicePara(Deklarationen.ParaNames.Trigger).Changed = 1 Then
                ParaSend(175) = Device.DevicePara(Deklarationen.ParaNames.Trigger).Value
            End If
            If Device.DevicePara(Deklarationen.ParaNames.Frequency).Changed = 1 Then
                ParaSend(176) = Device.DevicePara(Deklarationen.ParaNames.Frequency).Value
            End If
            If Device.DevicePara(Deklarationen.ParaNames.InspirationPerCent).Changed = 1 Then
                ParaSend(177) = Device.DevicePara(Deklarationen.ParaNames.InspirationPerCent).Value
            End If
            If Device.DevicePara(Deklarationen.ParaNames.DelayTime).Changed = 1 Then
                ParaSend(178) = Device.DevicePara(Deklarationen.ParaNames.DelayTime).Value
            End If

        Catch ex As Exception
            ' Without Debugvar the exception is swallowed silently, and the function returns
            ' without an explicit value.
            If Debugvar Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function


End Class
