' Copies edited device parameters from DevicePara into fixed byte positions of the shared ParaSend
' buffer, only for entries whose Changed flag equals 1. Positions of unchanged parameters keep
' whatever ParaSend already held. Numeric values wider than one byte are split low byte first,
' using Mod 256 and \ 256. The intro text is packed into a zero-padded byte field, with a few
' characters remapped.
Imports System.threading
Imports System.convert
Imports System.io
Imports Tools
Imports Tools.SerialCommunication
Imports Tools.Devices.FlexTREND
Imports FormatLibrary

Partial Public Class FlexTREND1700
    Inherits Device

#Region "Eigenschaften"

#Region "Parameter schreiben"
    Public Overloads Function WriteParaSend()

        Try

            Dim i As Long
            Dim Changed As Boolean

            Changed = False
            ' Only the five pressure and mode indices are checked. If any one of them changed, all
            ' five are rewritten together below.
            For i = 0 To UBound(DevicePara)
                Select Case i
                    Case ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP, ParaNames.PressFlex, ParaNames.SoftPressFlex
                        If DevicePara(i).Changed = 1 Then Changed = True
                End Select
            Next i

            If Changed = True Then
                ParaSend(9) = DevicePara(ParaNames.Mode).Value
                ' Example: PressCPAP 1000 gives byte 25 = 232 and byte 26 = 3.
                ParaSend(25) = DevicePara(ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = DevicePara(ParaNames.PressCPAP).Value \ 256
                ParaSend(27) = DevicePara(ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = DevicePara(ParaNames.SoftPressCPAP).Value \ 256

                ParaSend(159) = DevicePara(ParaNames.PressFlex).Value Mod 256
                ParaSend(160) = DevicePara(ParaNames.PressFlex).Value \ 256
                ParaSend(161) = DevicePara(ParaNames.SoftPressFlex).Value Mod 256
                ParaSend(162) = DevicePara(ParaNames.SoftPressFlex).Value \ 256

            End If

            ' Each of these single-byte fields is written only when its own Changed flag is 1, so
            ' its value must fit in one byte.
            If (DevicePara(ParaNames.Language).Changed = 1) Then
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


            If DevicePara(ParaNames.AutoTime).Changed = 1 Then
                ParaSend(21) = DevicePara(ParaNames.AutoTime).Value
            End If

            If DevicePara(ParaNames.MaskAlarmTime).Changed = 1 Then
                ParaSend(22) = DevicePara(ParaNames.MaskAlarmTime).Value
            End If

            If DevicePara(ParaNames.PressStep).Changed = 1 Then
                ParaSend(24) = DevicePara(ParaNames.PressStep).Value
            End If

            ' A change to either the code or its state rewrites both bytes, because the state
            ' shares byte 38 with the code's high byte.
            If DevicePara(ParaNames.PinCode).Changed = 1 Or DevicePara(ParaNames.PinState).Changed = 1 Then
                ParaSend(37) = DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = DevicePara(ParaNames.PinCode).Value \ 256
                ' PinState 1 adds nothing, and PinState 0 adds 64. Example: code 1234 with state 0
                ' gives 210 and 4 + 64 = 68.
                ParaSend(38) += (1 - DevicePara(ParaNames.PinState).Value) * 64
            End If

            If DevicePara(ParaNames.AutoPress).Changed = 1 Then
                ParaSend(41) = DevicePara(ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = DevicePara(ParaNames.AutoPress).Value \ 256
            End If


            If DevicePara(ParaNames.MaskAlarmPress).Changed = 1 Or DevicePara(ParaNames.MaskAlarmState).Changed = 1 Then
                ' State 0 writes a pressure of zero into both bytes, whatever MaskAlarmPress
                ' holds.
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = DevicePara(ParaNames.MaskAlarmPress).Value \ 256
                End If
            End If


            If DevicePara(ParaNames.IntroText).Changed = 1 Then
                Dim helpstr1 As String
                Dim k As Long
                ' Only the first match is removed, and the two characters of the line break are
                ' skipped.
                k = InStr(DevicePara(ParaNames.IntroText).Value, vbCrLf)
                If k = 0 Then
                    helpstr1 = DevicePara(ParaNames.IntroText).Value

                Else
                    ' Example: "AB" & vbCrLf & "CD" gives k = 3, so "AB" is joined with Mid from
                    ' 5, "CD", to make "ABCD".
                    helpstr1 = Left(DevicePara(ParaNames.IntroText).Value, k - 1)
                    helpstr1 = helpstr1 & Mid(DevicePara(ParaNames.IntroText).Value, k + 2)
                End If

                ' The field runs from byte 81 to byte 112, which is 32 bytes. Longer text is cut
                ' off, and shorter text is padded with zeros.
                For j As Long = 81 To (25 + 88) - 1
                    If Len(helpstr1) > 0 Then 'Exklusive 1. Zeichen umwandeln
                        ParaSend(j) = Asc(Left(helpstr1, 1))
                        Select Case ParaSend(j)
                            Case &HE4 '"ae"-Umlaut umwandeln
                                ParaSend(j) = &H84
                            Case &HC4 '"AE"-Umlaut umwandeln
                                ParaSend(j) = &H8E
                            Case &HFC '"ue"-Umlaut umwandeln
                                ParaSend(j) = &H81
                            Case &HDC '"UE"-Umlaut umwandeln
                                ParaSend(j) = &H9A
                            Case &HF6 '"oe"-Umlaut umwandeln
                                ParaSend(j) = &H94
                            Case &HD6 '"OE"-Umlaut umwandeln
                                ParaSend(j) = &H99
                            Case &HDF '"ss" umwandeln
                                ParaSend(j) = &HE0
                        End Select

                        ' Drops the character just stored. Once the string is empty, the Else
                        ' branch zero-fills the rest of the field.
                        helpstr1 = Mid(helpstr1, 2)
                    Else
                        ParaSend(j) = 0
                    End If
                Next


            End If
            If DevicePara(ParaNames.ExistingLanguage).Changed = 1 Then
                ' These four fixed bytes are written whenever the flag is set, regardless of the
                ' parameter's value.
                ParaSend(153) = 2
                ParaSend(154) = 0
                ParaSend(155) = 0
                ParaSend(156) = 0
            End If

            ' Called on every run, without checking any Changed flag, and given the whole ParaSend
            ' buffer.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            If DevicePara(ParaNames.FlexLevel).Changed = 1 Then
                ParaSend(158) = DevicePara(ParaNames.FlexLevel).Value
            End If

            If DevicePara(ParaNames.AutoPress2).Changed = 1 Then
                ParaSend(163) = DevicePara(ParaNames.AutoPress2).Value Mod 256
                ParaSend(164) = DevicePara(ParaNames.AutoPress2).Value \ 256
            End If


        Catch ex As Exception
            ' An exception stops the filling partway, so bytes already written stay in ParaSend.
            ' The error is reported only when Debugvar is set, and it is otherwise swallowed.
            If Debugvar Then ErrorMessage("WriteParaSend, " & ex.ToString(), "AutoTREND.vb")
        End Try

    End Function
#End Region


#End Region

End Class
