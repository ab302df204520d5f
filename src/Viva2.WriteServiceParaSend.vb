' Copies device parameters whose Changed flag is 1 into fixed offsets of the ParaSend byte buffer,
' leaving every other byte as it was. Time counters are split into four bytes, least significant
' first. The alarm clock, snooze, clock and date fields take one byte each. ServiceMode gates more
' counters and the serial number, and Manufacturer mode adds display flags and real-time counters.
' Any exception ends the method early and is reported only when Debugvar is set.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Tools


Partial Public Class Viva2
    Inherits MonoLevel

    ''' <summary>
    ''' Nothing is assigned as a return value. Callers see the result only through ParaSend, where
    ''' bytes for unchanged parameters keep their earlier contents.
    ''' </summary>
    Public Overrides Function WriteServiceParaSend()
        Dim i As Integer
        Dim k As Long
        Dim TimeTemp As Int32
        Dim HelpText As String

        Try
            ' i is reused as the parameter index for each block. Every four-byte block below
            ' follows this same pattern.
            i = ParaNames.FilterTime
            If Device.DevicePara(i).Changed = 1 Then
                ' Splits the value little-endian. For example, 70000 gives 112 here, then 17, 1
                ' and 0 in bytes 58 to 60. A negative value makes Mod negative, so CByte throws
                ' and control jumps to the Catch with earlier bytes already written.
                ParaSend(57) = CByte(Device.DevicePara(i).Value Mod 256)
                TimeTemp = Device.DevicePara(i).Value \ 256
                ParaSend(58) = CByte(TimeTemp Mod 256)
                TimeTemp = TimeTemp \ 256
                ParaSend(59) = CByte(TimeTemp Mod 256)
                ParaSend(60) = CByte(TimeTemp \ 256)
            End If

            ' The state and the minute share byte 39, so a change to any one of the three
            ' parameters rewrites both bytes.
            If Device.DevicePara(ParaNames.AlarmClockState).Changed = 1 _
             Or Device.DevicePara(ParaNames.AlarmClockHour).Changed = 1 _
             Or Device.DevicePara(ParaNames.AlarmClockMinute).Changed = 1 Then

                ' The state goes in the top bit and the minute in the low seven bits. For example,
                ' state 1 and minute 30 give 128 + 30 = 158. A sum above 255 makes CByte throw.
                ParaSend(39) = CByte((Device.DevicePara(ParaNames.AlarmClockState).Value * 128) _
                                + Device.DevicePara(ParaNames.AlarmClockMinute).Value)
                ParaSend(40) = CByte(Device.DevicePara(ParaNames.AlarmClockHour).Value)
            End If

            If Device.DevicePara(ParaNames.AlarmClockSlumber).Changed = 1 Then
                ParaSend(23) = CByte(Device.DevicePara(ParaNames.AlarmClockSlumber).Value)
            End If

            ' Seconds are not part of this trigger, but they are still written whenever any listed
            ' field changes, so the whole eight-byte clock block goes out together.
            If Device.DevicePara(ParaNames.TimeMinute).Changed = 1 _
             Or Device.DevicePara(ParaNames.TimeHour).Changed = 1 _
             Or Device.DevicePara(ParaNames.DateDay).Changed = 1 _
             Or Device.DevicePara(ParaNames.DateMonth).Changed = 1 _
             Or Device.DevicePara(ParaNames.DateYear).Changed = 1 Then
                ' Bytes 0 and 4 are constant fillers around the time and date fields. &HFFS is a
                ' Short literal equal to 255.
                ParaSend(0) = 0
                ParaSend(1) = CByte(Device.DevicePara(ParaNames.TimeSecond).Value)
                ParaSend(2) = CByte(Device.DevicePara(ParaNames.TimeMinute).Value)
                ParaSend(3) = CByte(Device.DevicePara(ParaNames.TimeHour).Value)
                ParaSend(4) = &HFFS
                ParaSend(5) = CByte(Device.DevicePara(ParaNames.DateDay).Value)
                ParaSend(6) = CByte(Device.DevicePara(ParaNames.DateMonth).Value)
                ' Only the last two decimal digits of the year fit the byte. For example, 1234 Mod
                ' 100 gives 34.
                TimeTemp = Device.DevicePara(ParaNames.DateYear).Value
                TimeTemp = TimeTemp Mod 100
                ParaSend(7) = CByte(TimeTemp)
            End If


            ' The Manufacturer block is nested inside this test, so it runs only when Manufacturer
            ' compares greater than or equal to Service in the ServiceModes ordering.
            If ServiceMode >= ServiceModes.Service Then
                i = ParaNames.StandByTime
                If Device.DevicePara(i).Changed = 1 Then
                    ParaSend(45) = CByte(Device.DevicePara(i).Value Mod 256)
                    TimeTemp = Device.DevicePara(i).Value \ 256
                    ParaSend(46) = CByte(TimeTemp Mod 256)
                    TimeTemp = TimeTemp \ 256
                    ParaSend(47) = CByte(TimeTemp Mod 256)
                    ParaSend(48) = CByte(TimeTemp \ 256)
                End If

                i = ParaNames.BlowerTime
                If Device.DevicePara(i).Changed = 1 Then
                    ParaSend(49) = CByte(Device.DevicePara(i).Value Mod 256)
                    TimeTemp = Device.DevicePara(i).Value \ 256
                    ParaSend(50) = CByte(TimeTemp Mod 256)
                    TimeTemp = TimeTemp \ 256
                    ParaSend(51) = CByte(TimeTemp Mod 256)
                    ParaSend(52) = CByte(TimeTemp \ 256)
                End If

                i = ParaNames.TherapyTime
                If Device.DevicePara(i).Changed = 1 Then
                    ParaSend(53) = CByte(Device.DevicePara(i).Value Mod 256)
                    TimeTemp = Device.DevicePara(i).Value \ 256
                    ParaSend(54) = CByte(TimeTemp Mod 256)
                    TimeTemp = TimeTemp \ 256
                    ParaSend(55) = CByte(TimeTemp Mod 256)
                    ParaSend(56) = CByte(TimeTemp \ 256)
                End If

                i = ParaNames.BlowerCycle
                If Device.DevicePara(i).Changed = 1 Then
                    ParaSend(65) = CByte(Device.DevicePara(i).Value Mod 256)
                    TimeTemp = Device.DevicePara(i).Value \ 256
                    ParaSend(66) = CByte(TimeTemp Mod 256)
                    TimeTemp = TimeTemp \ 256
                    ParaSend(67) = CByte(TimeTemp Mod 256)
                    ParaSend(68) = CByte(TimeTemp \ 256)
                End If

                i = ParaNames.FilterCycle
                If Device.DevicePara(i).Changed = 1 Then
                    ParaSend(69) = CByte(Device.DevicePara(i).Value Mod 256)
                    TimeTemp = Device.DevicePara(i).Value \ 256
                    ParaSend(70) = CByte(TimeTemp Mod 256)
                    TimeTemp = TimeTemp \ 256
                    ParaSend(71) = CByte(TimeTemp Mod 256)
                    ParaSend(72) = CByte(TimeTemp \ 256)
                End If

                i = ParaNames.StandByServiceTime
                If Device.DevicePara(i).Changed = 1 Then
                    ParaSend(145) = CByte(Device.DevicePara(i).Value Mod 256)
                    TimeTemp = Device.DevicePara(i).Value \ 256
                    ParaSend(146) = CByte(TimeTemp Mod 256)
                    TimeTemp = TimeTemp \ 256
                    ParaSend(147) = CByte(TimeTemp Mod 256)
                    ParaSend(148) = CByte(TimeTemp \ 256)
                End If

                i = ParaNames.BlowerServiceTime
                If Device.DevicePara(i).Changed = 1 Then
                    ParaSend(149) = CByte(Device.DevicePara(i).Value Mod 256)
                    TimeTemp = Device.DevicePara(i).Value \ 256
                    ParaSend(150) = CByte(TimeTemp Mod 256)
                    TimeTemp = TimeTemp \ 256
                    ParaSend(151) = CByte(TimeTemp Mod 256)
                    ParaSend(152) = CByte(TimeTemp \ 256)
                End If

                ' In Service mode, the serial number is sent only while this panel on
                ' prFrmTimesCounters is shown.
                If prFrmTimesCounters.PnlSNSerivce.Visible Then
                    i = ParaNames.SerialNumber
                    ' Changed is compared with the string "1" here, while other blocks use the
                    ' number 1. With Option Strict Off, the comparison is converted at run time.
                    If Device.DevicePara(i).Changed = "1" Then
                        ' The serial number fills exactly 32 bytes, 113 to 144, with one character
                        ' per byte. A shorter text is padded with zeros, and characters past the
                        ' 32nd are dropped.
                        k = 113 'message is transmitted using bytes 113 to 144
                        HelpText = CStr(Device.DevicePara(i).Value)
                        Do While k < 145 'message is transmitted using bytes 113 to 144
                            If Len(HelpText) > 0 Then
                                ' Each step takes the first remaining character's code and then
                                ' removes that character. A code above 255 makes CByte throw.
                                ParaSend(k) = CByte(Asc(Left(HelpText, 1)))
                                HelpText = Mid(HelpText, 2)
                            Else
                                ParaSend(k) = 0
                            End If
                            k = k + 1
                        Loop
                    End If
                End If

                ' This block is reached only inside the ServiceMode >= Service block, and only for
                ' Manufacturer.
                If ServiceMode = ServiceModes.Manufacturer Then
                    i = ParaNames.DisplayIntro
                    If Device.DevicePara(i).Changed = 1 Then
                        ' Bytes 16 to 20 each hold one display or storage setting directly, so
                        ' values must already be within 0 to 255.
                        ParaSend(16) = CByte(Device.DevicePara(i).Value)
                    End If

                    i = ParaNames.DisplaySWVersion
                    If Device.DevicePara(i).Changed = 1 Then
                        ParaSend(17) = CByte(Device.DevicePara(i).Value)
                    End If

                    i = ParaNames.DisplayTherapy
                    If Device.DevicePara(i).Changed = 1 Then
                        ParaSend(18) = CByte(Device.DevicePara(i).Value)
                    End If

                    i = ParaNames.EEPROMStorage
                    If Device.DevicePara(i).Changed = 1 Then
                        ParaSend(19) = CByte(Device.DevicePara(i).Value)
                    End If

                    i = ParaNames.DisplayParameter
                    If Device.DevicePara(i).Changed = 1 Then
                        ParaSend(20) = CByte(Device.DevicePara(i).Value)
                    End If

                    ' These counters use the same four-byte little-endian layout as the filter
                    ' time, at bytes 61 to 64, 73 to 76 and 77 to 80.
                    i = ParaNames.StandByCycle
                    If Device.DevicePara(i).Changed = 1 Then
                        ParaSend(61) = CByte(Device.DevicePara(i).Value Mod 256)
                        TimeTemp = Device.DevicePara(i).Value \ 256
                        ParaSend(62) = CByte(TimeTemp Mod 256)
                        TimeTemp = TimeTemp \ 256
                        ParaSend(63) = CByte(TimeTemp Mod 256)
                        ParaSend(64) = CByte(TimeTemp \ 256)
                    End If

                    i = ParaNames.StandByRealTime
                    If Device.DevicePara(i).Changed = 1 Then
                        ParaSend(73) = CByte(Device.DevicePara(i).Value Mod 256)
                        TimeTemp = Device.DevicePara(i).Value \ 256
                        ParaSend(74) = CByte(TimeTemp Mod 256)
                        TimeTemp = TimeTemp \ 256
                        ParaSend(75) = CByte(TimeTemp Mod 256)
                        ParaSend(76) = CByte(TimeTemp \ 256)
                    End If

                    i = ParaNames.BlowerRealTime
                    If Device.DevicePara(i).Changed = 1 Then
                        ParaSend(77) = CByte(Device.DevicePara(i).Value Mod 256)
                        TimeTemp = Device.DevicePara(i).Value \ 256
                        ParaSend(78) = CByte(TimeTemp Mod 256)
                        TimeTemp = TimeTemp \ 256
                        ParaSend(79) = CByte(TimeTemp Mod 256)
                        ParaSend(80) = CByte(TimeTemp \ 256)
                    End If

                    ' The serial number is written here regardless of panel visibility. When the
                    ' panel is also visible, bytes 113 to 144 are filled twice with identical
                    ' content.
                    i = ParaNames.SerialNumber
                    If Device.DevicePara(i).Changed = "1" Then
                        k = 113 'message is transmitted using bytes 113 to 144
                        HelpText = CStr(Device.DevicePara(i).Value)
                        Do While k < 145 'message is transmitted using bytes 113 to 144
                            If Len(HelpText) > 0 Then
                                ParaSend(k) = CByte(Asc(Left(HelpText, 1)))
                                HelpText = Mid(HelpText, 2)
                            Else
                                ParaSend(k) = 0
                            End If
                            k = k + 1
                        Loop
                    End If
                End If


            End If

        Catch ex As Exception
            ' When Debugvar is off, the exception is swallowed silently, and ParaSend holds
            ' whatever was written before the failing step.
            If Debugvar Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

End Class
