' Adapts a ventilation device, built on VetT2, to the parameter popup, the settings form and the
' settings diagram, reading everything from the shared Device.DevicePara table. The constructor
' builds that table through DefStructPara, so the table exists before any view method runs.
' DesignView binds and shows the popup controls according to the current Mode, with CPAP and
' BIPAPS as the only modes offered. changeAllPressureUnits refills the settings-form pressure
' lists from each parameter's Min, Max, VStep and Convert. UpdateSettingsGraphicDisplay draws the
' grid and axis labels of the selected curve, with the grid on the canvas image and the labels on
' the panel.
Option Explicit On

Imports log4net
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

''' <summary>
''' Overrides the view setup, the settings diagram and the parameter defaults of VetT2 and adds a
''' routine that refills the pressure lists; errors in these methods are logged or reported, never
''' rethrown.
''' </summary>
Public Class VETS
    Inherits VetT2

    ''' <summary>
    ''' DefStructPara called here is the override at the end of this class, so the Mode default is
    ''' already 3 once construction ends. The two wait times are shared Deklarationen fields, so
    ''' setting them affects every reader of those fields, not just this instance.
    ''' </summary>
    Public Sub New()
        DefStructPara()
        DefStructPatient()

        Deklarationen.WaitTime = 0
        Deklarationen.WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' Rebuilds the popup for the current Mode. Control listeners are unregistered while the
    ''' controls are filled and re-registered in Finally, even after an error. IsInitialized is set
    ''' back to True after the Try block, and it is set whether or not an exception was caught.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        Frm.IsInitialized = False
        Try
            Dim ModeList As IList

            MyBase.DesignView(Frm)
            Frm.unregisterCtrlListener()

            ' Only CPAP and BIPAPS are put in the mode list, so the combo offers just these two
            ' modes even if the table allows others.
            ModeList = devicedef.DeviceMode.getParameterEntryList(New devicedef.DeviceMode() {devicedef.DeviceMode.CPAP, devicedef.DeviceMode.BIPAPS})
            gui.ViewUtils.initParameterControl(Frm.CboMode, Device.DevicePara(Deklarationen.ParaNames.Mode), ModeList)
            gui.ViewUtils.colorControl(Frm.CboMode, Deklarationen.ParaNames.Mode)

            ' The first pressure control is shown in every mode, but its label and bound parameter
            ' depend on the mode: PressCPAP in CPAP and PressureInsp in BIPAPS. For any other Mode
            ' value the control is left visible with whatever binding the base DesignView gave it.
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)

            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.CPAP.Value Then
                Frm.LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(7)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(Deklarationen.ParaNames.PressCPAP), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, Deklarationen.ParaNames.PressCPAP)
            ElseIf Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(41)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(Deklarationen.ParaNames.PressureInsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, Deklarationen.ParaNames.PressureInsp)
            End If

            ' This block and each following one test for BIPAPS separately. In CPAP, or in any
            ' other mode, each of these controls is hidden, and its label and binding are left as
            ' they were.
            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                Frm.LblPress2.Text = Deklarationen.PRFrmMain.DeviceLng(42)
                gui.ViewUtils.initParameterControl(Frm.CboPress2, Device.DevicePara(Deklarationen.ParaNames.PressureExsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress2, Deklarationen.ParaNames.PressureExsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
            End If

            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                Frm.LblPress3.Text = Deklarationen.PRFrmMain.DeviceLng(43)
                gui.ViewUtils.initParameterControl(Frm.CboPress3, Device.DevicePara(Deklarationen.ParaNames.SlopeInsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress3, Deklarationen.ParaNames.SlopeInsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
            End If

            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                Frm.LblPress4.Text = Deklarationen.PRFrmMain.DeviceLng(44)
                gui.ViewUtils.initParameterControl(Frm.CboPress4, Device.DevicePara(Deklarationen.ParaNames.SlopeExsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress4, Deklarationen.ParaNames.SlopeExsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
            End If

            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                Frm.LblPress5.Text = Deklarationen.PRFrmMain.DeviceLng(57)
                gui.ViewUtils.initParameterControl(Frm.CboPress5, Device.DevicePara(Deklarationen.ParaNames.ITrigger), False)
                gui.ViewUtils.colorControl(Frm.CboPress5, Deklarationen.ParaNames.ITrigger)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
            End If

            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, True)
                Frm.LblPress6.Text = Deklarationen.PRFrmMain.DeviceLng(58)
                gui.ViewUtils.initParameterControl(Frm.CboPress6, Device.DevicePara(Deklarationen.ParaNames.ETrigger), False)
                gui.ViewUtils.colorControl(Frm.CboPress6, Deklarationen.ParaNames.ETrigger)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, False)
            End If

            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, True)
                Frm.LblSafetyFrequency.Text = Deklarationen.PRFrmMain.DeviceLng(72)
                gui.ViewUtils.colorControl(Frm.CboSafetyFrequency, Deklarationen.ParaNames.SafetyFrequency)
                ' Safety frequency is not filled from a generated range like the others. It gets
                ' exactly two fixed texts, so its parameter range must span exactly two steps.
                With Frm.CboSafetyFrequency
                    .Items.Clear()
                    .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
                    .Items.Add(Deklarationen.PRFrmMain.DeviceLng(18))
                    ' The index is (Value - Min) / VStep. For example, Min 0, VStep 1 and Value 1
                    ' select the second text. A value outside the two steps cannot be shown by
                    ' this list.
                    .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).Value - Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).Min) / Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).VStep)
                    ' The parameter name is stored on the control's Tag, because this combo does
                    ' not go through initParameterControl.
                    .Tag = Device.DevicePara(Deklarationen.ParaNames.SafetyFrequency).Name
                End With
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, False)
            End If

            ' Alignment runs last, after all visibility changes, so that the visible controls can
            ' be laid out around the hidden ones.
            Frm.alignControls()
        Catch ex As Exception
            ' The exception is only logged. Controls handled before the failure keep their new
            ' state, and the rest keep the state left by the base DesignView.
            VetT2.log.ErrorFormat("Error in method  DesignView(ByVal Frm As FrmParameterPopup) " & ex.ToString, ex.StackTrace)
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Every list is built the same way. Item i is (Min + i * VStep) / Convert, formatted "0.0" and
    ''' followed by the unit text, and the loop stops once the raw value would pass Max. The
    ''' selection maps back with (Value - Min) / VStep. For example, Min 40, VStep 5, Max 200 and
    ''' Convert 10 give 33 items, from 4.0 to 20.0, and Value 100 selects index 12, which is "10.0".
    ''' </summary>
    Public Sub changeAllPressureUnits()
        Try
            Dim i As Integer
            Dim bar As String

            ' The unit text comes from the numeric PressureUnit value and is appended to every
            ' item below, so all lists change unit together.
            bar = gui.ViewUtils.getUnitString(CInt(Device.DevicePara(Deklarationen.ParaNames.PressureUnit).Value))

            'External form settings
            With Deklarationen.prFrmSettings
                'Static soft pressure
                With .CboSPress
                    .Items.Clear()
                    i = 0
                    ' Mode 0 takes the soft-pressure range from SoftPressCPAP, and every other
                    ' mode takes it from SoftPressBIPAP. The list and its selection always come
                    ' from the same parameter.
                    If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                        Do While (i * Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min <= Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Max
                            .Items.Add(Format(((i * Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Convert, "0.0") & " " & bar)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value - Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep)
                    Else
                        Do While (i * Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Min <= Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Max
                            .Items.Add(Format(((i * Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Convert, "0.0") & " " & bar)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Value - Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressBIPAP).VStep)
                    End If
                End With

                'Pressure 1
                With .CboPress1
                    .Items.Clear()
                    i = 0
                    ' The list is first filled from PressCPAP in every mode. For nonzero modes it
                    ' is replaced in the Else branch, so the result matches the selected
                    ' parameter.
                    Do While (i * Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min <= Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Max
                        .Items.Add(Format(((i * Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert, "0.0") & " " & bar)
                        i += 1
                    Loop

                    If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                        .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value - Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep)
                    Else
                        ' In this mode the list is rebuilt from the PressureInsp range, the same
                        ' range the index is taken from.
                        .Items.Clear()
                        i = 0
                        Do While (i * Device.DevicePara(Deklarationen.ParaNames.PressureInsp).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Min <= Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Max
                            .Items.Add(Format(((i * Device.DevicePara(Deklarationen.ParaNames.PressureInsp).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Min) / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert, "0.0") & " " & bar)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value - Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Min) / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).VStep)
                    End If
                End With

                'Pressure 2
                With .CboPress2
                    .Items.Clear()
                    i = 0
                    Do While (i * Device.DevicePara(Deklarationen.ParaNames.PressureExsp).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Min <= Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Max
                        .Items.Add(Format(((i * Device.DevicePara(Deklarationen.ParaNames.PressureExsp).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Min) / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert, "0.0") & " " & bar)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value - Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Min) / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).VStep)
                End With

                'Threshold
                With .CboThreshold
                    .Items.Clear()
                    i = 0
                    Do While (i * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min <= Device.DevicePara(Deklarationen.ParaNames.AutoPress).Max
                        ' Each threshold item shows half the converted value, then the full value.
                        ' For example, raw 100 with Convert 10 reads "5.0 / 10.0" followed by the
                        ' unit.
                        .Items.Add(Format(((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).Convert / 2, "0.0") & " / " & Format(((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).Convert, "0.0") & " " & bar)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value - Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep)
                End With

                'Accuracy
                With .CboAccuracy
                    .Items.Clear()
                    i = 0
                    Do While (i * Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min <= Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Max
                        .Items.Add(Format(((i * Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Convert, "0.0") & " " & bar)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value - Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep)
                End With

                With .CboPressDiff
                    .Items.Clear()
                    i = 0
                    Do While (i * Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min <= Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Max
                        ' Mask-alarm items carry a "+/- " prefix, so each value reads as a
                        ' tolerance on both sides of the set pressure.
                        .Items.Add("+/- " & Format(((i * Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) / Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Convert, "0.0") & " " & bar)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value - Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) / Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep)
                End With
            End With
        Catch ex As Exception
            ' Errors are only logged. Lists processed before the failure keep their new items, and
            ' the later ones keep their old contents.
            VetT2.log.ErrorFormat("Error in method changeAllPressureUnits " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the static background of the curve picked by SelectedCurveIndex. Grid lines go into
    ''' the canvas image through CanvasGra, while axis labels and unit texts go straight onto the
    ''' panel through GraPnlGraphic. Canvas coordinates start at 0, and panel coordinates are offset
    ''' by PicLeft and PicTop, which is why grid lines subtract these offsets.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim SFont As Font = New Font(FontFamily.GenericSansSerif, 8.0!, FontStyle.Regular)
        Dim GraPen As Pen = New Pen(ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND))
        Dim AxisMaxPressure As Integer
        Dim hstep As Integer
        Dim CanvasGra As Graphics
        Dim i As Integer
        Dim CurX As Single
        Dim CurY As Single
        Dim CurveIndex As Integer

        Try
            ' The new font is disposed at once and replaced by the shared FontNormal. That shared
            ' font is deliberately not disposed in Finally.
            SFont.Dispose()
            SFont = Deklarationen.FontNormal

            With Deklarationen.prFrmSettings
                CurveIndex = .SelectedCurveIndex
                ' Only curve indexes 1 to 4 set a title and draw anything. Any other index still
                ' clears both surfaces, hides the auxiliary pictures and invalidates the canvas.
                Select Case CurveIndex
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select
                ' Centers the title in the panel by taking half of the width left over after the
                ' label's measured size.
                .LblGraphic.Left = CInt(((.PnlGraphic.Width) - gui.ViewUtils.getLabelSize(.LblGraphic).Width) / 2)

                ' With no canvas image the method returns before anything is cleared. Finally
                ' still disposes the pen.
                If .PicDrawCanvas.Image Is Nothing Then Exit Sub
                CanvasGra = Graphics.FromImage(.PicDrawCanvas.Image)

                ' The panel Graphics is kept on the form between calls, so the previous one is
                ' disposed before a new one is created.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(Deklarationen.COLOR_PANEL))

                CanvasGra.Clear(ColorTranslator.FromOle(Deklarationen.COLOR_DIAGRAMM))

                ' The vertical axis runs from 0 to Max / Convert of the range in use, rounded by
                ' CInt. For example, Max 200 and Convert 10 give 20 rows. Mode 0 uses PressCPAP,
                ' and every other mode uses PressureExsp.
                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                    AxisMaxPressure = CInt(Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Max / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert)
                Else
                    AxisMaxPressure = CInt(Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Max / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert)
                End If

                ' hstep is read only by curve 2, to label every hstep-th row. For example, an axis
                ' maximum of 20 gives hstep 5, so rows read 20, 15, 10, 5 and 0, while 21 gives
                ' hstep 3.
                If AxisMaxPressure Mod 5 = 0 Then
                    hstep = 5
                ElseIf AxisMaxPressure Mod 3 = 0 Then
                    hstep = 3
                Else
                    hstep = 3
                End If

                Dim bar As String
                bar = gui.ViewUtils.getUnitString(CInt(Device.DevicePara(Deklarationen.ParaNames.PressureUnit).Value))

                Select Case CurveIndex
                    Case 1
                        .StepX = CSng(.PicWidth / 20)
                        ' Each pressure unit gets one row of height PicHeight / AxisMaxPressure,
                        ' so label i sits i rows below PicTop.
                        .StepY = CSng(.PicHeight / AxisMaxPressure)
                        CurX = 0
                        CurY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = bar
                        Deklarationen.Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX, CurY)

                        CurX = .PicLeft
                        CurY = .PicTop
                        GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                        ' Labels count down from the top, so the top row shows AxisMaxPressure and
                        ' the bottom row 0.
                        For i = 0 To AxisMaxPressure
                            .LblTest.Text = CStr(AxisMaxPressure - i)

                            CurY = .PicTop + i * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width, CurY - (.LblTest.Height / 2))
                            ' The first and last rows lie on the canvas edges, so only inner rows
                            ' get a grid line.
                            If (i <> 0) And (i <> AxisMaxPressure) Then
                                CanvasGra.DrawLine(GraPen, 0, CurY - .PicTop, .PicWidth, CurY - .PicTop)
                            End If
                        Next
                        ' Mode 0 sets only one vertical bitmap. Other modes set two vertical and
                        ' two horizontal bitmaps, and both members of each pair reference the same
                        ' auxiliary image.
                        If Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        Else
                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                            .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                            .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                            .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                        End If
                    Case 2
                        .StepY = CSng(.PicHeight / AxisMaxPressure)
                        .StepX = CSng(.PicWidth / 7)
                        CurX = 0
                        CurY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = bar
                        Deklarationen.Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX, CurY)

                        CurX = .PicLeft
                        CurY = .PicTop
                        GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                        For i = 0 To AxisMaxPressure
                            .LblTest.Text = CStr(AxisMaxPressure - i)
                            CurY = .PicTop + i * .StepY
                            If i Mod hstep = 0 Then 'every step print values
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width, CurY - (.LblTest.Height / 2))
                            End If
                            If (i <> 0) And (i <> AxisMaxPressure) Then
                                CanvasGra.DrawLine(GraPen, 0, CurY - .PicTop, .PicWidth, CurY - .PicTop)
                            End If
                        Next

                        Dim Vetd3detected As Boolean = False
                        ' The time-axis variant depends on the connected device reporting a
                        ' SoftwareVersion of at least 2.13. With no current device, the percent
                        ' axis is drawn.
                        If Not DeviceModel.getInstance.CurrentDevice Is Nothing AndAlso DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) Then
                            Vetd3detected = True
                        End If

                        If Not Vetd3detected Then
                            .LblTest.Text = "%"
                            'Bottom line
                            CurX = .PicLeft + .PicWidth
                            CurY = .PicTop + .PicHeight
                            Deklarationen.Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX, CurY)

                            CurX = .PicLeft
                            CurY = .PicTop
                            GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                            ' On the percent axis, six vertical lines sit at multiples of StepX
                            ' and are labeled 0, 20 and so on up to 100. That is i = 1 giving 0
                            ' and i = 6 giving 100.
                            For i = 1 To 6
                                CurX = i * .StepX
                                CanvasGra.DrawLine(GraPen, CurX, 0, CurX, .PicHeight)
                                .LblTest.Text = CStr(20 * (i - 1))
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX + .PicLeft - .LblTest.Width / 2, CurY + .PicHeight)
                            Next
                        Else
                            .LblTest.Text = Device.DevicePara(Deklarationen.ParaNames.InspirationPerTime).Unit
                            'Bottom line
                            CurX = .PicLeft + .PicWidth
                            CurY = .PicTop + .PicHeight
                            Deklarationen.Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX, CurY)

                            CurX = .PicLeft
                            CurY = .PicTop
                            GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                            ' In Mode 3 the span is fixed at 60. Otherwise it is 600 / (Frequency
                            ' / Convert). For example, raw 150 with Convert 10 gives 15 and a span
                            ' of 40.
                            Dim loopInterval As Single = 60 / 1
                            If Not Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Value = 3 Then
                                loopInterval = 600 / (Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Frequency).Value / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Frequency).Convert)
                            End If
                            ' Ticks are spaced by the rounded fifth of the span, scaled against
                            ' the span. A span of 40 gives valueToDraw 8, TickSpacing equal to
                            ' StepX, and labels 0.0, 0.8 and so on up to 4.0. Because the spacing
                            ' scales with the rounded value, each tick stays at the time its label
                            ' shows.
                            Dim valueToDraw As Integer = Convert.ToInt32(loopInterval / 5)
                            Dim TickSpacing As Single = (5 * .StepX * (valueToDraw) / loopInterval)
                            For i = 0 To 5
                                CurX = .StepX + i * TickSpacing
                                .LblTest.Text = Format(i * (valueToDraw / 10), "0.0")

                                CanvasGra.DrawLine(GraPen, CurX, 0, CurX, .PicHeight)
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX + .PicLeft - .LblTest.Width / 2, CurY + .PicHeight)
                            Next
                        End If

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                    Case 3
                        ' Twenty columns split around column 10. Even columns 4 to 8 are labeled
                        ' -60, -40 and -20 in red under "sec.", and even columns 12 to 16 are
                        ' labeled 20, 40 and 60 in black under "min.".
                        .StepX = CSng(.PicWidth / 20)
                        .StepY = CSng(.PicHeight / AxisMaxPressure)

                        CurX = 0
                        CurY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = bar
                        Deklarationen.Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX, CurY)

                        CurX = .PicLeft
                        CurY = .PicTop
                        GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                        For i = 0 To AxisMaxPressure
                            .LblTest.Text = CStr(AxisMaxPressure - i)
                            CurY = .PicTop + i * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width, CurY - (.LblTest.Height / 2))
                            If (i <> 0) And (i <> AxisMaxPressure) Then
                                CanvasGra.DrawLine(GraPen, 0, CurY - .PicTop, .PicWidth, CurY - .PicTop)
                            End If
                        Next

                        CurX = .PicLeft
                        CurY = .PicTop + .PicHeight
                        Deklarationen.Brush.Color = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX, CurY)
                        Deklarationen.Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX + .PicWidth - .LblTest.Width, CurY)

                        For i = 1 To 19
                            CurX = .PicLeft + i * .StepX
                            If i < 10 And i >= 4 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(-(10 - i) * 10)
                                Deklarationen.Brush.Color = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width / 2, CurY)
                            ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr((i - 10) * 10)
                                Deklarationen.Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width / 2, CurY)
                            ElseIf i = 10 Then
                                .LblTest.Text = "0"
                                Deklarationen.Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width / 2, CurY)
                            End If
                            ' The column at i = 10 marks zero and is drawn black. All other
                            ' vertical lines use the font color.
                            If i = 10 Then
                                GraPen.Color = Color.Black
                            Else
                                GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                            End If

                            CanvasGra.DrawLine(GraPen, CurX - .PicLeft, 0, CurX - .PicLeft, .PicHeight)
                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                    Case 4
                        ' Ten rows and fourteen columns. Odd rows 1 to 9 are labeled i - 5, that
                        ' is -4, -2, 0, 2 and 4, and row 5, the zero line, is drawn red.
                        .StepX = CSng(.PicWidth / 14)
                        .StepY = CSng(.PicHeight / 10)

                        CurX = .PicLeft
                        CurY = .PicTop
                        For i = 1 To 9
                            CurY = .PicTop + .PicHeight - i * .StepY
                            If i Mod 2 = 1 Then
                                .LblTest.Text = CStr(i - 5.0)
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width, CurY - (.LblTest.Height / 2))
                            End If
                            If i = 5 Then
                                GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                            Else
                                GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                            End If
                            CanvasGra.DrawLine(GraPen, 0, CurY - .PicTop, .PicWidth, CurY - .PicTop)
                        Next

                        CurX = .PicLeft
                        CurY = .PicTop + .PicHeight
                        Deklarationen.Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX + .PicWidth - .LblTest.Width, CurY)

                        GraPen.Color = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                        ' Even columns below 14 are labeled i * 5 seconds, from 0 to 60. Vertical
                        ' lines are drawn only for columns 1 to 12, leaving the right edge free.
                        For i = 0 To 14
                            CurX = .PicLeft + i * .StepX
                            If i < 14 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(i * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, SFont, Deklarationen.Brush, CurX - .LblTest.Width / 2, CurY)
                            End If
                            If i <> 0 And i < 13 Then
                                CanvasGra.DrawLine(GraPen, CurX - .PicLeft, 0, CurX - .PicLeft, .PicHeight)
                            End If
                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                End Select

                'Initialize Bitmap Index
                .SelectedBitmapIndex = 0
                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False
                .PicDrawCanvas.Invalidate()
            End With
        Catch e As Exception
            ' Errors are shown only when Debugvar is set. Otherwise they are ignored, and the
            ' diagram stays partly drawn.
            If Deklarationen.Debugvar = True Then Deklarationen.ErrorMessage("UpdateSettingsGraphicDisplay, " & e.ToString, "AutoCPAP.vb")
        Finally
            ' Only the pen and the canvas Graphics are disposed here. GraPnlGraphic stays on the
            ' form for later drawing and for the next call's disposal.
            GraPen.Dispose()
            If CanvasGra IsNot Nothing Then CanvasGra.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the base parameter table first and then overrides only the Mode default. Every other
    ''' parameter keeps the definition from VetT2.
    ''' </summary>
    Overrides Function DefStructPara()
        MyBase.DefStructPara()
        Device.DevicePara(Deklarationen.ParaNames.Mode).Def = 3 'BI.PAP S/T 
    End Function

End Class
