' Extends VetT2 for a device whose Mode parameter selects CPAP, BIPAPS, BIPAPST or BIPAPT. It lays
' out the parameter popup for the current mode, rebuilds the pressure lists on the settings form
' in the current pressure unit, and draws the axes and grid of the settings chart. Every method
' reads the shared Device.DevicePara table, mainly the Mode value. They also use forms held
' globally on Deklarationen. The constructor runs DefStructPara first, so defaults exist before
' any view code reads them. DesignView sets PnlPress6 from the Trigger value, and
' OnParameterChanged keeps it in step when Trigger changes later.
Imports ObdeRa.devicedef

''' <summary>
''' The overrides here call the base implementation first where they do so, so settings made in this
''' class replace the base ones.
''' </summary>
Public Class VETST20
    Inherits VetT2


    ''' <summary>
    ''' Parameter tables are defined before the timing values are set and before the handler is
    ''' attached, so an early ParameterChanged event already finds Trigger defined.
    ''' </summary>
    Public Sub New()
        Call Me.DefStructPara()
        Call Me.DefStructPatient()

        ' These are shared fields on Deklarationen, so the values apply to the whole program and
        ' not only to this instance.
        Deklarationen.WaitTime = 0
        Deklarationen.WaitTimeBetween = 200
        ' The handler stays attached for the life of the object, and nothing here removes it.
        AddHandler ParameterChanged, AddressOf OnParameterChanged

    End Sub

    ''' <summary>
    ''' Handles every ParameterChanged event, but reacts only to Trigger. PnlPress6 on the global
    ''' popup is enabled exactly when Trigger equals 1, whatever the current mode is. This matches
    ''' what DesignView sets for BIPAPT.
    ''' </summary>
    Public Sub OnParameterChanged(ByVal parameter As Device.Parameter)
        If parameter.Name = "Trigger" Then
            gui.ViewUtils.enableParameterPanel(Deklarationen.prFrmParameterPopup.PnlPress6, parameter.Value = 1)
        End If
    End Sub

    ''' <summary>
    ''' Builds the popup rows for the current Mode value. Each row is shown or hidden and bound to
    ''' the parameter that the mode uses. The mode is read again for each block, so one call gives a
    ''' consistent layout only if Mode does not change during the call.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized stays False while controls are filled. It becomes True only after the Try
        ' block, including when an exception was caught and logged.
        Frm.IsInitialized = False
        Try


            MyBase.DesignView(Frm)


            With Frm
                ' Listeners are off from here until the Finally block re-registers them, so
                ' filling the combos below does not reach the control listeners.
                .unregisterCtrlListener()

                Dim paramModes As IList

                Dim modesForListing As DeviceMode()
                ' Only these four modes are offered in the mode combo, in this order.
                modesForListing = New DeviceMode() {DeviceMode.CPAP, DeviceMode.BIPAPS, _
                    DeviceMode.BIPAPST, DeviceMode.BIPAPT}

                paramModes = DeviceMode.getParameterEntryList(modesForListing)
                gui.ViewUtils.initParameterControl(.CboMode, Device.DevicePara(Deklarationen.ParaNames.Mode), paramModes)
                gui.ViewUtils.colorControl(.CboMode, Deklarationen.ParaNames.Mode)

                ' Row 1 is always visible. Only its label and bound parameter depend on the mode:
                ' PressCPAP in CPAP mode, PressureInsp in every other mode.
                .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp)
                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.CPAP.Value Then
                    .LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(7)
                    gui.ViewUtils.initParameterControl(.CboPress1, Device.DevicePara(Deklarationen.ParaNames.PressCPAP), False)
                    gui.ViewUtils.colorControl(.CboPress1, Deklarationen.ParaNames.PressCPAP)

                Else
                    .LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(41)
                    gui.ViewUtils.initParameterControl(.CboPress1, Device.DevicePara(Deklarationen.ParaNames.PressureInsp), False)
                    gui.ViewUtils.colorControl(.CboPress1, Deklarationen.ParaNames.PressureInsp)

                End If


                ' Rows 2 to 4 (PressureExp, ISlope, ESlope) share one rule: visible and bound in
                ' every mode except CPAP, and hidden in CPAP.
                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp)
                    .LblPress2.Text = Deklarationen.PRFrmMain.DeviceLng(42)
                    gui.ViewUtils.initParameterControl(.CboPress2, Device.DevicePara(Deklarationen.ParaNames.PressureExsp), False)
                    gui.ViewUtils.colorControl(.CboPress2, Deklarationen.ParaNames.PressureExsp)
                Else
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
                End If

                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope)
                    .LblPress3.Text = Deklarationen.PRFrmMain.DeviceLng(43)
                    gui.ViewUtils.initParameterControl(.CboPress3, Device.DevicePara(Deklarationen.ParaNames.SlopeInsp), False)
                    gui.ViewUtils.colorControl(.CboPress3, Deklarationen.ParaNames.SlopeInsp)
                Else
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
                End If

                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value <> DeviceMode.CPAP.Value Then
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope)
                    .LblPress4.Text = Deklarationen.PRFrmMain.DeviceLng(44)
                    gui.ViewUtils.initParameterControl(.CboPress4, Device.DevicePara(Deklarationen.ParaNames.SlopeExsp), False)
                    gui.ViewUtils.colorControl(.CboPress4, Deklarationen.ParaNames.SlopeExsp)
                Else
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If

                ' Row 5 has two forms. BIPAPS and BIPAPST show the ITrigger combo. BIPAPT shows
                ' the Trigger button instead. Any other mode value hides both.
                If (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) _
                    Or (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Then

                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger)
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, False)
                    .LblPress5.Text = Deklarationen.PRFrmMain.DeviceLng(57)
                    gui.ViewUtils.initParameterControl(.CboPress5, Device.DevicePara(Deklarationen.ParaNames.ITrigger), False)
                    gui.ViewUtils.colorControl(.CboPress5, Deklarationen.ParaNames.ITrigger)

                ElseIf Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn)
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                    .LblPress7.Text = Deklarationen.PRFrmMain.PatLng(41)
                    gui.ViewUtils.initParameterControl(.BtnPress5, Device.DevicePara(Deklarationen.ParaNames.Trigger), False)
                    gui.ViewUtils.colorControl(.BtnPress5, Deklarationen.ParaNames.Trigger)
                    ' In BIPAPT, PnlPress6 follows Trigger: enabled only when its value is 1.
                    ' OnParameterChanged repeats this check when Trigger changes.
                    gui.ViewUtils.enableParameterPanel(.PnlPress6, Device.DevicePara(Deklarationen.ParaNames.Trigger).Value = 1)

                Else
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, False)

                End If


                ' Row 6 is bound to ETrigger in BIPAPS and BIPAPST, with the panel always enabled.
                ' In BIPAPT the row is bound to ITrigger and reuses label 57, and the panel again
                ' follows Trigger = 1.
                If (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) _
    Or (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) Then

                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger)
                    .LblPress6.Text = Deklarationen.PRFrmMain.DeviceLng(58)
                    gui.ViewUtils.initParameterControl(.CboPress6, Device.DevicePara(Deklarationen.ParaNames.ETrigger), False)
                    gui.ViewUtils.colorControl(.CboPress6, Deklarationen.ParaNames.ETrigger)
                    gui.ViewUtils.enableParameterPanel(.PnlPress6, True)
                ElseIf Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger)
                    .LblPress6.Text = Deklarationen.PRFrmMain.DeviceLng(57)
                    gui.ViewUtils.initParameterControl(.CboPress6, Device.DevicePara(Deklarationen.ParaNames.ITrigger), False)
                    gui.ViewUtils.colorControl(.CboPress6, Deklarationen.ParaNames.ITrigger)
                    gui.ViewUtils.enableParameterPanel(.PnlPress6, Device.DevicePara(Deklarationen.ParaNames.Trigger).Value = 1)
                Else
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, False)

                End If


                ' Frequency and DelayTime appear only in modes BIPAPST and BIPAPT.
                If (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) _
    Or (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPT.Value) Then

                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency)
                    .LblRsp1.Text = Deklarationen.PRFrmMain.DeviceLng(46)
                    gui.ViewUtils.initParameterControl(.CboRsp1, Device.DevicePara(Deklarationen.ParaNames.Frequency), False)
                    gui.ViewUtils.colorControl(.CboRsp1, Deklarationen.ParaNames.Frequency)
                Else
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, False)

                End If


                ' Without a current device, the Inspiration row keeps whatever visibility it
                ' already had, because the version cannot be checked.
                If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    If (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) _
Or (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPT.Value) Then

                        ' From software version 2.13 on, the row is bound to InspirationPerTime.
                        ' Older versions use InspirationPerCent. The label is the same in both
                        ' cases.
                        If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) Then
                            .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration)
                            .LblRsp2.Text = Deklarationen.PRFrmMain.DeviceLng(47)
                            gui.ViewUtils.initParameterControl(.CboRsp2, Device.DevicePara(Deklarationen.ParaNames.InspirationPerTime), False)
                            gui.ViewUtils.colorControl(.CboRsp2, Deklarationen.ParaNames.InspirationPerTime)

                        Else
                            .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration)
                            .LblRsp2.Text = Deklarationen.PRFrmMain.DeviceLng(47)
                            gui.ViewUtils.initParameterControl(.CboRsp2, Device.DevicePara(Deklarationen.ParaNames.InspirationPerCent), False)
                            gui.ViewUtils.colorControl(.CboRsp2, Deklarationen.ParaNames.InspirationPerCent)

                        End If

                    Else
                        .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, False)

                    End If


                End If


                If (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPST.Value) _
Or (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPT.Value) Then

                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime)
                    .LblRsp3.Text = Deklarationen.PRFrmMain.DeviceLng(48)
                    gui.ViewUtils.initParameterControl(.CboRsp3, Device.DevicePara(Deklarationen.ParaNames.DelayTime), False)
                    gui.ViewUtils.colorControl(.CboRsp3, Deklarationen.ParaNames.DelayTime)

                Else
                    .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)

                End If

                ' SafetyFrequency is shown only in BIPAPS with software version 2.13 or later.
                ' With no current device, its visibility is left unchanged.
                If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    If (devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13)) _
                    And (Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Then

                        .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency)


                        .LblSafetyFrequency.Text = Deklarationen.PRFrmMain.DeviceLng(72)
                        gui.ViewUtils.colorControl(.CboSafetyFrequency, Deklarationen.ParaNames.SafetyFrequency)

                        ' This combo is filled by hand with two entries instead of through
                        ' initParameterControl. The order of the entries is therefore the index
                        ' order.
                        With .CboSafetyFrequency
                            .Items.Clear()
                            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))    'Active
                            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(18))    'Inactive
                            ' The index is the parameter's step number. For example, with Min 0
                            ' and VStep 1, a value of 1 selects the second entry, Inactive. A
                            ' value outside the two steps leaves an index the combo cannot hold,
                            ' and the resulting exception is caught below.
                            .SelectedIndex = (Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).Value _
                                            - Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).Min) _
                                            / Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).VStep
                            ' The Tag carries the parameter name, since this combo is not bound
                            ' through initParameterControl.
                            .Tag = Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).Name
                        End With

                    Else
                        .setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, False)

                    End If

                End If

                ' Runs after all visibility changes, so the layout reflects the final set of
                ' visible rows.
                .alignControls()

            End With
        Catch ex As Exception
            log.ErrorFormat("Error in method  DesignView(ByVal Frm As FrmParameterPopup) " + ex.ToString(), ex.StackTrace)
        Finally
            ' In Finally, so listeners come back even when building failed and the error was only
            ' logged.
            Frm.registerCtrlListener()
        End Try

        Frm.IsInitialized = True


    End Sub

    ''' <summary>
    ''' Refills the pressure combos on the settings form with values converted into the current
    ''' pressure unit. Each list starts at the parameter's Min and grows by VStep until the next
    ''' value would pass Max. Each entry is divided by Convert, formatted to one decimal, and
    ''' followed by the unit string.
    ''' </summary>
    Sub changeAllPressureUnits()
        Try

            Dim AUnit As String

            ' The unit text comes from the PressureUnit parameter value, and every entry built
            ' below appends it.
            AUnit = gui.ViewUtils.getUnitString(Device.DevicePara(Deklarationen.ParaNames.PressureUnit).Value)
            With Deklarationen.prFrmSettings
                Dim CBox As ComboBox
                Dim i As Integer

                CBox = .CboSPress
                With CBox
                    .Items.Clear()

                    i = 0
                    ' Mode value 0 selects the SoftPressCPAP range. Any other mode uses
                    ' SoftPressBIPAP.
                    If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                        ' Worked example: Min 40, VStep 5, Max 200, Convert 10 gives 33 entries,
                        ' "4.0" through "20.0". The entry for i = 32 is exactly 200, which the <=
                        ' test includes.
                        Do While ((i * Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep + Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) <= Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Max)
                            .Items.Add(Format((((i * Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep + Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Convert)), "0.0") + " " + AUnit)
                            i = (i + 1)
                        Loop
                        ' The selected index is the step number of the current value. With the
                        ' numbers above, a value of 60 selects (60 - 40) / 5 = 4, the entry "6.0".
                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value - Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep)
                    Else
                        Do While ((i * Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).VStep + Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Min) <= Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Max)
                            .Items.Add(Format((((i * Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).VStep + Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Convert)), "0.0") + " " + AUnit)
                            i = i + 1
                        Loop
                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value - Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).VStep)

                    End If
                End With

                ' The CboPress1 list is always built from the PressCPAP range. Only the selected
                ' index depends on the mode.
                CBox = .CboPress1
                With CBox
                    .Items.Clear()
                    i = 0
                    Do While ((i * Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep + Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) <= Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Max)
                        .Items.Add(Format((((i * Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep + Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert)), "0.0") + " " + AUnit)
                        i = (i + 1)
                    Loop
                    If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value - Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep)
                    Else
                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value - Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Min) / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).VStep)
                    End If

                End With

                CBox = .CboPress2
                With CBox
                    .Items.Clear()
                    i = 0
                    Do While ((i * Device.DevicePara(Deklarationen.ParaNames.PressureExsp).VStep + Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Min) <= Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Max)
                        .Items.Add(Format((((i * Device.DevicePara(Deklarationen.ParaNames.PressureExsp).VStep + Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Min) / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert)), "0.0") + " " + AUnit)
                        i = (i + 1)
                    Loop
                    .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value - Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Min) / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).VStep)
                End With

                ' Each threshold entry shows half the converted value, then the value itself. For
                ' example, 80 with Convert 10 gives "4.0 / 8.0" and the unit.
                CBox = .CboThreshold
                With CBox
                    .Items.Clear()
                    i = 0
                    Do While ((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) <= Device.DevicePara(Deklarationen.ParaNames.AutoPress).Max)
                        .Items.Add(Format((((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).Convert) / 2), "0.0") + " / " + Format((((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).Convert)), "0.0") + " " + AUnit)
                        i = (i + 1)
                    Loop
                    .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value - Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep)
                End With

                CBox = .CboAccuracy
                With CBox
                    .Items.Clear()
                    i = 0
                    Do While ((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep + Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) <= Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Max)
                        .Items.Add(Format((((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep + Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Convert)), "0.0") + " " + AUnit)
                        i = (i + 1)
                    Loop
                    .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value - Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep)
                End With

                ' Entries are prefixed with "+/- ", so each one reads as a symmetric band around
                ' the set pressure.
                CBox = .CboPressDiff
                With CBox
                    .Items.Clear()
                    i = 0
                    Do While ((i * Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep + Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) <= Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Max)
                        .Items.Add("+/- " + Format((((i * Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep + Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) / Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Convert)), "0.0") + " " + AUnit)
                        i = (i + 1)
                    Loop
                    .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value - Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) / Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep)
                End With

            End With


        Catch ex As Exception
            ' Errors are only logged. Combos already rebuilt before the failure keep their new
            ' contents.
            log.ErrorFormat("Error in method changeAllPressureUnits " + ex.ToString(), ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the chart selected by SelectedCurveIndex. Axis labels go onto the panel's Graphics at
    ''' panel coordinates, offset by PicLeft and PicTop. Grid lines go onto the canvas image at
    ''' image coordinates starting at 0. The canvas is then invalidated so it repaints.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim ACurve As Integer           ' Row in chart box
        Dim GraphicDisplay As Graphics  ' Drawing surface of the canvas image
        Dim i As Integer                ' Some variable
        Dim j As Integer                ' Some variable
        Dim Left As Single              ' Some screen pixel
        Dim Top As Single               ' Another pixel
        Dim Pen As Pen                  ' Pen
        Dim Range As Integer            ' Value range
        Dim Grid As Integer             ' Grid size
        Dim TmpFont As Font             ' Temporary font

        Dim PressureUnitLabel As String

        Dim PressType As Boolean

        Dim DivisionWidth As Single

        TmpFont = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Pen = New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))

        Try
            TmpFont.Dispose()
            TmpFont = Deklarationen.FontNormal
            With Deklarationen.prFrmSettings
                ACurve = .SelectedCurveIndex

                Select Case ACurve
                    Case 1 ' Pressure
                        .LblGraphic.Text = .LblPressure.Text

                    Case 2 ' Respiratory rate
                        .LblGraphic.Text = .LblRespiration.Text

                    Case 3 ' Softstartend
                        .LblGraphic.Text = .LblSoftstart.Text

                    Case 4 ' Mask alarm
                        .LblGraphic.Text = .LblMaskAlarm.Text

                End Select
                ' Centres the title in the panel. For example, a panel 300 wide and a label 100
                ' wide give Left = 100.
                .LblGraphic.Left = (.PnlGraphic.Width - gui.ViewUtils.getLabelSize(.LblGraphic).Width) / 2

                ' Leaving here still runs the Finally block. There GraphicDisplay is still
                ' Nothing, so only the pen is disposed.
                If .PicDrawCanvas.Image Is Nothing Then Exit Sub

                GraphicDisplay = Graphics.FromImage(.PicDrawCanvas.Image)
                ' The earlier panel Graphics is disposed before a new one is stored on the form,
                ' so each call holds only one.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))


                GraphicDisplay.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))


                ' The vertical range, in display units, is the converted Max of PressCPAP in mode
                ' 0 and of PressureExsp otherwise. For example, Max 200 with Convert 10 gives
                ' Range 20. Cases 1 to 3 use it for StepY.
                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                    Range = (Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Max / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert)
                Else
                    Range = Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Max / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert
                End If
                ' Grid is the label spacing used by the rate chart. Range 20 gives 5. Range 18
                ' fails the Mod 5 test and gives 3.
                If (Range Mod 5) = 0 Then
                    Grid = 5
                ElseIf (Range Mod 3) = 0 Then
                    Grid = 3
                Else
                    Grid = 3
                End If

                PressureUnitLabel = gui.ViewUtils.getUnitString(Device.DevicePara(Deklarationen.ParaNames.PressureUnit).Value)

                Select Case ACurve
                    Case 1 ' Pressure
                        ' Twenty columns across and one row per display unit.
                        .StepX = (.PicWidth / 20)
                        .StepY = (.PicHeight / Range)

                        Left = 0
                        Top = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = PressureUnitLabel

                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left, Top)

                        Left = .PicLeft
                        Top = .PicTop
                        Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Labels run from Range at the top down to 0 at the bottom. Inner rows get
                        ' a horizontal grid line. The first and last rows are skipped because they
                        ' fall on the image edges.
                        For i = 0 To Range
                            'ataboxlines on the left
                            .LblTest.Text = CStr(Range - i)

                            Top = .PicTop + i * .StepY

                            .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width, Top - .LblTest.Height / 2)

                            'lines
                            If (i <> 0) And (i <> Range) Then
                                ' The line's y is Top - PicTop because the canvas image starts at
                                ' 0, not at the panel offset.
                                GraphicDisplay.DrawLine(Pen, 0, Top - .PicTop, .PicWidth, Top - .PicTop)
                            End If

                        Next i


                        ' The mode is read here from Deklarationen.prDeviceHandle, not from
                        ' Device. Mode 0 draws no time axis and sets only the vertical bitmap.
                        If Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = .PicAux1.Image


                        Else
                            .LblTest.Text = "s"
                            Left = (.PicLeft + .PicWidth)
                            Top = (.PicTop + .PicHeight)
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left, Top)

                            Left = .PicLeft
                            Top = .PicTop
                            Pen.Color = ColorTranslator.FromOle(COLOR_FONT)

                            ' Vertical lines sit at columns 3, 5, 7 and 13, 15, 17, giving two
                            ' groups of three with a gap in the middle.
                            Left = 3 * .StepX
                            GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)

                            'Striche X-Achse

                            Left = 5 * .StepX
                            GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)

                            Left = 7 * .StepX
                            GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)


                            Left = 13 * .StepX
                            GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)

                            Left = 15 * .StepX
                            GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)


                            Left = 17 * .StepX
                            GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)


                            ' The right group is labelled 1.0, 0.5, 0.0 at columns 13, 15 and 17.
                            ' The loop below labels the left group 0.0, 0.5, 1.0 at columns 3, 5
                            ' and 7. Each label is centred on its line by subtracting half the
                            ' label width.
                            Left = 13 * .StepX
                            For j = 0 To 2
                                .LblTest.Text = Format(((2 - j) * 0.5), "0.0")
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left + .PicLeft + 2 * j * .StepX - .LblTest.Width / 2, Top + .PicHeight)
                            Next

                            Left = 3 * .StepX
                            For j = 0 To 2
                                .LblTest.Text = Format(((j) * 0.5), "0.0")
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left + .PicLeft + 2 * j * .StepX - .LblTest.Width / 2, Top + .PicHeight)
                            Next

                            ' This branch sets both vertical and both horizontal bitmap slots.
                            ' Other cases set fewer of them.
                            .VerBitmap1 = .PicAux1.Image
                            .VerBitmap2 = .PicAux1.Image

                            .HorBitmap1 = .PicAux4.Image
                            .HorBitmap2 = .PicAux4.Image

                        End If

                    Case 2 ' Rate
                        ' Seven columns across, with the same row scale as the pressure chart.
                        .StepY = .PicHeight / Range
                        .StepX = (.PicWidth / 7)

                        Left = 0
                        Top = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = PressureUnitLabel

                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left, Top)

                        Left = .PicLeft
                        Top = .PicTop
                        Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To Range
                            'ataboxlines on the left
                            .LblTest.Text = CStr(Range - i)

                            Top = .PicTop + i * .StepY
                            ' Only every Grid-th row gets a number. With Range 20 and Grid 5, the
                            ' labels are 20, 15, 10, 5 and 0, but every inner row still gets a
                            ' grid line.
                            If (i Mod Grid) = 0 Then .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width, Top - .LblTest.Height / 2)

                            'lines
                            If (i <> 0) And (i <> Range) Then
                                GraphicDisplay.DrawLine(Pen, 0, Top - .PicTop, .PicWidth, Top - .PicTop)
                            End If

                        Next i
                        ' PressType chooses the time axis. It is True only when a current device
                        ' exists and its version is 2.13 or later. Otherwise the percent axis is
                        ' drawn.
                        PressType = False
                        If Not (devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing) Then
                            If (devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13)) Then
                                PressType = True
                            End If
                        End If
                        If PressType = False Then
                            'percent
                            .LblTest.Text = Chr(37)
                            Left = (.PicLeft + .PicWidth)
                            Top = (.PicTop + .PicHeight)
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left, Top)


                            Left = .PicLeft
                            Top = .PicTop
                            Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            ' The percent axis has lines at columns 1 to 6, labelled 0, 20, 40,
                            ' 60, 80 and 100.
                            For i = 1 To 6
                                Left = i * .StepX
                                GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)
                                .LblTest.Text = CStr(20 * (i - 1))
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left + .PicLeft - .LblTest.Width / 2, Top + .PicHeight)
                            Next
                        Else
                            .LblTest.Text = Device.devicepara(Deklarationen.ParaNames.InspirationPerTime).Unit
                            Left = (.PicLeft + .PicWidth)
                            Top = (.PicTop + .PicHeight)
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left, Top)

                            Left = .PicLeft
                            Top = .PicTop
                            Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            ' 60 is used when Mode equals 3. Any other mode derives the value from
                            ' Frequency.
                            Dim MyInspirationPerTime As Single = 60
                            If Not Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Value = 3 Then
                                ' The converted frequency divides 600. For example, Value 150 with
                                ' Convert 10 gives 15, and 600 / 15 = 40.
                                MyInspirationPerTime = 600 / (Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Frequency).Value / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Frequency).Convert)
                            End If

                            'DivisionWidth makes relation between Frequency per minute and per second.
                            'DivisionWidth is also important for ciclically display of Frequency (inspiration + expiration) with some uncertance.
                            Dim TDivision As Integer
                            ' Convert.ToInt32 rounds to the nearest integer, with halves going to
                            ' the even neighbour. For example, 600 / 14 = 42.86, divided by 5 is
                            ' 8.57, which becomes 9.
                            TDivision = Convert.ToInt32(MyInspirationPerTime / 5)
                            ' DivisionWidth is the pixel width of one division, sized so that five
                            ' divisions of TDivision fit MyInspirationPerTime into 5 StepX. For 40
                            ' and TDivision 8 it equals StepX, and the labels read 0.0, 0.8, 1.6,
                            ' 2.4, 3.2, 4.0.
                            DivisionWidth = 5 * .StepX * TDivision / MyInspirationPerTime
                            ' Six lines start one StepX in from the left. With 42.86 and TDivision
                            ' 9, each division is about 1.05 StepX and the labels run 0.0, 0.9 and
                            ' so on up to 4.5.
                            For i = 0 To 5
                                Left = .StepX + i * DivisionWidth
                                .LblTest.Text = Format(i * (TDivision / 10), "0.0")
                                GraphicDisplay.DrawLine(Pen, Left, 0, Left, .PicHeight)
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left + .PicLeft - .LblTest.Width / 2, Top + .PicHeight)
                            Next
                        End If

                        .HorBitmap1 = .PicAux4.Image

                    Case 3 ' Soft Start
                        ' Twenty columns across. The row scale is shared with the pressure chart.
                        .StepX = .PicWidth / 20
                        .StepY = (.PicHeight / Range)

                        Left = 0
                        Top = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = PressureUnitLabel

                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left, Top)

                        Left = .PicLeft
                        Top = .PicTop
                        Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To Range
                            'ataboxlines on the left
                            .LblTest.Text = CStr(Range - i)

                            Top = .PicTop + i * .StepY

                            .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width, Top - .LblTest.Height / 2)

                            'lines
                            If (i <> 0) And (i <> Range) Then
                                GraphicDisplay.DrawLine(Pen, 0, Top - .PicTop, .PicWidth, Top - .PicTop)
                            End If

                        Next i
                        ' The left end of the axis is labelled "sec." in red and the right end
                        ' "min." in black, to match the coloured tick labels below.
                        Left = .PicLeft
                        Top = (.PicTop + .PicHeight)
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left, Top)

                        Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left + .PicWidth - .LblTest.Width, Top)


                        ' Column 10 is zero. Columns 4, 6 and 8 get red labels -60, -40 and -20.
                        ' Columns 12, 14 and 16 get black labels 20, 40 and 60. All other columns
                        ' get a line but no label.
                        For i = 1 To 19
                            Left = (.PicLeft + i * .StepX)

                            If ((i < 10) And (i >= 4)) And ((i Mod 2) = 0) Then
                                .LblTest.Text = CStr(-(10 - i) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width / 2, Top)

                            ElseIf ((i > 10) And (i <= 16)) And ((i Mod 2) = 0) Then
                                .LblTest.Text = CStr((i - 10) * 10)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width / 2, Top)
                            ElseIf i = 10 Then
                                .LblTest.Text = "0"
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width / 2, Top)
                            End If

                            ' Only the zero column is drawn in black. Every other vertical line
                            ' uses COLOR_FONT.
                            If i = 10 Then
                                Pen.Color = Color.Black
                            Else
                                Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            GraphicDisplay.DrawLine(Pen, Left - .PicLeft, 0, Left - .PicLeft, .PicHeight)
                        Next i

                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image

                    Case 4 ' Apnea alarm
                        ' This chart ignores Range. It uses a fixed 10 rows and 14 columns.
                        .StepX = (.PicWidth / 14)
                        .StepY = (.PicHeight / 10)

                        Left = .PicLeft
                        Top = .PicTop
                        For i = 1 To 9
                            ' Rows count upward from the bottom edge. i = 1 is one StepY above the
                            ' bottom.
                            Top = (.PicTop + .PicHeight) - (i * .StepY)

                            ' Odd rows are labelled i - 5, which gives -4, -2, 0, 2 and 4 from
                            ' bottom to top.
                            If i Mod 2 = 1 Then
                                .LblTest.Text = CStr(i - 5.0)
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width, Top - .LblTest.Height / 2)

                            End If

                            ' The middle row (label 0) is the red reference line.
                            If i = 5 Then
                                Pen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If

                            GraphicDisplay.DrawLine(Pen, 0, Top - .PicTop, .PicWidth, Top - .PicTop)
                        Next i

                        Left = .PicLeft
                        Top = (.PicTop + .PicHeight)
                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left + .PicWidth - .LblTest.Width, Top)

                        Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        For i = 0 To 14
                            Left = (.PicLeft + i * .StepX)

                            ' Labels go on even columns below 14, reading 0, 10, 20 and so on up
                            ' to 60. Column 14 is left for the "sec." text.
                            If (i < 14) And ((i Mod 2) = 0) Then
                                .LblTest.Text = CStr(i * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, TmpFont, Brush, Left - .LblTest.Width / 2, Top)

                            End If


                            ' Lines are drawn only at columns 1 to 12. Columns 0, 13 and 14 get
                            ' none.
                            If (i <> 0) And (i < 13) Then
                                GraphicDisplay.DrawLine(Pen, Left - .PicLeft, 0, Left - .PicLeft, .PicHeight)
                            End If
                        Next i

                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image

                End Select

                ' Every case ends in the same state: bitmap index 0 and all helper images hidden.
                .SelectedBitmapIndex = 0

                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False

                .PicDrawCanvas.Invalidate()

            End With


        Catch ex As Exception
            ' Errors are shown only when debugvar is set. Otherwise they are dropped.
            If debugvar Then
                Deklarationen.ErrorMessage("UpdateSettingsGraphicDisplay, " + ex.ToString(), "AutoCPAP.vb")
            End If
        Finally
            ' Runs on every exit, including the early Exit Sub, so the pen and any canvas Graphics
            ' are always released.
            Pen.Dispose()
            If GraphicDisplay IsNot Nothing Then GraphicDisplay.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' The base definitions are built first. Only the fields set below are then changed.
    ''' </summary>
    Public Overrides Function DefStructPara()
        Call MyBase.DefStructPara()
        ' Sets the default Mode value to 4. Value and Saved for Mode are left as the base set
        ' them.
        With Device.DevicePara(Deklarationen.ParaNames.Mode)


            .Def = 4

        End With
        ' AutoActive gets 1 for its default, saved and current value, so it starts active without
        ' any device read.
        With Device.DevicePara(Deklarationen.ParaNames.AutoActive)
            .Def = 1
            .Saved = 1
            .Value = 1
        End With
    End Function

End Class
