' Copies edited device settings from DevicePara into the outgoing byte buffer ParaSend at fixed
' offsets. Most settings are written only when their Changed flag is 1, while the mode and
' pressure group is rewritten as a whole when any member of it changed. Two-byte values are stored
' low byte first, then high byte. The Value Mod 256 and Value \ 256 assignments rely on implicit
' narrowing, which Option Strict Off permits.
Option Strict Off
Option Explicit On

Imports log4net
Imports FormatLibrary.TypeConverter
Imports Tools.DeviceValues

Partial Public Class MELODY2
    Inherits BiLevel

    ''' <summary>
    ''' Bytes whose source setting is unchanged are not touched, so they keep whatever ParaSend
    ''' already held.
    ''' </summary>
    Public Overrides Function WriteParaSend() As Object
        Try
            Dim ParaErgaenzen As Boolean = False
            ' The Select compares the loop index with ParaNames members, so this only detects
            ' whether any member of the mode and pressure group changed.
            For i2 As Long = 0 To UBound(DevicePara)
                Select Case i2
                    Case ParaNames.PressCPAP, ParaNames.SoftPressCPAP, ParaNames.Mode, ParaNames.PressureInsp, ParaNames.PressureExsp, ParaNames.SoftPressBIPAP
                        If DevicePara(i2).Changed = 1 Then ParaErgaenzen = True
                End Select
            Next
            ' Mode and all five pressures are rewritten together whenever any one of them changed.
            ' For example, a PressCPAP of 1234 gives byte 25 = 1234 Mod 256 = 210 and byte 26 =
            ' 1234 \ 256 = 4.
            If ParaErgaenzen = True Then
                ParaSend(9) = CByte(DevicePara(ParaNames.Mode).Value)
                ParaSend(25) = DevicePara(ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = DevicePara(ParaNames.PressCPAP).Value \ 256
                ParaSend(27) = DevicePara(ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = DevicePara(ParaNames.SoftPressCPAP).Value \ 256
                ParaSend(165) = DevicePara(ParaNames.PressureInsp).Value Mod 256
                ParaSend(166) = DevicePara(ParaNames.PressureInsp).Value \ 256
                ParaSend(167) = DevicePara(ParaNames.PressureExsp).Value Mod 256
                ParaSend(168) = DevicePara(ParaNames.PressureExsp).Value \ 256
                ParaSend(169) = DevicePara(ParaNames.SoftPressBIPAP).Value Mod 256
                ParaSend(170) = DevicePara(ParaNames.SoftPressBIPAP).Value \ 256
            End If
            ' CByte throws on values outside 0 to 255. The Catch below then stops all later
            ' writes, while bytes set before the failure remain.
            If DevicePara(ParaNames.Language).Changed = 1 Then ParaSend(8) = CByte(DevicePara(ParaNames.Language).Value)
            If DevicePara(ParaNames.AutoState).Changed = 1 Then ParaSend(10) = CByte(DevicePara(ParaNames.AutoState).Value)
            If DevicePara(ParaNames.MaskTestTime).Changed = 1 Then ParaSend(11) = CByte(DevicePara(ParaNames.MaskTestTime).Value)
            If DevicePara(ParaNames.SoftStartTime).Changed = 1 Then ParaSend(12) = CByte(DevicePara(ParaNames.SoftStartTime).Value)
            If DevicePara(ParaNames.HeatingStep).Changed = 1 Then ParaSend(13) = CByte(DevicePara(ParaNames.HeatingStep).Value)
            If DevicePara(ParaNames.AutoTime).Changed = 1 Then ParaSend(21) = CByte(DevicePara(ParaNames.AutoTime).Value)
            If DevicePara(ParaNames.MaskAlarmTime).Changed = 1 Then ParaSend(22) = CByte(DevicePara(ParaNames.MaskAlarmTime).Value)
            If DevicePara(ParaNames.PinCode).Changed = 1 Or DevicePara(ParaNames.PinState).Changed = 1 Then
                ParaSend(37) = DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = DevicePara(ParaNames.PinCode).Value \ 256
                ' Bit 6 of the high byte carries the inverted PinState. PinState 1 adds 0 and
                ' PinState 0 adds 64, so PinCode 1234 with PinState 0 gives byte 38 = 4 + 64 = 68.
                ParaSend(38) += (1 - DevicePara(ParaNames.PinState).Value) * 64
            End If
            If DevicePara(ParaNames.AutoPress).Changed = 1 Then
                ParaSend(41) = DevicePara(ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = DevicePara(ParaNames.AutoPress).Value \ 256
            End If
            If DevicePara(ParaNames.MaskAlarmPress).Changed = 1 Or DevicePara(ParaNames.MaskAlarmState).Changed = 1 Then
                ' A disabled mask alarm is encoded as pressure 0 in both bytes, whatever
                ' MaskAlarmPress holds.
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = DevicePara(ParaNames.MaskAlarmPress).Value \ 256
                End If
            End If
            If DevicePara(ParaNames.IntroText).Changed = 1 Then 'Name in Puffer kopieren
                Dim i As Long
                Dim Buffer As String
                ' Only the first CR LF pair is removed; any later line breaks stay in the text.
                i = InStr(DevicePara(ParaNames.IntroText).Value, vbCrLf)
                If i = 0 Then
                    Buffer = CStr(DevicePara(ParaNames.IntroText).Value)
                Else 'Enter rausnehmen!
                    Buffer = Microsoft.VisualBasic.Left(CStr(DevicePara(ParaNames.IntroText).Value), i - 1)
                    Buffer = Buffer & Mid(CStr(DevicePara(ParaNames.IntroText).Value), i + 2)
                End If
                ' The text field spans the 32 bytes from 81 to 112. Longer text is cut off after
                ' 32 characters, and shorter text is padded with zero bytes.
                For i = 81 To 81 + 31
                    If Len(Buffer) > 0 Then
                        ParaSend(i) = Asc(Left(Buffer, 1))
                        ' The Asc codes of these German letters are replaced with other
                        ' single-byte values; every other character is copied unchanged.
                        Select Case ParaSend(i) 'trennnung ä ö ü Ä Ö Ü ß
                            Case 228 : ParaSend(i) = 132
                            Case 196 : ParaSend(i) = 142
                            Case 252 : ParaSend(i) = 129
                            Case 220 : ParaSend(i) = 154
                            Case 246 : ParaSend(i) = 148
                            Case 214 : ParaSend(i) = 153
                            Case 223 : ParaSend(i) = 224 'ß
                            Case Else
                        End Select
                        Buffer = Mid(Buffer, 2)
                    Else
                        ParaSend(i) = 0
                    End If
                Next
            End If
            If DevicePara(ParaNames.ExistingLanguage).Changed = 1 Then
                ' These four fixed bytes are written regardless of the ExistingLanguage value.
                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0
            End If
            ' MenuType is not written inline; saveRCIParameter receives the buffer and handles it.
            If DevicePara(ParaNames.MenuType).Changed = 1 Then saveRCIParameter(ParaNames.MenuType, ParaSend)
            If DevicePara(ParaNames.AutoPress2).Changed = 1 Then
                ParaSend(163) = DevicePara(ParaNames.AutoPress2).Value Mod 256
                ParaSend(164) = DevicePara(ParaNames.AutoPress2).Value \ 256
            End If
            If DevicePara(ParaNames.SlopeInsp).Changed = 1 Then
                ParaSend(171) = DevicePara(ParaNames.SlopeInsp).Value Mod 256
                ParaSend(172) = DevicePara(ParaNames.SlopeInsp).Value \ 256
            End If
            If DevicePara(ParaNames.SlopeExsp).Changed = 1 Then
                ParaSend(173) = DevicePara(ParaNames.SlopeExsp).Value Mod 256
                ParaSend(174) = DevicePara(ParaNames.SlopeExsp).Value \ 256
            End If
            ' The last four settings use one byte each, and the same CByte range limit applies.
            If DevicePara(ParaNames.Trigger).Changed = 1 Then ParaSend(175) = CByte(DevicePara(ParaNames.Trigger).Value)
            If DevicePara(ParaNames.Frequency).Changed = 1 Then ParaSend(176) = CByte(DevicePara(ParaNames.Frequency).Value)
            If DevicePara(ParaNames.InspirationPerCent).Changed = 1 Then ParaSend(177) = CByte(DevicePara(ParaNames.InspirationPerCent).Value)
            If DevicePara(ParaNames.DelayTime).Changed = 1 Then ParaSend(178) = CByte(DevicePara(ParaNames.DelayTime).Value)

        Catch ex As Exception
            ' Errors are reported only when Debugvar is True; otherwise they are silently
            ' swallowed and the function returns normally.
            If Debugvar = True Then ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function 'WriteParaSend
End Class
