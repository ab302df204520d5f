' Writes the current date and time into device parameters, and redraws the settings-form diagram
' for the curve the user selected. WriteDateTimeNow passes each clock field to
' prDeviceHandle.SaveParaChanges. UpdateSettingsGraphicDisplay reads the selected curve index from
' prFrmSettings and sets the caption. It then draws axis labels on the panel's Graphics and grid
' lines on the canvas image, with the vertical scale taken from the maximum inspiratory pressure.
' It stores StepX, StepY and the axis bitmap references back on the form, hides the auxiliary
' pictures and invalidates the canvas so the new grid is shown.
Partial Public Class PRISMA2
    Inherits BiLevel

    ''' <summary>
    ''' All fields come from a single reading of the clock. Only the last two digits of the year
    ''' are sent, so a year ending in 07 sends 7.
    ''' </summary>
    Public Overrides Function WriteDateTimeNow()
        Dim CurrentTime As Date = Now
        prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(CurrentTime)))
        prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(DateAndTime.Month(CurrentTime)))
        prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(DateAndTime.Year(CurrentTime) Mod 100))
        ' Weekday uses its default first day of the week, Sunday, so Sunday sends 1 and Saturday
        ' sends 7.
        prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(DateAndTime.Weekday(CurrentTime)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(DateAndTime.Second(CurrentTime)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(DateAndTime.Minute(CurrentTime)))
        ' Hour is on the 24-hour clock, so 0 to 23 is sent.
        prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(DateAndTime.Hour(CurrentTime)))
    End Function

    ''' <summary>
    ''' Labels go on the panel in panel coordinates, and grid lines go into the canvas image in
    ''' image coordinates, which is why .PicTop or .PicLeft is subtracted before each DrawLine.
    ''' Curve 2 and any index outside 1 to 4 only clear both surfaces.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim CurveIndex As Integer
        Dim Font As Font = FontNormal
        Dim j, i, GraphicHeight As Integer
        Dim x, y As Single
        Dim YMargin As Integer
        ' The same pen is recoloured for each kind of line and is disposed in Finally, so it is
        ' released even when drawing throws.
        Dim GreyPen As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))

        Try
            With prFrmSettings
                Font = FontNormal
                CurveIndex = .SelectedCurveIndex

                ' An index outside 1 to 4 leaves the caption as it was.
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

                ' Without a canvas image there is nothing to draw into, so the whole redraw,
                ' including hiding the auxiliary pictures, is skipped.
                If Not .PicDrawCanvas.Image Is Nothing Then
                    Dim DiagramGraphics As Graphics
                    DiagramGraphics = Graphics.FromImage(.PicDrawCanvas.Image)

                    ' The form holds one panel Graphics, so the previous one is released before a
                    ' new one replaces it.
                    If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                    .GraPnlGraphic = .PnlGraphic.CreateGraphics
                    .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                    DiagramGraphics.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                    ' GraphicHeight is the maximum inspiratory pressure in display units, with one
                    ' grid row per unit; for example, Max 400 with Convert 10 gives 40 rows. A
                    ' fractional quotient is rounded by CInt, with halves going to the even
                    ' number.
                    GraphicHeight = CInt(Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert)

                    ' YMargin is the label interval. 30 gives 5 because 5 is checked first, 21
                    ' gives 3, and 22 falls back to 5, so it labels 22, 17, 12, 7 and 2 but not
                    ' the bottom 0.
                    If (GraphicHeight Mod 5) = 0 Then
                        YMargin = 5
                    Else
                        If (GraphicHeight Mod 3) = 0 Then
                            YMargin = 3
                        Else
                            YMargin = 5
                        End If
                    End If

                    Select Case CurveIndex
                        Case 1 'Druck

                            ' In mode 0 every row gets a number and no time axis is drawn; StepX
                            ' is only stored on the form.
                            If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                                'simple Skalierung senkrecht unterscheidet sich Beatmungsmode
                                .StepX = CSng(.PicWidth / 6)
                                ' StepY is pixels per pressure unit, for example PicHeight 200
                                ' over 40 units gives 5.
                                .StepY = CSng(.PicHeight / GraphicHeight)
                                x = 0
                                ' The unit text sits at the panel's left edge, just under the
                                ' caption.
                                y = .LblGraphic.Top + .LblGraphic.Height
                                .LblTest.Text = "hPa"
                                Brush.Color = Color.Black

                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x, y)

                                x = .PicLeft
                                y = .PicTop
                                GreyPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                                ' j counts rows from the top, so row 0 shows GraphicHeight and the
                                ' last row shows 0. Each label is right-aligned to the plot's left
                                ' edge using LblTest's size and is centred on its row.
                                For j = 0 To GraphicHeight
                                    .LblTest.Text = CStr(GraphicHeight - j)
                                    y = .PicTop + j * .StepY

                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width, CSng(y - .LblTest.Height / 2))

                                    ' The first and last rows lie on the image's top and bottom
                                    ' edges, so no line is drawn for them.
                                    If j <> 0 And j <> GraphicHeight Then
                                        DiagramGraphics.DrawLine(GreyPen, 0, y - .PicTop, .PicWidth, y - .PicTop)
                                    End If

                                Next j

                                .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                            Else
                                ' simple lin. Skalierung
                                .StepY = CSng(.PicHeight / GraphicHeight)
                                ' The time axis has 20 columns; with PicWidth 400, StepX is 20
                                ' pixels.
                                .StepX = CSng(.PicWidth / 20)

                                x = 0
                                y = .LblGraphic.Top + .LblGraphic.Height
                                .LblTest.Text = "hPa"
                                Brush.Color = Color.Black

                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x, y)

                                x = .PicLeft
                                y = .PicTop
                                GreyPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                                For j = 0 To GraphicHeight
                                    .LblTest.Text = CStr(GraphicHeight - j)
                                    y = .PicTop + j * .StepY

                                    If (j Mod YMargin = 0) Then

                                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width, CSng(y - .LblTest.Height / 2))

                                    End If

                                    If j <> 0 And j <> GraphicHeight Then
                                        DiagramGraphics.DrawLine(GreyPen, 0, y - .PicTop, .PicWidth, y - .PicTop)
                                    End If

                                Next j

                                'Zeitachse 
                                .LblTest.Text = "s"
                                ' The seconds unit goes just past the plot's bottom-right corner.
                                x = .PicLeft + .PicWidth
                                y = .PicTop + .PicHeight

                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x, y)

                                x = .PicLeft
                                y = .PicTop
                                ' y is reset to .PicTop because the tick labels below are placed
                                ' at y + .PicHeight, the bottom edge of the plot.
                                GreyPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                                ' Ticks are two columns apart, each step standing for 0.5 s. With
                                ' StepX 20 the lines fall at 60, 100, 140 and then 260, 300, 340.
                                x = 3 * .StepX
                                DiagramGraphics.DrawLine(GreyPen, x, 0, x, .PicHeight)
                                x = 5 * .StepX
                                DiagramGraphics.DrawLine(GreyPen, x, 0, x, .PicHeight)
                                x = 7 * .StepX
                                DiagramGraphics.DrawLine(GreyPen, x, 0, x, .PicHeight)

                                'linker und rechter bereich die nach den pfeil hin
                                x = 13 * .StepX
                                DiagramGraphics.DrawLine(GreyPen, x, 0, x, .PicHeight)
                                x = 15 * .StepX
                                DiagramGraphics.DrawLine(GreyPen, x, 0, x, .PicHeight)
                                x = 17 * .StepX
                                DiagramGraphics.DrawLine(GreyPen, x, 0, x, .PicHeight)

                                'Links
                                x = 13 * .StepX
                                For i = 0 To 2
                                    ' The right group counts down: columns 13, 15 and 17 read 1.0,
                                    ' 0.5 and 0.0. .PicLeft is added because labels are in panel
                                    ' coordinates.
                                    .LblTest.Text = Format((2 - i) * 0.5, "0.0")
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x + .PicLeft + (2 * i * .StepX) - .LblTest.Width / 2, y + .PicHeight)
                                Next

                                '0 und Rechts
                                x = 3 * .StepX
                                For i = 0 To 2
                                    ' The left group counts up: columns 3, 5 and 7 read 0.0, 0.5
                                    ' and 1.0.
                                    .LblTest.Text = Format(i * 0.5, "0.0")
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x + .PicLeft + (2 * i * .StepX) - .LblTest.Width / 2, y + .PicHeight)
                                Next

                                ' CType only casts, so both fields refer to the same Image object
                                ' held by the PicAux box.
                                .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                                .VerBitmap2 = CType(.PicAux1.Image, Bitmap)

                                .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                                .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                            End If

                        ' Visual Basic cases do not fall through, so curve 2 draws nothing beyond
                        ' the cleared surfaces.
                        Case 2
                        Case 3
                            ' The vertical scale matches the linear pressure case, while the time
                            ' axis uses 20 columns with column 10 as zero.
                            .StepY = CSng(.PicHeight / GraphicHeight)
                            .StepX = CSng(.PicWidth / 20)
                            'simple lin. Skalierung
                            'senkrechte Legende
                            x = 0
                            y = .LblGraphic.Top + .LblGraphic.Height
                            .LblTest.Text = "hPa"
                            Brush.Color = Color.Black

                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x, y)

                            x = .PicLeft
                            y = .PicTop
                            GreyPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                            'Skalierung Textz u. linien
                            For j = 0 To GraphicHeight
                                .LblTest.Text = CStr(GraphicHeight - j)
                                y = .PicTop + j * .StepY

                                If (j Mod YMargin = 0) Then
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width, CSng(y - .LblTest.Height / 2))
                                End If

                                If j <> 0 And j <> GraphicHeight Then
                                    DiagramGraphics.DrawLine(GreyPen, 0, y - .PicTop, .PicWidth, y - .PicTop)
                                End If

                            Next j

                            'Grenzwert Druck skal. entspricht min.druck - max.druck
                            j = CInt(GraphicHeight - Device.DevicePara(ParaNames.PressureInsp).Min / Device.DevicePara(ParaNames.PressureInsp).Convert)
                            GreyPen.Color = Color.Black
                            DiagramGraphics.DrawLine(GreyPen, 0, .StepY * j, .PicWidth, .StepY * j)

                            'Zeitachse 
                            x = .PicLeft
                            y = .PicTop + .PicHeight
                            ' The left unit is red and the right one black, matching the colours
                            ' of the numbers on each side of zero.
                            Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                            .LblTest.Text = "sec."
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x, y)
                            Brush.Color = Color.Black
                            .LblTest.Text = "min."
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x + .PicWidth - .LblTest.Width, y)

                            For i = 1 To 19
                                x = .PicLeft + i * .StepX

                                ' Columns 4, 6 and 8 are labelled -60, -40 and -20 in red. Columns
                                ' 12, 14 and 16 are labelled 20, 40 and 60 in black. Column 10
                                ' shows 0.
                                If (i < 10) And (i >= 4) And (i Mod 2 = 0) Then
                                    .LblTest.Text = CStr((-(10 - i)) * 10)
                                    Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width / 2, y)
                                ElseIf (i > 10) And (i <= 16) And (i Mod 2 = 0) Then
                                    .LblTest.Text = CStr((i - 10) * 10)
                                    Brush.Color = Color.Black
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width / 2, y)
                                ElseIf i = 10 Then
                                    .LblTest.Text = "0"
                                    Brush.Color = Color.Black
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width / 2, y)
                                End If

                                ' Every column from 1 to 19 gets a line; only the zero column is
                                ' black.
                                If i = 10 Then
                                    GreyPen.Color = Color.Black
                                Else
                                    GreyPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                                End If

                                DiagramGraphics.DrawLine(GreyPen, x - .PicLeft, 0, x - .PicLeft, .PicHeight)
                            Next i

                            .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                            .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                        Case 4
                            ' The mask alarm grid has a fixed scale of 14 columns and 12 rows,
                            ' independent of GraphicHeight.
                            .StepX = CSng(.PicWidth / 14)
                            .StepY = CSng(.PicHeight / 12)

                            x = .PicLeft
                            y = .PicTop

                            For i = 1 To 11
                                ' Rows are counted up from the bottom edge, so i = 1 is one StepY
                                ' above it.
                                y = .PicTop + .PicHeight - (i * .StepY)

                                If i Mod 2 = 1 Then
                                    ' Odd rows are labelled i - 6, giving -5, -3, -1, 1, 3 and 5
                                    ' from bottom to top. The whole-number Double converts without
                                    ' a decimal part.
                                    .LblTest.Text = CStr(i - 6.0) 'zahl
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width, y - .LblTest.Height / 2)
                                End If

                                ' Row 6, the zero row, is drawn in red.
                                If i = 6 Then
                                    GreyPen.Color = ColorTranslator.FromOle(COLOR_RED)
                                Else
                                    GreyPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                                End If

                                DiagramGraphics.DrawLine(GreyPen, 0, y - .PicTop, .PicWidth, y - .PicTop)
                            Next i

                            'Zeitachse 
                            x = .PicLeft
                            y = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .LblTest.Text = "sec."
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x + .PicWidth - .LblTest.Width, y)

                            GreyPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                            'Ausgabe zahlen
                            For i = 0 To 14
                                x = .PicLeft + i * .StepX

                                ' Even columns below 14 are labelled i * 5, giving 0, 10, and so
                                ' on up to 60.
                                If i < 14 And i Mod 2 = 0 Then
                                    .LblTest.Text = CStr(i * 5)
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, x - .LblTest.Width / 2, y)
                                End If

                                ' Lines are drawn only for columns 1 to 12, so none is drawn on
                                ' the left edge or the last two columns.
                                If i <> 0 And i < 13 Then
                                    DiagramGraphics.DrawLine(GreyPen, x - .PicLeft, 0, x - .PicLeft, .PicHeight)
                                End If

                            Next i

                            .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                    End Select

                    ' Selection is reset to the first bitmap and all auxiliary pictures are
                    ' hidden. Invalidate then makes the canvas repaint from its redrawn image.
                    .SelectedBitmapIndex = 0
                    .PicAux1.Visible = False
                    .PicAux2.Visible = False
                    .PicAux3.Visible = False
                    .PicAux4.Visible = False
                    .PicAux5.Visible = False
                    .PnlAux2.Visible = False
                    .PicDrawCanvas.Invalidate()
                    DiagramGraphics.Dispose()
                End If 'If Not .PicDrawCanvas.Image Is Nothing Then
            End With

        Catch e As Exception
            ' Exceptions are caught here and reported only when Debugvar is set; otherwise the
            ' drawing stops silently wherever it failed.
            If Debugvar = True Then
                ErrorMessage("UpdateSettingsGraphicDisplay, " & e.ToString, "BiLevel.vb")
            End If
        Finally
            GreyPen.Dispose()
        End Try
    End Sub

End Class
