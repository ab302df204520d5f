' Event handlers on the settings form that edit the device parameters held in prDeviceHandle. Each
' edit calls SaveParaChanges with the new value and colours its control red when the value differs
' from the parameter's Saved value, or black when it matches. Switching between automatic and
' fixed mode, or turning the mask alert on or off, also enables or greys out dependent panels.
' Sending goes through the MDI parent FrmMain, which picks a route from the realtime state, the
' online state and the data source, and its Finally block restores the window and port. Resetting
' reverts changed parameters and rewrites the view.
Option Strict Off
Option Explicit On

Imports ObdeRa.devicemgt
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.devicelog

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the main form's font settings when the form loads. Exceptions are only reported when
    ''' Debugvar is set; otherwise they are swallowed.
    ''' </summary>
    Private Sub FrmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            PRFrmMain.WriteFontSettings()
        Catch ex As System.Exception
            If Debugvar Then ErrorMessage("FrmSettings_Load, " + ex.ToString, "FrmSettins.vb")
        End Try
    End Sub


    Private Sub ChkPINActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkPINActive.CheckedChanged
        Try
            ' Only the listed device types react. For any other type the checkbox is not coloured,
            ' no change is stored and TxtPIN stays as it was.
            Select Case GetDeviceBigType()
                Case 0, 3, 4, 5, 6, 7, 12, 11, 13, 14, 15
                    Dim ChangeValue As Long

                    If ChkPINActive.Checked Then ' the new tag should be active; if not
                        ChangeValue = 1
                    Else
                        ChangeValue = 0
                    End If
                    ' Red marks an edit that has not been sent yet. For example, with Saved = 1,
                    ' unchecking gives 0 and the box turns red, and checking it again gives 1 and
                    ' turns it black. The comparison uses Saved, so it does not matter that the
                    ' value is stored afterwards.
                    If ChangeValue = prDeviceHandle.DevicePara(ParaNames.PinState).Saved Then
                        ChkPINActive.ForeColor = Color.Black  ' if they are the same de color must be black
                    Else
                        ChkPINActive.ForeColor = ColorTranslator.FromOle(COLOR_RED) ' otherwise it should be red
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.PinState, ChangeValue) ' set new value in tag
                    ' The PIN text box can only be edited while PIN protection is switched on.
                    If ChangeValue = 1 Then
                        TxtPIN.Enabled = True
                    Else
                        TxtPIN.Enabled = False
                    End If
            End Select

        Catch ex As System.Exception
            If Debugvar Then ErrorMessage("ChkPINActive_CheckedChanged, " + ex.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub BtnAutomatic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAutomatic.Click
        Dim ChangeValue As Long

        Try
            ' The toggle starts from the pending Value, not from Saved, so repeated clicks flip
            ' between the two modes. A value of 0 becomes 1, and any other value becomes 0.
            ChangeValue = prDeviceHandle.DevicePara(ParaNames.AutoState).Value
            If (ChangeValue = 0) Then
                ChangeValue = 1
            Else
                ChangeValue = 0
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.AutoState, ChangeValue) ' set value in tag
            ' The colour compares the new value against Saved. For example, with Saved = 0, one
            ' click gives 1 and turns the label red, and a second click gives 0 and turns it black
            ' again.
            If ChangeValue <> prDeviceHandle.DevicePara(ParaNames.AutoState).Saved Then
                LblAutomaticValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) ' ändern
            Else
                LblAutomaticValue.ForeColor = Color.Black  ' if they are the same de color must be black
            End If

            ' Automatic mode enables threshold, delay and accuracy. For curve index 4 it also
            ' greys out the mask alert group. Fixed mode does the reverse, and it enables the
            ' alarm delay and pressure difference controls only when MaskAlarmState is 1.
            Select Case ChangeValue
                Case 1     ' 0 - fixed ; 1 - automatic
                    ' The label shows the current mode (string 18, automatic), and the button text
                    ' offers the other mode (string 19).
                    LblAutomaticValue.Text = PRFrmMain.DeviceLng(18)    ' | automatic
                    BtnAutomatic.Text = PRFrmMain.DeviceLng(19)         ' button fixed
                    Select Case GetDeviceBigType()
                        Case 0, 3, 4, 5, 6, 7, 11, 12, 13, 14, 15
                            PnlThreshold.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            LblThreshold.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            CboThreshold.Enabled = True
                            PnlDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            LblDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            CboDelay.Enabled = True
                            PnlAccuracy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            LblAccuracy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            CboAccuracy.Enabled = True
                    End Select
                    ' Only curve index 4 touches the mask alert controls. For other curves they
                    ' keep whatever state they had.
                    If SelectedCurveIndex = 4 Then
                        PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        CboMaskAlertOnOff.Enabled = False

                        PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        CboAlarmDelay.Enabled = False

                        PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        CboPressDiff.Enabled = False
                    End If
                Case 0    ' 0 - fixed ; 1 - automatic
                    LblAutomaticValue.Text = PRFrmMain.DeviceLng(19)
                    BtnAutomatic.Text = PRFrmMain.DeviceLng(18) ' button automatic
                    Select Case GetDeviceBigType()
                        Case 0, 3, 4, 5, 6, 7, 11, 12, 13, 14, 15
                            PnlThreshold.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblThreshold.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            CboThreshold.Enabled = False
                            PnlDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            CboDelay.Enabled = False
                            PnlAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            CboAccuracy.Enabled = False
                    End Select
                    If SelectedCurveIndex = 4 Then
                        PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        CboMaskAlertOnOff.Enabled = True
                        ' This repeats the rule in CboMaskAlertOnOff_SelectedIndexChanged, so that
                        ' returning to fixed mode restores the dependents to match the current
                        ' mask alert setting.
                        If prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 1 Then
                            PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            CboAlarmDelay.Enabled = True

                            PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            CboPressDiff.Enabled = True
                        Else
                            PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            CboAlarmDelay.Enabled = False

                            PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            CboPressDiff.Enabled = False
                        End If
                    End If


            End Select
            ' Redraws the canvas so the graphic reflects the new mode.
            PicDrawCanvas.Invalidate()
        Catch ex As System.Exception
            If Debugvar Then ErrorMessage("BtnAutomatic_Click, " + ex.ToString, "FrmSettins.vb")
        End Try
    End Sub


    '****************************************************************************************************************************
    '*  Send Parameters Button
    '****************************************************************************************************************************
    Public Sub BtnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSend.Click

        ' With Option Strict Off this assignment is an implicit cast of the MDI parent to FrmMain.
        Dim parentWin As FrmMain = Me.MdiParent

        Try
            Try
                ' Exit Sub here still runs the outer Finally. So the progress view is closed, the
                ' port is disengaged and the parent is re-enabled even though nothing was sent.
                If parentWin.checkCalibrationAndShowMessage() Then Exit Sub
                Dim view As String = ResourceTools.getResourceString(parentWin.IniLng, 36, "Data Export")
                Dim text As String = ResourceTools.getResourceString(parentWin.IniLng, 37, "Sending Parameters")
                Dim button1 As String = ResourceTools.getResourceString(parentWin.BtnLng, 3, "Cancel")
                ' The progress view is set up with 12 steps and cannot be cancelled.
                Dim max As Integer = 12
                Dim mayCancel As Boolean = False
                parentWin.TryToInitProgressView(view, text, max, button1, mayCancel)
                parentWin.TryToShowProgressView()
                ' Disabling the parent blocks user input while sending. The Finally block
                ' re-enables it.
                parentWin.Enabled = False
                ' There are two routes. While realtime requests are running, parameters are sent
                ' with SendParametersClickedDuringReal without checking the current device.
                ' Otherwise a current device is needed, and nothing happens if there is none.
                If Not DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                    If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                        Dim selDevice As BreathDevice = DeviceModel.getInstance.CurrentDevice
                        ' An online CPAP device gets the port engaged before sending, and then the
                        ' parent's changed status is updated. PDB and SD sources are handed to
                        ' SendParametersToSD instead. An offline device leads to a Yes/No prompt
                        ' that can start a device search. Any other state sends nothing.
                        If (selDevice.OnlineState = OnlineState.ONLINE) And (selDevice.DataSource Is DeviceGroup.CPAP) Then  'checking for Online State
                            devicelog.DeviceModel.getInstance.PortCommunication.engageCurPort()
                            prDeviceHandle.SendParametersClicked()
                            parentWin.catchParameterChangedStatus()
                        ElseIf (selDevice.OnlineState = OnlineState.ONLINE) And ((selDevice.DataSource Is DeviceGroup.PDB) Or (selDevice.DataSource Is DeviceGroup.SD_Device) Or (selDevice.DataSource Is DeviceGroup.SD_INIT)) Then
                            parentWin.SendParametersToSD()
                        ElseIf selDevice.OnlineState = OnlineState.OFFLINE Then
                            If MsgBox(parentWin.IniLng(7) + vbNewLine + parentWin.IniLng(25), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                                'Search Devices
                                parentWin.MnuASearch_Click(sender, e)
                            End If
                        End If
                        selDevice = Nothing
                    End If
                Else
                    devicelog.DeviceModel.getInstance.PortCommunication.engageCurPort()
                    prDeviceHandle.SendParametersClickedDuringReal()
                    parentWin.catchParameterChangedStatus()
                End If
            Catch ex As Exception
                ' Errors are logged rather than shown to the user. The outer Finally still runs
                ' afterwards.
                log.Error("error in Messagehandler BtnSend_Click", ex)
            End Try
        Finally
            'always disengage port
            parentWin.TryToCloseProgressView()
            ' The port is disengaged on every path, including paths that never engaged it.
            DeviceModel.getInstance.PortCommunication.disengageCurPort()
            parentWin.Enabled = True
            ' Repaints the graphic and refreshes the send button after every attempt, then gives
            ' focus back to the main window.
            PnlGraphic.Invalidate()
            changeSendButtonFrame()
            parentWin.Activate()
        End Try

    End Sub


    '*******************************************************************************************************************************
    '* Reset Button
    '*******************************************************************************************************************************
    Public Sub BtnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnReset.Click
        Dim i As Integer

        Try
            ' checks all parameters of all devices
            For i = 0 To UBound(prDeviceHandle.DevicePara) ' goes through all parameters
                ' Only parameters with Form = 0 and Changed = 1 are reverted. All other parameters
                ' keep their pending values.
                If (((prDeviceHandle.DevicePara(i).Form = 0) And (prDeviceHandle.DevicePara(i).Changed = 1))) Then
                    prDeviceHandle.ResetParametersClicked(i)
                End If
            Next i


            ' After reverting, the controls are rewritten from the parameter values so that they
            ' show the restored settings.
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            PnlGraphic.Invalidate()
            changeSendButtonFrame()
        Catch ex As System.Exception
            If Debugvar Then ErrorMessage("BtnReset_Click, " + ex.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub CboMaskAlertOnOff_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboMaskAlertOnOff.SelectedIndexChanged

        Try
            ' Skips changes raised before the form is initialized, so that filling the combo box
            ' does not register as a user edit.
            If Not Me.IsInitialized Then
                Exit Sub
            End If
            ' The selected index is mapped to a parameter value as index * VStep + Min before
            ' comparing with Saved. For example, with Min = 0 and VStep = 1, index 1 gives 1, so
            ' if Saved is 0 the combo box turns red.
            If (CboMaskAlertOnOff.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).VStep + prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Min <> prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Saved) Then
                CboMaskAlertOnOff.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboMaskAlertOnOff.ForeColor = Color.Black  ' if they are the same de color must be black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.MaskAlarmState, CboMaskAlertOnOff.SelectedIndex)

            ' Dependents are updated only while the combo box is enabled. When BtnAutomatic has
            ' disabled it (automatic mode on curve 4), the alarm delay and pressure difference
            ' controls keep the greyed state that BtnAutomatic gave them.
            If (CboMaskAlertOnOff.Enabled) Then
                ' This reads the Value that SaveParaChanges has just stored.
                If (prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 1) Then
                    PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    CboAlarmDelay.Enabled = True

                    PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    CboPressDiff.Enabled = True
                Else
                    PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboAlarmDelay.Enabled = False

                    PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboPressDiff.Enabled = False
                End If
            End If
            PicDrawCanvas.Invalidate()
        Catch ex As System.Exception
            ' Unlike the other handlers, this one always logs errors through log, whatever
            ' Debugvar is set to.
            log.ErrorFormat("Error in Eventhandler CboMaskAlertOnOff_SelectedIndexChanged " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

End Class
