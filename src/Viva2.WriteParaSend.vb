' Copies changed device settings from DevicePara into the ParaSend byte buffer at fixed offsets,
' splitting wider values into a low byte and a high byte. A first pass over DevicePara decides
' whether the whole pressure and mode group is rewritten; every other setting is written only when
' its own Changed flag is 1. The intro text is packed into a fixed 32-byte field, with a few
' characters remapped. MenuType is handed to saveRCIParameter together with the buffer. Errors are
' caught inside the method and reported only when Debugvar is True.
Partial Public Class Viva2
Inherits MonoLevel
    Public Overrides Function WriteParaSend()
        Try
            '----------------------------------------
            ' im Level-1 ist ein cont.Press für alle Parameter des Betriebsmodus :-(
            '----------------------------------------
            Dim contPress As Boolean = False
            Dim z As Long
            ' The loop compares each index z with ParaNames constants, so it relies on those
            ' constants being the indices into DevicePara. If any one of the seven listed entries
            ' has Changed = 1, contPress is set and all seven are rewritten below, even the
            ' unchanged ones.
            For z = 0 To UBound(DevicePara)
                Select Case z
                    Case ParaNames.PressCPAP, ParaNames.SoftPressCPAP, ParaNames.Mode, ParaNames.PressureInsp, ParaNames.PressureExsp, ParaNames.SoftPressBIPAP, ParaNames.PressFlex
                        If DevicePara(z).Changed = 1 Then contPress = True
                End Select
            Next z

            If contPress Then
                ParaSend(9) = DevicePara(ParaNames.Mode).Value                                     ' VE-Mode
                ' Each two-byte value is stored low byte first. For example, a PressCPAP value of
                ' 1234 gives 1234 Mod 256 = 210 in byte 25 and 1234 \ 256 = 4 in byte 26. Mode, in
                ' byte 9, is written as a single byte.
                ParaSend(25) = DevicePara(ParaNames.PressCPAP).Value Mod 256                                              ' CPAP
                ParaSend(26) = DevicePara(ParaNames.PressCPAP).Value \ 256
                ParaSend(27) = DevicePara(ParaNames.SoftPressCPAP).Value Mod 256                          ' sCPAP
                ParaSend(28) = DevicePara(ParaNames.SoftPressCPAP).Value \ 256
                ParaSend(165) = DevicePara(ParaNames.PressureInsp).Value Mod 256                          ' Pinsp
                ParaSend(166) = DevicePara(ParaNames.PressureInsp).Value \ 256
                ParaSend(167) = DevicePara(ParaNames.PressureExsp).Value Mod 256                          ' PEEP
                ParaSend(168) = DevicePara(ParaNames.PressureExsp).Value \ 256
                ParaSend(169) = DevicePara(ParaNames.SoftPressBIPAP).Value Mod 256                        ' BIPAP
                ParaSend(170) = DevicePara(ParaNames.SoftPressBIPAP).Value \ 256
                ParaSend(159) = DevicePara(ParaNames.PressFlex).Value Mod 256                             ' Flex
                ParaSend(160) = DevicePara(ParaNames.PressFlex).Value \ 256
            End If

            If DevicePara(ParaNames.Language).Changed = 1 Then _
            ParaSend(8) = DevicePara(ParaNames.Language).Value                                          ' Language
            If DevicePara(ParaNames.AutoState).Changed = 1 Then _
            ParaSend(10) = DevicePara(ParaNames.AutoState).Value                                   ' Autostart-Mode
            If DevicePara(ParaNames.MaskTestTime).Changed = 1 Then _
            ParaSend(11) = DevicePara(ParaNames.MaskTestTime).Value                                   ' MaskTestTime
            If DevicePara(ParaNames.SoftStartTime).Changed = 1 Then _
            ParaSend(12) = DevicePara(ParaNames.SoftStartTime).Value                                  ' SoftStartTime
            If DevicePara(ParaNames.HeatingStep).Changed = 1 Then _
            ParaSend(13) = DevicePara(ParaNames.HeatingStep).Value                                    ' HeatingStep
            If DevicePara(ParaNames.AutoTime).Changed = 1 Then _
            ParaSend(21) = DevicePara(ParaNames.AutoTime).Value                                    ' AutoTime
            If DevicePara(ParaNames.MaskAlarmTime).Changed = 1 Then _
            ParaSend(22) = DevicePara(ParaNames.MaskAlarmTime).Value                                  ' MaskAlarmTime
            ' A change to either the PIN code or the PIN state rewrites both bytes 37 and 38,
            ' because the state is folded into the high byte.
            If DevicePara(ParaNames.PinCode).Changed = 1 Or DevicePara(ParaNames.PinState).Changed = 1 Then   ' pin code
                ParaSend(37) = DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = DevicePara(ParaNames.PinCode).Value \ 256
                ' Adding (1 - PinState) * 64 sets bit 6 of byte 38 when PinState is 0 and leaves
                ' it clear when PinState is 1. For example, PinCode 1000 with PinState 0 gives
                ' byte 37 = 232 and byte 38 = 3 + 64 = 67.
                ParaSend(38) = ParaSend(38) + ((1 - DevicePara(ParaNames.PinState).Value) * 64)
            End If
            If DevicePara(ParaNames.AutoPress).Changed = 1 Then
                ParaSend(41) = DevicePara(ParaNames.AutoPress).Value Mod 256                              ' Autodruck
                ParaSend(42) = DevicePara(ParaNames.AutoPress).Value \ 256
            End If
            If DevicePara(ParaNames.MaskAlarmPress).Changed = 1 Or DevicePara(ParaNames.MaskAlarmState).Changed = 1 Then  ' AlarmDrock
                ' When the alarm state is 0, both pressure bytes are zeroed whatever
                ' MaskAlarmPress holds. The pressure is sent only when the alarm state is not 0.
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = DevicePara(ParaNames.MaskAlarmPress).Value \ 256
                End If
            End If

            If DevicePara(ParaNames.IntroText).Changed = 1 Then
                Dim Pos As Long
                Dim Stringvar As String
                Dim CharCode As Byte
                '------------------------------------------------------
                ' cut 1st vbCrLf 
                '------------------------------------------------------
                Pos = InStr(DevicePara(ParaNames.IntroText).Value, vbCrLf)
                ' The search is for the line break vbCrLf, and Mid from Pos + 2 resumes just
                ' after it; only the first occurrence is removed.
                If Pos = 0 Then
                    Stringvar = DevicePara(ParaNames.IntroText).Value
                Else
                    ' Left and Mid join the text on both sides of the line break. For example,
                    ' "AB" & vbCrLf & "CD" gives Pos = 3, Left = "AB" and Mid from 5 = "CD", so
                    ' the result is "ABCD".
                    Stringvar = Left(DevicePara(ParaNames.IntroText).Value, Pos - 1)
                    Stringvar = Stringvar & Mid(DevicePara(ParaNames.IntroText).Value, Pos + 2)
                End If
                '-------------------------------
                For Pos = 81 To 112
                    ' Slots 81 to 112 take one character each, 32 in total. Text longer than 32
                    ' characters is cut off, and shorter text is padded with 0 bytes up to slot
                    ' 112.
                    If Len(Stringvar) > 0 Then
                        ParaSend(Pos) = Asc(Left(Stringvar, 1))
                        CharCode = ParaSend(Pos)
                        ' Only the seven codes listed here are replaced, each by the value its
                        ' trailing comment names, for example 228 becomes 132. All other character
                        ' codes go into the buffer as Asc returned them.
                        Select Case CharCode
                            Case 228
                                ParaSend(Pos) = 132 'ae
                            Case 196
                                ParaSend(Pos) = 142 ' Ae
                            Case 252
                                ParaSend(Pos) = 129 'ue
                            Case 220
                                ParaSend(Pos) = 154 'Ue
                            Case 246
                                ParaSend(Pos) = 148 'oe
                            Case 214
                                ParaSend(Pos) = 153 'Oe
                            Case 223
                                ParaSend(Pos) = 224 'ss
                        End Select
                        ' Dropping the first character makes Left(Stringvar, 1) read the next
                        ' character on the next pass. Once the string is empty, the Else branch
                        ' pads the remaining slots.
                        Stringvar = Mid(Stringvar, 2)
                    Else
                        ParaSend(Pos) = 0
                    End If
                Next Pos
            End If


            If DevicePara(ParaNames.ExistingLanguage).Changed = 1 Then
                ' Any change to ExistingLanguage writes the fixed bytes 2, 0, 0, 0 into slots 153
                ' to 156; the parameter's own Value is not used.
                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0
            End If
            ' MenuType is not placed in the buffer here. saveRCIParameter receives the whole
            ' ParaSend array and is responsible for that parameter.
            If DevicePara(ParaNames.MenuType).Changed = 1 Then saveRCIParameter(ParaNames.MenuType, ParaSend)
            If DevicePara(ParaNames.FlexLevel).Changed = 1 Then ParaSend(158) = DevicePara(ParaNames.FlexLevel).Value
            If DevicePara(ParaNames.AutoPress2).Changed = 1 Then
                ParaSend(163) = DevicePara(ParaNames.AutoPress2).Value Mod 256                   ' Autodruck
                ParaSend(164) = DevicePara(ParaNames.AutoPress2).Value \ 256
            End If
            If DevicePara(ParaNames.SlopeInsp).Changed = 1 Then
                ParaSend(171) = DevicePara(ParaNames.SlopeInsp).Value Mod 256                  ' Slope Insp
                ParaSend(172) = DevicePara(ParaNames.SlopeInsp).Value \ 256
            End If
            If DevicePara(ParaNames.SlopeExsp).Changed = 1 Then
                ParaSend(173) = DevicePara(ParaNames.SlopeExsp).Value Mod 256                  ' Slope Exsp
                ParaSend(174) = DevicePara(ParaNames.SlopeExsp).Value \ 256
            End If
            ' Trigger, Frequency, InspirationPerCent and DelayTime each fill a single byte, slots
            ' 175 to 178, without being split into low and high bytes.
            If DevicePara(ParaNames.Trigger).Changed = 1 Then _
            ParaSend(175) = DevicePara(ParaNames.Trigger).Value               ' Trigger control
            If DevicePara(ParaNames.Frequency).Changed = 1 Then ParaSend(176) = DevicePara(ParaNames.Frequency).Value ' Frequency
            If DevicePara(ParaNames.InspirationPerCent).Changed = 1 Then _
            ParaSend(177) = DevicePara(ParaNames.InspirationPerCent).Value  ' Inspiration Per Cent
            If DevicePara(ParaNames.DelayTime).Changed = 1 Then _
            ParaSend(178) = DevicePara(ParaNames.DelayTime).Value              ' Delay Time

        Catch ex As Exception
            ' The exception is reported only when Debugvar is True; otherwise it is swallowed
            ' silently. Any bytes written to ParaSend before the failure stay in the buffer.
            If Debugvar = True Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

End Class
