' Fills the shared ParaSend byte buffer from DevicePara, writing each changed parameter at its own
' fixed offset. Offsets whose parameter is unchanged keep whatever ParaSend already held. Values
' wider than one byte are split into a low byte followed by a high byte. The intro text goes into
' a fixed 32-byte field, with a few byte values swapped for others. Two saveRCIParameter calls run
' on every pass, and any exception is caught and reported only when Debugvar is set.
Imports Tools
Imports System.Data.Odbc
Imports TrendFiles.Entries

Partial Public Class PointS20
    Inherits MonoLevel

    ''' <summary>
    ''' The method returns no value. Its only effect is writing into ParaSend, so the caller must
    ''' read that buffer after the call.
    ''' </summary>
    Public Overrides Function WriteParaSend()
        Try
            Dim bSend As Boolean = False

            ' The loop runs over every DevicePara index but skips all except Mode, PressCPAP and
            ' SoftPressCPAP. If any one of the three is changed, bSend becomes True and all three
            ' are written together.
            For i As Int64 = 0 To UBound(DevicePara)
                Select Case i
                    Case Is = ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP

                    Case Else
                        Continue For
                End Select

                If (DevicePara(i).Changed = 1) Then
                    bSend = True
                End If

            Next


            If bSend = True Then
                ' Two-byte values use Mod 256 for the low byte and \ 256 for the high byte. For
                ' example, 1000 gives 232 at offset 25 and 3 at offset 26.
                ParaSend(9) = DevicePara(ParaNames.Mode).Value
                ParaSend(25) = DevicePara(ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = DevicePara(ParaNames.PressCPAP).Value \ 256
                ParaSend(27) = DevicePara(ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = DevicePara(ParaNames.SoftPressCPAP).Value \ 256
            End If
            ' From here on, each parameter is written only when its own Changed flag is 1.
            If DevicePara(ParaNames.Language).Changed = 1 Then
                ParaSend(8) = DevicePara(ParaNames.Language).Value
            End If
            If DevicePara(ParaNames.AutoState).Changed = 1 Then
                ParaSend(10) = DevicePara(ParaNames.AutoState).Value
            End If
            If DevicePara(ParaNames.MaskTestTime).Changed = 1 Then
                ParaSend(11) = DevicePara(ParaNames.MaskTestTime).Value
            End If
            If DevicePara(ParaNames.SoftStartTime).Changed = 1 Then
                ParaSend(12) = DevicePara(ParaNames.SoftStartTime).Value
            End If
            If DevicePara(ParaNames.HeatingStep).Changed = 1 Then
                ParaSend(13) = DevicePara(ParaNames.HeatingStep).Value
            End If
            If DevicePara(ParaNames.LCD).Changed = 1 Then
                ParaSend(14) = DevicePara(ParaNames.LCD).Value
            End If
            If DevicePara(ParaNames.AutoTime).Changed = 1 Then
                ParaSend(21) = DevicePara(ParaNames.AutoTime).Value
            End If
            If DevicePara(ParaNames.MaskAlarmTime).Changed = 1 Then
                ParaSend(22) = DevicePara(ParaNames.MaskAlarmTime).Value
            End If
            If DevicePara(ParaNames.PressStep).Changed = 1 Then
                ParaSend(24) = DevicePara(ParaNames.PressStep).Value
            End If
            ' A change to either the PIN code or the PIN state rewrites both bytes. The code is
            ' split low/high, then &H40 is added to the high byte when PinState is 0. For example,
            ' code 300 with state 0 gives 44 and 1 + 64 = 65. With state 1, nothing is added.
            If DevicePara(ParaNames.PinCode).Changed = 1 Or DevicePara(ParaNames.PinState).Changed = 1 Then
                ParaSend(37) = DevicePara(ParaNames.PinCode).Value Mod &H100
                ParaSend(38) = DevicePara(ParaNames.PinCode).Value \ &H100

                ParaSend(38) = ParaSend(38) + (1 - DevicePara(ParaNames.PinState).Value) * &H40
            End If
            If DevicePara(ParaNames.AutoPress).Changed = 1 Then
                ParaSend(41) = DevicePara(ParaNames.AutoPress).Value Mod &H100
                ParaSend(42) = DevicePara(ParaNames.AutoPress).Value \ &H100
            End If
            If DevicePara(ParaNames.MaskAlarmPress).Changed = 1 Or DevicePara(ParaNames.MaskAlarmState).Changed = 1 Then
                ' A MaskAlarmState of 0 zeroes both bytes whatever MaskAlarmPress holds. Otherwise
                ' the pressure is split low/high.
                If DevicePara(ParaNames.MaskAlarmState).Value = &H0 Then
                    ParaSend(43) = &H0
                    ParaSend(44) = &H0
                Else
                    ParaSend(43) = DevicePara(ParaNames.MaskAlarmPress).Value Mod &H100
                    ParaSend(44) = DevicePara(ParaNames.MaskAlarmPress).Value \ &H100
                End If
            End If
            If DevicePara(ParaNames.IntroText).Changed = 1 Then
                ' InStr looks for the line break vbCrLf. Only its first occurrence is cut out,
                ' and start + 2 resumes right after it.
                Dim start As Int64 = InStr(DevicePara(ParaNames.IntroText).Value, vbCrLf)
                Dim strTable As String
                ' With no line break in the text, it is used unchanged.
                If start = 0 Then
                    strTable = DevicePara(ParaNames.IntroText).Value
                Else
                    strTable = Left(DevicePara(ParaNames.IntroText).Value, start - 1)
                    strTable = strTable & Mid(DevicePara(ParaNames.IntroText).Value, start + 2)
                End If

                ' Offsets 81 to 112 make a 32-byte field. Text beyond 32 characters is dropped,
                ' and a shorter text is padded with zero bytes.
                For i6 As Int64 = 81 To 81 + 31
                    Dim bCrypt As Byte
                    If Len(strTable) > 0 Then
                        ' The first remaining character's Asc code is stored, then checked against
                        ' seven specific byte values. Each of those is replaced by another byte,
                        ' and any other value is kept as is.
                        ParaSend(i6) = CByte(Asc(Left(strTable, 1)))
                        bCrypt = ParaSend(i6)
                        Select Case bCrypt
                            Case Is = &HE4
                                ParaSend(i6) = &H84
                            Case Is = &HC4
                                ParaSend(i6) = &H8E
                            Case Is = &HFC
                                ParaSend(i6) = &H81
                            Case Is = &HDC
                                ParaSend(i6) = &H9A
                            Case Is = &HF6
                                ParaSend(i6) = &H94
                            Case Is = &HD6
                                ParaSend(i6) = &H99

                            Case Is = &HDF
                                ParaSend(i6) = &HE0
                        End Select
                        ' Dropping the first character moves the loop to the next one. Once the
                        ' string is empty, every later position gets &H0.
                        strTable = Mid(strTable, 2)
                    Else
                        ParaSend(i6) = &H0
                    End If
                Next
            End If

            ' A change to ExistingLanguage writes four fixed bytes at 153 to 156. Its Value is not
            ' used.
            If DevicePara(ParaNames.ExistingLanguage).Changed = 1 Then


                ParaSend(153) = 2
                ParaSend(154) = &H0
                ParaSend(155) = &H0
                ParaSend(156) = &H0

            End If

            ' These two calls run on every pass, whatever the Changed flags say. They receive the
            ' whole buffer.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            If DevicePara(ParaNames.FlexLevel).Changed = 1 Then
                ParaSend(158) = DevicePara(ParaNames.FlexLevel).Value
            End If
            If DevicePara(ParaNames.AutoPress2).Changed = 1 Then
                ParaSend(163) = DevicePara(ParaNames.AutoPress2).Value Mod &H100
                ParaSend(164) = DevicePara(ParaNames.AutoPress2).Value \ &H100
            End If
            ' PressureInsp, PressureExsp, SoftPressBIPAP, SlopeInsp and SlopeExsp each take two
            ' consecutive bytes, split low/high like the CPAP pressures.
            If DevicePara(ParaNames.PressureInsp).Changed = 1 Then
                ParaSend(165) = DevicePara(ParaNames.PressureInsp).Value Mod &H100
                ParaSend(166) = DevicePara(ParaNames.PressureInsp).Value \ &H100
            End If
            If DevicePara(ParaNames.PressureExsp).Changed = 1 Then
                ParaSend(167) = DevicePara(ParaNames.PressureExsp).Value Mod &H100
                ParaSend(168) = DevicePara(ParaNames.PressureExsp).Value \ &H100
            End If
            If DevicePara(ParaNames.SoftPressBIPAP).Changed = 1 Then
                ParaSend(169) = DevicePara(ParaNames.SoftPressBIPAP).Value Mod &H100
                ParaSend(170) = DevicePara(ParaNames.SoftPressBIPAP).Value \ &H100
            End If
            If DevicePara(ParaNames.SlopeInsp).Changed = 1 Then
                ParaSend(171) = DevicePara(ParaNames.SlopeInsp).Value Mod &H100
                ParaSend(172) = DevicePara(ParaNames.SlopeInsp).Value \ &H100
            End If

            If DevicePara(ParaNames.SlopeExsp).Changed = 1 Then
                ParaSend(173) = DevicePara(ParaNames.SlopeExsp).Value Mod &H100
                ParaSend(174) = DevicePara(ParaNames.SlopeExsp).Value \ &H100
            End If
            ' The trigger values and the pressure unit are stored as single bytes at 184, 185 and
            ' 186.
            If DevicePara(ParaNames.ITrigger).Changed = 1 Then
                ParaSend(184) = DevicePara(ParaNames.ITrigger).Value
            End If
            If DevicePara(ParaNames.ETrigger).Changed = 1 Then
                ParaSend(185) = DevicePara(ParaNames.ETrigger).Value
            End If
            If DevicePara(ParaNames.PressureUnit).Changed = 1 Then
                ParaSend(186) = DevicePara(ParaNames.PressureUnit).Value
            End If

        Catch ex As Exception
            ' Any exception stops the method but is not rethrown. Bytes written before the failure
            ' stay in ParaSend, and the error is reported only when Debugvar is true.
            If Debugvar Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function
End Class
