' Models one ventilation device as a subclass of BiLevelS and gives it its own defaults and
' settings-screen graph. The constructor sets the display flag, the default overpressure bound, a
' small real-time data buffer and the alarm wait time. UpdateSettingsGraphicDisplay reads the
' curve chosen on prFrmSettings and draws a fixed grid for it. Unit and axis texts go straight
' onto the form's panel through the form's GraPnlGraphic. Grid lines go into the bitmap behind
' PicDrawCanvas through a local Graphics. DefStructPara runs the base defaults first and then
' replaces three of them.
Option Explicit On 
Imports System
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Brush
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO.Ports
Imports System.String

Public Class Trend300
    Inherits BiLevelS

    'Klasse repräsentiert die Maschine TREND300

    Public Sub New()

        ShowAll = True                  'Grafik Anzeige gewünscht

        'Default Ueberdrucklimit
        Bound = Deklarationen.EnumBounds.Bound95

        ' ReDim without Preserve allocates a fresh 2 by 1 buffer (indices 0..1 and 0..0) and drops
        ' any earlier contents.
        ReDim Device.RealTimeData(1, 0)
        WaitTime = 500        'nach sec Pause wird der Timeralarm ausgelöst
    End Sub


    ''' <summary>
    ''' Rebuilds the static grid for the curve in prFrmSettings.SelectedCurveIndex. Case 1 draws a
    ''' pressure scale against two 0 to 1.5 time ranges, case 2 a pressure scale against percent,
    ''' case 3 a pressure scale against a seconds/minutes axis, and case 4 a -5 to 5 scale against
    ''' seconds. Panel coordinates include PicLeft/PicTop, while bitmap coordinates start at 0,
    ''' which is why those offsets are subtracted for lines.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        'Grafische Anzeige im Einstellungsfrom updaten

        Dim Linefont As Drawing.Font
        Dim Stepper As Integer
        Dim currentcurve, counter, Scaling, lines As Integer
        Dim X, Y As Single
        Dim GraPnlGraphic As Drawing.Graphics
        Dim Pen As Pen

        Linefont = New Drawing.Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        ' Pen's colour is reassigned per grid element, and the pen is disposed in Finally.
        Pen = New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Try
            Linefont.Dispose()
            ' All texts use the shared FontNormal, which this method does not dispose.
            Linefont = FontNormal
            With prFrmSettings

                ' Only values 1 to 4 set a title and draw a grid; any other value still clears
                ' both surfaces and hides the aux controls below.
                currentcurve = .SelectedCurveIndex

                Select Case currentcurve
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4 'kein Endstück aber Maskenalarm
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select

                ' Leaving here still runs Finally, and by then the title label has already been
                ' updated.
                If .PicDrawCanvas.Image Is Nothing Then Exit Sub
                '-------------------------------------- address the control
                GraPnlGraphic = Graphics.FromImage(.PicDrawCanvas.Image)
                ' The previous panel Graphics is released before a new one is stored on the form,
                ' so each redraw holds only one.
                If Not .GraPnlGraphic Is Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                '-------------------------------------- clear if wanted
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' The Double quotient is stored in an Integer and rounded, giving one grid row per
                ' whole unit; for example Max 200 and Convert 10 give Scaling 20. A Convert of 0
                ' makes the conversion overflow, and the Catch handles it.
                Scaling = DevicePara(ParaNames.PressureInsp).Max / DevicePara(ParaNames.PressureInsp).Convert

                'Anzahl der waagerechten Linien abhängig vom Druck  Max
                If Scaling Mod 5 = 0 Then
                    lines = 5
                ElseIf Scaling Mod 3 = 0 Then
                    lines = 3
                Else
                    lines = 3
                End If

                'Grafische Anweisungen in Graphics--------------------------------------------------------------------------------------
                Select Case currentcurve
                    Case 1
                        ' StepY is pixels per pressure unit, and StepX divides the width into 20
                        ' equal columns.
                        .StepY = .PicHeight / Scaling
                        .StepX = .PicWidth / 20 '20 vorgegebene Anzahl der Schritte

                        'Einheit schreiben
                        X = 0 : Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = ("hPa")
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X, Y)

                        X = .PicLeft : Y = .PicTop

                        Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        ' Stepper 0 is the top row showing Scaling and Stepper Scaling is the
                        ' bottom row showing 0. Those two border rows get labels but no line.
                        For Stepper = 0 To Scaling
                            .LblTest.Text = CStr(Scaling - Stepper)
                            Y = .PicTop + (Stepper * .StepY)
                            If Stepper Mod lines = 0 Then
                                ' The text is placed left of the plot and vertically centred on
                                ' its row, using LblTest's width and height as the text extent.
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - .LblTest.Width, Y - (.LblTest.Height / 2))
                            End If

                            If Stepper <> 0 And Stepper <> Scaling Then
                                GraPnlGraphic.DrawLine(Pen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next

                        .LblTest.Text = ("s")
                        X = .PicLeft + .PicWidth : Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X, Y)
                        X = .PicLeft : Y = .PicTop
                        '----------------------------------------------------------------------
                        Pen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Fixed markers at columns 3, 9, 13 and 19 bound the two time ranges drawn
                        ' next.
                        X = (3 * .StepX)
                        GraPnlGraphic.DrawLine(Pen, X, 0, X, .PicHeight)
                        X = (9 * .StepX)
                        GraPnlGraphic.DrawLine(Pen, X, 0, X, .PicHeight)
                        X = (13 * .StepX)
                        GraPnlGraphic.DrawLine(Pen, X, 0, X, .PicHeight)
                        X = (19 * .StepX)
                        GraPnlGraphic.DrawLine(Pen, X, 0, X, .PicHeight)

                        ' The right range counts down. Columns 13, 15, 17 and 19 read 1.5, 1.0,
                        ' 0.5 and 0.0, and only columns 15 and 17 get new lines because 13 and 19
                        ' were drawn above.
                        X = (13 * .StepX)
                        For counter = 0 To 3
                            If counter <> 0 And counter <> 3 Then GraPnlGraphic.DrawLine(Pen, X + ((2 * counter) * .StepX), 0, X + ((2 * counter) * .StepX), .PicHeight)
                            .LblTest.Text = Format((3 - counter) * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X + .PicLeft + ((2 * counter) * .StepX) - (.LblTest.Width / 2), Y + .PicHeight)
                        Next

                        ' The left range counts up. Columns 3, 5, 7 and 9 read 0.0, 0.5, 1.0 and
                        ' 1.5.
                        X = (3 * .StepX)
                        For counter = 0 To 3
                            If counter <> 0 And counter <> 3 Then GraPnlGraphic.DrawLine(Pen, X + ((2 * counter) * .StepX), 0, X + ((2 * counter) * .StepX), .PicHeight)
                            .LblTest.Text = Format(counter * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X + .PicLeft + ((2 * counter) * .StepX) - (.LblTest.Width / 2), Y + .PicHeight)
                        Next

                        'Bitmap für Kurve
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                    Case 2
                        .StepY = .PicHeight / Scaling
                        ' Seven columns. Counters 1 to 6 draw lines labelled 0, 20, … 100
                        ' (percent).
                        .StepX = .PicWidth / 7

                        'Einheit schreiben
                        X = 0 : Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = ("hPa")
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X, Y)

                        X = .PicLeft : Y = .PicTop

                        Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        For Stepper = 0 To Scaling
                            .LblTest.Text = CStr(Scaling - Stepper)
                            Y = .PicTop + (Stepper * .StepY)
                            If Stepper Mod lines = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - .LblTest.Width, Y - (.LblTest.Height / 2))
                            End If

                            If Stepper <> 0 And Stepper <> Scaling Then
                                GraPnlGraphic.DrawLine(Pen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next

                        .LblTest.Text = ("%")
                        X = .PicLeft + .PicWidth : Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X, Y)
                        X = .PicLeft : Y = .PicTop
                        '----------------------------------------------------------------------
                        Pen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        For counter = 1 To 6
                            X = counter * .StepX
                            GraPnlGraphic.DrawLine(Pen, X, 0, X, .PicHeight)
                            .LblTest.Text = CStr(20 * (counter - 1))
                            .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X + .PicLeft - (.LblTest.Width / 2), Y + .PicHeight)
                        Next

                    Case 3
                        .StepY = .PicHeight / Scaling
                        .StepX = .PicWidth / 20 '20 vorgegebene Anzahl der Schritte

                        'Einheit schreiben
                        X = 0 : Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = ("hPa")
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X, Y)

                        X = .PicLeft : Y = .PicTop

                        Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        For Stepper = 0 To Scaling
                            .LblTest.Text = CStr(Scaling - Stepper)
                            Y = .PicTop + (Stepper * .StepY)
                            If Stepper Mod lines = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - .LblTest.Width, Y - (.LblTest.Height / 2))
                            End If

                            If Stepper <> 0 And Stepper <> Scaling Then
                                GraPnlGraphic.DrawLine(Pen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next

                        Pen.Color = Color.Black
                        ' The black line lies 15 pressure units below the top, so with Scaling 20
                        ' it marks 5.
                        GraPnlGraphic.DrawLine(Pen, 0, .StepY * 15, .PicWidth, .StepY * 15)
                        X = .PicLeft : Y = .PicTop + .PicHeight

                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = ("sec.")
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X, Y)

                        Brush.Color = Color.Black
                        .LblTest.Text = ("min.")
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X + .PicWidth - .LblTest.Width, Y)

                        ' Counters 4, 6 and 8 read -60, -40 and -20 in red (seconds side). Counter
                        ' 10 reads 0 with a black line. Counters 12, 14 and 16 read 20, 40 and 60
                        ' in black (minutes side).
                        For counter = 1 To 19 '20 vorgegebene Anzahl der Schritte
                            X = .PicLeft + (counter * .StepX)

                            If counter < 10 And counter >= 4 And counter Mod 2 = 0 Then
                                .LblTest.Text = CStr((10 - counter) * -10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - (.LblTest.Width / 2), Y)
                            ElseIf counter > 10 And counter <= 16 And counter Mod 2 = 0 Then
                                .LblTest.Text = CStr((counter - 10) * 10)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - (.LblTest.Width / 2), Y)
                            ElseIf counter = 10 Then
                                .LblTest.Text = "0"
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - (.LblTest.Width / 2), Y)
                            End If

                            '------------------------------------------------------------
                            If counter = 10 Then
                                Pen.Color = Color.Black
                            Else
                                Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            GraPnlGraphic.DrawLine(Pen, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                        Next

                        'Bitmap für Kurve
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                    Case 4
                        ' Fourteen columns and twelve rows. Rows are counted up from the plot
                        ' bottom, so counter 1 is the lowest line.
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 12

                        X = .PicLeft
                        Y = .PicTop

                        For counter = 1 To 11
                            Y = (.PicTop + .PicHeight) - (counter * .StepY)
                            ' Odd counters are labelled counter - 6, so 1 reads -5 and 11 reads 5.
                            ' Counter 6 is the red zero line and has no label.
                            If counter Mod 2 = 1 Then
                                .LblTest.Text = CStr(counter - 6)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - .LblTest.Width, Y - (.LblTest.Height / 2))
                            End If

                            If counter = 6 Then 'Nulllinie
                                Pen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If

                            GraPnlGraphic.DrawLine(Pen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                        Next

                        X = .PicLeft : Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .LblTest.Text = ("sec.")
                        .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X + .PicWidth - .LblTest.Width, Y)

                        Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Even counters 0 to 12 read 0 to 60 seconds in steps of 10. Vertical
                        ' lines are drawn only for counters 1 to 12.
                        For counter = 0 To 14
                            X = .PicLeft + (counter * .StepX)
                            If counter < 14 And counter Mod 2 = 0 Then
                                .LblTest.Text = CStr(counter * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Linefont, Brush, X - (.LblTest.Width / 2), Y)
                            End If

                            'NullLinie überspringen
                            If counter <> 0 And counter < 13 Then
                                GraPnlGraphic.DrawLine(Pen, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                            End If
                        Next

                        'Bitmap für Kurve 0 bis Max
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                End Select

                ' Resets the form's bitmap selection and hides the aux pictures and panel whose
                ' images were just referenced. Invalidate makes the canvas repaint with the new
                ' grid.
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
            ' Errors are reported only when Debugvar is set; otherwise the redraw stops silently.
            If Debugvar Then Call ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "Trend300.vb")
        Finally
            Pen.Dispose()
            ' Only the local bitmap Graphics is disposed; the panel Graphics stays on the form
            ' until the next call replaces it.
            If Not GraPnlGraphic Is Nothing Then GraPnlGraphic.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The device-specific values are set after the base call, so they are the ones left in place.
    ''' </summary>
    Public Overrides Function DefStructPara() As Object
        MyBase.DefStructPara()
        DevicePara(ParaNames.PressureExsp).Saved = 120
        ' Saved and Value get the same 120, so the stored and current expiratory pressure match
        ' from the start.
        DevicePara(ParaNames.PressureExsp).Value = 120
        DevicePara(ParaNames.SoftStartState).Factory = False

    End Function
End Class
