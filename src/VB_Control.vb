' ***************************************************************
' * Classes to control medical devices                          *
' * -------------------------------------------------           *
' * File     : VB_Control.vb                                    *
' * Version  : 1                                                *
' * Date     : 21.11.07                                         *
' ***************************************************************

Option Strict Off
Option Explicit On

Imports TRENDtools.Internationalization

Partial Public Class Viva2
  Inherits ObdeRa.MonoLevel

  ''' <summary>
  ''' Now is read once for all fields, and the date fields go out before the time fields, which go from
  ''' seconds up to hours.
  ''' </summary>
  Public Overrides Function WriteDateTimeNow() As Object
    ' Day, month and weekday are sent as they come from the date, but the year is cut to two
    ' digits, so 2024 goes out as 24. Weekday uses the default Sunday start, so Sunday is 1 and
    ' Saturday is 7.
    Dim dtNow As Date = Now
    prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(dtNow)))
    prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Month(dtNow)))
    prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(dtNow) Mod 100))
    prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Weekday(dtNow)))

    prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(Second(dtNow)))
    prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(dtNow)))
    prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(dtNow)))
  End Function

  ''' <summary>
  ''' Redraws the settings diagram for the curve chosen by SelectedCurveIndex. Axis labels go onto
  ''' the panel's Graphics in panel coordinates, and grid lines go onto the canvas image in image
  ''' coordinates. LblTest's text and size are used to place each label string.
  ''' </summary>
  Public Overrides Sub UpdateSettingsGraphicDisplay()
    Dim i As Integer
    Dim AxisMaxPressure As Integer
    Dim CanvasGraphics As System.Drawing.Graphics
    Dim ScaleY As Integer
    Dim PosX As Single
    Dim PosY As Single
    Dim ImgFont As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8, FontStyle.Regular)
    Dim penBack As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND))

    Try

      ImgFont.Dispose()
      ImgFont = FontNormal

      With prFrmSettings
        Select Case .SelectedCurveIndex
          Case 1
            .LblGraphic.Text = .LblPressure.Text
          Case 2
            .LblGraphic.Text = .LblRespiration.Text
          Case 3
            .LblGraphic.Text = .LblSoftstart.Text
          Case 4
            .LblGraphic.Text = .LblMaskAlarm.Text
        End Select

        ' With no canvas image, only the caption is updated. The Finally block still runs, and
        ' CanvasGraphics is then still Nothing.
        If .PicDrawCanvas.Image Is Nothing Then
          Exit Sub
        End If

        CanvasGraphics = System.Drawing.Graphics.FromImage(.PicDrawCanvas.Image)

        ' The form keeps one panel Graphics at a time, so the previous one is disposed before a
        ' new one is created and the panel is cleared.
        If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
        .GraPnlGraphic = .PnlGraphic.CreateGraphics
        .GraPnlGraphic.Clear(System.Drawing.ColorTranslator.FromOle(COLOR_PANEL))

        CanvasGraphics.Clear(System.Drawing.ColorTranslator.FromOle(COLOR_DIAGRAMM))

        ' The axis top is the maximum of the pressure parameter for the current mode, divided by
        ' its Convert factor and stored as an Integer. For example, Max 200 with Convert 10 gives
        ' 20. A mode other than 0, 1 or 2 leaves it at 0.
        If DevicePara(ParaNames.Mode).Value = 0 Then
          AxisMaxPressure = DevicePara(ParaNames.PressCPAP).Max / DevicePara(ParaNames.PressCPAP).Convert
        ElseIf DevicePara(ParaNames.Mode).Value = 1 Then
          AxisMaxPressure = DevicePara(ParaNames.StartPress).Max / DevicePara(ParaNames.StartPress).Convert
        ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
          AxisMaxPressure = DevicePara(ParaNames.PressFlex).Max / DevicePara(ParaNames.PressFlex).Convert
        End If

        ' A maximum divisible by 5 gives 5; any other value gives 3. For example, 20 gives 5 and
        ' 18 gives 3.
        If (AxisMaxPressure Mod 5) = 0 Then
          ScaleY = 5
        ElseIf (AxisMaxPressure Mod 3) = 0 Then
          ScaleY = 3
        Else
          ScaleY = 3
        End If

        Select Case .SelectedCurveIndex
          Case 1
            ' The pressure curve splits the width into six columns.
            .StepX = .PicWidth / 6
            ' There is one row per unit, so a height of 200 with AxisMaxPressure 20 gives StepY 10.
            .StepY = (.PicHeight) / AxisMaxPressure
            ' The unit caption goes at the left edge, just below the graphic's title label.
            PosX = 0
            PosY = .LblGraphic.Top + .LblGraphic.Height

            .LblTest.Text = "hPa"

            Brush.Color = Color.Black
            .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX, PosY)

            ' Y labels are right-aligned against the canvas's left edge by subtracting the label
            ' width.
            PosX = .PicLeft
            PosY = .PicTop

            penBack.Color = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

            ' Labels count down from AxisMaxPressure at the top to 0 at the bottom. The canvas uses image
            ' coordinates, so PicTop is subtracted. The top and bottom rows get no grid line.
            For i = 0 To AxisMaxPressure
              .LblTest.Text = CStr(AxisMaxPressure - i)
              PosY = .PicTop + (i * .StepY)
              .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX - .LblTest.Width, PosY - (.LblTest.Height / 2))
              If i <> 0 And i <> AxisMaxPressure Then
                CanvasGraphics.DrawLine(penBack, 0, PosY - .PicTop, .PicWidth, PosY - .PicTop)
              End If
            Next

            ' Mode 0 sets one vertical marker bitmap; other modes set three, all from PicAux1's
            ' image.
            If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
              .VerBitmap1 = .PicAux1.Image
            Else
              .VerBitmap1 = .PicAux1.Image
              .VerBitmap2 = .PicAux1.Image
              .VerBitmap3 = .PicAux1.Image
            End If
          Case 2

          Case 3
            ' The time axis has twenty columns, with column 10 as the zero point.
            .StepX = .PicWidth / 20
            .StepY = (.PicHeight) / AxisMaxPressure
            PosX = 0
            PosY = .LblGraphic.Top + .LblGraphic.Height

            .LblTest.Text = "hPa"

            Brush.Color = Color.Black
            .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX, PosY)

            PosX = .PicLeft
            PosY = .PicTop

            penBack.Color = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

            For i = 0 To AxisMaxPressure
              .LblTest.Text = CStr(AxisMaxPressure - i)
              PosY = .PicTop + (i * .StepY)
              .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX - .LblTest.Width, PosY - (.LblTest.Height / 2))
              If i <> 0 And i <> AxisMaxPressure Then
                CanvasGraphics.DrawLine(penBack, 0, PosY - .PicTop, .PicWidth, PosY - .PicTop)
              End If
            Next

            ' X labels sit just below the canvas bottom, with the red "sec." caption at the left
            ' and the black "min." caption at the right.
            PosX = .PicLeft
            PosY = .PicTop + .PicHeight

            Brush.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            .LblTest.Text = "sec."
            .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX, PosY)

            Brush.Color = Color.Black
            .LblTest.Text = "min."
            .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX + .PicWidth - .LblTest.Width, PosY)

            For i = 1 To 19
              PosX = .PicLeft + (i * .StepX)

              ' Red labels on the left and black labels on the right are (i - 10) * 10. For
              ' example, i = 4, 6 and 8 give -60, -40 and -20, and i = 12, 14 and 16 give 20, 40
              ' and 60. Odd columns get no label.
              If i < 10 And i >= 4 And ((i Mod 2) = 0) Then
                .LblTest.Text = CStr((-10 + i) * 10)
                Brush.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX - .LblTest.Width / 2, PosY)
              ElseIf i > 10 And i <= 16 And ((i Mod 2) = 0) Then
                .LblTest.Text = CStr((-10 + i) * 10)
                Brush.Color = Color.Black
                .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX - .LblTest.Width / 2, PosY)
              ElseIf i = 10 Then
                .LblTest.Text = "0"
                Brush.Color = Color.Black
                .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX - .LblTest.Width / 2, PosY)
              End If

              ' Every inner column 1 to 19 gets a vertical line. The zero column is drawn black so
              ' it stands out from the others.
              If i = 10 Then
                penBack.Color = Color.Black
              Else
                penBack.Color = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
              End If
              CanvasGraphics.DrawLine(penBack, PosX - .PicLeft, 0, PosX - .PicLeft, .PicHeight)
            Next

            .HorBitmap1 = .PicAux4.Image
            .HorBitmap2 = .PicAux4.Image
            .VerBitmap1 = .PicAux1.Image

          Case 4
            ' The mask-alarm diagram uses 14 columns and 10 rows.
            .StepX = .PicWidth / 14
            .StepY = .PicHeight / 10
            PosX = .PicLeft
            PosY = .PicTop

            For i = 1 To 9
              ' Rows are counted up from the bottom. Odd rows are labelled i - 5, giving -4, -2,
              ' 0, 2 and 4, and the middle row (i = 5, value 0) is drawn red.
              PosY = (.PicTop + .PicHeight) - (i * .StepY)
              If i Mod 2 = 1 Then
                .LblTest.Text = CStr(i - 5.0)
                .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX - .LblTest.Width, PosY - (.LblTest.Height / 2))
              End If
              If i = 5 Then
                penBack.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
              Else
                penBack.Color = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
              End If
              CanvasGraphics.DrawLine(penBack, 0, PosY - .PicTop, .PicWidth, PosY - .PicTop)
            Next

            PosX = .PicLeft
            PosY = .PicTop + .PicHeight

            Brush.Color = Color.Black
            .LblTest.Text = "sec."
            .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX + .PicWidth - .LblTest.Width, PosY)

            penBack.Color = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
            For i = 0 To 14
              PosX = .PicLeft + (i * .StepX)

              ' Even columns below 14 are labelled i * 5, giving 0, 10 and so on up to 60 at i =
              ' 12. Vertical lines are drawn only for columns 1 to 12, so columns 13 and 14 have
              ' none.
              If i < 14 And ((i Mod 2) = 0) Then
                .LblTest.Text = CStr(i * 5)
                .GraPnlGraphic.DrawString(.LblTest.Text, ImgFont, Brush, PosX - .LblTest.Width / 2, PosY)
              End If
              If i <> 0 And i < 13 Then
                CanvasGraphics.DrawLine(penBack, PosX - .PicLeft, 0, PosX - .PicLeft, .PicHeight)
              End If
            Next

            .HorBitmap1 = .PicAux4.Image
            .VerBitmap1 = .PicAux1.Image
        End Select

        ' After drawing, the bitmap selection is reset and every auxiliary picture and panel is
        ' hidden. The canvas is then invalidated so the new grid is repainted.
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
      ' Errors are reported only when Debugvar is set; otherwise the drawing stops silently.
      If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "AutoCPAP.vb")
    Finally
      ' The pen and canvas Graphics are released on every exit path. The panel Graphics stays on
      ' the form until the next call replaces it.
      penBack.Dispose()
      If CanvasGraphics IsNot Nothing Then CanvasGraphics.Dispose()
    End Try

  End Sub
End Class

''' <summary>
''' A device class built on the VETHAuto base, with its own constructor and counter view.
''' </summary>
Public Class Viva4Auto
  Inherits ObdeRa.VETHAuto
  ''' <summary>
  ''' Parameter structures are defined before patient structures when the object is built.
  ''' </summary>
  Sub New()
    DefStructPara()
    DefStructPatient()
  End Sub

  ''' <summary>
  ''' The passed form is not used; the counters form is built by designCountersFormOfPritelix.
  ''' </summary>
  Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters) As Object
    Me.designCountersFormOfPritelix()
  End Function
End Class

''' <summary>
''' Built the same way as Viva4Auto, but on the VETHFLEX base.
''' </summary>
Public Class Viva4Flex
  Inherits ObdeRa.VETHFLEX

  Sub New()
    DefStructPara()
    DefStructPatient()
  End Sub

  Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters) As Object
    Me.designCountersFormOfPritelix()
  End Function
End Class
