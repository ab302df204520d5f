' Fills the ParaSend byte buffer from the DevicePara entries whose Changed flag is 1, each at
' fixed offsets, and leaves every other byte as it was. Counters and times are split into four
' bytes, lowest byte first, while flags and clock fields take a single byte. ServiceMode gates the
' writes in layers: the filter time, alarm clock and clock fields are always eligible, service
' times need a mode of at least 1, and display flags and real-time counters need Manufacturer
' mode. Any exception stops the fill at that point and is only reported when Debugvar is True.
Imports ObdeRa.Deklarationen
Imports FormatLibrary
Partial Public Class MELODY2
    Inherits ObdeRa.BiLevel

#Region "Melody 2 Specific"
    ''' <summary>
    ''' Works only on ParaSend and DevicePara and assigns no return value.
    ''' </summary>
    Public Overrides Function WriteServiceParaSend() As Object
        Try
            Dim i As Integer
            Dim index As Long
            Dim chTemp As Integer

            With Me
                Dim var As String

                'FilterTime
                i = ParaNames.FilterTime
                If (.DevicePara(i).Changed = 1) Then
                    ' Splits Value into four bytes, least significant first, by repeated Mod 256
                    ' and integer division. For example 70000 gives 112, 17, 1, 0 in bytes 57 to
                    ' 60, since 1*65536 + 17*256 + 112 = 70000.
                    ParaSend(57) = .DevicePara(i).Value Mod 256
                    chTemp = .DevicePara(i).Value \ 256
                    ParaSend(58) = chTemp Mod 256
                    chTemp = chTemp \ 256
                    ParaSend(59) = chTemp Mod 256
                    ParaSend(60) = chTemp \ 256
                End If

                ' All three alarm fields share bytes 39 and 40, so a change to any one of them
                ' rewrites the whole pair from the current values.
                If .DevicePara(ParaNames.AlarmClockState).Changed = 1 Or _
                           .DevicePara(ParaNames.AlarmClockHour).Changed = 1 Or _
                           .DevicePara(ParaNames.AlarmClockMinute).Changed = 1 Then
                    ' Packs the state into bit 7 and the minute into the lower bits, so state 1
                    ' with minute 30 gives 128 + 30 = 158.
                    ParaSend(39) = .DevicePara(ParaNames.AlarmClockState).Value * 128 + .DevicePara(ParaNames.AlarmClockMinute).Value
                    ParaSend(40) = .DevicePara(ParaNames.AlarmClockHour).Value
                End If

                'AlarmClock Slumber
                If (.DevicePara(ParaNames.AlarmClockSlumber).Changed = 1) Then
                    ParaSend(23) = .DevicePara(ParaNames.AlarmClockSlumber).Value
                End If

                'Time
                If .DevicePara(ParaNames.TimeMinute).Changed = 1 Or _
                    .DevicePara(ParaNames.TimeHour).Changed = 1 Or _
                    .DevicePara(ParaNames.DateDay).Changed = 1 Or _
                    .DevicePara(ParaNames.DateMonth).Changed = 1 Or _
                    .DevicePara(ParaNames.DateYear).Changed = 1 Then
                    ' Byte 0 is always cleared and byte 4 is always 255 whenever the clock is
                    ' written. The seconds are copied too, but a change to TimeSecond alone does
                    ' not trigger this block.
                    ParaSend(0) = 0
                    ParaSend(1) = .DevicePara(ParaNames.TimeSecond).Value
                    ParaSend(2) = .DevicePara(ParaNames.TimeMinute).Value
                    ParaSend(3) = .DevicePara(ParaNames.TimeHour).Value
                    ParaSend(4) = 255
                    ParaSend(5) = .DevicePara(ParaNames.DateDay).Value
                    ParaSend(6) = .DevicePara(ParaNames.DateMonth).Value
                    chTemp = .DevicePara(ParaNames.DateYear).Value
                    ' Keeps only the last two digits of the year, so a value of 123 is sent as 23.
                    chTemp = chTemp Mod 100
                    ParaSend(7) = chTemp
                End If

                ' Everything up to the matching End If is skipped for modes below 1, so the
                ' service counters are never touched in the normal mode.
                If ServiceMode >= 1 Then 'Service Enabled and better
                    'Write ServiceTimes
                    i = ParaNames.StandByTime 'Not to be used with indexable settings!
                    If .DevicePara(i).Changed = 1 Then
                        ' Same four-byte, low-byte-first layout as the filter time, at bytes 45 to
                        ' 48. The next blocks follow at 49 to 52 and 53 to 56.
                        ParaSend(45) = .DevicePara(i).Value Mod 256
                        chTemp = .DevicePara(i).Value \ 256
                        ParaSend(46) = chTemp Mod 256
                        chTemp = chTemp \ 256
                        ParaSend(47) = chTemp Mod 256
                        ParaSend(48) = chTemp \ 256
                    End If
                    i = ParaNames.BlowerTime 'Not to be used with indexable settings!
                    If .DevicePara(i).Changed = 1 Then
                        ParaSend(49) = .DevicePara(i).Value Mod 256
                        chTemp = .DevicePara(i).Value \ 256
                        ParaSend(50) = chTemp Mod 256
                        chTemp = chTemp \ 256
                        ParaSend(51) = chTemp Mod 256
                        ParaSend(52) = chTemp \ 256
                    End If

                    i = ParaNames.TherapyTime 'Not to be used with indexable settings!
                    If .DevicePara(i).Changed = 1 Then
                        ParaSend(53) = .DevicePara(i).Value Mod 256
                        chTemp = .DevicePara(i).Value \ 256
                        ParaSend(54) = chTemp Mod 256
                        chTemp = chTemp \ 256
                        ParaSend(55) = chTemp Mod 256
                        ParaSend(56) = chTemp \ 256
                    End If

                    i = ParaNames.BlowerCycle
                    If .DevicePara(i).Changed = 1 Then ' This value is Read only
                        ' Bytes 65 to 72 hold the two cycle counters, right after the filter time
                        ' at 57 to 60 and before the real-time counters at 73 to 80.
                        ParaSend(65) = .DevicePara(i).Value Mod 256
                        chTemp = .DevicePara(i).Value \ 256
                        ParaSend(66) = chTemp Mod 256
                        chTemp = chTemp \ 256
                        ParaSend(67) = chTemp Mod 256
                        ParaSend(68) = chTemp \ 256
                    End If

                    i = ParaNames.FilterCycle
                    If .DevicePara(i).Changed = 1 Then ' This value is Read only
                        ParaSend(69) = .DevicePara(i).Value Mod 256
                        chTemp = .DevicePara(i).Value \ 256
                        ParaSend(70) = chTemp Mod 256
                        chTemp = chTemp \ 256
                        ParaSend(71) = chTemp Mod 256
                        ParaSend(72) = chTemp \ 256
                    End If

                    i = ParaNames.StandByServiceTime 'Not to be used with indexable settings!
                    If .DevicePara(i).Changed = 1 Then
                        ' Bytes 145 to 152 sit directly after the 32-byte serial number area that
                        ' ends at 144.
                        ParaSend(145) = .DevicePara(i).Value Mod 256
                        chTemp = .DevicePara(i).Value \ 256
                        ParaSend(146) = chTemp Mod 256
                        chTemp = chTemp \ 256
                        ParaSend(147) = chTemp Mod 256
                        ParaSend(148) = chTemp \ 256
                    End If

                    i = ParaNames.BlowerServiceTime 'Not to be used with indexable settings!
                    If .DevicePara(i).Changed = 1 Then
                        ParaSend(149) = .DevicePara(i).Value Mod 256
                        chTemp = .DevicePara(i).Value \ 256
                        ParaSend(150) = chTemp Mod 256
                        chTemp = chTemp \ 256
                        ParaSend(151) = chTemp Mod 256
                        ParaSend(152) = chTemp \ 256
                    End If

                    ' The serial number is only written in this mode when that panel on
                    ' prFrmTimesCounters is visible.
                    If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                        i = ParaNames.SerialNumber
                        If .DevicePara(i).Changed = "1" Then
                            index = 113
                            var = CStr(.DevicePara(i).Value)
                            ' Writes one character code per byte into bytes 113 to 144, which is
                            ' 32 bytes. A shorter string is padded with zeros, so "AB12" gives 65,
                            ' 66, 49, 50 and then 28 zero bytes. Characters past the 32nd are
                            ' dropped.
                            While index < 145
                                If Len(var) > 0 Then
                                    ParaSend(index) = Asc(Microsoft.VisualBasic.Left(var, 1))
                                    var = Mid(var, 2)
                                Else
                                    ParaSend(index) = 0
                                End If
                                index += 1
                            End While
                        End If
                    End If

                    ' Manufacturer mode adds the fields below on top of the service fields already
                    ' written.
                    If ServiceMode = ServiceModes.Manufacturer Then
                        i = ParaNames.DisplayIntro
                        If .DevicePara(i).Changed = 1 Then
                            ' Each display and storage setting takes one byte, at 16 through 20,
                            ' and is copied as is.
                            ParaSend(16) = .DevicePara(i).Value
                        End If

                        i = ParaNames.DisplaySWVersion
                        If .DevicePara(i).Changed = 1 Then
                            ParaSend(17) = .DevicePara(i).Value
                        End If

                        i = ParaNames.DisplayTherapy
                        If .DevicePara(i).Changed = 1 Then
                            ParaSend(18) = .DevicePara(i).Value
                        End If

                        i = ParaNames.EEPROMStorage
                        If .DevicePara(i).Changed = 1 Then
                            ParaSend(19) = .DevicePara(i).Value
                        End If

                        i = ParaNames.DisplayParameter
                        If .DevicePara(i).Changed = 1 Then
                            ParaSend(20) = .DevicePara(i).Value
                        End If

                        i = ParaNames.StandByCycle
                        If .DevicePara(i).Changed = 1 Then
                            ' Fills bytes 61 to 64, the gap between the filter time and the blower
                            ' cycle, with the same four-byte layout.
                            ParaSend(61) = .DevicePara(i).Value Mod 256
                            chTemp = .DevicePara(i).Value \ 256
                            ParaSend(62) = chTemp Mod 256
                            chTemp = chTemp \ 256
                            ParaSend(63) = chTemp Mod 256
                            ParaSend(64) = chTemp \ 256
                        End If

                        i = ParaNames.StandByRealTime
                        If .DevicePara(i).Changed = 1 Then
                            ' Bytes 73 to 80 hold the two real-time counters, lowest byte first.
                            ParaSend(73) = .DevicePara(i).Value Mod 256
                            chTemp = .DevicePara(i).Value \ 256
                            ParaSend(74) = chTemp Mod 256
                            chTemp = chTemp \ 256
                            ParaSend(75) = chTemp Mod 256
                            ParaSend(76) = chTemp \ 256
                        End If

                        i = ParaNames.BlowerRealTime
                        If .DevicePara(i).Changed = 1 Then
                            ParaSend(77) = .DevicePara(i).Value Mod 256
                            chTemp = .DevicePara(i).Value \ 256
                            ParaSend(78) = chTemp Mod 256
                            chTemp = chTemp \ 256
                            ParaSend(79) = chTemp Mod 256
                            ParaSend(80) = chTemp \ 256
                        End If

                        ' In Manufacturer mode the serial number is written whether or not the
                        ' panel is visible. If the earlier block also ran, the same bytes 113 to
                        ' 144 are written again from the same value.
                        i = ParaNames.SerialNumber
                        If .DevicePara(i).Changed = "1" Then
                            index = 113
                            var = .DevicePara(i).Value
                            While index < 145
                                If Len(var) > 0 Then
                                    ParaSend(index) = Asc(Microsoft.VisualBasic.Left(var, 1))
                                    var = Mid(var, 2)
                                Else
                                    ParaSend(index) = 0
                                End If
                                index += 1
                            End While
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ' The exception is swallowed, so the caller cannot tell that the fill stopped partway
            ' and later offsets stayed unwritten.
            If Debugvar = True Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function
#End Region

End Class
