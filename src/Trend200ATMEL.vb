' Specializes MonoLevel for one device type: the constructor sets display and timing fields,
' DefStructPara adjusts parameter defaults and limits after the base definition, and
' UpdateSettingsGraphicDisplay draws the axes and grid for the curve selected on prFrmSettings.
' Drawing goes to two surfaces: text labels are written on a Graphics created from PnlGraphic,
' while grid lines go into the bitmap held by PicDrawCanvas. Panel coordinates are turned into
' bitmap coordinates by subtracting PicLeft and PicTop. The pressure scale is read from the
' PressureInsp parameter's Max and Min, each divided by its Convert factor, every time the graphic
' is redrawn.
Option Explicit On 
Imports Microsoft.VisualBasic.ControlChars
Imports AllesClasses
Imports System.IO.Ports

Public Class Trend200ATMEL
    Inherits MonoLevel

    Sub New()
        MyBase.New()

        ' Besides these flags, the constructor resizes RealTimeData to upper bounds (1, 0), which
        ' is two rows by one column, and drops any earlier contents because Preserve is not used.
        ShowAll = True
        Bound = Deklarationen.EnumBounds.Bound95

        ' Device Parameters
        ReDim Device.RealTimeData(1, 0)

        WaitTime = 500

    End Sub

    ''' <summary>
    ''' The base definition runs first, so the entries changed below are applied after whatever the
    ''' base sets for them.
    ''' </summary>
    Public Overrides Function DefStructPara()
        MyBase.DefStructPara()

        Device.DevicePara(ParaNames.MaskAlarmPress).Def = 30
        ' BlowerCycle may range from 1000 to 10000 in the parameter's own units.
        Device.DevicePara(ParaNames.BlowerCycle).Min = 1000
        Device.DevicePara(ParaNames.BlowerCycle).Max = 10000
        Device.DevicePara(ParaNames.PressureExsp).Factory = False
        Device.DevicePara(ParaNames.InspirationPerCent).Factory = False
        Device.DevicePara(ParaNames.BlockGate).Factory = False
        Device.DevicePara(ParaNames.WeekDay).Form = 2

    End Function

    ''' <summary>
    ''' Redraws the settings graphic for SelectedCurveIndex 1, 3 or 4. Index 2 and any other index
    ''' only clear both surfaces. When the canvas has no image, nothing is drawn or cleared.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        Dim i As Integer
        Dim LenghtLoc As Integer
        Dim LineLenghtY As Single
        Dim SingleTemp As Single
        Dim Font As New Font(FontFamily.GenericSansSerif, 8.0F, FontStyle.Regular)
        Dim GridPen As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim NameOfCurve As Integer

        Try

            ' The new font is released at once and FontNormal is used in its place. FontNormal is
            ' shared, so it is not disposed in Finally; only GridPen is.
            Font.Dispose()
            Font = FontNormal

            With prFrmSettings
                ' Indexes outside 1 to 4 leave LblGraphic's text unchanged.
                NameOfCurve = .SelectedCurveIndex

                Select Case NameOfCurve ' selected curve
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select

                ' Without a canvas image there is nothing to draw into, so control jumps to
                ' NoImage and the drawing steps are skipped.
                If Not .PicDrawCanvas.Image Is Nothing Then
                    Dim graDiag As Graphics = Graphics.FromImage(.PicDrawCanvas.Image)

                    '-----------------------------------------------------------------------
                    '--- Get the maximum value of the pressure
                    If Not .GraPnlGraphic Is Nothing Then .GraPnlGraphic.Dispose()
                    ' The panel Graphics is recreated on each call after the old one is disposed,
                    ' and the panel is cleared so labels from the previous curve do not remain.
                    .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                    .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                    graDiag.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                    ' CInt rounds the quotient to a whole number of scale steps. For example, Max
                    ' 200 with Convert 10 gives 20 steps, and each step gets a grid line and a
                    ' label.
                    Dim MaxPress As Integer = CInt(Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Max / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert)
                    Dim StepVal As Integer

                    If MaxPress Mod 5 = 0 Then
                        StepVal = 5
                    ElseIf MaxPress Mod 3 = 0 Then
                        StepVal = 3
                    Else
                        StepVal = 3
                    End If

                    ' This is the lower pressure limit on the same scale. Only curve 3 uses it, to
                    ' draw its black reference line.
                    Dim MaxPressMinus As Integer = CInt(Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Min / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert)

                    Select Case NameOfCurve ' selected curve
                        Case 1                 '1-Pressure
                            ' One pressure unit gets StepY pixels. For example, PicHeight 200 and
                            ' MaxPress 20 give StepY 10, so the value MaxPress sits at the top
                            ' edge and 0 at the bottom.
                            .StepY = .PicHeight / MaxPress
                            .StepX = .PicWidth / 6

                            ' draw label pressure
                            SingleTemp = 0
                            LineLenghtY = .LblGraphic.Top + .LblGraphic.Height
                            .LblTest.Text = "hPa"
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp, LineLenghtY)

                            ' set the pen for graphic
                            SingleTemp = .PicLeft
                            LineLenghtY = .PicTop
                            GridPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                            ' Labels run from MaxPress at the top down to 0 at the bottom.
                            ' LblTest's width and height are used to right-align each label left
                            ' of PicLeft and centre it on its line.
                            For LenghtLoc = 0 To MaxPress
                                .LblTest.Text = CType((MaxPress - LenghtLoc), String)
                                LineLenghtY = .PicTop + LenghtLoc * .StepY
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp - .LblTest.Width, LineLenghtY - .LblTest.Height / 2)

                                ' The top and bottom edges get no grid line. Subtracting PicTop
                                ' turns the panel y into a bitmap y, which equals LenghtLoc *
                                ' StepY.
                                If Not (LenghtLoc = 0) And Not (LenghtLoc = MaxPress) Then
                                    graDiag.DrawLine(GridPen, 0, LineLenghtY - .PicTop, .PicWidth, LineLenghtY - .PicTop)
                                End If
                            Next LenghtLoc

                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                        ' Curve 2 draws nothing, so the panel and canvas stay cleared.
                        Case 2
                        Case 3                 '3-Softstart --------------------------------------------------------------------------------
                            .StepY = .PicHeight / MaxPress
                            ' Dividing the width into 20 columns gives the 19 inner vertical lines
                            ' drawn below, with the zero line at column 10 in the middle.
                            .StepX = .PicWidth / 20

                            ' draw label pressure
                            SingleTemp = 0
                            LineLenghtY = .LblGraphic.Top + .LblGraphic.Height
                            .LblTest.Text = "hPa"
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp, LineLenghtY)

                            ' set the pen for graphic
                            SingleTemp = .PicLeft
                            LineLenghtY = .PicTop
                            GridPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                            For LenghtLoc = 0 To MaxPress
                                .LblTest.Text = CType((MaxPress - LenghtLoc), String)
                                LineLenghtY = .PicTop + LenghtLoc * .StepY
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp - .LblTest.Width, LineLenghtY - .LblTest.Height / 2)

                                If Not (LenghtLoc = 0) And Not (LenghtLoc = MaxPress) Then
                                    graDiag.DrawLine(GridPen, 0, LineLenghtY - .PicTop, .PicWidth, LineLenghtY - .PicTop)
                                End If
                            Next LenghtLoc

                            GridPen.Color = Color.Black
                            ' The black horizontal line marks the lower pressure limit. For
                            ' example, MaxPress 20, MaxPressMinus 4 and StepY 10 put it at bitmap
                            ' y = 10 * (20 - 4) = 160.
                            graDiag.DrawLine(GridPen, 0, .StepY * (MaxPress - MaxPressMinus), .PicWidth, .StepY * (MaxPress - MaxPressMinus))

                            '--------------------------------------------------------------------------
                            '--- draw seconds on the x axes
                            SingleTemp = .PicLeft
                            LineLenghtY = .PicTop + .PicHeight
                            Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                            .LblTest.Text = "sec."
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp, LineLenghtY)
                            Brush.Color = Color.Black
                            .LblTest.Text = "min."
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp + .PicWidth - .LblTest.Width, LineLenghtY)


                            ' Labels go only on even columns. i = 4, 6 and 8 give -60, -40 and -20
                            ' in red, matching the red "sec." caption. i = 10 gives "0". i = 12,
                            ' 14 and 16 give 20, 40 and 60 in black, matching "min.".
                            For i = 1 To 19

                                SingleTemp = .PicLeft + i * .StepX

                                If i < 10 And i >= 4 And i Mod 2 = 0 Then
                                    .LblTest.Text = CStr(-(10 - i) * 10)
                                    Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp - .LblTest.Width / 2, LineLenghtY)
                                ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                                    .LblTest.Text = CStr((i - 10) * 10)
                                    Brush.Color = Color.Black
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp - .LblTest.Width / 2, LineLenghtY)
                                ElseIf i = 10 Then
                                    .LblTest.Text = "0"
                                    Brush.Color = Color.Black
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp - .LblTest.Width / 2, LineLenghtY)
                                End If

                                ' Pen color
                                If i = 10 Then           'draw the zero x-line black
                                    GridPen.Color = Color.Black
                                Else
                                    GridPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                                End If

                                ' Each vertical line is drawn at bitmap x = i * StepX, and the
                                ' centre column uses the black pen chosen just above.
                                graDiag.DrawLine(GridPen, SingleTemp - .PicLeft, 0, SingleTemp - .PicLeft, .PicHeight)
                            Next i

                            ' Both horizontal bitmap references are set to the same PicAux4 image.
                            .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                            .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                        Case 4
                            .StepX = .PicWidth / 14
                            ' Twelve rows leave 11 inner horizontal lines, and 14 columns give the
                            ' vertical grid.
                            .StepY = .PicHeight / 12

                            '--------------------------------------------------------------------------
                            '--- draw lines
                            SingleTemp = .PicLeft
                            LineLenghtY = .PicTop

                            ' Rows are counted up from the bottom edge. Odd rows are labelled i -
                            ' 6, that is -5, -3, -1, 1, 3 and 5. Row 6, the zero level, has no
                            ' label but gets a red line.
                            For i = 1 To 11

                                LineLenghtY = (.PicTop + .PicHeight) - (i * .StepY)

                                If i Mod 2 = 1 Then
                                    .LblTest.Text = CStr(i - 6.0)
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp - .LblTest.Width, LineLenghtY - .LblTest.Height / 2)
                                End If

                                If i = 6 Then
                                    GridPen.Color = ColorTranslator.FromOle(COLOR_RED)
                                Else
                                    GridPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                                End If
                                graDiag.DrawLine(GridPen, 0, LineLenghtY - .PicTop, .PicWidth, LineLenghtY - .PicTop)
                            Next i

                            '--------------------------------------------------------------------------
                            '--- draw seconds on the x axes
                            SingleTemp = .PicLeft
                            LineLenghtY = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .LblTest.Text = "sec."
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp + .PicWidth - .LblTest.Width, LineLenghtY)
                            GridPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                            ' calculate lines x value
                            For i = 0 To 14

                                ' Even columns below 14 are labelled i * 5, giving 0, 10, 20 and
                                ' so on up to 60 at i = 12. Vertical lines are drawn only for i =
                                ' 1 to 12, so the left edge and the last two columns stay unlined.
                                SingleTemp = .PicLeft + i * .StepX

                                If i < 14 And i Mod 2 = 0 Then
                                    .LblTest.Text = CStr(i * 5)
                                    .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, SingleTemp - .LblTest.Width / 2, LineLenghtY)
                                End If

                                If i <> 0 And i < 13 Then
                                    graDiag.DrawLine(GridPen, SingleTemp - .PicLeft, 0, SingleTemp - .PicLeft, .PicHeight)
                                End If
                            Next i

                            .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        Case Else
                    End Select

                    ' For every curve that gets this far, the bitmap selection is reset and the
                    ' auxiliary pictures and PnlAux2 are hidden, so only the canvas and panel stay
                    ' visible.
                    .SelectedBitmapIndex = 0
                    .PicAux1.Visible = False
                    .PicAux2.Visible = False
                    .PicAux3.Visible = False
                    .PicAux4.Visible = False
                    .PicAux5.Visible = False

                    .PnlAux2.Visible = False

                    ' The canvas is invalidated so it repaints with the modified image, and the
                    ' bitmap Graphics is released afterwards.
                    .PicDrawCanvas.Invalidate()
                    graDiag.Dispose()
                Else
                    GoTo NoImage
                End If
            End With
            ''---------------------------------------------------------------------------------------------------------
NoImage:
        Catch ex As System.Exception
            ' Drawing errors are swallowed. They are reported only when Debugvar is set, so a
            ' failed redraw can leave a partly drawn graphic.
            If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "Trend200.vb")
        Finally
            GridPen.Dispose()
        End Try
    End Sub

End Class
