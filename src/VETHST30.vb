' Adapts the shared VetT2 device behaviour to one device model. It sets that model's parameter
' defaults, builds the parameter popup to match the selected breathing mode, rebuilds the
' unit-dependent pressure lists on the settings form, and draws the axes and grid of the settings
' diagram. Every list is built the same way: it walks a parameter's range from Min in VStep
' increments up to Max, divides by Convert for display, and selects the entry at (Value - Min) /
' VStep, so list positions and stored values stay index-aligned. Both DesignView and the
' ParameterChanged handler set PnlPress6's enabled state from the Trigger value. Errors in the GUI
' methods are logged and swallowed rather than rethrown.
Imports ObdeRa.gui
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog


Partial Public Class VETHST30
    Inherits ObdeRa.VetT2

#Region "Constructor"

    Public Sub New()
        ' DefStructPara is this class's override, so the base definitions are built first and then
        ' overwritten with this model's defaults. It must run before anything reads
        ' Device.DevicePara.
        DefStructPara()
        ' Patient structures are defined after the parameter structures.
        DefStructPatient()
        'Zusätzliches Warten bei Verbindungsversuch
        'erhöht, da die Produktiv-Geräte PC-BOX Adaptor nachrüsten müssen
        WaitTime = 0
        WaitTimeBetween = 200
        ' From this point every change raised through Device.ParameterChanged reaches
        ' OnParameterChanged, including changes made after DesignView has already built the popup.
        AddHandler Device.ParameterChanged, AddressOf OnParameterChanged
    End Sub

    ''' <summary>
    ''' Only the parameter named "Trigger" matters here; all other changes are ignored. The sixth
    ''' pressure panel on the shared popup is enabled exactly when Trigger equals 1. This matches
    ''' the check DesignView makes for BIPAPT, so pressing the trigger button updates the panel
    ''' without rebuilding the form.
    ''' </summary>
    Public Sub OnParameterChanged(ByVal parameter As Device.Parameter)
        If parameter.Name = "Trigger" Then
            ' The comparison yields a Boolean. A Trigger value of 0 or any value other than 1
            ' disables the panel.
            gui.ViewUtils.enableParameterPanel(Deklarationen.prFrmParameterPopup.PnlPress6, (parameter.Value = 1))
        End If
    End Sub

#End Region

