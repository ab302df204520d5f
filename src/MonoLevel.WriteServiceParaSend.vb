' Builds the outgoing service parameter buffer ParaSend and resets the device's hour counters from
' the times/counters form. WriteServiceParaSend first copies the current device image into
' ParaSend. It then overwrites only the bytes whose DevicePara entries are marked Changed and
' passes the buffer to saveCIParameter. Fields that depend on ServiceMode are filled in after that
' call. FADeleteClicked zeroes four counters through prDeviceHandle.SaveParaChanges, which marks
' them changed so a later WriteServiceParaSend can flag them in ParaSend(12).
Option Strict Off
Option Explicit On

Imports log4net

Partial Public Class MonoLevel
    Inherits Device

    ''' <summary>
    ''' Errors are caught and reported only when Debugvar is set, so a failure leaves ParaSend
    ''' partly updated with no signal to the caller.
    ''' </summary>
    Public Overridable Function WriteServiceParaSend()
        Try
            Dim iBit As Integer
            Dim iBitNeu As Integer
            Dim sTmp As String
            Dim UbTmp, j As Long

            ' ParaSend(j) mirrors DeviceParameterData(j + 16), so DeviceParameterData needs at
            ' least UBound(ParaSend) + 17 entries. Unchanged parameters then go out with their
            ' current device values.
            For j = 0 To UBound(ParaSend)
                ParaSend(j) = DeviceParameterData(j + 16)
            Next j
            If (DevicePara(ParaNames.AlarmClockState).Changed = ParaChangedState.Changed) Then
                ' Clears bit value 8 and then ORs in 8 times the value, so a value of 1 sets the
                ' bit and 0 leaves it cleared; the other bits of byte 0 are kept.
                iBit = ParaSend(0) And 8
                ParaSend(0) = CByte((ParaSend(0) - iBit) Or (8 * DevicePara(ParaNames.AlarmClockState).Value))
            End If
            If (DevicePara(ParaNames.BlowerState).Changed = ParaChangedState.Changed) Then
                iBit = ParaSend(0) And 16
                ParaSend(0) = CByte((ParaSend(0) - iBit) Or (devicelog.MasterMode.TURBINE_STATUS_ON * DevicePara(ParaNames.BlowerState).Value))
            End If

            If (DevicePara(ParaNames.AlarmClockHour).Changed = ParaChangedState.Changed) Then
                ' Prefixing "&H" reads the decimal digits as hex, giving packed BCD: hour 23
                ' becomes &H23 = 35.
                ParaSend(10) = CByte(Val("&H" & DevicePara(ParaNames.AlarmClockHour).Value))
            End If

            If (DevicePara(ParaNames.AlarmClockMinute).Changed = ParaChangedState.Changed) Then
                ParaSend(11) = CByte(Val("&H" & DevicePara(ParaNames.AlarmClockMinute).Value))
            End If

            If (DevicePara(ParaNames.AlarmClockSlumber).Changed = ParaChangedState.Changed) Then
                ParaSend(24) = CByte(DevicePara(ParaNames.AlarmClockSlumber).Value)
            End If
            ' A change to any one time or date part rewrites the whole clock block, bytes 15 to
            ' 20, together with byte 12.
            If (DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed) Then
                ParaSend(16) = CByte(Val("&H" & DevicePara(ParaNames.TimeMinute).Value))
                ParaSend(15) = CByte(Val("&H" & DevicePara(ParaNames.TimeHour).Value))
                ParaSend(17) = CByte(DevicePara(ParaNames.WeekDay).Value)
                ' A weekday of 0 is sent as 7; other values are BCD-packed unchanged.
                If ParaSend(17) = 0 Then ParaSend(17) = 7
                ParaSend(17) = CByte(Val("&H" & ParaSend(17)))
                ParaSend(18) = CByte(Val("&H" & DevicePara(ParaNames.DateDay).Value))
                ParaSend(19) = CByte(Val("&H" & DevicePara(ParaNames.DateMonth).Value))
                iBit = DevicePara(ParaNames.DateYear).Value
                ' Only the last two year digits fit: 2024 gives 24, then &H24 = 36.
                iBit = iBit Mod 100
                ParaSend(20) = CByte(Val("&H" & iBit))
                ' Sets byte 12 to 16 outright, so any flag bits copied from the device image are
                ' dropped before the counter flags below are added.
                ParaSend(12) = 16
            End If

            ' Everything from here on is written into ParaSend after this call, and only when
            ' ServiceMode is at least 1.
            Call saveCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)
            If ServiceMode >= 1 Then
                iBit = ParaNames.FilterTime
                If (DevicePara(iBit).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.BlowerTime).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.StandByTime).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.TherapyTime).Changed = ParaChangedState.Changed) Then
                    ' Any of the four hour counters changing adds 64 to byte 12.
                    ParaSend(12) = CByte(ParaSend(12) + 64) 'positive flankentrigger
                End If
                iBit = ParaNames.BlowerCycle
                If (DevicePara(iBit).Changed = ParaChangedState.Changed) Then
                    ' Clamping to 65535 keeps the cycle within two bytes, stored high byte first:
                    ' 300 gives ParaSend(31) = 1 and ParaSend(32) = 44.
                    If (DevicePara(iBit).Value > 65535) Then DevicePara(iBit).Value = 65535
                    ParaSend(32) = DevicePara(iBit).Value Mod 256
                    iBitNeu = DevicePara(iBit).Value \ 256
                    ParaSend(31) = iBitNeu Mod 256
                End If

                iBit = ParaNames.FilterCycle
                If (DevicePara(iBit).Changed = ParaChangedState.Changed) Then
                    ' No clamp here. Because the high byte is taken Mod 256, bits above 16 are
                    ' dropped: 70000 gives 0x11170, sent as 0x11 and 0x70.
                    ParaSend(30) = DevicePara(iBit).Value Mod 256
                    iBitNeu = DevicePara(iBit).Value \ 256
                    ParaSend(29) = iBitNeu Mod 256
                End If

                iBit = ParaNames.StandByCycle
                If (DevicePara(iBit).Changed = ParaChangedState.Changed) Then
                    ParaSend(34) = DevicePara(iBit).Value Mod 256
                    iBitNeu = DevicePara(iBit).Value \ 256
                    ParaSend(33) = iBitNeu Mod 256
                End If

                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    iBit = ParaNames.SerialNumber
                    ' The serial number takes bytes 40 to 47, one character per byte. Longer
                    ' strings are cut at 8 characters and shorter ones are padded with spaces, so
                    ' "AB12" is sent as A, B, 1, 2 and four spaces.
                    If (DevicePara(iBit).Changed = "1") Then
                        UbTmp = 40
                        sTmp = DevicePara(iBit).Value
                        Do While UbTmp < 48
                            If Len(sTmp) > 0 Then
                                ParaSend(UbTmp) = Asc(Left(sTmp, 1))
                                sTmp = Mid(sTmp, 2)
                            Else
                                ParaSend(UbTmp) = Asc(" ")
                            End If
                            UbTmp = UbTmp + 1
                        Loop
                    End If
                End If

                ' In ServiceMode 2 the serial number is written whenever it changed, whether or
                ' not the serial-number panel is visible.
                If ServiceMode = 2 Then
                    iBit = ParaNames.StandByRealTime
                    If (DevicePara(iBit).Changed = ParaChangedState.Changed) Then
                        ' A StandByRealTime change adds 128 to byte 12.
                        ParaSend(12) = CByte(ParaSend(12) + 128) 'negative flankentrigger
                    End If
                    iBit = ParaNames.SerialNumber
                    If (DevicePara(iBit).Changed = ParaChangedState.Changed) Then
                        UbTmp = 40
                        sTmp = DevicePara(iBit).Value
                        Do While UbTmp < 48
                            If Len(sTmp) > 0 Then
                                ParaSend(UbTmp) = Asc(Left(sTmp, 1))
                                sTmp = Mid(sTmp, 2)
                            Else
                                ParaSend(UbTmp) = Asc(" ")
                            End If
                            UbTmp = UbTmp + 1
                        Loop
                    End If
                End If
            
            End If

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' For each of the filter, standby, blower and therapy counters, this shows "0.0 h" and colours
    ''' the label. It then records zero as the pending value.
    ''' </summary>
    Public Overridable Function FADeleteClicked()
        Try
            Dim iTmp As Long
            iTmp = 0
            ' iTmp is 0, so the label always shows "0.0 h".
            prFrmTimesCounters.LblFilterAgeValue.Text = Format$(iTmp, "0.0") & " h"
            ' Zero times Convert is 0, so the label turns red whenever the saved value is nonzero,
            ' marking a pending reset. It stays black when the saved value is already zero. The
            ' comparison runs before SaveParaChanges, so it checks against the value saved before
            ' this reset.
            If (iTmp * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved) Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)  'Red
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, iTmp)

            ' iTmp is set again before each counter, so every counter gets zero independently of
            ' the one before.
            iTmp = 0
            prFrmTimesCounters.LblStandbyValue.Text = Format$(iTmp, "0.0") & " h"
            If (iTmp * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved) Then
                prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)  'Red
            Else
                prFrmTimesCounters.LblStandbyValue.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, iTmp)

            iTmp = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format$(iTmp, "0.0") & " h"
            If (iTmp * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved) Then
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)  'Red
            Else
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, iTmp)

            iTmp = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format$(iTmp, "0.0") & " h"
            If (iTmp * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved) Then
                prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)  'Red
            Else
                prFrmTimesCounters.LblTherapyValue.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, iTmp)


        Catch ex As Exception
            ' As above, any exception stops the remaining resets and is reported only under
            ' Debugvar.
            If Debugvar Then ErrorMessage("FADeleteClicked, " & ex.ToString, "AutoCPAP")
        End Try
    End Function


End Class
