' Draws the axis grid and labels for the settings curve chosen on the settings form, and resets
' three time counters on the times/counters form. The drawing method puts grid lines into the
' canvas bitmap and writes numbers and units straight onto the panel. Both use one StepX/StepY
' scale kept on the form, and the vertical range comes from the maximum pressure parameter for the
' current mode. Each reset method shows a zero value in a text box or a label, depending on
' service level. It colours the value red when it differs from the device's saved value, then
' passes it to SaveParaChanges on the device handle.
Partial Public Class PointS20
    Inherits ObdeRa.MonoLevel

#Region " Divers "

    ''' <summary>
    ''' Grid lines are drawn in canvas coordinates (0 at the picture's corner), while labels are
    ''' drawn in panel coordinates offset by PicLeft/PicTop. Each section therefore adds or
    ''' subtracts those offsets when it moves between the two surfaces.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        Dim bmpPicture As Bitmap
        Dim idx As Integer
        Dim graPicture As Graphics = Nothing
        Dim i As Integer
        Dim yPos As Single
        ' This pen is disposed in Finally, and each curve section sets its colour before drawing.
        Dim pen As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim MaxExplValue As Integer
        Dim XPos As Single
        ' The font created here is disposed at once and replaced by the shared FontNormal, so only
        ' the shared font is used for text and it is not disposed in Finally.
        Dim fntNormal As Font = New Font(Drawing.FontFamily.GenericSansSerif, 8.0, FontStyle.Regular)

        Const MINOR_DIVIDER As Integer = 3
        Const MAJOR_DIVIDER As Integer = 5
        ' These values match SelectedCurveIndex. Any other index leaves the title unchanged and
        ' only clears both surfaces.
        Const CURVE_PRESS As Integer = 1
        Const CURVE_FLOW_RESP_EXSP As Integer = 2
        Const CURVE_SOFTSTART As Integer = 3
        Const CURVE_MASKALARM As Integer = 4
        Dim SBMajorDivider As Integer
        Dim Unit As String

        Try
            fntNormal.Dispose()
            fntNormal = FontNormal
            With prFrmSettings
                idx = .SelectedCurveIndex
                Select Case idx
                    Case CURVE_PRESS
                        .LblGraphic.Text = .LblPressure.Text
                    Case CURVE_FLOW_RESP_EXSP
                        .LblGraphic.Text = .LblRespiration.Text
                    Case CURVE_SOFTSTART
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case CURVE_MASKALARM
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select


                ' With no canvas image there is nothing to draw into, so the method returns before
                ' touching the panel, and Finally still disposes the pen.
                If .PicDrawCanvas.Image Is Nothing Then
                    Exit Sub
                End If
                graPicture = Graphics.FromImage(.PicDrawCanvas.Image)
                ' The panel Graphics is kept on the form and replaced on every redraw, with the
                ' previous one disposed first.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))

                graPicture.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' Mode 0 takes the CPAP pressure maximum and other modes take the expiratory
                ' pressure maximum. Dividing by Convert gives display units, and storing the
                ' result in an Integer rounds it; for example, Max 200 with Convert 10 gives 20.
                If DevicePara(ParaNames.Mode).Value = 0 Then
                    MaxExplValue = DevicePara(ParaNames.PressCPAP).Max / DevicePara(ParaNames.PressCPAP).Convert
                Else
                    MaxExplValue = DevicePara(ParaNames.PressureExsp).Max / DevicePara(ParaNames.PressureExsp).Convert
                End If

                ' This sets the label spacing for the respiration curve. A maximum of 20 (a
                ' multiple of 5) labels 20, 15, 10, 5, 0, while a maximum of 24 labels 24, 21, …
                ' 0. Both remaining branches fall back to 3.
                If MaxExplValue Mod MAJOR_DIVIDER = 0 Then
                    SBMajorDivider = MAJOR_DIVIDER
                ElseIf MaxExplValue Mod MINOR_DIVIDER = 0 Then
                    SBMajorDivider = MINOR_DIVIDER
                Else
                    SBMajorDivider = MINOR_DIVIDER
                End If

                Unit = gui.ViewUtils.getUnitString(CInt(DevicePara(ParaNames.PressureUnit).Value))

                Select Case idx
                    Case CURVE_PRESS
                        ' The pressure curve uses 20 columns and one row per display unit; for
                        ' example, a height of 200 with a maximum of 20 gives StepY 10.
                        .StepX = .PicWidth / 20
                        .StepY = .PicHeight / MaxExplValue
                        XPos = 0
                        ' The unit text goes at the panel's left edge, just below the graphic's
                        ' title label.
                        yPos = .LblGraphic.Top + .LblGraphic.Height

                        .LblTest.Text = Unit
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos, yPos)

                        XPos = .PicLeft
                        yPos = .PicTop

                        pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Rows run from the top (i = 0, labelled with the maximum) down to the
                        ' bottom (labelled 0). Each label is shifted left by LblTest's width so it
                        ' ends at PicLeft, and shifted up by half its height to centre it on the
                        ' row.
                        For i = 0 To MaxExplValue
                            .LblTest.Text = CStr(MaxExplValue - i)

                            yPos = .PicTop + i * .StepY

                            .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width, yPos - .LblTest.Height / 2)
                            ' The top and bottom rows are not drawn because they lie on the canvas
                            ' border, and subtracting PicTop turns the panel y into a canvas y.
                            If i <> 0 And i <> MaxExplValue Then
                                graPicture.DrawLine(pen, 0, yPos - .PicTop, .PicWidth, yPos - .PicTop)
                            End If

                        Next
                        ' Mode 0 assigns only the first vertical axis bitmap. Other modes also
                        ' fill the second vertical and both horizontal slots, reusing the same two
                        ' auxiliary images.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = .PicAux1.Image
                        Else
                            .VerBitmap1 = .PicAux1.Image
                            .VerBitmap2 = .PicAux1.Image
                            .HorBitmap1 = .PicAux4.Image
                            .HorBitmap2 = .PicAux4.Image
                        End If

                    Case CURVE_FLOW_RESP_EXSP
                        ' The respiration curve keeps the pressure row scale but uses 7 columns. A
                        ' grid line is drawn for every row, and a label only every SBMajorDivider
                        ' rows.
                        .StepY = .PicHeight / MaxExplValue
                        .StepX = .PicWidth / 7

                        XPos = 0
                        yPos = .LblGraphic.Top + .LblGraphic.Height

                        .LblTest.Text = Unit
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos, yPos)

                        XPos = .PicLeft
                        yPos = .PicTop

                        pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To MaxExplValue
                            .LblTest.Text = CStr(MaxExplValue - i)
                            yPos = .PicTop + i * .StepY
                            If i Mod SBMajorDivider = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width, yPos - .LblTest.Height / 2)
                            End If

                            If i <> 0 And i <> MaxExplValue Then
                                graPicture.DrawLine(pen, 0, yPos - .PicTop, .PicWidth, yPos - .PicTop)
                            End If
                        Next

                        ' The "%" unit sits at the bottom-right corner of the chart.
                        .LblTest.Text = "%"
                        XPos = .PicLeft + .PicWidth
                        yPos = .PicTop + .PicHeight

                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos, yPos)

                        XPos = .PicLeft
                        yPos = .PicTop

                        pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' This draws six vertical lines at StepX through 6·StepX, labelled 0, 20,
                        ' … 100; for example, i = 3 puts label 40 at 3·StepX. yPos still equals
                        ' PicTop here, so yPos + PicHeight is the chart's bottom edge.
                        For i = 1 To 6
                            XPos = i * .StepX

                            graPicture.DrawLine(pen, XPos, 0, XPos, .PicHeight)
                            .LblTest.Text = CStr(20 * (i - 1))
                            .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos + .PicLeft - .LblTest.Width / 2, yPos + .PicHeight)
                        Next i
                        .HorBitmap1 = .PicAux4.Image

                    Case CURVE_SOFTSTART
                        ' The softstart curve uses the same vertical scale as pressure, with 20
                        ' columns.
                        .StepX = .PicWidth / 20
                        .StepY = .PicHeight / MaxExplValue

                        XPos = 0
                        yPos = .LblGraphic.Top + .LblGraphic.Height

                        .LblTest.Text = Unit
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos, yPos)

                        XPos = .PicLeft
                        yPos = .PicTop

                        pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To MaxExplValue
                            .LblTest.Text = CStr(MaxExplValue - i)

                            yPos = .PicTop + i * .StepY

                            .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width, yPos - .LblTest.Height / 2)
                            If i <> 0 And i <> MaxExplValue Then
                                graPicture.DrawLine(pen, 0, yPos - .PicTop, .PicWidth, yPos - .PicTop)
                            End If
                        Next

                        ' "sec" (x=0) printed
                        XPos = .PicLeft
                        yPos = .PicTop + .PicHeight

                        ' The left half of the time axis is marked in seconds (red) and the right
                        ' half in minutes (black).
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos, yPos)

                        ' "min" printed
                        Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos + .PicWidth - .LblTest.Width, yPos)

                        ' This draws 19 interior lines, with i = 10 as the black zero line. Even i
                        ' from 4 to 8 get red labels −60, −40, −20 (i = 4 gives −(10−4)·10), and
                        ' even i from 12 to 16 get 20, 40, 60. Lines i = 2 and 18 carry no label.
                        For i = 1 To 19
                            XPos = .PicLeft + i * .StepX
                            If i < 10 And i >= 4 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(-(10 - i) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width / 2, yPos)
                            ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr((i - 10) * 10)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width / 2, yPos)
                            ElseIf i = 10 Then
                                .LblTest.Text = CStr(0)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width / 2, yPos)
                            End If

                            If i = 10 Then
                                pen.Color = Color.Black
                            Else
                                pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            ' XPos includes PicLeft for the labels, so it is removed here to draw
                            ' in canvas coordinates.
                            graPicture.DrawLine(pen, XPos - .PicLeft, 0, XPos - .PicLeft, .PicHeight)
                        Next
                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image

                    Case CURVE_MASKALARM
                        ' The mask alarm curve uses a fixed 14 × 10 grid that does not depend on
                        ' the pressure maximum.
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 10

                        XPos = .PicLeft
                        yPos = .PicTop

                        ' Rows are counted upward from the bottom. Odd rows are labelled i − 5,
                        ' giving −4, −2, 0, 2, 4, and row 5 is the zero line drawn in red. No
                        ' colour is set for the brush in this section before the labels are drawn.
                        For i = 1 To 9
                            yPos = .PicTop + .PicHeight - i * .StepY
                            If i Mod 2 = 1 Then '1,3,5,7,9
                                .LblTest.Text = CStr(i - 5.0)
                                .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width, yPos - .LblTest.Height / 2)
                            End If

                            If i = 5 Then
                                pen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            graPicture.DrawLine(pen, 0, yPos - .PicTop, .PicWidth, yPos - .PicTop)
                        Next

                        ' "sec" printed
                        XPos = .PicLeft
                        yPos = .PicTop + .PicHeight

                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        ' "sec." is right-aligned under the chart's right edge.
                        .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos + .PicWidth - .LblTest.Width, yPos)

                        pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Even columns below 14 are labelled i·5, giving 0 to 60; for example, i =
                        ' 6 gives 30. Lines are drawn only for i = 1 to 12, so columns 13 and 14
                        ' get none.
                        For i = 0 To 14
                            XPos = .PicLeft + i * .StepX
                            If i < 14 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(i * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, fntNormal, Brush, XPos - .LblTest.Width / 2, yPos)
                            End If

                            If i <> 0 And i < 13 Then
                                graPicture.DrawLine(pen, XPos - .PicLeft, 0, XPos - .PicLeft, .PicHeight)
                            End If
                        Next
                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image

                End Select

                ' After drawing, the bitmap selection is reset, the auxiliary pictures and panel
                ' are hidden, and the canvas is invalidated so it repaints with the new grid.
                .SelectedBitmapIndex = 0
                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False
                .PicDrawCanvas.Invalidate()
            End With

        Catch excep As Exception
            ' Errors are swallowed and reported only when Debugvar is set.
            If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " + excep.ToString(), "AutoCPAP.vb")
        Finally
            ' Both disposals run on the early exit and on errors; GraPnlGraphic is left alive on
            ' the form for the next redraw.
            If graPicture IsNot Nothing Then graPicture.Dispose()
            pen.Dispose()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Resets the filter age to zero. Expert mode shows it in the editable text box, and other
    ''' modes show it in the label as "0.0 h". No return value is assigned.
    ''' </summary>
    Public Overrides Function FADeleteClicked() As Object
        Dim FAValue As Long = 0


        Try
            If ServiceMode = ServiceLevels.Expert Then
                prFrmTimesCounters.TxtFilterAge.Text = CStr(FAValue)
            Else
                prFrmTimesCounters.LblFilterAgeValue.Text = Format(FAValue, "0.0") & " h"
            End If
            ' The filter age is scaled by a fixed 60 before the comparison, whereas the other two
            ' resets scale by the parameter's Convert. With a value of 0, the label turns red
            ' whenever Saved is non-zero, and only the label is recoloured.
            If FAValue * 60 <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If

            ' The zero is handed to the device handle, and what happens to it next is up to
            ' SaveParaChanges.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, FAValue)
        Catch ex As Exception
            If Debugvar Then ErrorMessage("FADeleteClicked, " + ex.ToString, "AutoCPAP")
        End Try
    End Function

    ''' <summary>
    ''' Resets the standby counter to zero, following the same pattern as the filter age reset.
    ''' </summary>
    Public Overrides Function SBDeleteClicked() As Object
        Dim SBValue As Long = 0

        Try
            If ServiceMode = ServiceLevels.Expert Then
                prFrmTimesCounters.TxtStandby.Text = CStr(SBValue)
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format(SBValue, "0.0") & " h"
            End If

            ' Both the text box and the label are recoloured, whichever one the current service
            ' level shows. Red means Saved is non-zero, because 0 times Convert is 0.
            If SBValue * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, SBValue)

        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnSBDelete_Click, " + ex.ToString, "FrmTimesCounters")
        End Try
    End Function

    ''' <summary>
    ''' Resets the blower counter to zero, following the same display, compare and save steps as the
    ''' standby reset.
    ''' </summary>
    Public Overrides Function BlowerDeleteClicked() As Object
        Dim BRValue As Long = 0

        Try
            If ServiceMode = ServiceLevels.Expert Then
                prFrmTimesCounters.TxtBlowerR.Text = CStr(BRValue)
            Else
                prFrmTimesCounters.LblBlowerRValue.Text = Format(BRValue, "0.0") & " h"
            End If

            ' As with standby, a non-zero Saved value turns both controls red until the saved
            ' value is zero.
            If BRValue * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, BRValue)

        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnBlowerRDelete_Click, " + ex.ToString, "FrmTimesCounters")
        End Try
    End Function
End Class
