' These handlers keep pending device-parameter edits on the settings form in step with the saved
' values. Each handler reads the control's new state and derives the value the device would hold.
' It compares that value with the parameter's Saved value, colors the control red when they differ
' or black when they match, and records the edit through prDeviceHandle.SaveParaChanges. The
' automatic checkbox and the trigger-switch button also enable or gray out their dependent panels
' and controls. CboPress6 writes ITrigger when Mode is 5 and ETrigger otherwise, and every handler
' catches its exceptions and only reports or logs them.
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports Tools
Imports FormatLibrary.Formatting
Imports ObdeRa.InputValueCheck
Imports ObdeRa.TRENDMessage
Imports Tools.MainTools

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Automatic"
    Private Sub ChkAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAuto.CheckedChanged
        Try
            ' Changes made before IsInitialized is set leave the device handle untouched.
            If ((Not IsInitialized)) Then Exit Sub

            Dim value As Long
            ' The mapping is inverted: checked stores 0 and unchecked stores 1. For example,
            ' checking the box while Saved is 0 gives value 0 and black text.
            If ChkAuto.Checked = True Then
                value = 0
            Else
                value = 1
            End If

            If value = prDeviceHandle.DevicePara(ParaNames.AutoActive).Saved Then
                ChkAuto.ForeColor = System.Drawing.Color.Black
            Else
                ChkAuto.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            End If

            ' The value is recorded even when it equals Saved, so returning to the saved state is
            ' also written through.
            prDeviceHandle.SaveParaChanges(ParaNames.AutoActive, value)

            ' handleAutomaticControls runs before the panel recoloring and enabling below.
            handleAutomaticControls()

            If ChkAuto.Checked = True Then
                PnlAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblAutomaticValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                CboAutomatic.Enabled = True
                BtnAutomatic.Enabled = True
                LblAutomaticValue.Enabled = True
            Else
                PnlAutomatic.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblAutomatic.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblAutomaticValue.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                CboAutomatic.Enabled = False
                BtnAutomatic.Enabled = False
                LblAutomaticValue.Enabled = False
                ' When automatic is switched off, a visible combo is reset to its first entry.
                If CboAutomatic.Visible Then
                    CboAutomatic.SelectedIndex = 0
                End If
            End If
        Catch exc As Exception
            If Debugvar = True Then ErrorMessage("ChkActiveAlarm_CheckedChanged, " & exc.ToString, "FrmTimesCounters")
        End Try
    End Sub
#End Region

#Region "Mode 5 new"
    Public Sub CboPress6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboPress6.SelectedIndexChanged
        Try
            Dim cbo As ComboBox
            cbo = sender
            ' If this runs with a different ComboBox whose Name matches CboPress6's, its index is
            ' copied onto CboPress6. Through the Handles clause, that copy can raise this handler
            ' again with CboPress6 as the sender.
            If (sender IsNot CboPress6) And cbo.Name = CboPress6.Name Then
                CboPress6.SelectedIndex = cbo.SelectedIndex
            End If
            If prDeviceHandle.DevicePara(ParaNames.Mode).value = 5 Then
                ' The index is turned into a device value as index * VStep + Min. For example,
                ' index 3 with VStep 2 and Min 1 gives 7, which is compared with Saved.
                ' SaveParaChanges still receives the raw index.
                Dim deviceValue = (CboPress6.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.ITrigger).VStep) + prDeviceHandle.DevicePara(ParaNames.ITrigger).Min
                If deviceValue <> prDeviceHandle.DevicePara(ParaNames.ITrigger).Saved Then
                    CboPress6.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress6.ForeColor = System.Drawing.Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.ITrigger, CboPress6.SelectedIndex)
            Else
                ' Any Mode other than 5 applies the same index-to-value mapping to ETrigger
                ' instead.
                Dim deviceValue = (CboPress6.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.ETrigger).VStep) + prDeviceHandle.DevicePara(ParaNames.ETrigger).Min
                If deviceValue <> prDeviceHandle.DevicePara(ParaNames.ETrigger).Saved Then
                    CboPress6.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress6.ForeColor = System.Drawing.Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.ETrigger, CboPress6.SelectedIndex)
            End If
        Catch exc As Exception
            If Debugvar = True Then ErrorMessage("CboPress5_SelectedIndexChanged, " & exc.ToString, "FrmSettings.vb")
        End Try
    End Sub
