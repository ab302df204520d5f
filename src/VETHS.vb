''' <summary>
''' Adapts the inherited VetT2 device behaviour to a device that offers CPAP and BIPAPS modes. The
''' constructor fills the parameter and patient tables. The parameter popup then shows or hides its
''' pressure, slope, trigger and safety-frequency rows from the current Mode value, the settings
''' form gets its pressure combo boxes rebuilt in the current unit, and the settings graphic gets
''' its axes redrawn. Every view method reads the inherited DevicePara table, so DefStructPara must
''' have run first; the constructor does this. Three view methods catch exceptions and log or report
''' them, and the times/counters view picks its layout from the current device's SoftwareVersion.
''' </summary>
Public Class VETHS
    Inherits VetT2

    'Declarations und parameters etc found in VETT2 class




    Public Sub New()
        ' DefStructPara is the override further down, so the base table is built first and the
        ' PinCode and Mode defaults are then replaced, before the patient structure is defined.
        DefStructPara()
        DefStructPatient()
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

    ' form1 controls on frmparameterpopup
    ' panel 1 = left
    ' panel 2 = right
    ' 1 = lblpress1, cbopress1 = insp, cpap, softstart, 
    ' 2 = lblpress2, cbopress2 = exsp, rampZeit, 
    ' 3 = lblpress3, cbopress3 = Slope inp
    ' 4 = lblpress4, cbopress4 = Slope exp
    ' 5 = lblpress5, cbopress5 = trigger insp
    ' 6 = lblpress6, cbopress6 = trigger esp
    ' 7 = lblpress7, cbopress7 = pressureposition?
    ' 8 = lblpress8, cbopress8,
    ' 9 = lblpress9, cbopress9, cboSafetyFrequency,
    ' 10 = lblCombine, cboMode,  lblcombinedCpap, combocpap 
    ' form2 controls on frmparameterpopup
    ' form 3 controls for auto mode
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized stays False during the whole rebuild and becomes True only at the very
        ' end, after listeners are re-attached, so code that checks the flag can tell a rebuild is
        ' in progress.
        Frm.IsInitialized = False
        ' The outer Try/Finally runs registerCtrlListener even if something escapes the inner
        ' handler, such as a failure inside the logging call, so the listeners removed below are
        ' put back in every case.
        Try
            Try
                ' The base layout runs first; everything below then overrides mode, pressure and
                ' visibility settings for this device.
                MyBase.DesignView(Frm)


                'COmbined Mode
                Frm.unregisterCtrlListener()

                ' In VB, modes(1) declares two elements, indices 0 and 1, so the mode combo offers
                ' exactly CPAP and BIPAPS, in that order.
                Dim modes(1) As devicedef.DeviceMode
                modes(0) = devicedef.DeviceMode.CPAP
                modes(1) = devicedef.DeviceMode.BIPAPS
                Dim comboEntries = devicedef.DeviceMode.getParameterEntryList(modes)
                ' The combo is filled from the two mode entries and set from the current Mode
                ' parameter, and colorControl then styles it by the parameter's name.
                gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), comboEntries)
                gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

                'temporaere Aenderung: show pressure in cpap mode
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                ' Mode chooses the parameter behind the first pressure combo: CPAP shows
                ' PressCPAP, and BIPAPS shows PressureInsp. For any other Mode value neither
                ' branch runs, and CboPress1 keeps whatever the base DesignView put there,
                ' although the row was made visible just above.
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7) 'cpap
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
                ElseIf DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(41) 'Insp pr
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressureInsp), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressureInsp)
                End If

                ' Each block from here on makes one control row visible only in BIPAPS mode and
                ' hides it otherwise. In CPAP mode, only the mode and first pressure rows remain
                ' from these settings. Each block tests the mode on its own, so one row can be
                ' changed without touching the others.
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                    Frm.LblPress2.Text = PRFrmMain.DeviceLng(42) 'exspir pr
                    gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.PressureExsp), False)
                    gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.PressureExsp)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
                End If
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                    Frm.LblPress3.Text = PRFrmMain.DeviceLng(43) 'slope
                    gui.ViewUtils.initParameterControl(Frm.CboPress3, DevicePara(ParaNames.SlopeInsp), False)
                    gui.ViewUtils.colorControl(Frm.CboPress3, ParaNames.SlopeInsp)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
                End If
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                    Frm.LblPress4.Text = PRFrmMain.DeviceLng(44) 'slope
                    gui.ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.SlopeExsp), False)
                    gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.SlopeExsp)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If

                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                    Frm.LblPress5.Text = PRFrmMain.DeviceLng(57) ' trigger insp.
                    gui.ViewUtils.initParameterControl(Frm.CboPress5, DevicePara(ParaNames.ITrigger), False)
                    gui.ViewUtils.colorControl(Frm.CboPress5, ParaNames.ITrigger)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                End If
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, True)
                    Frm.LblPress6.Text = PRFrmMain.DeviceLng(58) ' trigger expir.
                    gui.ViewUtils.initParameterControl(Frm.CboPress6, DevicePara(ParaNames.ETrigger), False)
                    gui.ViewUtils.colorControl(Frm.CboPress6, ParaNames.ETrigger)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, False)
                End If


                ' Safety frequency is not set up through initParameterControl. It is shown as a
                ' two-item list, added in the order off then on, so index 0 means off and index 1
                ' means on.
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, True)
                    Frm.LblSafetyFrequency.Text = PRFrmMain.DeviceLng(72) 'Safety Frequency
                    gui.ViewUtils.colorControl(Frm.CboSafetyFrequency, ParaNames.SafetyFrequency)
                    With Frm.CboSafetyFrequency
                        .Items.Clear()
                        .Items.Add(PRFrmMain.DeviceLng(19)) 'off
                        .Items.Add(PRFrmMain.DeviceLng(18)) 'on
                        ' The index is the number of steps above Min. For example, with Min 0 and
                        ' VStep 1, a Value of 1 selects index 1, the 'on' item. The list has only
                        ' two positions, so Value is expected to be Min or Min + VStep.
                        .SelectedIndex = (DevicePara(ParaNames.SafetyFrequency).Value - DevicePara(ParaNames.SafetyFrequency).Min) / DevicePara(ParaNames.SafetyFrequency).VStep
                        ' Tag holds the parameter's Name, which gives listeners a way back from
                        ' this combo to its DevicePara entry.
                        .Tag = DevicePara(ParaNames.SafetyFrequency).Name
                    End With
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, False)
                End If
                ' Runs after every visibility change above, so the alignment works on the final
                ' set of shown rows.
                Frm.alignControls()

            Catch e As Exception
                ' The error is logged and not rethrown; the Finally still re-attaches the
                ' listeners and IsInitialized is still set True.
                log.ErrorFormat("Error in method  DesignView(ByVal Frm As FrmParameterPopup) " & e.ToString, e.StackTrace)
            End Try
        Finally
            ' Re-attaches the control listeners that were removed before the mode combo was
            ' rebuilt.
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Rebuilds the settings form's pressure combo boxes so each item shows its value in the
    ''' current pressure unit. Every list follows one pattern: step i up from 0 while Min + i*VStep
    ''' is at most Max, add (Min + i*VStep)/Convert formatted to one decimal plus the unit text,
    ''' then select index (Value - Min)/VStep. Example: Min 40, VStep 5, Max 200 and Convert 10 give
    ''' 33 items from 4.0 to 20.0, and a Value of 100 selects index 12, '10.0'. VStep must be
    ''' positive or the loops cannot end.
    ''' </summary>
    Public Sub changeAllPressureUnits()
        Dim i As Integer
        Dim UnitString As String

        Try
            ' The unit text comes from the PressureUnit parameter's value through ViewUtils and is
            ' appended to every item built below.
            UnitString = gui.ViewUtils.getUnitString(DevicePara(ParaNames.PressureUnit).Value)

            With prFrmSettings 'change in groupbox 1and2 (autocpap)
                'pressure unit for all places in settings
                'AUTOCPAP SETTINGS
                'Inspiration
                'Expiratory pressure
                'Pressure limit
                'Alarm pressure difference
                'change in settings combo box autocpap SPress, Press1, Press2 , Press4 

                With .CboSPress
                    .Items.Clear()
                    ' A Mode value of 0 takes the SoftPressCPAP range; every other value takes
                    ' SoftPressBIPAP.
                    If DevicePara(ParaNames.Mode).Value = 0 Then
                        i = 0
                        Do While ((i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) <= DevicePara(ParaNames.SoftPressCPAP).Max)
                            .Items.Add(Format((i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).Convert, "0.0") & " " & UnitString)
                            i = i + 1
                        Loop
                        ' SelectedIndex takes an Integer, and VB converts the Double quotient by
                        ' rounding to the nearest whole number, with ties going to the even one. A
                        ' Value that falls between steps therefore selects the nearest step.
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressCPAP).Value - DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).VStep
                    Else
                        i = 0
                        Do While ((i * DevicePara(ParaNames.SoftPressBIPAP).VStep + DevicePara(ParaNames.SoftPressBIPAP).Min) <= DevicePara(ParaNames.SoftPressBIPAP).Max)
                            .Items.Add(Format((i * DevicePara(ParaNames.SoftPressBIPAP).VStep + DevicePara(ParaNames.SoftPressBIPAP).Min) / DevicePara(ParaNames.SoftPressBIPAP).Convert, "0.0") & " " & UnitString)
                            i = i + 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressBIPAP).Value - DevicePara(ParaNames.SoftPressBIPAP).Min) / DevicePara(ParaNames.SoftPressBIPAP).VStep
                    End If
                End With

                'Inspiration
                With .CboPress1
                    .Items.Clear()
                    ' In every mode the list is first filled from the PressCPAP range; that list
                    ' is kept only when Mode is 0.
                    i = 0
                    Do While ((i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min) <= DevicePara(ParaNames.PressCPAP).Max)
                        .Items.Add(Format((i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).Convert, "0.0") & " " & UnitString)
                        'new for all modes 
                        i = i + 1
                    Loop

                    If DevicePara(ParaNames.Mode).Value = 0 Then
                        .SelectedIndex = (DevicePara(ParaNames.PressCPAP).Value - DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).VStep
                    Else
                        ' Here the list is rebuilt from the PressureInsp range, the same range
                        ' this index is computed from.
                        .Items.Clear()
                        i = 0
                        Do While ((i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) <= DevicePara(ParaNames.PressureInsp).Max)
                            .Items.Add(Format((i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).Convert, "0.0") & " " & UnitString)
                            i = i + 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep
                    End If
                End With

                'Expiratory
                With .CboPress2
                    ' The expiratory list always uses PressureExsp, whatever the mode, unlike the
                    ' soft-start and inspiration lists above.
                    .Items.Clear()
                    i = 0
                    Do While ((i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) <= DevicePara(ParaNames.PressureExsp).Max)
                        .Items.Add(Format((i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).Convert, "0.0") & " " & UnitString)
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.PressureExsp).Value - DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).VStep
                End With

                'pressure limit
                With .CboThreshold 'threshold h_AutoPress
                    .Items.Clear()
                    i = 0
                    Do While ((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) <= DevicePara(ParaNames.AutoPress).Max)
                        ' Each threshold item shows two numbers, half the converted value and then
                        ' the full value. For example, with Convert 10, a raw 120 reads '6.0 /
                        ' 12.0' followed by the unit.
                        .Items.Add(Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert / 2, "0.0") & " / " & Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert, "0.0") & " " & UnitString)
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress).Value - DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).VStep
                End With

                'Alarm Pressure difference
                With .CboAccuracy 'Accurance h_AutoPress2
                    .Items.Clear()
                    i = 0
                    Do While ((i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) <= DevicePara(ParaNames.AutoPress2).Max)
                        .Items.Add(Format((i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).Convert, "0.0") & " " & UnitString)
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress2).Value - DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).VStep
                End With

                'pressure limit config
                With .CboPressDiff 'pressure alarm difference +-
                    .Items.Clear()
                    i = 0
                    Do While ((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) <= DevicePara(ParaNames.MaskAlarmPress).Max)
                        ' Items carry a '+/- ' prefix; the number itself follows the same Min,
                        ' VStep and Convert rule as the other lists.
                        .Items.Add("+/- " & Format((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") & " " & UnitString)
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep
                End With

            End With 'settingsform

        Catch ex As Exception
            ' Any exception ends the rebuild and is logged. Combos handled before the failure keep
            ' their new items, and the later ones are left as they were.
            log.ErrorFormat("Error in method changeAllPressureUnits " & ex.ToString, ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Redraws the settings graphic for the curve chosen by SelectedCurveIndex. It centres the
    ''' title, clears the panel and the canvas image, draws axis labels on the panel through
    ''' GraPnlGraphic and grid lines on the PicDrawCanvas image, and assigns aux images to the
    ''' form's bitmap fields. Cases 1 to 3 scale y from 0 up to a MaxPressure taken from the active
    ''' mode's pressure range, while case 4 uses a fixed scale from -4 to 4.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        'Declarations
        Dim Font_Small As System.Drawing.Font
        Dim bt As Integer
        Dim Hold_Y As Single
        Dim Hold_X As Single
        Dim Pen_Canvas As System.Drawing.Pen
        Dim Draw_Canvas As Graphics = Nothing
        Dim MaxPressure As Integer
        Dim StepPressure As Integer
        Dim Unit As String

        Font_Small = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 8.0!, Drawing.FontStyle.Regular)
        ' The pen is created before the Try so that the Finally can always dispose it.
        Pen_Canvas = New Drawing.Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))

        Try
            ' The font created above is released at once and FontNormal is used for drawing
            ' instead; only the pen and the canvas Graphics are disposed in the Finally.
            Font_Small.Dispose()
            Font_Small = FontNormal
            With prFrmSettings 'settingsform
                ' The title text is copied from the matching settings label; any other index
                ' leaves LblGraphic unchanged.
                Select Case prFrmSettings.SelectedCurveIndex
                    Case 1 'Curve=Flow-Vt 
                        .LblGraphic.Text = prFrmSettings.LblPressure.Text
                    Case 2 'Curve=Druck-Zeitkurve
                        .LblGraphic.Text = prFrmSettings.LblRespiration.Text
                    Case 3 'softstart
                        .LblGraphic.Text = prFrmSettings.LblSoftstart.Text
                    Case 4 'masklekage

                        .LblGraphic.Text = prFrmSettings.LblMaskAlarm.Text
                End Select

                ' Centres the title horizontally. For example, a panel 300 wide and a label 80
                ' wide give Left = 110.
                .LblGraphic.Left = (.PnlGraphic.Width - gui.ViewUtils.getLabelSize(.LblGraphic).Width) / 2
                ' Returns before anything is drawn when the canvas has no image; the Finally still
                ' disposes the pen.
                If .PicDrawCanvas.Image Is Nothing Then Exit Sub
                Draw_Canvas = Graphics.FromImage(.PicDrawCanvas.Image)
                'Initiate Graphic
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                Draw_Canvas.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' MaxPressure is the top of the y-axis in display units: PressCPAP's Max when Mode
                ' is 0, otherwise PressureExsp's Max, each divided by Convert and rounded into an
                ' Integer. For example, Max 200 with Convert 10 gives 20.
                If DevicePara(ParaNames.Mode).Value = 0 Then
                    MaxPressure = DevicePara(ParaNames.PressCPAP).Max / DevicePara(ParaNames.PressCPAP).Convert
                Else
                    MaxPressure = DevicePara(ParaNames.PressureExsp).Max / DevicePara(ParaNames.PressureExsp).Convert
                End If
                ' StepPressure is the label spacing, and only case 2 uses it: 5 when MaxPressure
                ' divides by 5, otherwise 3. For a MaxPressure of 20, labels fall at 20, 15, 10, 5
                ' and 0.
                If MaxPressure Mod 5 = 0 Then
                    StepPressure = 5
                ElseIf MaxPressure Mod 3 = 0 Then
                    StepPressure = 3
                Else
                    StepPressure = 3
                End If

                'Determine pressure unit
                Unit = gui.ViewUtils.getUnitString(DevicePara(ParaNames.PressureUnit).Value)

                Select Case prFrmSettings.SelectedCurveIndex
                    Case 1 'Curve=Flow-Vt
                        ' StepX and StepY are stored on the form. Case 1 divides the width into 20
                        ' steps but draws only the y-scale.
                        .StepX = .PicWidth / 20
                        ' StepY is the height in pixels of one pressure unit. For example, a
                        ' PicHeight of 200 with a MaxPressure of 20 gives 10 pixels per unit.
                        .StepY = .PicHeight / MaxPressure
                        Hold_X = 0
                        Hold_Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = Unit
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X, Hold_Y) 'draw pressure unit
                        Hold_X = .PicLeft
                        Hold_Y = .PicTop
                        Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        'draw y-scale 
                        For bt = 0 To MaxPressure
                            ' bt counts down from the top of the axis: the label MaxPressure - bt
                            ' sits at PicTop + bt*StepY, so bt 0 puts the maximum at the top edge
                            ' and bt = MaxPressure puts 0 at the bottom.
                            .LblTest.Text = CStr(MaxPressure - (bt))
                            Hold_Y = .PicTop + (bt * .StepY)
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width, Hold_Y - .LblTest.Height / 2)
                            ' Grid lines skip the top and bottom edges. Canvas coordinates are
                            ' relative to the picture, which is why PicTop is subtracted.
                            If (bt <> 0 And bt <> MaxPressure) Then
                                Draw_Canvas.DrawLine(Pen_Canvas, 0, Hold_Y - .PicTop, .PicWidth, Hold_Y - .PicTop)
                            End If
                        Next
                        ' Mode is read here through prDeviceHandle rather than this instance's
                        ' DevicePara. Mode 0 sets only VerBitmap1; other modes also set VerBitmap2
                        ' and both horizontal bitmaps.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = .PicAux1.Image
                        Else
                            .VerBitmap1 = .PicAux1.Image
                            .VerBitmap2 = .PicAux1.Image
                            .HorBitmap1 = .PicAux4.Image
                            .HorBitmap2 = .PicAux4.Image
                        End If
                    Case 2 'Curve=Druck-Zeitkurve
                        .StepY = .PicHeight / MaxPressure
                        .StepX = .PicWidth / 7
                        Hold_X = 0
                        Hold_Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = Unit
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X, Hold_Y)

                        Hold_X = .PicLeft
                        Hold_Y = .PicTop
                        Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        'draw y-scale
                        For bt = 0 To MaxPressure
                            .LblTest.Text = CStr(MaxPressure - (bt))
                            Hold_Y = .PicTop + (bt * .StepY)
                            ' Only every StepPressure-th level gets a label, but grid lines are
                            ' still drawn at every unit.
                            If bt Mod StepPressure = 0 Then .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width, Hold_Y - .LblTest.Height / 2)
                            If (bt <> 0 And bt <> MaxPressure) Then
                                Draw_Canvas.DrawLine(Pen_Canvas, 0, Hold_Y - .PicTop, .PicWidth, Hold_Y - .PicTop)
                            End If
                        Next
                        .LblTest.Text = "%"
                        Hold_X = .PicLeft + .PicWidth
                        Hold_Y = .PicTop + .PicHeight
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X, Hold_Y)

                        Hold_X = .PicLeft
                        Hold_Y = .PicTop
                        Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_FONT)

                        'draw x-scale
                        For bt = 1 To 6
                            ' Six vertical lines sit at intervals of one seventh of the width and
                            ' are labelled 0, 20, 40, 60, 80 and 100, to match the '%' drawn at
                            ' the right end.
                            Hold_X = bt * .StepX
                            Draw_Canvas.DrawLine(Pen_Canvas, Hold_X, 0, Hold_X, .PicHeight)
                            .LblTest.Text = CStr((bt - 1) * 20)
                            ' Hold_X is relative to the canvas here, so PicLeft is added to place
                            ' the label on the panel, centred under its line.
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X + .PicLeft - .LblTest.Width / 2, Hold_Y + .PicHeight)
                        Next
                        .HorBitmap1 = .PicAux4.Image
                    Case 3 'Curve=softstart
                        .StepX = .PicWidth / 20
                        .StepY = .PicHeight / MaxPressure
                        Hold_X = 0
                        Hold_Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = Unit
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X, Hold_Y) 'draw pressure unit

                        Hold_X = .PicLeft
                        Hold_Y = .PicTop
                        Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        'draw y-scale
                        For bt = 0 To MaxPressure
                            .LblTest.Text = CStr(MaxPressure - (bt))
                            Hold_Y = .PicTop + (bt * .StepY)
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width, Hold_Y - .LblTest.Height / 2)
                            If (bt <> 0 And bt <> MaxPressure) Then
                                Draw_Canvas.DrawLine(Pen_Canvas, 0, Hold_Y - .PicTop, .PicWidth, Hold_Y - .PicTop)
                            End If
                        Next
                        Hold_X = .PicLeft
                        Hold_Y = .PicTop + .PicHeight
                        ' 'sec.' is drawn in red at the left end of the axis and 'min.' in black
                        ' at the right, matching the label colours on each side of the zero line
                        ' below.
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X, Hold_Y) 'draw sec.
                        Brush.Color = Drawing.Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X + .PicWidth - .LblTest.Width, Hold_Y) 'draw min.

                        'draw x-scale
                        For bt = 1 To 19
                            Hold_X = .PicLeft + bt * .StepX
                            ' The softstart x-axis has 19 inner lines, and the middle one (bt 10)
                            ' is drawn black as the zero mark. To its left, the even values of bt
                            ' from 4 to 8 get red labels -60, -40 and -20. To its right, the even
                            ' values of bt from 12 to 16 get black labels 20, 40 and 60.
                            If (bt < 10 And bt >= 4 And bt Mod 2 = 0) Then
                                .LblTest.Text = CStr((0 - (10 - bt)) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width / 2, Hold_Y)
                            ElseIf (bt > 10 And bt <= 16 And bt Mod 2 = 0) Then
                                .LblTest.Text = CStr((bt - 10) * 10)
                                Brush.Color = Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width / 2, Hold_Y)
                            ElseIf (bt = 10) Then
                                .LblTest.Text = "0"
                                Brush.Color = Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width / 2, Hold_Y)
                            End If
                            If (bt = 10) Then
                                Pen_Canvas.Color = Drawing.Color.Black
                            Else
                                Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            Draw_Canvas.DrawLine(Pen_Canvas, Hold_X - .PicLeft, 0, Hold_X - .PicLeft, .PicHeight)
                        Next

                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image
                    Case 4 'Curve=masklekage
                        ' The mask-leakage scale has ten vertical steps. Lines are drawn for bt 1
                        ' to 9, and the odd values of bt are labelled -4, -2, 0, 2 and 4, with the
                        ' zero line at bt 5 drawn red. Unlike the pressure cases, y grows upward
                        ' here.
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 10

                        Hold_X = .PicLeft
                        Hold_Y = .PicTop

                        For bt = 1 To 9
                            Hold_Y = .PicTop + .PicHeight - (bt * .StepY)
                            If (bt Mod 2 = 1) Then
                                .LblTest.Text = CStr(bt - 5.0)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width, Hold_Y - .LblTest.Height / 2)
                            End If
                            If (bt = 5) Then
                                Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            Draw_Canvas.DrawLine(Pen_Canvas, 0, Hold_Y - .PicTop, .PicWidth, Hold_Y - .PicTop)
                        Next
                        'draw x-scale
                        Hold_X = .PicLeft
                        Hold_Y = .PicTop + .PicHeight
                        Brush.Color = Drawing.Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X + .PicWidth - .LblTest.Width, Hold_Y)

                        Pen_Canvas.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' The x-axis has fourteen steps. Even values of bt below 14 are labelled
                        ' bt*5, from 0 to 60 seconds, and vertical lines are drawn for bt 1 to 12
                        ' only.
                        For bt = 0 To 14
                            Hold_X = .PicLeft + (bt * .StepX)
                            If (bt < 14 And bt Mod 2 = 0) Then
                                .LblTest.Text = CStr(bt * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font_Small, Brush, Hold_X - .LblTest.Width / 2, Hold_Y)
                            End If
                            If (bt <> 0 And bt < 13) Then
                                Draw_Canvas.DrawLine(Pen_Canvas, Hold_X - .PicLeft, 0, Hold_X - .PicLeft, .PicHeight)
                            End If
                        Next
                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image
                End Select
                ' Resets the selection to the first bitmap, hides every aux picture and PnlAux2 so
                ' that only the canvas shows, and invalidates the canvas so it repaints with the
                ' new grid.
                .SelectedBitmapIndex = 0
                'Set original picture visible
                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False
                .PicDrawCanvas.Invalidate()
            End With 'prFrmSettings
        Catch ex As Exception
            ' Errors are shown only when Debugvar is True; otherwise they are dropped without
            ' notice.
            If Debugvar = True Then
                ErrorMessage("UpdateSettingsGraphicDisplay" & ", " & ex.ToString, "AutoCPAP.vb")
            End If
        Finally
            ' Draw_Canvas is still Nothing if the method returned before Graphics.FromImage, hence
            ' the check; the pen always exists by this point.
            If Draw_Canvas IsNot Nothing Then Draw_Canvas.Dispose()
            Pen_Canvas.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the base parameter table, then changes two defaults for this device: PinCode defaults
    ''' to 0 and Mode to 3. Only Def is changed here, not Value.
    ''' </summary>
    Public Overrides Function DefStructPara()
        MyBase.DefStructPara()

        DevicePara(ParaNames.PinCode).Def = 0 'changed
        DevicePara(ParaNames.Mode).Def = 3

    End Function

    ''' <summary>
    ''' design counters and times form
    ''' </summary>
    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
        ' Nothing is designed when the DeviceModel singleton has no current device; the version
        ' check below needs that device.
        If devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then

            ' Firmware version 2 and above uses designCountersFormOfPritelix. Older versions use
            ' designCountersFormOfQuateno, and only that branch writes the values into the view
            ' here.
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2 Then
                designCountersFormOfPritelix()
            Else
                ' old design for priteLix version 1
                designCountersFormOfQuateno()
                WriteValuesOfView(PRFrmTimesCounters)

            End If
        End If
    End Function
End Class