#Region "GUI"


    ''' <summary>
    ''' Shows, hides, labels and fills each popup row according to the current Mode value. Row 1 is
    ''' always shown. Rows 2–4 (expiratory pressure, inspiratory and expiratory slope), target
    ''' volume and additional pressure appear in every non-CPAP mode. The trigger rows, safety
    ''' frequency and inspiration-time limits depend on the specific BIPAP mode, and frequency,
    ''' inspiration and delay time appear only in BIPAPST and BIPAPT.
    ''' </summary>
    Public Overloads Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized stays False while the controls are being filled. It is set back to True
        ' only after the listeners have been reattached.
        Frm.IsInitialized = False
        Try
            MyBase.DesignView(Frm)
            ' Listeners are detached before any combo gets its items or index. They are reattached
            ' in Finally, so an exception part-way through never leaves the form without its
            ' control listeners.
            Frm.unregisterCtrlListener()
            ' The mode combo offers only CPAP, BIPAPS, BIPAPST and BIPAPT, in that order.
            Dim modeEntries As IList = DeviceMode.getParameterEntryList(New DeviceMode() {DeviceMode.CPAP, DeviceMode.BIPAPS, DeviceMode.BIPAPST, DeviceMode.BIPAPT})
            gui.ViewUtils.initParameterControl(Frm.CboMode, Device.DevicePara(ParaNames.Mode), modeEntries)
            gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
            ' Row 1 stays visible in every mode. Its label and bound parameter switch between the
            ' CPAP pressure and the inspiratory pressure below.
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)

            ' In CPAP the first pressure row edits PressCPAP. In any other mode the same combo is
            ' bound to PressureInsp, and the label text changes with it.
            If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.CPAP.Value Then
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressCPAP), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
            Else
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(41)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressureInsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressureInsp)
            End If

            ' Each of the next three blocks tests the mode again on its own. In CPAP, the
            ' expiratory pressure row and both slope rows are hidden instead of filled.
            If Device.DevicePara(ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                Frm.LblPress2.Text = PRFrmMain.DeviceLng(42)
                gui.ViewUtils.initParameterControl(Frm.CboPress2, Device.DevicePara(ParaNames.PressureExsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.PressureExsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
            End If

            If Device.DevicePara(ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                Frm.LblPress3.Text = PRFrmMain.DeviceLng(43)
                gui.ViewUtils.initParameterControl(Frm.CboPress3, Device.DevicePara(ParaNames.SlopeInsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress3, ParaNames.SlopeInsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
            End If

            If Device.DevicePara(ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                Frm.LblPress4.Text = PRFrmMain.DeviceLng(44)
                gui.ViewUtils.initParameterControl(Frm.CboPress4, Device.DevicePara(ParaNames.SlopeExsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.SlopeExsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
            End If

            ' In BIPAPS and BIPAPST, row 5 is an ITrigger combo. In BIPAPT, row 5 becomes a button
            ' bound to Trigger, with its label on LblPress7. In CPAP both variants are hidden.
            If (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Or (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, False)
                Frm.LblPress5.Text = PRFrmMain.DeviceLng(57)
                gui.ViewUtils.initParameterControl(Frm.CboPress5, Device.DevicePara(ParaNames.ITrigger), False)
                gui.ViewUtils.colorControl(Frm.CboPress5, ParaNames.ITrigger)
            ElseIf Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, True)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                Frm.LblPress7.Text = PRFrmMain.PatLng(41)
                gui.ViewUtils.initParameterControl(Frm.BtnPress5, Device.DevicePara(ParaNames.Trigger), False)
                gui.ViewUtils.colorControl(Frm.BtnPress5, ParaNames.Trigger)
                ' In BIPAPT, the sixth panel is usable only while Trigger is 1. This is the same
                ' rule OnParameterChanged applies later.
                gui.ViewUtils.enableParameterPanel(Frm.PnlPress6, Device.DevicePara(ParaNames.Trigger).Value = 1)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, False)
            End If

            ' Row 6 carries ETrigger in BIPAPS and BIPAPST. In BIPAPT it is reused for ITrigger
            ' under label 57, the label row 5 uses for ITrigger in the other two modes. In CPAP it
            ' is hidden.
            If (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Or (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, True)
                Frm.LblPress6.Text = PRFrmMain.DeviceLng(58)
                gui.ViewUtils.initParameterControl(Frm.CboPress6, Device.DevicePara(ParaNames.ETrigger), False)
                gui.ViewUtils.colorControl(Frm.CboPress6, ParaNames.ETrigger)
                ' The panel is forced on here, so an earlier BIPAPT build that disabled it because
                ' Trigger was 0 does not leave it disabled in S or ST mode.
                gui.ViewUtils.enableParameterPanel(Frm.PnlPress6, True)
            ElseIf Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, True)
                Frm.LblPress6.Text = PRFrmMain.DeviceLng(57)
                gui.ViewUtils.initParameterControl(Frm.CboPress6, Device.DevicePara(ParaNames.ITrigger), False)
                gui.ViewUtils.colorControl(Frm.CboPress6, ParaNames.ITrigger)
                gui.ViewUtils.enableParameterPanel(Frm.PnlPress6, Device.DevicePara(ParaNames.Trigger).Value = 1)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, False)
            End If

            ' Safety frequency is shown only in BIPAPS. The combo always holds two fixed texts, so
            ' Value must be Min or Min + VStep. For example, Min 0, VStep 1 and Value 1 select
            ' index 1, the DeviceLng(18) entry.
            If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, True)
                Frm.LblSafetyFrequency.Text = PRFrmMain.DeviceLng(72)
                gui.ViewUtils.colorControl(Frm.CboSafetyFrequency, ParaNames.SafetyFrequency)
                With Frm.CboSafetyFrequency
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(19))
                    .Items.Add(PRFrmMain.DeviceLng(18))
                    ' The Double result is converted to Integer for SelectedIndex. A value that
                    ' yields an index outside the two items makes the setter throw. The Catch
                    ' block then logs it, the remaining rows stay unbuilt, and Finally still
                    ' reattaches the listeners.
                    .SelectedIndex = (Device.DevicePara(ParaNames.SafetyFrequency).Value - Device.DevicePara(ParaNames.SafetyFrequency).Min) / Device.DevicePara(ParaNames.SafetyFrequency).VStep
                    ' The Tag holds the parameter name, as on the other combos filled by hand
                    ' here, tying the control to its DevicePara entry.
                    .Tag = Device.DevicePara(ParaNames.SafetyFrequency).Name
                End With
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, False)
            End If

            If Device.DevicePara(ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.TargetVolume, True)
                Frm.LblTargetVolume.Text = PRFrmMain.DeviceLng(68)
                gui.ViewUtils.colorControl(Frm.CboTargetVolume, ParaNames.TargetVolume)
                ' The first item is the DeviceLng(19) text, which stands at index 0 for Value =
                ' Min. The numeric items start at i = 1. Each shows 100 + 100 × (step value /
                ' Convert). For example, Min 0, VStep 10, Convert 100 and Max 50 give 110 … 150,
                ' and Value 20 selects index 2, "120".
                With Frm.CboTargetVolume
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(19))
                    Dim i As Integer = 1
                    While (i * Device.DevicePara(ParaNames.TargetVolume).VStep + Device.DevicePara(ParaNames.TargetVolume).Min) <= Device.DevicePara(ParaNames.TargetVolume).Max
                        ' The sum is numeric and is then joined with "&", so the displayed number
                        ' is the computed percentage followed by the unit text.
                        .Items.Add(100 + 100 * ((i * Device.DevicePara(ParaNames.TargetVolume).VStep + Device.DevicePara(ParaNames.TargetVolume).Min) / Device.DevicePara(ParaNames.TargetVolume).Convert) & " " & Device.DevicePara(ParaNames.TargetVolume).Unit)
                        i += 1
                    End While
                    ' The index formula matches the item layout: index k corresponds to Min + k ×
                    ' VStep, with index 0 being the DeviceLng(19) entry.
                    .SelectedIndex = (Device.DevicePara(ParaNames.TargetVolume).Value - Device.DevicePara(ParaNames.TargetVolume).Min) / Device.DevicePara(ParaNames.TargetVolume).VStep
                    .Tag = Device.DevicePara(ParaNames.TargetVolume).Name
                End With
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.TargetVolume, False)
            End If

            If Device.DevicePara(ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.AdditionalPressure, True)
                Frm.LblAddPressure.Text = PRFrmMain.DeviceLng(69)
                gui.ViewUtils.initParameterControl(Frm.CboAddPressure, Device.DevicePara(ParaNames.AdditionalPressure), False)
                gui.ViewUtils.colorControl(Frm.CboAddPressure, ParaNames.AdditionalPressure)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.AdditionalPressure, False)
            End If

            If (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Or (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.MinInspiTime, True)
                Frm.LblMinInspiTime.Text = PRFrmMain.DeviceLng(70)
                gui.ViewUtils.colorControl(Frm.CboMinInspiTime, ParaNames.MinimumInspirationTime)
                ' Same layout as target volume: index 0 is the DeviceLng(19) text for Value = Min,
                ' then one item per VStep above Min, shown with one decimal. For example, Min 0,
                ' VStep 1, Convert 10 and Max 30 give 0.1 … 3.0, and Value 5 selects "0.5".
                With Frm.CboMinInspiTime
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(19))
                    Dim i As Integer = 1
                    While (i * Device.DevicePara(ParaNames.MinimumInspirationTime).VStep + Device.DevicePara(ParaNames.MinimumInspirationTime).Min) <= Device.DevicePara(ParaNames.MinimumInspirationTime).Max
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.MinimumInspirationTime).VStep + Device.DevicePara(ParaNames.MinimumInspirationTime).Min) / Device.DevicePara(ParaNames.MinimumInspirationTime).Convert), "0.0") + " " & Device.DevicePara(ParaNames.MinimumInspirationTime).Unit)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.MinimumInspirationTime).Value - Device.DevicePara(ParaNames.MinimumInspirationTime).Min) / Device.DevicePara(ParaNames.MinimumInspirationTime).VStep
                    .Tag = Device.DevicePara(ParaNames.MinimumInspirationTime).Name
                End With
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.MinInspiTime, False)
            End If

            If (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Or (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.MaxInspiTime, True)
                Frm.LblMaxInspiTime.Text = PRFrmMain.DeviceLng(71)
                gui.ViewUtils.colorControl(Frm.CboMaxInspiTime, ParaNames.MaximumInspirationTime)
                ' Built exactly like the minimum inspiration time list, but from the
                ' MaximumInspirationTime range, and shown only in BIPAPS and BIPAPST.
                With Frm.CboMaxInspiTime
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(19))
                    Dim i As Integer = 1
                    While (i * Device.DevicePara(ParaNames.MaximumInspirationTime).VStep + Device.DevicePara(ParaNames.MaximumInspirationTime).Min) <= Device.DevicePara(ParaNames.MaximumInspirationTime).Max
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.MaximumInspirationTime).VStep + Device.DevicePara(ParaNames.MaximumInspirationTime).Min) / Device.DevicePara(ParaNames.MaximumInspirationTime).Convert), "0.0") + " " & Device.DevicePara(ParaNames.MaximumInspirationTime).Unit)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.MaximumInspirationTime).Value - Device.DevicePara(ParaNames.MaximumInspirationTime).Min) / Device.DevicePara(ParaNames.MaximumInspirationTime).VStep
                    .Tag = Device.DevicePara(ParaNames.MaximumInspirationTime).Name
                End With
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.MaxInspiTime, False)
            End If

            ' Frequency, inspiration per time and delay time are backup-rate settings. They appear
            ' only in the two modes with a timed component, BIPAPST and BIPAPT.
            If (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Or (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, True)
                Frm.LblRsp1.Text = PRFrmMain.DeviceLng(46)
                gui.ViewUtils.initParameterControl(Frm.CboRsp1, Device.DevicePara(ParaNames.Frequency), False)
                gui.ViewUtils.colorControl(Frm.CboRsp1, ParaNames.Frequency)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, False)
            End If

            If (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Or (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
                Frm.LblRsp2.Text = PRFrmMain.DeviceLng(47)
                gui.ViewUtils.initParameterControl(Frm.CboRsp2, Device.DevicePara(ParaNames.InspirationPerTime), False)
                gui.ViewUtils.colorControl(Frm.CboRsp2, ParaNames.InspirationPerTime)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, False)
            End If

            If (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Or (Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, True)
                Frm.LblRsp3.Text = PRFrmMain.DeviceLng(48)
                gui.ViewUtils.initParameterControl(Frm.CboRsp3, Device.DevicePara(ParaNames.DelayTime), False)
                gui.ViewUtils.colorControl(Frm.CboRsp3, ParaNames.DelayTime)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)
            End If

            ' Alignment runs after every row's visibility has been set, so the layout accounts for
            ' the rows hidden in the current mode.
            Frm.alignControls()
        Catch e As Exception
            ' The error is logged and not rethrown, so the caller gets a partly built form rather
            ' than an exception.
            log.ErrorFormat("Error in method DesignView(ByVal Frm As FrmParameterPopup) " & e.ToString(), e.StackTrace)
        Finally
            ' This runs on both the normal and the error path, paired with the unregister call at
            ' the top.
            Frm.registerCtrlListener()

        End Try

        ' IsInitialized is set after the Try block, so it becomes True even when building the form
        ' failed and was logged.
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Rebuilds the pressure-valued combos on the settings form so that every entry carries the
    ''' current pressure unit, then reselects each parameter's stored value. Each list starts at i =
    ''' 0, so index 0 is Min itself. This differs from DesignView's hand-built lists, where index 0
    ''' is a text entry.
    ''' </summary>
    Public Sub changeAllPressureUnits()
        Try
            ' The unit text is taken once from the PressureUnit value and appended to every entry
            ' below.
            Dim strUnitName As String = gui.ViewUtils.getUnitString(Device.DevicePara(ParaNames.PressureUnit).Value)
            With Deklarationen.prFrmSettings
                With .CboSPress
                    .Items.Clear()
                    Dim i As Integer = 0
                    ' Here mode value 0 picks the SoftPressCPAP range. Any other value uses
                    ' SoftPressBIPAP, so the soft-pressure list follows the active mode's range.
                    If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                        While (i * Device.DevicePara(ParaNames.SoftPressCPAP).VStep) + Device.DevicePara(ParaNames.SoftPressCPAP).Min <= Device.DevicePara(ParaNames.SoftPressCPAP).Max
                            .Items.Add(Format(((i * Device.DevicePara(ParaNames.SoftPressCPAP).VStep + Device.DevicePara(ParaNames.SoftPressCPAP).Min) / Device.DevicePara(ParaNames.SoftPressCPAP).Convert), "0.0") + " " + strUnitName)
                            i += 1
                        End While
                        ' For example, Min 40, VStep 5 and Value 60 give (60 − 40) / 5 = index 4,
                        ' the fifth entry.
                        .SelectedIndex = (Device.DevicePara(ParaNames.SoftPressCPAP).Value - Device.DevicePara(ParaNames.SoftPressCPAP).Min) / Device.DevicePara(ParaNames.SoftPressCPAP).VStep
                    Else
                        While (i * Device.DevicePara(ParaNames.SoftPressBIPAP).VStep) + Device.DevicePara(ParaNames.SoftPressBIPAP).Min <= Device.DevicePara(ParaNames.SoftPressBIPAP).Max
                            .Items.Add(Format(((i * Device.DevicePara(ParaNames.SoftPressBIPAP).VStep + Device.DevicePara(ParaNames.SoftPressBIPAP).Min) / Device.DevicePara(ParaNames.SoftPressBIPAP).Convert), "0.0") + " " + strUnitName)
                            i += 1
                        End While
                        .SelectedIndex = (Device.DevicePara(ParaNames.SoftPressBIPAP).Value - Device.DevicePara(ParaNames.SoftPressBIPAP).Min) / Device.DevicePara(ParaNames.SoftPressBIPAP).VStep
                    End If
                End With

                With .CboPress1
                    .Items.Clear()
                    ' CboPress1 is always filled from PressCPAP first. In any mode other than 0
                    ' that content is discarded below.
                    Dim i As Integer = 0
                    While (i * Device.DevicePara(ParaNames.PressCPAP).VStep + Device.DevicePara(ParaNames.PressCPAP).Min) <= Device.DevicePara(ParaNames.PressCPAP).Max
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.PressCPAP).VStep + Device.DevicePara(ParaNames.PressCPAP).Min) / Device.DevicePara(ParaNames.PressCPAP).Convert), "0.0") + " " + strUnitName)
                        i += 1
                    End While
                    ' Outside mode value 0 the items are rebuilt from the PressureInsp range, the
                    ' same range the index is taken from.
                    If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                        .SelectedIndex = (Device.DevicePara(ParaNames.PressCPAP).Value - Device.DevicePara(ParaNames.PressCPAP).Min) / Device.DevicePara(ParaNames.PressCPAP).VStep
                    Else
                        .Items.Clear()
                        i = 0
                        While (i * Device.DevicePara(ParaNames.PressureInsp).VStep + Device.DevicePara(ParaNames.PressureInsp).Min) <= Device.DevicePara(ParaNames.PressureInsp).Max
                            .Items.Add(Format(((i * Device.DevicePara(ParaNames.PressureInsp).VStep + Device.DevicePara(ParaNames.PressureInsp).Min) / Device.DevicePara(ParaNames.PressureInsp).Convert), "0.0") + " " + strUnitName)
                            i += 1
                        End While
                        .SelectedIndex = (Device.DevicePara(ParaNames.PressureInsp).Value - Device.DevicePara(ParaNames.PressureInsp).Min) / Device.DevicePara(ParaNames.PressureInsp).VStep
                    End If
                End With

                ' The expiratory, additional-pressure, threshold, accuracy and mask-alarm lists
                ' are rebuilt whatever the mode.
                With .CboPress2
                    .Items.Clear()
                    Dim i As Integer = 0
                    While (i * Device.DevicePara(ParaNames.PressureExsp).VStep + Device.DevicePara(ParaNames.PressureExsp).Min) <= Device.DevicePara(ParaNames.PressureExsp).Max
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.PressureExsp).VStep + Device.DevicePara(ParaNames.PressureExsp).Min) / Device.DevicePara(ParaNames.PressureExsp).Convert), "0.0") + " " + strUnitName)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.PressureExsp).Value - Device.DevicePara(ParaNames.PressureExsp).Min) / Device.DevicePara(ParaNames.PressureExsp).VStep
                End With

                With .CboAddPressure
                    .Items.Clear()
                    Dim i As Integer = 0
                    While (i * Device.DevicePara(ParaNames.AdditionalPressure).VStep + Device.DevicePara(ParaNames.AdditionalPressure).Min) <= Device.DevicePara(ParaNames.AdditionalPressure).Max
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.AdditionalPressure).VStep + Device.DevicePara(ParaNames.AdditionalPressure).Min) / Device.DevicePara(ParaNames.AdditionalPressure).Convert), "0.0") + " " + strUnitName)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.AdditionalPressure).Value - Device.DevicePara(ParaNames.AdditionalPressure).Min) / Device.DevicePara(ParaNames.AdditionalPressure).VStep
                End With


                With .CboThreshold
                    .Items.Clear()
                    Dim i As Integer = 0
                    While (i * Device.DevicePara(ParaNames.AutoPress).VStep + Device.DevicePara(ParaNames.AutoPress).Min) <= Device.DevicePara(ParaNames.AutoPress).Max
                        ' Each threshold entry shows half the pressure, then the full pressure.
                        ' For example, a step value of 100 with Convert 10 reads "5.0 / 10.0"
                        ' followed by the unit.
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.AutoPress).VStep + Device.DevicePara(ParaNames.AutoPress).Min) / Device.DevicePara(ParaNames.AutoPress).Convert) / 2, "0.0") + " / " + Format(((i * Device.DevicePara(ParaNames.AutoPress).VStep + Device.DevicePara(ParaNames.AutoPress).Min) / Device.DevicePara(ParaNames.AutoPress).Convert), "0.0") + " " + strUnitName)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.AutoPress).Value - Device.DevicePara(ParaNames.AutoPress).Min) / Device.DevicePara(ParaNames.AutoPress).VStep
                End With

                With .CboAccuracy
                    .Items.Clear()
                    Dim i As Integer = 0
                    While (i * Device.DevicePara(ParaNames.AutoPress2).VStep + Device.DevicePara(ParaNames.AutoPress2).Min) <= Device.DevicePara(ParaNames.AutoPress2).Max
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.AutoPress2).VStep + Device.DevicePara(ParaNames.AutoPress2).Min) / Device.DevicePara(ParaNames.AutoPress2).Convert), "0.0") + " " + strUnitName)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.AutoPress2).Value - Device.DevicePara(ParaNames.AutoPress2).Min) / Device.DevicePara(ParaNames.AutoPress2).VStep
                End With

                With .CboPressDiff
                    .Items.Clear()
                    Dim i As Integer = 0
                    While (i * Device.DevicePara(ParaNames.MaskAlarmPress).VStep + Device.DevicePara(ParaNames.MaskAlarmPress).Min) <= Device.DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Mask alarm entries are shown as a symmetric tolerance with a "+/- "
                        ' prefix, e.g. "+/- 2.0" followed by the unit.
                        .Items.Add("+/- " + Format(((i * Device.DevicePara(ParaNames.MaskAlarmPress).VStep + Device.DevicePara(ParaNames.MaskAlarmPress).Min) / Device.DevicePara(ParaNames.MaskAlarmPress).Convert), "0.0") + " " + strUnitName)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.MaskAlarmPress).Value - Device.DevicePara(ParaNames.MaskAlarmPress).Min) / Device.DevicePara(ParaNames.MaskAlarmPress).VStep
                End With

            End With
        Catch e As Exception
            ' Any failure, such as an out-of-range SelectedIndex, stops the remaining combos from
            ' being rebuilt, and the error is only logged.
            log.ErrorFormat("Error in method changeAllPressureUnits " & e.ToString(), e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the static background of the settings diagram for the curve chosen by
    ''' SelectedCurveIndex. Grid lines go onto PicDrawCanvas's image, axis labels onto the panel's
    ''' own Graphics, and the form's bitmap fields are pointed at the auxiliary images the curve
    ''' needs. Curves 1 to 3 scale the vertical axis to the active mode's maximum pressure. Curve 4
    ''' uses a fixed scale from −4 to 4.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        Dim FontNormal As New System.Drawing.Font(Drawing.FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim I, J, K As Integer
        Dim X As Single
        Dim Y As Single
        Dim Step1 As Single
        Dim Temp As Integer
        ' The pen is created before the Try block and released in Finally, including on the early
        ' Exit Sub.
        Dim Pen1 As Pen = New Pen(ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND))

        Try
            ' The locally created font is released immediately and replaced by the shared
            ' Deklarationen font, which all drawing below uses.
            FontNormal.Dispose()
            FontNormal = Deklarationen.FontNormal
            With prFrmSettings
                ' Indexes 1 to 4 each set a title and have a drawing branch. Any other index
                ' leaves the title unchanged, and after the clears below nothing is drawn.
                I = .SelectedCurveIndex
                Select Case I
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblAlarmParameters.Text
                End Select
                ' This centres the title horizontally in the panel using the measured label width.
                .LblGraphic.Left = (.PnlGraphic.Width - gui.ViewUtils.getLabelSize(.LblGraphic).Width) / 2
                ' Without a canvas image there is nothing to draw into. Exit Sub still passes
                ' through Finally, so the pen is disposed.
                If .PicDrawCanvas.Image Is Nothing Then Exit Sub
                Dim Draw As Graphics = Graphics.FromImage(.PicDrawCanvas.Image)
                ' Any panel Graphics from an earlier call is disposed before a new one is created,
                ' so only one is held at a time.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()     ' Graphics object for .PnlGraphic
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(Deklarationen.COLOR_PANEL))
                Draw.Clear(ColorTranslator.FromOle(Deklarationen.COLOR_DIAGRAMM))
                ' Temp is the top of the pressure axis in display units. For example, Max 300 with
                ' Convert 10 gives 30. Assigning the quotient to an Integer rounds any fraction.
                ' In mode 0 the CPAP range sets the scale, otherwise the inspiratory range.
                If Device.DevicePara(ParaNames.Mode).Value = 0 Then Temp = Device.DevicePara(ParaNames.PressCPAP).Max / Device.DevicePara(ParaNames.PressCPAP).Convert Else Temp = Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert
                ' K becomes 5 when Temp is divisible by 5 and 3 in every other case. With Temp 30,
                ' K = 5. With Temp 24 or Temp 22, K = 3. Curve 2 uses K to label only every K-th
                ' tick.
                If (Temp Mod 5) = 0 Then K = 5 Else If (Temp Mod 3) = 0 Then K = 3 Else K = 3
                Dim strUnitName As String = gui.ViewUtils.getUnitString(Device.DevicePara(ParaNames.PressureUnit).Value)
                Select Case I
                    Case 1
                        'SteP ist die Strichmarke
                        .StepX = .PicWidth / 20
                        ' One vertical step per pressure unit. For example, a PicHeight of 300 and
                        ' Temp 30 give 10 pixels per unit.
                        .StepY = (.PicHeight / Temp)
                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = strUnitName
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X, Y)
                        X = .PicLeft
                        Y = .PicTop
                        ' Labels run from Temp at the top down to 0 at the bottom. Grid lines skip
                        ' the top and bottom edges. Subtracting PicTop converts the panel position
                        ' into image coordinates.
                        For I = 0 To Temp
                            Pen1.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            .LblTest.Text = Temp - I
                            Y = .PicTop + I * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            If (I <> 0) And (I <> Temp) Then
                                Draw.DrawLine(Pen1, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next
                        ' In mode 0 only the vertical-axis bitmap is used, and no time axis is
                        ' drawn.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = .PicAux1.Image
                        Else
                            .LblTest.Text = "s"
                            X = .PicLeft + .PicWidth
                            Y = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X, Y)
                            X = .PicLeft
                            Y = .PicTop
                            Pen1.Color = ColorTranslator.FromOle(COLOR_FONT)
                            ' Vertical markers stand at 3, 5 and 7 and at 13, 15 and 17 twentieths
                            ' of the width. They form two groups of three on either side of the
                            ' centre.
                            X = 3 * .StepX
                            Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                            X = 5 * .StepX
                            Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                            X = 7 * .StepX
                            Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                            X = 13 * .StepX
                            Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                            X = 15 * .StepX
                            Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                            X = 17 * .StepX
                            Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                            ' The right group is labelled 1.0, 0.5, 0.0 at 13, 15, 17 steps. The
                            ' left group below is labelled 0.0, 0.5, 1.0 at 3, 5, 7 steps. Each
                            ' label is centred on its line.
                            X = 13 * .StepX
                            For J = 0 To 2
                                .LblTest.Text = Format((2 - J) * 0.5, "0.0")
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X + .PicLeft + 2 * J * .StepX - .LblTest.Width / 2, Y + .PicHeight)
                            Next
                            X = 3 * .StepX
                            For J = 0 To 2
                                .LblTest.Text = Format(J * 0.5, "0.0")
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X + .PicLeft + 2 * J * .StepX - .LblTest.Width / 2, Y + .PicHeight)
                            Next
                            ' Both pairs of bitmap fields point at the same two auxiliary images.
                            .VerBitmap1 = .PicAux1.Image
                            .VerBitmap2 = .PicAux1.Image
                            .HorBitmap1 = .PicAux4.Image
                            .HorBitmap2 = .PicAux4.Image
                        End If
                    Case 2
                        ' Curve 2 uses seven horizontal steps. Vertical labels appear only where
                        ' the tick index is a multiple of K, to avoid crowding.
                        .StepY = .PicHeight / Temp
                        .StepX = (.PicWidth / 7)
                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = strUnitName
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X, Y)
                        X = .PicLeft
                        Y = .PicTop
                        For I = 0 To Temp
                            Pen1.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            .LblTest.Text = Temp - I
                            Y = .PicTop + I * .StepY
                            If (I Mod K) = 0 Then .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            If (I <> 0) And (I <> Temp) Then
                                Draw.DrawLine(Pen1, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next
                        ' The newer inspiration-rate axis is chosen only when a current device
                        ' exists and its software version is at or above the threshold in the
                        ' code. Without a current device, the percent axis is drawn.
                        Dim newPressControlActive As Boolean = False
                        If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                            If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) Then
                                newPressControlActive = True
                            End If
                        End If
                        If Not newPressControlActive Then
                            .LblTest.Text = "%"
                            X = .PicLeft + .PicWidth
                            Y = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X, Y)
                            X = .PicLeft
                            Y = .PicTop
                            Pen1.Color = ColorTranslator.FromOle(COLOR_FONT)
                            ' The percent axis places lines at steps 1 to 6 and labels them 0, 20,
                            ' … 100.
                            For J = 1 To 6
                                X = J * .StepX
                                Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                                .LblTest.Text = 20 * (J - 1)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                            Next
                        Else 'new inhalation rate control is active use min
                            .LblTest.Text = Device.DevicePara(ParaNames.InspirationPerTime).Unit
                            X = .PicLeft + .PicWidth
                            Y = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X, Y)
                            X = .PicLeft
                            Y = .PicTop
                            Pen1.Color = ColorTranslator.FromOle(COLOR_FONT)
                            ' With mode value 3 the axis spans a fixed 60. Otherwise it spans 600
                            ' divided by the displayed frequency. For example, a Frequency value
                            ' of 150 with Convert 10 gives 15, so rangeMin = 40.
                            Dim rangeMin As Single = 60 '60/min
                            If Not (prDeviceHandle.DevicePara(ParaNames.Mode).Value = 3) Then
                                rangeMin = 600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)
                            End If
                            ' The label interval is one fifth of the range, rounded to an Integer.
                            ' Step1 rescales so six lines cover about five steps. With rangeMin
                            ' 40, xStep = 8 and Step1 = 5 × StepX × 8 / 40 = StepX, labelled 0.0,
                            ' 0.8 … 4.0. With rangeMin 60, xStep = 12 and the labels run 0.0 …
                            ' 6.0.
                            Dim xStep As Integer = Convert.ToInt32(rangeMin / 5)
                            Step1 = (5.0F * .StepX * xStep) / rangeMin
                            For J = 0 To 5
                                X = .StepX + J * Step1
                                .LblTest.Text = Format(J * (xStep / 10), "0.0")
                                Draw.DrawLine(Pen1, X, 0, X, .PicHeight)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                            Next
                        End If
                        ' Only the horizontal bitmap field is updated for curve 2.
                        .HorBitmap1 = .PicAux4.Image
                    ' Curve 3 uses twenty columns around a centre line at step 10. The left half
                    ' is a red "sec." scale and the right half a black "min." scale.
                    Case 3
                        .StepX = (.PicWidth / 20)
                        .StepY = (.PicHeight / Temp)
                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = strUnitName
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X, Y)
                        X = .PicLeft
                        Y = .PicTop
                        For I = 0 To Temp
                            Pen1.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            .LblTest.Text = Temp - I
                            Y = .PicTop + I * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            If (I <> 0) And (I <> Temp) Then
                                Draw.DrawLine(Pen1, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next
                        X = .PicLeft
                        Y = .PicTop + .PicHeight
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X, Y)
                        Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X + .PicWidth - .LblTest.Width, Y)
                        ' Even steps 4, 6 and 8 get red labels −60, −40 and −20. Step 10 gets 0.
                        ' Even steps 12, 14 and 16 get 20, 40 and 60. Odd steps and 18 stay
                        ' unlabelled.
                        For J = 1 To 19
                            X = .PicLeft + J * .StepX
                            If (J < 10) And (J >= 4) And ((J Mod 2) = 0) Then
                                .LblTest.Text = (-(10 - J)) * 10
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width / 2, Y)
                            Else
                                If (J > 10) And (J <= 16) And ((J Mod 2) = 0) Then
                                    .LblTest.Text = (J - 10) * 10
                                    Brush.Color = Color.Black
                                    .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width / 2, Y)
                                Else
                                    If J = 10 Then
                                        .LblTest.Text = 0
                                        Brush.Color = Color.Black
                                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width / 2, Y)
                                    End If
                                End If
                            End If
                            ' The centre line at step 10 is drawn black and all other columns in
                            ' the font colour, marking the boundary between the two time scales.
                            If J = 10 Then
                                Pen1.Color = Color.Black
                            Else
                                Pen1.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            Draw.DrawLine(Pen1, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                        Next
                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image
                    ' Curve 4 has ten rows and fourteen columns independent of pressure. The
                    ' vertical scale is labelled −4, −2, 0, 2 and 4 at the odd rows 1 to 9.
                    Case 4
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 10
                        X = .PicLeft
                        Y = .PicTop
                        For J = 1 To 9
                            Y = .PicTop + .PicHeight - J * .StepY
                            If (J Mod 2) = 1 Then
                                .LblTest.Text = J - 5
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If
                            ' The zero row (J = 5) is drawn red, and the other rows in the
                            ' background colour.
                            If J = 5 Then
                                Pen1.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                Pen1.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            Draw.DrawLine(Pen1, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                        Next
                        X = .PicLeft
                        Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X + .PicWidth - .LblTest.Width, Y)
                        Pen1.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Labels 0, 10 … 60 sit at the even columns below 14. Vertical lines are
                        ' drawn only at columns 1 to 12, leaving the outer edges free.
                        For J = 0 To 14
                            X = .PicLeft + J * .StepX
                            If (J < 14) And ((J Mod 2) = 0) Then
                                .LblTest.Text = J * 5
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNormal, Brush, X - .LblTest.Width / 2, Y)
                            End If
                            If (J <> 0) And (J < 13) Then
                                Draw.DrawLine(Pen1, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                            End If
                        Next
                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image
                End Select
                ' Bitmap selection is reset to the first entry after every redraw.
                .SelectedBitmapIndex = 0
                .PicAux1.Visible = False   ' Picture test for Double Buffering
                .PicAux2.Visible = False   ' Picture test for Double Buffering
                .PicAux3.Visible = False   ' Picture Curve relative to AutoDrawABit 
                .PicAux4.Visible = False   ' Picture test for Double Buffering
                .PicAux5.Visible = False   ' Picture test for Double Buffering
                .PnlAux2.Visible = False
                ' The canvas image was changed directly, so Invalidate is needed for the control
                ' to repaint with the new grid.
                .PicDrawCanvas.Invalidate()
                Draw.Dispose()
            End With
        Catch e As Exception
            log.ErrorFormat("Error in method UpdateSettingsGraphicDisplay " & e.ToString, e.StackTrace)
        Finally
            Pen1.Dispose()
        End Try
    End Sub

#End Region

#Region "Initialize"

    ''' <summary>
    ''' Runs the base definitions first, then overrides the defaults specific to this model. The
    ''' constructor calls it before any GUI method reads the parameters.
    ''' </summary>
    Public Overrides Function DefStructPara()


        MyBase.DefStructPara()
        If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
            ' When a current device exists and its ID differs from the VECTORETST30 entry in the
            ' accepted devices, the PinCode default is set to 0. With no current device the base
            ' default stays.
            If DeviceModel.getInstance().CurrentDevice.ID <> devicedef.AcceptedDevices.VECTORETST30.ID Then
                Device.DevicePara(ParaNames.PinCode).Def = 0
            End If
        End If

        ' The Mode default is set to value 4, overriding whatever the base definition chose.
        Device.DevicePara(ParaNames.Mode).Def = 4
        'Bei VectoRST30 ist Autoaktive immer 1
        Device.DevicePara(ParaNames.AutoActive).Def = 1
        ' Saved and Value are set alongside Def, so all three agree on 1 right after definition,
        ' without waiting for a value to be loaded.
        Device.DevicePara(ParaNames.AutoActive).Saved = 1
        Device.DevicePara(ParaNames.AutoActive).Value = 1

    End Function

#End Region

#Region "Open TrimesCountersDialog"

    ''' <summary>
    ''' The passed form is not used. The counters form is designed through
    ''' designCountersFormOfPritelix, and only when a current device exists. Otherwise nothing
    ''' happens.
    ''' </summary>
    Public Overloads Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
        'Adaptive Masken orale Beatmung wurde bei einigen Geräten nachgerüstet, die Zähler als StoppUhren. Somit ist die Einstellung in beiden Modes möglich (mit Stoppuhr als oraler Maskentyp)
        If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
            designCountersFormOfPritelix()
        End If
    End Function
#End Region

End Class
