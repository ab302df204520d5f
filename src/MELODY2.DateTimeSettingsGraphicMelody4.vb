' Copies the PC clock into the device's date and time parameters, and redraws the empty diagram on
' the settings form for the curve picked there. UpdateSettingsGraphicDisplay reads
' SelectedCurveIndex from prFrmSettings twice: first to set the heading, then to draw the axes.
' Axis labels go straight onto the panel through a Graphics kept on the form. Grid lines go into
' the image of PicDrawCanvas, which must already exist. The StepX and StepY values it works out
' are stored on the form for later use, and the bitmaps are chosen from PicAux1 and PicAux4. Two
' small subclasses of VETHST20 and VETHST30 follow.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.IO.Ports

Partial Public Class MELODY2
    Inherits BiLevel

#Region "Datumsschnittstelle"


    ''' <summary>
    ''' Hands the current day, month, two-digit year, weekday, second, minute and hour to
    ''' prDeviceHandle.SaveParaChanges as Long values, one parameter each.
    ''' </summary>
    Public Overrides Function WriteDateTimeNow()
        ' Now is read once, so all seven values come from the same instant. Reading it for each
        ' field could mix two days if the clock rolled over between the calls, say at 23:59:59.
        Dim dtNow As Date = Now
        prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Month(dtNow)))
        ' Only two digits are kept, so the year 2024 is stored as 24.
        prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(dtNow) Mod 100))
        ' Weekday is called without a FirstDayOfWeek argument, so Sunday gives 1 and Saturday
        ' gives 7.
        prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Weekday(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(Second(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(dtNow)))
    End Function 'WriteDateTimeNow



#End Region

#Region "HMI"
    ''' <summary>
    ''' Rebuilds the diagram background for curve index 1 to 4: pressure, respiration, softstart or
    ''' mask alarm. Any other index only sets no heading, clears both surfaces and hides the helper
    ''' controls.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim I As Integer ' Index for scaling aka dimension of Grid
        Dim J As Integer ' Step between axis labels
        Dim M As Integer ' Maximum of the pressure axis

        ' The pen is made before the Try so that the Finally can always dispose it. Its colour is
        ' set again before each group of lines.
        Dim BlackPen As New Pen(System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND))

        Dim f As Integer

        Dim drawFont As Font
        Dim Grafik As Graphics = Nothing

        Dim OffsetX As Single
        Dim OffsetY As Single

        Try


            drawFont = FontNormal
            With prFrmSettings
                ' The heading copies the text of the label that matches the chosen curve.
                Select Case .SelectedCurveIndex
                    Case 1 ' Pressure
                        .LblGraphic.Text = .LblPressure.Text

                    Case 2 ' Respiration
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3 ' Softstart
                        .LblGraphic.Text = .LblSoftstart.Text

                    Case 4 ' Mask alarm
                        .LblGraphic.Text = .LblMaskAlarm.Text

                End Select

                ' With no canvas image there is nothing to draw into, so the method leaves before
                ' clearing anything. The Finally still runs, and Grafik is still Nothing at that
                ' point.
                If .PicDrawCanvas.Image Is Nothing Then
                    Exit Sub
                End If

                Grafik = Graphics.FromImage(.PicDrawCanvas.Image)

                ' The panel Graphics lives on the form and is made again on each call, so the old
                ' one is disposed first.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                ' The panel, where the labels go, and the canvas, where the grid goes, are cleared
                ' to different colours.
                .GraPnlGraphic.Clear(System.Drawing.ColorTranslator.FromOle(COLOR_PANEL))
                Grafik.Clear(System.Drawing.ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' M is the top of the pressure axis in display units. The Double quotient is put
                ' into an Integer, which Option Strict Off allows with rounding. For example, Max
                ' 300 with Convert 10 gives M = 30.
                M = Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert
                ' J is how many units lie between axis labels. M = 30 gives 5 (30, 25, …, 0), M =
                ' 27 gives 3, and M = 22 falls back to 5. A value such as 15 divides by both, and
                ' 5 wins.
                If M Mod 5 = 0 Then
                    J = 5
                ElseIf M Mod 3 = 0 Then
                    J = 3
                Else
                    J = 5
                End If

                Select Case .SelectedCurveIndex
                    Case 1

                        ' Each pressure unit takes StepY pixels, and the width is cut into 20
                        ' columns.
                        .StepY = CSng(.PicHeight / M)
                        .StepX = CSng(.PicWidth / 20)

                        OffsetX = 0
                        OffsetY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX, OffsetY)
                        OffsetX = .PicLeft
                        OffsetY = .PicTop
                        BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                        For I = 0 To M Step 1
                            .LblTest.Text = CStr(M - I)
                            OffsetY = .PicTop + I * .StepY
                            If I Mod J = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX - .LblTest.Width, (OffsetY - .LblTest.Height / 2))
                            End If
                            ' The top and bottom grid lines are left out, since they lie on the
                            ' canvas border.
                            If I <> 0 And I <> M Then
                                Grafik.DrawLine(BlackPen, 0, (OffsetY - .PicTop), .PicWidth, (OffsetY - .PicTop))
                            End If
                        Next
                        .LblTest.Text = ("s")
                        OffsetX = .PicLeft + .PicWidth
                        OffsetY = .PicTop + .PicHeight

                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX, OffsetY)

                        OffsetX = .PicLeft
                        OffsetY = .PicTop

                        BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                        ' Vertical lines go at columns 3, 5 and 7, and at 13, 15 and 17 of 20.
                        ' This makes two groups of three, one on each side of the middle.
                        OffsetX = 3 * .StepX
                        Grafik.DrawLine(BlackPen, OffsetX, 0, OffsetX, .PicHeight)

                        OffsetX = 5 * .StepX
                        Grafik.DrawLine(BlackPen, OffsetX, 0, OffsetX, .PicHeight)

                        OffsetX = 7 * .StepX
                        Grafik.DrawLine(BlackPen, OffsetX, 0, OffsetX, .PicHeight)

                        OffsetX = 13 * .StepX
                        Grafik.DrawLine(BlackPen, OffsetX, 0, OffsetX, .PicHeight)

                        OffsetX = 15 * .StepX
                        Grafik.DrawLine(BlackPen, OffsetX, 0, OffsetX, .PicHeight)

                        OffsetX = 17 * .StepX
                        Grafik.DrawLine(BlackPen, OffsetX, 0, OffsetX, .PicHeight)


                        ' OffsetY still holds PicTop from above, so the labels sit just below the
                        ' canvas. The right group counts down, giving 1.0, 0.5 and 0.0 at columns
                        ' 13, 15 and 17.
                        OffsetX = 13 * .StepX
                        For f = 0 To 2
                            .LblTest.Text = Format((2 - f) * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX + .PicLeft + 2 * f * .StepX - .LblTest.Width / 2, OffsetY + .PicHeight)
                        Next

                        ' The left group counts up, giving 0.0, 0.5 and 1.0 at columns 3, 5 and 7.
                        OffsetX = 3 * .StepX
                        For f = 0 To 2
                            .LblTest.Text = Format((f) * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX + .PicLeft + 2 * f * .StepX - .LblTest.Width / 2, OffsetY + .PicHeight)
                        Next

                        ' Both vertical and both horizontal bitmap slots are pointed at the same
                        ' PicAux1 and PicAux4 images.
                        .VerBitmap1 = CType(.PicAux1.Image, System.Drawing.Bitmap)
                        .VerBitmap2 = CType(.PicAux1.Image, System.Drawing.Bitmap)

                        .HorBitmap1 = CType(.PicAux4.Image, System.Drawing.Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, System.Drawing.Bitmap)


                    Case 2
                        .StepY = CSng(.PicHeight / M)
                        ' There are seven columns, and lines are drawn only at columns 1 to 6.
                        .StepX = CSng(.PicWidth / 7) ' 6 Messwerte auf der Achse
                        OffsetX = 0
                        OffsetY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX, OffsetY)
                        OffsetX = .PicLeft
                        OffsetY = .PicTop
                        BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                        For I = 0 To M Step 1
                            .LblTest.Text = CStr(M - I)
                            OffsetY = .PicTop + I * .StepY
                            If I Mod J = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX - .LblTest.Width, (OffsetY - .LblTest.Height / 2))
                            End If
                            If I <> 0 And I <> M Then
                                Grafik.DrawLine(BlackPen, 0, (OffsetY - .PicTop), .PicWidth, (OffsetY - .PicTop))
                            End If
                        Next

                        .LblTest.Text = "%"
                        OffsetX = .PicLeft + .PicWidth
                        OffsetY = .PicTop + .PicHeight

                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX, OffsetY)
                        OffsetX = .PicLeft
                        OffsetY = .PicTop

                        BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                        For I = 1 To 6 Step 1
                            OffsetX = I * .StepX
                            Grafik.DrawLine(BlackPen, OffsetX, 0, OffsetX, .PicHeight)
                            .LblTest.Text = CStr((I - 1) * 20)
                            .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX + .PicLeft - .LblTest.Width / 2, OffsetY + .PicHeight)
                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, System.Drawing.Bitmap)


                    Case 3


                        .StepY = CSng(.PicHeight / M)
                        .StepX = CSng(.PicWidth / 20)
                        OffsetX = 0
                        OffsetY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX, OffsetY)
                        OffsetX = .PicLeft
                        OffsetY = .PicTop
                        BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                        For I = 0 To M Step 1
                            .LblTest.Text = CStr(M - I)
                            OffsetY = .PicTop + I * .StepY
                            If I Mod J = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX - .LblTest.Width, (OffsetY - .LblTest.Height / 2))
                            End If
                            If I <> 0 And I <> M Then
                                Grafik.DrawLine(BlackPen, 0, (OffsetY - .PicTop), .PicWidth, (OffsetY - .PicTop))
                            End If
                        Next

                        ' The pressure axis runs downward from M, so m2 steps down from the top to
                        ' the minimum inspiratory pressure. For example, M = 30 with a minimum of
                        ' 4 gives m2 = 26, and the black line falls on the row labelled 4.
                        Dim m2 As Integer = M - (Device.DevicePara(ParaNames.PressureInsp).Min / Device.DevicePara(ParaNames.PressureInsp).Convert)
                        BlackPen.Color = Color.Black
                        Grafik.DrawLine(BlackPen, 0, .StepY * m2, .PicWidth, .StepY * m2)

                        OffsetX = .PicLeft
                        OffsetY = .PicTop + .PicHeight

                        ' "sec." goes in red at the left edge and "min." in black at the right
                        ' edge. This matches the red labels left of centre and the black labels
                        ' right of it.
                        Brush.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."

                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX, OffsetY)


                        Brush.Color = Drawing.Color.Black
                        .LblTest.Text = "min."

                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, (OffsetX + .PicWidth) - .LblTest.Width, OffsetY)

                        ' The 20 columns centre on I = 10, which gets a black line and the label
                        ' 0. Even columns 4, 6 and 8 get red labels −60, −40 and −20, and 12, 14
                        ' and 16 get black 20, 40 and 60. Columns 2 and 18 get a line but no
                        ' label. OffsetX includes PicLeft, so PicLeft is subtracted for the canvas
                        ' line.
                        For I = 1 To 19
                            OffsetX = .PicLeft + I * .StepX

                            If (I < 10 And I >= 4) And I Mod 2 = 0 Then
                                .LblTest.Text = CStr(-(10 - I) * 10)
                                Brush.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, (OffsetX - .LblTest.Width / 2), OffsetY)
                            ElseIf (I > 10 And I <= 16) And I Mod 2 = 0 Then
                                .LblTest.Text = CStr((I - 10) * 10)
                                Brush.Color = Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, (OffsetX - .LblTest.Width / 2), OffsetY)
                            ElseIf I = 10 Then
                                .LblTest.Text = CStr(0)
                                Brush.Color = Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, (OffsetX - .LblTest.Width / 2), OffsetY)
                            End If
                            If I = 10 Then
                                BlackPen.Color = Drawing.Color.Black
                            Else
                                BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            Grafik.DrawLine(BlackPen, OffsetX - .PicLeft, 0, OffsetX - .PicLeft, .PicHeight)
                        Next
                        .HorBitmap1 = CType(.PicAux4.Image, System.Drawing.Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, System.Drawing.Bitmap)

                    Case 4

                        ' The mask-alarm grid has 14 columns and 12 rows, and rows are counted up
                        ' from the bottom edge.
                        .StepX = CSng(.PicWidth / 14) ' 14 Messwerte auf der Achse
                        .StepY = CSng(.PicHeight / 12)
                        OffsetX = .PicLeft
                        OffsetY = .PicTop

                        ' Odd rows are labelled I − 6, giving −5, −3, −1, 1, 3 and 5. Row 6, the
                        ' zero level, has no label but is drawn in red.
                        For I = 1 To 11
                            OffsetY = .PicTop + .PicHeight - I * .StepY
                            If I Mod 2 = 1 Then
                                .LblTest.Text = CStr(I - 6)
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX - .LblTest.Width, (OffsetY - .LblTest.Height / 2))
                            End If
                            If I = 6 Then
                                BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                            Else
                                BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            Grafik.DrawLine(BlackPen, 0, (OffsetY - .PicTop), .PicWidth, (OffsetY - .PicTop))
                        Next

                        OffsetX = .PicLeft
                        OffsetY = .PicTop + .PicHeight
                        Brush.Color = Drawing.Color.Black
                        .LblTest.Text = ("sec.")
                        .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX + .PicWidth - .LblTest.Width, OffsetY)

                        BlackPen.Color = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)


                        ' Even columns below 14 are labelled I × 5, giving 0 to 60. Lines are
                        ' drawn only for columns 1 to 12, so none lies on the left edge or at
                        ' columns 13 and 14.
                        For I = 0 To 14
                            OffsetX = .PicLeft + I * .StepX
                            If I < 14 And I Mod 2 = 0 Then
                                .LblTest.Text = CStr(I * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, drawFont, Brush, OffsetX - .LblTest.Width / 2, OffsetY)
                            End If
                            If I <> 0 And I < 13 Then
                                Grafik.DrawLine(BlackPen, OffsetX - .PicLeft, 0, OffsetX - .PicLeft, .PicHeight)
                            End If
                        Next


                        .HorBitmap1 = CType(.PicAux4.Image, System.Drawing.Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, System.Drawing.Bitmap)
                End Select

                ' Whatever the curve, the bitmap selection is reset and every helper picture and
                ' PnlAux2 is hidden. Invalidate then repaints the canvas, since lines drawn into
                ' its Image are not shown until then.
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


            ' Drawing errors are caught here and shown only when Debugvar is set. Otherwise the
            ' form keeps whatever was drawn up to that point.
            If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & e.ToString, "BiLevel.vb")

        Finally
            ' Only objects made in this call are disposed here. GraPnlGraphic stays on the form
            ' until the next call replaces it.
            BlackPen.Dispose()
            If Grafik IsNot Nothing Then Grafik.Dispose()
        End Try
    End Sub


#End Region

End Class

#Region "Device Modifications"


''' <summary>
''' Variant of VETHST20 that differs only in how the counters form is laid out.
''' </summary>
Public Class Melody4ST20
    Inherits VETHST20

    ''' <summary>
    ''' Adds nothing beyond the base constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub
    ''' <summary>
    ''' Frm is not used here; the layout comes from designCountersFormOfPritelix.
    ''' </summary>
    Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
        designCountersFormOfPritelix()
    End Function


End Class

''' <summary>
''' Melody4ST30 only forwards construction, so it acts exactly like VETHST30 apart from its type.
''' </summary>
Public Class Melody4ST30
    Inherits VETHST30

    Public Sub New()
        MyBase.New()

    End Sub


End Class

#End Region
