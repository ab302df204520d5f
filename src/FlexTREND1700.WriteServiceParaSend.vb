' Copies edited device parameters into the ParaSend byte buffer at fixed positions, splitting
' counter values into four little-endian bytes. Filter time, alarm clock and date/time are handled
' in every call. Standby, blower, therapy, cycle and service counters, the serial number and the
' menu settings are handled only when ServiceMode is at least 1. Display flags and real-time
' counters are added only when ServiceMode is 2. Each guarded block writes only when the
' parameter's Changed flag is 1, so slots for unchanged values keep whatever ParaSend already
' held.
Imports TRENDDiagnostic.Deklarationen
Imports TRENDDiagnostic.Language
Imports log4net

Partial Public Class FlexTREND1700 : Inherits Device

    ''' <summary>
    ''' Reads Value and Changed from the shared DevicePara entries and writes into the shared
    ''' ParaSend buffer by fixed index, so the indexes here must match the layout that the rest of
    ''' the class expects.
    ''' </summary>
    Public Function WriteServiceParaSend()


        Try
            Dim i, j As Integer
            Dim k As Long
            Dim txt As String

            'group 15
            i = ParaNames.FilterTime
            ' Little-endian split, lowest byte first: a value of 70000 gives 112, 17, 1, 0 in
            ' slots 57 to 60. The last slot takes the remaining quotient without a Mod.
            If (DevicePara(i).Changed = 1) Then
                ParaSend(57) = DevicePara(i).Value Mod 256
                j = DevicePara(i).Value \ 256
                ParaSend(58) = j Mod 256
                j = j \ 256
                ParaSend(59) = j Mod 256
                ParaSend(60) = j \ 256
            End If

            'group 22
            If ((DevicePara(ParaNames.AlarmClockState).Changed = 1) Or (DevicePara(ParaNames.AlarmClockHour).Changed = 1) Or (DevicePara(ParaNames.AlarmClockMinute).Changed = 1)) Then
                ' State goes into bit 7 and the minute into the low bits of one byte, so state 1
                ' with minute 30 gives 158. The fields stay apart only for a state of 0 or 1 and a
                ' minute below 128. A change to any of the three values rewrites both bytes,
                ' because they share a byte.
                ParaSend(39) = DevicePara(ParaNames.AlarmClockState).Value * 128 + DevicePara(ParaNames.AlarmClockMinute).Value
                ParaSend(40) = DevicePara(ParaNames.AlarmClockHour).Value
            End If
            If (DevicePara(ParaNames.AlarmClockSlumber).Changed = 1) Then
                ParaSend(23) = DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            '----------- get Date /Time
            If ((DevicePara(ParaNames.TimeMinute).Changed = 1) Or (DevicePara(ParaNames.TimeHour).Changed = 1) Or (DevicePara(ParaNames.DateDay).Changed = 1) Or (DevicePara(ParaNames.DateMonth).Changed = 1) Or (DevicePara(ParaNames.DateYear).Changed = 1)) Then
                ' This block runs on a change of minute, hour, day, month or year, but not on a
                ' change of seconds alone. Seconds are copied along whenever the block runs.
                ParaSend(0) = 0         ' 0.4s
                ParaSend(1) = DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = DevicePara(ParaNames.TimeHour).Value
                ' 255 lies outside the 0 to 6 range named in the existing comment.
                ParaSend(4) = 255  ' day of week zaehlt von 0 bis 6
                ParaSend(5) = DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = DevicePara(ParaNames.DateMonth).Value
                i = DevicePara(ParaNames.DateYear).Value
                ' Only the last two digits of the year are sent, so 1234 becomes 34.
                i = i Mod 100
                ParaSend(7) = i
            End If

            ' Modes are cumulative: mode 2 writes everything that mode 1 writes, plus the extra
            ' block further down.
            If ServiceMode >= 1 Then

                ' Uses the same four-byte little-endian layout as the filter time. The slots are
                ' 45–48, 49–52, 53–56, 65–68, 69–72, 145–148 and 149–152.
                i = ParaNames.StandByTime
                If (DevicePara(i).Changed = 1) Then
                    ParaSend(45) = DevicePara(i).Value Mod 256
                    j = DevicePara(i).Value \ 256
                    ParaSend(46) = j Mod 256
                    j = j \ 256
                    ParaSend(47) = j Mod 256
                    ParaSend(48) = j \ 256
                End If

                i = ParaNames.BlowerTime
                If (DevicePara(i).Changed = 1) Then
                    ParaSend(49) = DevicePara(i).Value Mod 256
                    j = DevicePara(i).Value \ 256
                    ParaSend(50) = j Mod 256
                    j = j \ 256
                    ParaSend(51) = j Mod 256
                    ParaSend(52) = j \ 256
                End If

                i = ParaNames.TherapyTime
                If (DevicePara(i).Changed = 1) Then
                    ParaSend(53) = DevicePara(i).Value Mod 256
                    j = DevicePara(i).Value \ 256
                    ParaSend(54) = j Mod 256
                    j = j \ 256
                    ParaSend(55) = j Mod 256
                    ParaSend(56) = j \ 256
                End If

                i = ParaNames.BlowerCycle
                If (DevicePara(i).Changed = 1) Then
                    ParaSend(65) = DevicePara(i).Value Mod 256
                    j = DevicePara(i).Value \ 256
                    ParaSend(66) = j Mod 256
                    j = j \ 256
                    ParaSend(67) = j Mod 256
                    ParaSend(68) = j \ 256
                End If

                i = ParaNames.FilterCycle
                If (DevicePara(i).Changed = 1) Then
                    ParaSend(69) = DevicePara(i).Value Mod 256
                    j = DevicePara(i).Value \ 256
                    ParaSend(70) = j Mod 256
                    j = j \ 256
                    ParaSend(71) = j Mod 256
                    ParaSend(72) = j \ 256
                End If

                i = ParaNames.StandByServiceTime
                If (DevicePara(i).Changed = 1) Then
                    ParaSend(145) = DevicePara(i).Value Mod 256
                    j = DevicePara(i).Value \ 256
                    ParaSend(146) = j Mod 256
                    j = j \ 256
                    ParaSend(147) = j Mod 256
                    ParaSend(148) = j \ 256
                End If

                i = ParaNames.BlowerServiceTime
                If (DevicePara(i).Changed = 1) Then
                    ParaSend(149) = DevicePara(i).Value Mod 256
                    j = DevicePara(i).Value \ 256
                    ParaSend(150) = j Mod 256
                    j = j \ 256
                    ParaSend(151) = j Mod 256
                    ParaSend(152) = j \ 256
                End If

                ' In mode 1, the serial number is written only while this panel is visible. The
                ' mode 2 branch below writes it again without checking the panel.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    i = ParaNames.SerialNumber
                    If DevicePara(i).Changed = "1" Then
                        k = 113    'die werte sind also immer oder nie in der liste vorhanden.
                        txt = DevicePara(i).Value
                        ' Fills exactly the 32 slots from 113 to 144 with one Asc code per
                        ' character. A shorter text is padded with zeros, and characters past the
                        ' 32nd are dropped. For example, "AB12" gives 65, 66, 49, 50, followed by
                        ' 28 zeros.
                        While k < 145
                            If Len(txt) > 0 Then
                                ParaSend(k) = Asc(Strings.Left(txt, 1))
                                txt = Mid(txt, 2)
                            Else
                                ParaSend(k) = 0
                            End If
                            k += 1
                        End While
                    End If
                End If

                ' Unlike the blocks above, no Changed check is made here. Both calls run in every
                ' service-mode pass and receive the whole buffer.
                saveRCIParameter(ParaNames.MenuType, ParaSend) 'group 11 bzw. group 0
                saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend) 'group 11 bzw. group 0

                If ServiceMode = 2 Then
                    i = ParaNames.DisplayIntro
                    If (DevicePara(i).Changed = 1) Then
                        ' The display and storage flags are copied unchanged, one value per byte,
                        ' into slots 16 to 20.
                        ParaSend(16) = DevicePara(i).Value
                    End If
                    i = ParaNames.DisplaySWVersion
                    If (DevicePara(i).Changed = 1) Then
                        ParaSend(17) = DevicePara(i).Value
                    End If
                    i = ParaNames.DisplayTherapy
                    If (DevicePara(i).Changed = 1) Then
                        ParaSend(18) = DevicePara(i).Value
                    End If
                    i = ParaNames.EEPROMStorage
                    If (DevicePara(i).Changed = 1) Then
                        ParaSend(19) = DevicePara(i).Value
                    End If
                    i = ParaNames.DisplayParameter
                    If (DevicePara(i).Changed = 1) Then
                        ParaSend(20) = DevicePara(i).Value
                    End If

                    ' These counters exist only in mode 2 and use the same four-byte little-endian
                    ' layout in slots 61–64, 73–76 and 77–80.
                    i = ParaNames.StandByCycle
                    If (DevicePara(i).Changed = 1) Then
                        ParaSend(61) = DevicePara(i).Value Mod 256
                        j = DevicePara(i).Value \ 256
                        ParaSend(62) = j Mod 256
                        j = j \ 256
                        ParaSend(63) = j Mod 256
                        ParaSend(64) = j \ 256
                    End If

                    i = ParaNames.StandByRealTime
                    If (DevicePara(i).Changed = 1) Then
                        ParaSend(73) = DevicePara(i).Value Mod 256
                        j = DevicePara(i).Value \ 256
                        ParaSend(74) = j Mod 256
                        j = j \ 256
                        ParaSend(75) = j Mod 256
                        ParaSend(76) = j \ 256
                    End If

                    i = ParaNames.BlowerRealTime
                    If (DevicePara(i).Changed = 1) Then
                        ParaSend(77) = DevicePara(i).Value Mod 256
                        j = DevicePara(i).Value \ 256
                        ParaSend(78) = j Mod 256
                        j = j \ 256
                        ParaSend(79) = j Mod 256
                        ParaSend(80) = j \ 256
                    End If

                    ' Repeats the serial-number packing without the panel-visibility condition, so
                    ' in mode 2 slots 113 to 144 are filled whenever the serial number has
                    ' changed.
                    i = ParaNames.SerialNumber
                    If DevicePara(i).Changed = "1" Then
                        k = 113    'die werte sind also immer oder nie in der liste vorhanden.
                        txt = DevicePara(i).Value
                        While k < 145
                            If Len(txt) > 0 Then
                                ParaSend(k) = Asc(Strings.Left(txt, 1))
                                txt = Mid(txt, 2)
                            Else
                                ParaSend(k) = 0
                            End If
                            k += 1
                        End While
                    End If
                End If
            End If


        Catch ex As Exception
            ' Errors are silent unless Debugvar is set. Any slots written before the failing step
            ' stay in ParaSend, so the buffer may be only partly updated.
            If (Debugvar) Then
                ErrorMessage("WriteSerivceParaSend, " + ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function
End Class