#End Region

#Region "Switch Screen to 6 Fields"

    Public Sub BtnPress5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPress5.Click
        Try
            ' Trigger toggles between 0 and 1, and any nonzero current value becomes 0.
            Dim switchPress5 As Integer = prDeviceHandle.DevicePara(ParaNames.Trigger).Value
            If switchPress5 = 0 Then
                switchPress5 = 1
            Else : switchPress5 = 0
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.Trigger, switchPress5)

            ' The red/black marking is decided after the new value has been recorded.
            If switchPress5 <> prDeviceHandle.DevicePara(ParaNames.Trigger).Saved Then
                LblSwitchPress5.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                LblSwitchPress5.ForeColor = System.Drawing.Color.Black
            End If

            ' The label shows the current state and the button offers the opposite one. Only state
            ' 1 enables CboPress6 and gives its panel the active color.
            Select Case switchPress5
                Case 1
                    LblSwitchPress5.Text = PRFrmMain.DeviceLng(18)
                    BtnPress5.Text = PRFrmMain.DeviceLng(19)
                    PnlPress6.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblPress6.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    CboPress6.Enabled = True
                Case 0
                    LblSwitchPress5.Text = PRFrmMain.DeviceLng(19)
                    BtnPress5.Text = PRFrmMain.DeviceLng(18)
                    PnlPress6.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblPress6.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    CboPress6.Enabled = False
            End Select
        Catch exc As Exception
            If Debugvar = True Then ErrorMessage("BtnAutomatic_Click, " & exc.ToString, "FrmSettins.vb")
        End Try
    End Sub

#End Region

    Private Sub BtnTherapySettings_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The parameter view opens only when the current device reports ONLINE and a device
            ' handle exists. Errors are logged rather than shown.
            If DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
                If prDeviceHandle IsNot Nothing Then
                    prDeviceHandle.showParameterView()
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method: BtnTherapySettings_Click, " & ex.ToString, "FrmSettings.vb")
        End Try
    End Sub

    Private Sub CboMaskType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboMaskType.SelectedIndexChanged
        Try
            ' deviceValue is an Object, so the <> comparison with Saved is evaluated at run time.
            ' For example, index 2 with VStep 1 and Min 0 gives 2.
            Dim deviceValue As Object = (CboMaskType.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MaskType).VStep) + prDeviceHandle.DevicePara(ParaNames.MaskType).Min
            If deviceValue <> prDeviceHandle.DevicePara(ParaNames.MaskType).Saved Then
                CboMaskType.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboMaskType.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.MaskType, CboMaskType.SelectedIndex)
        Catch ex As Exception
            log.Error("error during MaskType_selection in Eventhandler :  CboMaskType_SelectedIndexChanged", ex)
        End Try
    End Sub

    Private Sub CboAZV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboAZV.SelectedIndexChanged
        Try
            ' AZV follows the same index * VStep + Min comparison as the mask type, again storing
            ' the raw index.
            Dim deviceValue As Object = (CboAZV.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AZV).VStep) + prDeviceHandle.DevicePara(ParaNames.AZV).Min
            If deviceValue <> prDeviceHandle.DevicePara(ParaNames.AZV).Saved Then
                CboAZV.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboAZV.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.AZV, CboAZV.SelectedIndex)
        Catch ex As Exception
            log.Error("error during AZV_selection in Eventhandler :  CboAZV_SelectedIndexChanged", ex)
        End Try
    End Sub

End Class
