'*****************************************************************************
'* Allgemeine Beschreibung
'* Trend200 erbt von MonoLevel
'*****************************************************************************
Public Class Trend200
    Inherits MonoLevel

    ''' <summary>
    ''' Shows all curves, sets Bound to Bound95, allocates the device's real-time data as a two-row,
    ''' one-column object array and sets the wait time to 500.
    ''' </summary>
    Public Sub New()
        ShowAll = True
        Bound = Deklarationen.EnumBounds.Bound95
        Device.RealTimeData = New Object(1, 0) {}
        WaitTime = 500
    End Sub

    '*****************************************************************************
    '* Allgemeine Beschreibung
    '* Trend200 ändert Diagramm allgemein
    '*****************************************************************************
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim CurveIndex As Integer
        Dim DrawCanvas As Graphics = Nothing
        Dim Index As Integer
        Dim PicX As Single
        Dim GraphPen As Pen
        Dim VerMax, VerMin As Integer
        Dim TextFont As Font = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        GraphPen = New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim VerStep As Integer
        Dim PicY As Single
        Try
            TextFont.Dispose()
            TextFont = FontNormal
            With prFrmSettings
                'Bildschirmdarstellung anpassen
                CurveIndex = .SelectedCurveIndex
                ' Copies the caption of the selected curve's label into the graphic caption.
                ' Indices outside 1 to 4 leave the caption as it was.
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

                ' Without a bitmap there is nothing to draw on. The Finally block still disposes
                ' the pen, while DrawCanvas stays Nothing.
                If .PicDrawCanvas.Image Is Nothing Then
                    Return
                End If
                ' Grid lines go into the picture's bitmap, so their coordinates are relative to
                ' the picture. Scale labels are drawn on the surrounding panel, offset by PicLeft
                ' and PicTop.
                DrawCanvas = Graphics.FromImage(.PicDrawCanvas.Image)
                ' The panel graphics are kept on the form between calls, so the previous one is
                ' disposed before a new one is created.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                'leere Fläche zeichnen
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                DrawCanvas.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' Top of the pressure scale in display units: the parameter maximum divided by its
                ' conversion factor, rounded by CInt (ties go to even).
                VerMax = CInt(DevicePara(ParaNames.PressureInsp).Max / DevicePara(ParaNames.PressureInsp).Convert)
                If VerMax Mod 5 = 0 Then
                    VerStep = 5
                ElseIf VerMax Mod 3 = 0 Then
                    VerStep = 3
                Else
                    VerStep = 3
                End If
                ' Bottom of the pressure range, converted the same way. Only the gradient view
                ' uses it.
                VerMin = CInt(DevicePara(ParaNames.PressureInsp).Min / DevicePara(ParaNames.PressureInsp).Convert)

                'Bildschirmdarstellung anpassen
                Select Case CurveIndex
                    ' One scale row per display unit, so PicHeight 200 and VerMax 20 give a StepY
                    ' of 10. The width is split into six columns.
                    Case 1 'Druckkurve
                        .StepY = .PicHeight / VerMax
                        .StepX = .PicWidth / 6
                        'Einheit darstellen
                        PicX = 0
                        PicY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Deklarationen.Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX, PicY)
                        PicX = .PicLeft
                        PicY = .PicTop

                        GraphPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Labels run from VerMax at the top down to 0 at the bottom, each placed
                        ' left of the picture and centred on its row using LblTest's size. With
                        ' PicTop 30, StepY 10 and VerMax 20, Index 5 gives label 15 at panel y 80
                        ' and a grid line at bitmap y 50. The top and bottom edges get no line.
                        For Index = 0 To VerMax
                            .LblTest.Text = CStr(VerMax - Index)
                            PicY = .PicTop + Index * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX - .LblTest.Width, PicY - .LblTest.Height / 2)
                            If Index <> 0 And Index <> VerMax Then DrawCanvas.DrawLine(GraphPen, 0, PicY - .PicTop, .PicWidth, PicY - .PicTop)
                        Next Index
                        .VerBitmap1 = .PicAux1.Image
                    ' The respiration view gets only the cleared canvas and the caption, with no
                    ' scale.
                    Case 2
                    ' Uses the same pressure scale as the pressure curve, but with twenty time
                    ' columns.
                    Case 3 'Druckgradient Druckkurve
                        .StepY = .PicHeight / VerMax
                        .StepX = .PicWidth / 20
                        'Einheit darstellen
                        PicX = 0
                        PicY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Deklarationen.Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX, PicY)
                        PicX = .PicLeft
                        PicY = .PicTop
                        GraphPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For Index = 0 To VerMax
                            .LblTest.Text = CStr(VerMax - Index)
                            PicY = .PicTop + Index * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX - .LblTest.Width, PicY - .LblTest.Height / 2)
                            If Index <> 0 And Index <> VerMax Then DrawCanvas.DrawLine(GraphPen, 0, PicY - .PicTop, .PicWidth, PicY - .PicTop)
                        Next Index

                        'Gradientenkurve
                        GraphPen.Color = Color.Black
                        ' Black reference line at the height of VerMin: with VerMax 20, VerMin 4
                        ' and StepY 10 it lies at bitmap y 160.
                        DrawCanvas.DrawLine(GraphPen, 0, .StepY * (VerMax - VerMin), .PicWidth, .StepY * (VerMax - VerMin))

                        ' The red sec. caption marks the left half of the time axis below the
                        ' picture, and the black min. caption marks the right half.
                        PicX = .PicLeft
                        PicY = .PicTop + .PicHeight
                        Deklarationen.Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX, PicY)
                        Deklarationen.Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX + .PicWidth - .LblTest.Width, PicY)

                        ' Columns 1 to 19 get vertical lines, with column 10 drawn black as the
                        ' zero line. Columns 4, 6 and 8 are labelled -60, -40 and -20 in red, 10
                        ' is labelled 0, and 12, 14 and 16 are labelled 20, 40 and 60 in black.
                        For Index = 1 To 19
                            PicX = .PicLeft + Index * .StepX
                            If Index < 10 And Index >= 4 And Index Mod 2 = 0 Then
                                .LblTest.Text = CStr(-(10 - Index) * 10)
                                Deklarationen.Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX - .LblTest.Width / 2, PicY)
                            ElseIf Index > 10 And Index <= 16 And Index Mod 2 = 0 Then
                                .LblTest.Text = CStr((Index - 10) * 10)
                                Deklarationen.Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX - .LblTest.Width / 2, PicY)
                            ElseIf Index = 10 Then
                                .LblTest.Text = "0"
                                Deklarationen.Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX - .LblTest.Width / 2, PicY)
                            End If
                            If Index = 10 Then
                                GraphPen.Color = Color.Black
                            Else
                                GraphPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            DrawCanvas.DrawLine(GraphPen, PicX - .PicLeft, 0, PicX - .PicLeft, .PicHeight)
                        Next Index
                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image
                    ' The mask alarm view has fourteen columns and twelve rows, with rows counted
                    ' upward from the bottom edge.
                    Case 4 'MaskAlarm
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 12
                        PicX = .PicLeft
                        PicY = .PicTop
                        'Einheit darstellen
                        For Index = 1 To 11
                            PicY = .PicTop + .PicHeight - Index * .StepY
                            If Index Mod 2 = 1 Then 'ungerade Zahlen 1 3 5 7 9 11
                                .LblTest.Text = CStr(Index - 6.0) 'Einheit -5 -3 -1 1 3 5
                                .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX - .LblTest.Width, PicY - .LblTest.Height / 2)
                            End If
                            If Index = 6 Then
                                GraphPen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                GraphPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            DrawCanvas.DrawLine(GraphPen, 0, PicY - .PicTop, .PicWidth, PicY - .PicTop)
                        Next Index

                        PicX = .PicLeft
                        PicY = .PicTop + .PicHeight
                        Deklarationen.Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX + .PicWidth - .LblTest.Width, PicY)
                        GraphPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Even columns 0 to 12 are labelled Index times 5, giving 0 up to 60.
                        ' Vertical lines are drawn only for columns 1 to 12.
                        For Index = 0 To 14
                            PicX = .PicLeft + Index * .StepX
                            If Index < 14 And Index Mod 2 = 0 Then
                                .LblTest.Text = CStr(Index * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, TextFont, Deklarationen.Brush, PicX - .LblTest.Width / 2, PicY)
                            End If
                            If Index <> 0 And Index < 13 Then DrawCanvas.DrawLine(GraphPen, PicX - .PicLeft, 0, PicX - .PicLeft, .PicHeight)
                        Next Index
                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image
                End Select

                ' Resets the bitmap selection, hides the auxiliary pictures and panel, and
                ' invalidates the canvas so the redrawn bitmap gets painted.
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
            ' Errors are reported only when Debugvar is set. Otherwise they are swallowed, and the
            ' display may stay partly drawn.
            If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "Trend200.vb")
        Finally
            ' Only the locally created Graphics and pen are disposed. The panel graphics stay on
            ' the form for the next call.
            If DrawCanvas IsNot Nothing Then DrawCanvas.Dispose()
            GraphPen.Dispose()
        End Try
    End Sub

End Class
