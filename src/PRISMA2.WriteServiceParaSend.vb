' Copies device parameters whose Changed flag is 1 into fixed positions of the shared ParaSend
' byte buffer. Parameters left unchanged keep whatever bytes are already in the buffer. The filter
' time, alarm clock, slumber, clock and date fields are handled in every mode. The time counters
' and service counters need ServiceMode at or above SM_SERVICE. The serial number and display
' flags have further conditions. Any exception stops the remaining writes and is reported only
' when Debugvar is set.
Imports ObdeRa.PRISMA2
Imports TRENDset
Imports System.Threading.Thread
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class PRISMA2
    Inherits BiLevel
    ''' <summary>
    ''' Writes the para which are only shown, when the serivce mode is active
    ''' </summary>
    Public Overrides Function WriteServiceParaSend()

        ' PARA holds the ParaNames index of the block being handled, and i holds the running
        ' quotient while a value is split into bytes.
        Dim Para, i, j As Integer
        ' Buffer index for the serial-number characters, which occupy positions 113 through 144.
        Dim serial As Long
        Dim snstring As String


        Try

            ' Besondere Berechnung, hier wird der Wert LowByte,HighByte berechnet und anschliessend übergeben


            PARA = ParaNames.FilterTime
            ' Splits the value into four bytes, lowest first, at 57 to 60. For example, 70000
            ' gives 112 (70000 Mod 256), then 273 Mod 256 = 17, then 1, then 0, and 1*65536 +
            ' 17*256 + 112 = 70000.
            If Device.DevicePara(PARA).Changed = 1 Then
                ParaSend(57) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                i = Device.DevicePara(PARA).Value \ 256
                ParaSend(58) = CByte(i Mod 256)
                i = i \ 256
                ParaSend(59) = CByte(i Mod 256)
                ' The top byte is what remains after three divisions by 256. A negative value
                ' gives negative remainders, which CByte rejects with an OverflowException, so
                ' control jumps to the Catch and no later field is written.
                ParaSend(60) = CByte(i \ 256)  ' High Byte
            End If

            ' The state and the minute share byte 39, so a change to any of the three fields
            ' rewrites both bytes 39 and 40 together.
            If Device.DevicePara(ParaNames.AlarmClockState).Changed = 1 Or _
            Device.DevicePara(ParaNames.AlarmClockHour).Changed = 1 Or _
            Device.DevicePara(ParaNames.AlarmClockMinute).Changed = 1 Then
                ' The state sits in bit 7 and the minute in the low bits. For example, state 1 and
                ' minute 30 give 128 + 30 = 158.
                ParaSend(39) = Device.DevicePara(ParaNames.AlarmClockState).Value * 128 + _
                Device.DevicePara(ParaNames.AlarmClockMinute).Value  '  AlarmClockState = highest bit
                ParaSend(40) = Device.DevicePara(ParaNames.AlarmClockHour).Value
            End If

            'material centers: slumber(7/2009)
            If Device.DevicePara(ParaNames.AlarmClockSlumber).Changed = 1 Then
                ' The slumber value is sent as a single byte at position 23.
                ParaSend(23) = Device.DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            ' Hier auf diese Seite PRISMA2 sind die Parameter für die Uhrzeit und Datum der Uhr auf der Hauptseite bgebracht, da diese Labels nicht sichtbar sind, können wir sie hier reinsetzen
            If Device.DevicePara(ParaNames.TimeMinute).Changed = 1 Or _
                Device.DevicePara(ParaNames.TimeHour).Changed = 1 Or _
                Device.DevicePara(ParaNames.DateDay).Changed = 1 Or _
                Device.DevicePara(ParaNames.DateMonth).Changed = 1 Or _
                Device.DevicePara(ParaNames.DateYear).Changed = 1 Then
                ' Bytes 0 to 7 form one time and date block. TimeSecond is not part of the
                ' condition above, but its current value goes out whenever any other clock or date
                ' field changed. Bytes 0 and 4 are written as the fixed values 0 and 255.
                ParaSend(0) = 0
                ParaSend(1) = Device.DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = Device.DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = Device.DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = 255
                ParaSend(5) = Device.DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = Device.DevicePara(ParaNames.DateMonth).Value

                ' Only the last two decimal digits of the year are sent, so a value ending in 07
                ' puts 7 into byte 7.
                i = Device.DevicePara(ParaNames.DateYear).Value
                i = i Mod 100
                ParaSend(7) = i
            End If

            ' This test means ServiceMode >= SM_SERVICE and depends on the enum order. The
            ' developer branch below sits inside this block, so SM_DEVELOPER must not be lower
            ' than SM_SERVICE or that branch is never reached.
            If Not ServiceMode < eSERVICEMODE.SM_SERVICE Then

                ' Service Buttons. Times:

                PARA = ParaNames.StandByTime
                ' This uses the same four-byte, low-byte-first split as the filter time, here at
                ' 45 to 48, but without CByte.
                If Device.DevicePara(PARA).Changed = 1 Then
                    ParaSend(45) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                    i = Device.DevicePara(PARA).Value \ 256
                    ParaSend(46) = i Mod 256
                    i = i \ 256
                    ParaSend(47) = i Mod 256
                    ParaSend(48) = i \ 256  ' High Byte
                End If

                ' Blower time goes to bytes 49 to 52.
                PARA = ParaNames.BlowerTime
                If Device.DevicePara(PARA).Changed = 1 Then
                    ParaSend(49) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                    i = Device.DevicePara(PARA).Value \ 256
                    ParaSend(50) = i Mod 256
                    i = i \ 256
                    ParaSend(51) = i Mod 256
                    ParaSend(52) = i \ 256  ' High Byte
                End If

                ' Therapy time goes to bytes 53 to 56, just before the filter time at 57 to 60.
                PARA = ParaNames.TherapyTime
                If Device.DevicePara(PARA).Changed = 1 Then
                    ParaSend(53) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                    i = Device.DevicePara(PARA).Value \ 256
                    ParaSend(54) = i Mod 256
                    i = i \ 256
                    ParaSend(55) = i Mod 256
                    ParaSend(56) = i \ 256  ' High Byte
                End If

                '' Litterature:
                PARA = ParaNames.BlowerCycle
                ' Blower cycle goes to bytes 65 to 68. Bytes 61 to 64 belong to the standby cycle,
                ' which is written only in developer mode.
                If Device.DevicePara(PARA).Changed = 1 Then
                    ParaSend(65) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                    i = Device.DevicePara(PARA).Value \ 256
                    ParaSend(66) = i Mod 256
                    i = i \ 256
                    ParaSend(67) = i Mod 256
                    ParaSend(68) = i \ 256  ' High Byte
                End If

                ' Filter cycle goes to bytes 69 to 72.
                PARA = ParaNames.FilterCycle
                If Device.DevicePara(PARA).Changed = 1 Then
                    ParaSend(69) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                    i = Device.DevicePara(PARA).Value \ 256
                    ParaSend(70) = i Mod 256
                    i = i \ 256
                    ParaSend(71) = i Mod 256
                    ParaSend(72) = i \ 256  ' High Byte
                End If

                ' service counters
                PARA = ParaNames.StandByServiceTime
                ' The service counters sit after the serial-number area: standby service time at
                ' 145 to 148.
                If Device.DevicePara(PARA).Changed = 1 Then
                    ParaSend(145) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                    i = Device.DevicePara(PARA).Value \ 256
                    ParaSend(146) = i Mod 256
                    i = i \ 256
                    ParaSend(147) = i Mod 256
                    ParaSend(148) = i \ 256  ' High Byte
                End If

                PARA = ParaNames.BlowerServiceTime
                ' Blower service time goes to bytes 149 to 152.
                If Device.DevicePara(PARA).Changed = 1 Then
                    ParaSend(149) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                    i = Device.DevicePara(PARA).Value \ 256
                    ParaSend(150) = i Mod 256
                    i = i \ 256
                    ParaSend(151) = i Mod 256
                    ParaSend(152) = i \ 256  ' High Byte
                End If

                ' In service mode the serial number is sent only while PnlSNSerivce on
                ' prFrmTimesCounters is visible. The developer branch writes the same bytes again
                ' without this check.
                If prFrmTimesCounters.PnlSNSerivce.Visible Then
                    PARA = ParaNames.SerialNumber
                    If Device.DevicePara(PARA).Changed = "1" Then
                        serial = 113
                        snstring = Device.DevicePara(PARA).Value
                        ' Writes exactly 32 bytes, one character code per position. For example,
                        ' "AB12" gives 65, 66, 49, 50 at 113 to 116, and the rest are set to 0.
                        ' Characters after the 32nd are dropped.
                        Do While serial < 145
                            If Len(snstring) > 0 Then
                                ParaSend(serial) = Asc(Left(snstring, 1))
                                ' Mid with start 2 removes the character just sent, so the next
                                ' pass reads the following character.
                                snstring = Mid(snstring, 2)
                            Else
                                ParaSend(serial) = 0
                            End If
                            serial += 1
                        Loop
                    End If
                End If
                ' These extras are sent only in developer mode, in addition to everything in the
                ' service block above.
                If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then

                    PARA = ParaNames.DisplayIntro
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ' Each display or storage flag is one byte at positions 16 to 20, sent as
                        ' the raw value.
                        ParaSend(16) = Device.DevicePara(PARA).Value
                    End If

                    PARA = ParaNames.DisplaySWVersion
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ParaSend(17) = Device.DevicePara(PARA).Value
                    End If

                    PARA = ParaNames.DisplayTherapy
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ParaSend(18) = Device.DevicePara(PARA).Value
                    End If

                    PARA = ParaNames.EEPROMStorage
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ParaSend(19) = Device.DevicePara(PARA).Value
                    End If

                    PARA = ParaNames.DisplayParameter
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ParaSend(20) = Device.DevicePara(PARA).Value
                    End If

                    PARA = ParaNames.StandByCycle
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ' Standby cycle uses the four-byte split at 61 to 64, filling the gap
                        ' between the filter time and the blower cycle.
                        ParaSend(61) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                        i = Device.DevicePara(PARA).Value \ 256
                        ParaSend(62) = CByte(i Mod 256)
                        i = i \ 256
                        ParaSend(63) = CByte(i Mod 256)
                        ParaSend(64) = CByte(i \ 256)  ' High Byte
                    End If

                    PARA = ParaNames.StandByRealTime
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ' Standby real time goes to bytes 73 to 76.
                        ParaSend(73) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                        i = Device.DevicePara(PARA).Value \ 256
                        ParaSend(74) = CByte(i Mod 256)
                        i = i \ 256
                        ParaSend(75) = CByte(i Mod 256)
                        ParaSend(76) = CByte(i \ 256)  ' High Byte
                    End If

                    PARA = ParaNames.BlowerRealTime
                    If Device.DevicePara(PARA).Changed = 1 Then
                        ' Blower real time goes to bytes 77 to 80.
                        ParaSend(77) = Device.DevicePara(PARA).Value Mod 256 ' Low Byte
                        i = Device.DevicePara(PARA).Value \ 256
                        ParaSend(78) = CByte(i Mod 256)
                        i = i \ 256
                        ParaSend(79) = CByte(i Mod 256)
                        ParaSend(80) = CByte(i \ 256)  ' High Byte
                    End If

                    PARA = ParaNames.SerialNumber
                    ' This repeats the 32-byte serial-number fill at 113 to 144, without the
                    ' panel-visibility condition.
                    If Device.DevicePara(PARA).Changed = "1" Then
                        serial = 113
                        snstring = Device.DevicePara(PARA).Value
                        Do While serial < 145
                            If Len(snstring) > 0 Then
                                ParaSend(serial) = Asc(Left(snstring, 1))
                                snstring = Mid(snstring, 2)
                            Else
                                ParaSend(serial) = 0
                            End If
                            serial += 1
                        Loop
                    End If

                End If
            End If
        Catch err As Exception
            ' The error is swallowed, and ParaSend keeps whatever bytes were written before the
            ' failure. Nothing is reported unless Debugvar is true.
            If Debugvar Then ErrorMessage("WriteSerivceParaSend, " & err.ToString, "AutoTREND.vb")
        End Try

    End Function
End Class
