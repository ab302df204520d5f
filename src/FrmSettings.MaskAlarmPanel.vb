' Restyles the mask alarm settings rows whenever PnlMaskAlarm's Enabled value changes, so that
' each row's colour and combo box match the device's current parameters. When the panel is
' enabled, it reads AutoState, MaskAlarmState and SafetyFrequency through
' prDeviceHandle.DevicePara. It then sets each row's panel and label to COLOR_PANEL (active) or
' COLOR_BACKGROUND (inactive) and enables or disables its combo box to match. When the panel is
' disabled, it only paints the rows with the background colour.
Imports System.Windows.Forms
Imports Tools

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ' Declaration


#Region "New"

    ''' <summary>
    ''' PnlMaskAlarm_EnabledChanged
    ''' </summary>
    Private Sub PnlMaskAlarm_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlMaskAlarm.EnabledChanged
        ' Any exception is logged and not rethrown, so rows restyled before the failure keep their
        ' new look.
        Try
            ' AutoState is tested before MaskAlarmState, so with AutoState 1 the mask alarm state
            ' is ignored. For example, AutoState 0 and MaskAlarmState 0 leave the switch row
            ' active while the delay and pressure difference rows are greyed and disabled. If
            ' MaskAlarmState is neither 0 nor 1, none of the three rows is changed.
            If PnlMaskAlarm.Enabled Then
                ' ***********************************************************************************************************
                ' Mask Alarm Switch
                If prDeviceHandle.DevicePara(ParaNames.AutoState).Value = 1 Then
                    ' FRONTPRESSURE
                    PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    ' With AutoState 1, all three mask alarm rows are greyed and none of their
                    ' combo boxes can be changed.
                    LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboMaskAlertOnOff.Enabled = False
                    PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboAlarmDelay.Enabled = False
                    PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboPressDiff.Enabled = False
                ElseIf prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 1 Then
                    ' MASKALARMON
                    PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    ' With the mask alarm on, the switch, delay and pressure difference rows all
                    ' become editable.
                    LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    CboMaskAlertOnOff.Enabled = True
                    PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    CboAlarmDelay.Enabled = True
                    PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    CboPressDiff.Enabled = True
                ElseIf prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ' MASKALARMOFF
                    PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    ' With the mask alarm off, only the switch stays editable, because delay and
                    ' pressure difference have no effect until it is turned on.
                    LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    CboMaskAlertOnOff.Enabled = True
                    PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboAlarmDelay.Enabled = False
                    PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboPressDiff.Enabled = False
                End If


                ' ***********************************************************************************************************
                ' Alarm Air Outlet
                LblAlarmAirOutlet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                ' Unlike the other rows, the air outlet row has no panel to recolour, and it is
                ' enabled without checking any device parameter.
                CboAlarmAirOutlet.Enabled = True

                ' ***********************************************************************************************************
                ' L/Min Volume
                PnlLMinVolume.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                ' The volume row, like the air outlet row, is always active while the panel is
                ' enabled.
                LblLMinVolume.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                CboLMinVolume.Enabled = True

                ' ***********************************************************************************************************
                ' Alarm Apnea
                If ParaNames.SafetyFrequency <> -1 Then
                    ' This is reached only when the SafetyFrequency index is not -1. Otherwise the
                    ' apnea row keeps whatever colour and enabled state it had before.
                    If prDeviceHandle.DevicePara(ParaNames.SafetyFrequency).Value = 0 Then
                        ' HFC_IDENTIFY
                        PnlAlarmApnea.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        ' A SafetyFrequency value of 0 is the only case that makes the apnea combo
                        ' box editable.
                        LblAlarmApnea.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        CboAlarmApnea.Enabled = True
                    Else
                        ' All others
                        PnlAlarmApnea.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Any non-zero SafetyFrequency greys out the apnea row and disables its
                        ' combo box.
                        LblAlarmApnea.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        CboAlarmApnea.Enabled = False
                    End If
                End If
            Else
                ' ***********************************************************************************************************
                ' Mask Alarm Switch
                PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                ' This branch changes only colours. The Enabled values of the combo boxes are left
                ' as the enabled branch last set them.
                LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                ' Alarm Air Outlet
                LblAlarmAirOutlet.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                ' Alarm Apnea
                PnlAlarmApnea.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                ' The apnea row is greyed here without checking the SafetyFrequency index.
                LblAlarmApnea.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                ' L/Min Volume
                PnlLMinVolume.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblLMinVolume.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End If
        Catch ex As System.Exception
            ' The exception text is joined into the message, and its stack trace is passed as the
            ' format argument.
            log.ErrorFormat("PnlMaskAlarm_EnabledChanged, " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub

#End Region

End Class
