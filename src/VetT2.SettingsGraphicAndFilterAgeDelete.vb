' Redraws the graph template on the settings form for the selected curve, and resets the
' filter-age counter shown on the times form. UpdateSettingsGraphicDisplay first copies a title
' from one of the form's labels. It then derives a pressure range from the device parameters of
' the active mode. Grid lines are drawn into the canvas bitmap, and axis labels are painted
' directly onto the panel around it. Finally it assigns auxiliary images to the form's bitmap
' slots and invalidates the canvas. FADeleteClicked shows a zero filter age in a text box or a
' label, depending on service mode and device model, and passes the zero to SaveParaChanges as a
' pending change.
Option Strict Off
Option Explicit On

Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.gui
Imports log4net

Partial Public Class VetT2
    Inherits ObdeRa.Device
    '/*********************************************************oooO**************
    '* Function name  : UpdateSettingsGraphicDisplay
    '*
    '* Description    : Called when the color look has been changed
    '*         therefore the colors have to be reAssigned
    '*
    '*
    '* Parameters     : NN
    '* Returns        : Nothing.
    '*********************************************************oooO***************
    Public Overridable Sub UpdateSettingsGraphicDisplay()
        ' RD is the pressure range in display units, taken as Max divided by Convert of the active
        ' mode's pressure parameter. Cases 1 and 3 use it as the number of horizontal grid rows.
        ' It stays 0 when Mode is not 0, 1 or 2.
        Dim RD As Integer
        Dim SelectedCurve As Integer

        ' Objects

        Dim CurrFont As System.Drawing.Font
        Dim CurrPen As System.Drawing.Pen
        Dim CurrBitmap As System.Drawing.Bitmap
        Dim GraphicPanel As System.Drawing.Graphics
        Dim i As Integer
        Dim Xoffset As Single
        Dim X As Single
        Dim Y As Single
        Dim s As String
        Dim Text As String
        Dim Yoffset As Single
        Dim Posx As Single
        Dim Posy As Single

        CurrFont = New System.Drawing.Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)

        'Create pen
        CurrPen = New System.Drawing.Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))


        ' Any exception is logged and swallowed. The Finally block disposes the pen and the bitmap
        ' Graphics in every exit path, including the early Exit Sub.
        Try
            ' The font created above is released and replaced by the shared FontNormal. CurrFont
            ' is not disposed in Finally, so the shared font stays usable.
            CurrFont.Dispose()
            CurrFont = FontNormal
            With prFrmSettings
                SelectedCurve = .SelectedCurveIndex

                ' The title copies the caption of the parameter label that matches the curve. An
                ' index outside 1 to 5 leaves the title unchanged, and the second Select then
                ' draws no template.
                Select Case SelectedCurve

                    Case 1
                        .LblGraphic.Text = .LblPressure.Text

                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text

                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text

                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                    Case 5
                        .LblGraphic.Text = .LblFLEXSettings.Text

                End Select
                ' Centres the title in the panel. For example, a panel 400 wide and a label 100
                ' wide give Left = 150.
                .LblGraphic.Left = (.PnlGraphic.Width - ViewUtils.getLabelSize(.LblGraphic).Width) / 2
                ' Without a canvas image there is nothing to draw into. Returning here still runs
                ' Finally, where GraphicPanel is Nothing and is skipped.
                If .PicDrawCanvas.Image Is Nothing Then
                    Exit Sub
                End If
                ' Two surfaces are used. GraphicPanel draws into the canvas bitmap, so its grid
                ' lines persist. GraPnlGraphic paints directly on the panel for labels outside the
                ' canvas; that paint is not retained and is lost when the panel repaints.
                GraphicPanel = Drawing.Graphics.FromImage(.PicDrawCanvas.Image)
                ' Disposes the panel Graphics from the previous call before creating a new one, so
                ' the form holds only one.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                GraphicPanel.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' Uses the parameter's Max, not its current Value. For example, Max 200 with
                ' Convert 10 gives RD = 20. The assignment to Integer rounds any fraction.
                If DevicePara(ParaNames.Mode).Value = 0 Then
                    RD = DevicePara(ParaNames.PressCPAP).Max / DevicePara(ParaNames.PressCPAP).Convert
                ElseIf DevicePara(ParaNames.Mode).Value = 1 Then
                    RD = DevicePara(ParaNames.StartPress).Max / DevicePara(ParaNames.StartPress).Convert
                ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                    RD = DevicePara(ParaNames.PressFlex).Max / DevicePara(ParaNames.PressFlex).Convert
                End If
                'determine accoring to pressurerange the number of lines shown
                If (RD Mod 5) = 0 Then
                    Yoffset = 5
                Else
                    If (RD Mod 3) = 0 Then
                        Yoffset = 3
                    Else
                        Yoffset = 3
                    End If
                End If

                ' Unit caption for the pressure axis. Cases 1, 3 and 5 draw it at the panel's left
                ' edge, level with the title.
                Text = ViewUtils.getUnitString(DevicePara(ParaNames.PressureUnit).Value)

                Select Case SelectedCurve

                    Case 1
                        'Vorlage erstellen
                        .StepX = .PicWidth / 6
                        ' One grid row per pressure unit. For example, PicHeight 200 and RD 20
                        ' give rows 10 pixels high.
                        .StepY = .PicHeight / RD
                        Posx = 0
                        Posy = .LblGraphic.Top + .LblGraphic.Height / 2
                        .LblTest.Text = Text
                        Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx, Posy)
                        Posx = .PicLeft
                        Posy = .PicTop
                        CurrPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Labels run from RD at the top down to 0 at the bottom. Posy is in panel
                        ' coordinates, so PicTop is subtracted when drawing into the canvas, whose
                        ' origin is the picture's top-left corner. Rows 0 and RD are not drawn
                        ' because they lie on the canvas border.
                        For i = 0 To RD
                            .LblTest.Text = CStr(RD - i)
                            Posy = .PicTop + i * .StepY
                            ' Right-aligns the label against the canvas's left edge, using
                            ' LblTest's width after its text is set as the width of the text.
                            .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - .LblTest.Width, Posy - .LblTest.Height / 2)
                            If i <> 0 And i <> RD Then
                                GraphicPanel.DrawLine(CurrPen, 0, Posy - .PicTop, .PicWidth, Posy - .PicTop)
                            End If
                        Next i
                        ' Mode 0 fills one vertical slot; other modes fill three slots with the
                        ' same PicAux1 image.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = .PicAux1.Image
                        Else
                            .VerBitmap1 = .PicAux1.Image
                            .VerBitmap2 = .PicAux1.Image
                            .VerBitmap3 = .PicAux1.Image
                        End If

                    Case 2
                        'no curve

                    Case 3
                        'Vorlage erstellen
                        .StepX = .PicWidth / 20
                        .StepY = .PicHeight / RD
                        Posx = 0
                        Posy = (.LblGraphic.Top + .LblGraphic.Height / 2)
                        .LblTest.Text = Text
                        Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx, Posy)
                        Posx = .PicLeft
                        Posy = .PicTop
                        CurrPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To RD
                            .LblTest.Text = CStr(RD - i)
                            Posy = .PicTop + i * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - .LblTest.Width, Posy - .LblTest.Height / 2)
                            If i <> 0 And i <> RD Then
                                GraphicPanel.DrawLine(CurrPen, 0, Posy - .PicTop, .PicWidth, Posy - .PicTop)
                            End If
                        Next i

                        Posx = .PicLeft
                        Posy = .PicTop + .PicHeight
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx, Posy)

                        Brush.Color = System.Drawing.Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx + .PicWidth - (.LblTest.Width), Posy)

                        ' Vertical grid of 19 lines. Even columns 4, 6 and 8 get red labels -60,
                        ' -40 and -20 (for example, i = 4 gives -(10-4)*10). Column 10 gets 0.
                        ' Columns 12, 14 and 16 get black labels 20, 40 and 60. The centre line is
                        ' black and the others use COLOR_FONT.
                        For i = 1 To 19
                            Posx = .PicLeft + i * .StepX
                            If i < 10 And i >= 4 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(-(10 - i) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - (.LblTest.Width / 2), Posy)
                            ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr((i - 10) * 10)
                                Brush.Color = System.Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - (.LblTest.Width / 2), Posy)
                            ElseIf i = 10 Then
                                .LblTest.Text = CStr(0)
                                Brush.Color = System.Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - (.LblTest.Width / 2), Posy)
                            End If
                            If i = 10 Then
                                CurrPen.Color = System.Drawing.Color.Black
                            Else
                                CurrPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            GraphicPanel.DrawLine(CurrPen, Posx - .PicLeft, 0, Posx - .PicLeft, .PicHeight)
                        Next i
                        ' The same PicAux4 image goes into both horizontal slots, and PicAux1 into
                        ' the vertical slot.
                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image

                    Case 4
                        'Vorlage erstellen
                        .StepX = .PicWidth / 14
                        ' Case 4 uses a fixed grid of 10 rows by 14 columns, independent of RD.
                        .StepY = .PicHeight / 10
                        Posx = .PicLeft
                        Posy = .PicTop
                        ' Rows are counted upward from the bottom edge. Odd rows are labelled i -
                        ' 5, giving -4, -2, 0, 2 and 4 from bottom to top. Row 5, the zero line,
                        ' is drawn red. Brush's colour is not set before these labels, so they use
                        ' whatever colour it currently holds.
                        For i = 1 To 9
                            Posy = (.PicTop + .PicHeight) - i * .StepY
                            If i Mod 2 = 1 Then
                                .LblTest.Text = CStr(i - 5.0)
                                .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - .LblTest.Width, Posy - .LblTest.Height / 2)
                            End If
                            If i = 5 Then
                                CurrPen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                CurrPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            GraphicPanel.DrawLine(CurrPen, 0, Posy - .PicTop, .PicWidth, Posy - .PicTop)
                        Next i
                        Posx = .PicLeft
                        Posy = .PicTop + .PicHeight
                        Brush.Color = System.Drawing.Color.Black
                        .LblTest.Text = "sec."
                        ' "sec." is right-aligned at the bottom-right corner of the canvas.
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx + .PicWidth - (.LblTest.Width), Posy)
                        CurrPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Even columns below 14 are labelled i * 5, giving 0 to 60 in steps of 10.
                        ' Grid lines are drawn only for columns 1 to 12, so columns 13 and 14 have
                        ' none.
                        For i = 0 To 14
                            Posx = .PicLeft + i * .StepX
                            If i < 14 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(i * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - .LblTest.Width / 2, Posy)
                            End If
                            If i <> 0 And i < 13 Then
                                GraphicPanel.DrawLine(CurrPen, Posx - .PicLeft, 0, Posx - .PicLeft, .PicHeight)
                            End If
                        Next i
                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image

                    Case 5
                        'Vorlage erstellen
                        .StepY = .PicHeight / 8
                        Posx = 0
                        Posy = (.LblGraphic.Top + .LblGraphic.Height / 2)
                        .LblTest.Text = Text
                        Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx, Posy)
                        Posx = .PicLeft
                        Posy = .PicTop


                        ' Unlike RD, this takes the parameter's current Value, so the scale
                        ' follows the set pressure rather than the allowed maximum.
                        Dim maxpressure As Single
                        If Me.DevicePara(ParaNames.Mode).Value = 0 Then
                            maxpressure = Me.DevicePara(ParaNames.PressCPAP).Value / Me.DevicePara(ParaNames.PressCPAP).Convert

                        ElseIf Me.DevicePara(ParaNames.Mode).Value = 1 Then
                            maxpressure = Me.DevicePara(ParaNames.StartPress).Value / Me.DevicePara(ParaNames.StartPress).Convert

                        ElseIf Me.DevicePara(ParaNames.Mode).Value = 2 Then
                            maxpressure = Me.DevicePara(ParaNames.PressFlex).Value / Me.DevicePara(ParaNames.PressFlex).Convert

                        End If

                        CurrPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To 8
                            ' The scale is centred on the set pressure, which sits on the
                            ' middle line (i = 4). For example, maxpressure 10 labels 14 down
                            ' to 6. For a Mode other than 0, 1 or 2, maxpressure stays 0 and the
                            ' labels run from 4 to -4.
                            .LblTest.Text = Convert.ToString(maxpressure + 4 - i)
                            Posy = .PicTop + i * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx - .LblTest.Width, Posy - .LblTest.Height / 2)
                            ' As in case 1, the top and bottom rows are skipped because they
                            ' coincide with the canvas border.
                            If i <> 0 And i <> 8 Then
                                GraphicPanel.DrawLine(CurrPen, 0, Posy - .PicTop, .PicWidth, Posy - .PicTop)
                            End If
                        Next i
                        CurrPen.Color = System.Drawing.Color.Black
                        ' The black mid-height line marks row 4, which is labelled with the set
                        ' pressure.
                        Y = .PicHeight / 2
                        GraphicPanel.DrawLine(CurrPen, 0, Y, .PicWidth, Y)
                        Yoffset = 3
                        ' Yoffset is reused as a column count. Each half of the canvas, less 5%,
                        ' is split into three columns. For example, PicWidth 400 gives StepX =
                        ' (200 - 10) / 3 ≈ 63.3 pixels.
                        .StepX = ((.PicWidth / 2 - 0.05 * .PicWidth / 2) / Yoffset)

                        .LblTest.Text = "l/s"
                        Posx = .PicLeft + .PicWidth
                        Posy = .PicTop + .PicHeight
                        Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, Posx, Posy)

                        Posx = .PicLeft
                        Posy = .PicTop
                        CurrPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Three flow gridlines to the right of centre; the loop further down draws
                        ' the matching three to the left.
                        For i = 1 To Yoffset
                            X = .PicWidth / 2 + i * .StepX
                            GraphicPanel.DrawLine(CurrPen, X, 0, X, .PicHeight)
                        Next i

                        CurrPen.Color = System.Drawing.Color.Black
                        X = .PicWidth / 2
                        GraphicPanel.DrawLine(CurrPen, X, 0, X, .PicHeight)

                        CurrPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        For i = 1 To Yoffset
                            X = .PicWidth / 2 - i * .StepX
                            GraphicPanel.DrawLine(CurrPen, X, 0, X, .PicHeight)
                        Next i
                        .LblTest.Text = "-1"
                        X = .PicWidth / 2 - .StepX
                        ' Posy was reset to PicTop, so these tick labels sit just below the
                        ' canvas's bottom edge, under the -1, 0 and 1 lines.
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, X + .PicLeft - (.LblTest.Width / 2), Posy + .PicHeight)
                        .LblTest.Text = "0"
                        X = .PicWidth / 2
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, X + .PicLeft - (.LblTest.Width / 2), Posy + .PicHeight)
                        .LblTest.Text = "1"
                        X = .PicWidth / 2 + .StepX
                        .GraPnlGraphic.DrawString(.LblTest.Text, CurrFont, Brush, X + .PicLeft - (.LblTest.Width / 2), Posy + .PicHeight)
                        Brush.Color = System.Drawing.Color.White
                        ' FontHead is shared, like FontNormal, and is likewise left undisposed.
                        CurrFont = FontHead
                        s = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 96, "Exspiration")
                        Xoffset = (.PicWidth / 2 - 0.05 * .PicWidth / 2)
                        ' Centres the heading over the left span, from PicWidth/2 - Xoffset to the
                        ' middle. For example, with PicWidth 400, Xoffset 190 and a text 60 wide,
                        ' Posx = 200 - (190 + 60)/2 = 75. The text then spans 75 to 135, centred
                        ' on 105, the midpoint of 10 to 200.
                        Posx = .PicWidth / 2 - ((Xoffset + GraphicPanel.MeasureString(s, CurrFont).Width) / 2)
                        Posy = GraphicPanel.MeasureString(s, CurrFont).Height / 2
                        GraphicPanel.DrawString(s, CurrFont, Brush, Posx, Posy)

                        s = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 95, "Inspiration")
                        ' Mirror of the left heading. With the same numbers, Posx = 200 + (190 -
                        ' 60)/2 = 265, so the text spans 265 to 325, centred on 295, the midpoint
                        ' of 200 to 390.
                        Posx = .PicWidth / 2 + ((Xoffset - GraphicPanel.MeasureString(s, CurrFont).Width) / 2)
                        Posy = GraphicPanel.MeasureString(s, CurrFont).Height / 2
                        GraphicPanel.DrawString(s, CurrFont, Brush, Posx, Posy)
                        ' Brush is a shared member. Case 4 draws with its current colour, so
                        ' leaving it black here keeps later labels black.
                        Brush.Color = System.Drawing.Color.Black
                        .VerBitmap1 = .PicAux1.Image
                        .VerBitmap2 = .PicAux1.Image

                End Select

                ' Runs after every curve. It resets the bitmap selection, hides the auxiliary
                ' source pictures and PnlAux2, and invalidates the canvas so the redrawn bitmap is
                ' painted.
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

            ' The error is only logged. The form may be left with a partly drawn template.
            log.ErrorFormat("Error while updating the GraphicsPanel or the picDrawCanvas in method: UpdateSettingsGraphicDisplay" + ex.ToString, ex.StackTrace)
        Finally
            ' GraphicPanel is Nothing if the method left before the canvas Graphics was created.
            ' GraPnlGraphic stays on the form and is disposed at the start of the next call.
            CurrPen.Dispose()
            If GraphicPanel IsNot Nothing Then GraphicPanel.Dispose()
        End Try
    End Sub

    '/*********************************************************oooO*************
    '* Function name  : FADeleteClicked
    '*
    '* Description    :
    '*         Clear the FilterAge counter
    '*
    '*
    '* Parameters     : NN
    '* Returns        : Nothing.
    '*********************************************************oooO*************
    Public Function FADeleteClicked()
        ' FADeleteClicked is declared without a return type and never assigns a result, so callers
        ' receive Nothing. FADelVal stays 0; that is the value displayed and stored.
        Dim FADelVal As Long
        Try
            FADelVal = 0
            ' CPDu service mode, or AGu mode on one of the five listed device IDs, shows the value
            ' in the editable text box. Any other combination shows it in the read-only label with
            ' an " h" suffix. The zero is formatted as "0.0".
            If ServiceMode = e_ServiceMode.CPDu Or (ServiceMode = e_ServiceMode.AGu And (devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Then
                prFrmTimesCounters.TxtFilterAge.Text = Format$(FADelVal, "0.0")
                ' Red marks a value that differs from the saved FilterTime, that is, an unsaved
                ' change. Black means the saved value is already zero.
                If (FADelVal <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved) Then
                    prFrmTimesCounters.TxtFilterAge.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    prFrmTimesCounters.TxtFilterAge.ForeColor = System.Drawing.Color.Black
                End If
            Else
                prFrmTimesCounters.LblFilterAgeValue.Text = Format$(FADelVal, "0.0") & " h"
                If (FADelVal <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved) Then
                    prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
                End If
            End If
            ' Records the zero as a pending FilterTime change in either branch.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, FADelVal)
        Catch exc As Exception
            ' Errors are shown only when Debugvar is set; otherwise they are silently ignored.
            If Debugvar Then ErrorMessage("FADeleteClicked, " & exc.ToString, "AutoCPAP")
        End Try
    End Function

End Class
