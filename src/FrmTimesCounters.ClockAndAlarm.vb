' Keeps the form's date and time pickers running from the device's clock parameters, and maps the
' alarm checkboxes onto device alarm parameters. On each timer tick the shown date and time are
' rebuilt from the device parameters plus a second offset. When m_TimeWasManuallyChanged is set,
' the picker values are first written back through prDeviceHandle. The alarm checkbox writes
' either AlarmClock (inverted) or AlarmClockState, depending on the device big type. It turns red
' when the pending value differs from the saved one and enables the dependent alarm and slumber
' controls.
Option Explicit On 

Imports ObdeRa.Utilities
Imports FormatierungsLib
Imports log4net
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Runs on every TimerNow tick. It advances the displayed clock by rebuilding it from the
    ''' stored hour, minute, second and date parameters rather than by adding to the picker value
    ''' itself.
    ''' </summary>
    Private Sub TimerNow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerNow.Tick
        Try
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then

                Dim currentDevice As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice

                ' CALYPSO and TRENDLIFE devices are skipped entirely, so their pickers are not
                ' advanced and the second counter does not grow.
                If Not (currentDevice.ID = AcceptedDevices.CALYPSO.ID  _
                    Or currentDevice.ID = AcceptedDevices.TRENDLIFE.ID) Then


                    ' Grows by one on every tick for all other devices, in both branches below;
                    ' nothing in this file resets it.
                    m_totalSecondCounter += 1

                    Dim returnOffset As Integer
                    'if time had been changed, save it to the CMV4000
                    'else return the seconds that elapsed during buildup
                    If m_TimeWasManuallyChanged Then
                        ' After a manual change the offset is a single second past the stored
                        ' parameters, not the whole accumulated count.
                        returnOffset = 1

                        ' CI protocol devices never get a seconds parameter written, and the
                        ' rebuild below likewise skips reading one for them.
                        If currentDevice.IsCIProtocoll = False Then
                            prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(Second(m_TimePicker.Value)))
                        End If
                        prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(m_TimePicker.Value)))
                        prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(m_TimePicker.Value)))
                        prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(Microsoft.VisualBasic.DateAndTime.Day(m_DatePicker.Value)))
                        prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Microsoft.VisualBasic.DateAndTime.Month(m_DatePicker.Value)))
                        ' Only two year digits are stored: a year of 2024 is saved as 24, and the
                        ' rebuild below adds 2000 back.
                        prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(m_DatePicker.Value) Mod 100))
                        ' With Monday as the first day, Weekday yields Monday = 1 through Sunday =
                        ' 7.
                        prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Microsoft.VisualBasic.DateAndTime.Weekday(m_DatePicker.Value, Microsoft.VisualBasic.FirstDayOfWeek.Monday)))

                    Else
                        ' Without a manual change, the display is the stored device time plus
                        ' every second counted so far. For example, parameters 10:30:20 with a
                        ' counter of 5 show 10:30:25.
                        returnOffset = m_totalSecondCounter
                    End If

                    Dim secondaryDate As Date
                    Dim secondaryTime As Date

                    With Me

                        secondaryDate = DateSerial(2000 + prDeviceHandle.DevicePara(Deklarationen.ParaNames.DateYear).Value, _
                                                   prDeviceHandle.DevicePara(Deklarationen.ParaNames.DateMonth).Value, _
                                                   prDeviceHandle.DevicePara(Deklarationen.ParaNames.DateDay).Value)

                        secondaryTime = TimeSerial(prDeviceHandle.DevicePara(Deklarationen.ParaNames.TimeHour).Value, _
                                                   prDeviceHandle.DevicePara(Deklarationen.ParaNames.TimeMinute).Value, 0)

                        ' TimeSerial returns a Date on the minimum date, so its Ticks equal the
                        ' time since midnight; adding them merges hour and minute onto the date
                        ' built above.
                        secondaryDate = secondaryDate.AddTicks(secondaryTime.Ticks)

                        If currentDevice.IsCIProtocoll = False Then
                            secondaryDate = DateAdd(DateInterval.Second, prDeviceHandle.DevicePara(Deklarationen.ParaNames.TimeSecond).Value, secondaryDate)
                        End If

                        ' Applied last, after the stored seconds, so the offset adds on top of the
                        ' device's own second value.
                        secondaryDate = DateAdd(DateInterval.Second, returnOffset, secondaryDate)

                        ' Both pickers receive the same full date-and-time value.
                        m_DatePicker.Value = secondaryDate
                        m_TimePicker.Value = secondaryDate

                    End With

                End If

            End If
        Catch ex As Exception

            ' The error is only logged and not rethrown, so the next tick simply tries again.
            log.ErrorFormat("error in Method: TimerNow_Tick " + ex.ToString(), ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Converts the checkbox into a pending 0/1 alarm parameter, colours the box red when that
    ''' differs from the saved value, and enables or greys out the alarm time, slumber and related
    ''' labels to match.
    ''' </summary>
    Private Sub ChkActiveAlarm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkActiveAlarm.CheckedChanged
        Try
            ' Does nothing until IsInitialized is set, so changes to the box before that write no
            ' parameter.
            If IsInitialized = False Then Exit Sub

            Dim Wert As Long
            Dim DeviceBigType As Integer

            If ChkActiveAlarm.Checked Then Wert = 1 Else Wert = 0

            DeviceBigType = GetDeviceBigType()

            ' For big types 12, 13 and 15 the box drives AlarmClock with the value inverted:
            ' checked stores 0 and unchecked stores 1.
            If DeviceBigType = 12 Or DeviceBigType = 13 Or DeviceBigType = 15 Then

                If Wert = 0 Then

                    Wert = 1

                Else

                    Wert = 0

                End If

                ' Black means the pending value equals the saved one. Red means an unsaved
                ' difference.
                If Wert = prDeviceHandle.DevicePara(ParaNames.AlarmClock).Saved Then

                    Me.ChkActiveAlarm.ForeColor = Color.Black

                Else

                    Me.ChkActiveAlarm.ForeColor = ColorTranslator.FromOle(COLOR_RED)

                End If

                prDeviceHandle.SaveParaChanges(ParaNames.AlarmClock, Wert)

                If ChkActiveAlarm.Checked Then

                    PnlSlumber.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumberOn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumberOnOff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumberOnOff.Enabled = True
                    BtnSlumber.Enabled = True

                Else

                    PnlSlumber.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumberOn.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumberOnOff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumberOnOff.Enabled = False
                    BtnSlumber.Enabled = False

                End If

                ' The alarm time and slumber choice stay editable only when AlarmClockState
                ' already has a value of 1 as well as the box being checked.
                If prDeviceHandle.DevicePara(ParaNames.AlarmClockState).value = 1 And ChkActiveAlarm.Checked = True Then

                    PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    DTPAlarm.Enabled = True
                    CboSlumber.Enabled = True

                Else

                    PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    DTPAlarm.Enabled = False
                    CboSlumber.Enabled = False

                End If

            Else

                ' All other big types write AlarmClockState directly, with checked as 1. Here
                ' every alarm and slumber control follows the box together.
                If Wert = prDeviceHandle.DevicePara(ParaNames.AlarmClockState).Saved Then

                    Me.ChkActiveAlarm.ForeColor = Color.Black

                Else

                    Me.ChkActiveAlarm.ForeColor = ColorTranslator.FromOle(COLOR_RED)

                End If

                prDeviceHandle.SaveParaChanges(ParaNames.AlarmClockState, Wert)

                If ChkActiveAlarm.Checked Then

                    PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    PnlSlumber.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumberOn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumberOnOff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    DTPAlarm.Enabled = True
                    CboSlumber.Enabled = True
                    LblSlumberOnOff.Enabled = True
                    BtnSlumber.Enabled = True

                Else

                    PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlSlumber.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumberOn.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumberOnOff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    DTPAlarm.Enabled = False
                    CboSlumber.Enabled = False
                    LblSlumberOnOff.Enabled = False
                    BtnSlumber.Enabled = False

                End If

            End If

        Catch ex As Exception
            ' The error is shown only when Debugvar is true; otherwise it is silently dropped.
            If Debugvar = True Then ErrorMessage("ChkActiveAlarm_CheckedChanged, " & ex.ToString(), "FrmTimesCounters")
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the three alarm panels together with the checkbox, but only for a current
    ''' device whose data source is SD_INIT.
    ''' </summary>
    Private Sub ChkChangeAlarmParas_CheckedChanged(ByVal sender As Object, _
                                                    ByVal e As System.EventArgs) _
                                                    Handles ChkChangeAlarmParas.CheckedChanged

        Try

            If DeviceModel.getInstance().CurrentDevice Is Nothing Then
                exit sub
            End If

            ' For any other data source the panels keep their current visibility.
            If DeviceModel.getInstance().CurrentDevice.DataSource.ID <> DeviceGroupId.SD_INIT Then
                Exit Sub
            End If

            PnlActiveAlarm.Visible = ChkChangeAlarmParas.Checked
            PnlAlarmPara.Visible = ChkChangeAlarmParas.Checked
            PnlSlumber.Visible = ChkChangeAlarmParas.Checked

        Catch ex As Exception
            ' The error is logged and not rethrown.
            log.ErrorFormat("Error in eventhandler ChkChangeAlarmParas_CheckedChanged " + ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub CboHour_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("CboHour_SelectedIndexChanged, " & ex.ToString(), "FrmTimesCounters")
        End Try
    End Sub

    Private Sub CboMinute_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("CboMinute_SelectedIndexChanged, " & ex.ToString(), "FrmTimesCounters")
        End Try
    End Sub

End Class
