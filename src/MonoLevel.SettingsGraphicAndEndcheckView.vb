' Draws the settings chart for the selected curve and lays out and reads the end-check dialog. It
' also queries whether therapy is running and switches the turbine off through the device's
' parameter send path. For the chart, axis labels are painted straight onto the panel around the
' canvas, and grid lines go into the canvas bitmap at canvas-relative coordinates. Captions are
' measured by setting a hidden test label's text and reading its width and height. The end-check
' dialog sizes itself from the main form, fills its checkboxes through EndcheckUpdateDisplayData,
' and then copies each checkbox state into EndcheckOptions.
Imports ObdeRa.devicelog
Imports System.Threading
Imports System.Text


Partial Public Class MonoLevel
    Inherits Device

    ''' <summary>
    ''' Rebuilds the chart for prFrmSettings.SelectedCurveIndex (1 to 4). It sets the chart title
    ''' from the matching label, clears the panel and the canvas bitmap, and draws scale labels and
    ''' grid lines for that curve. The StepX and StepY values it stores on the form define the grid
    ''' spacing. Errors are only reported when Debugvar is set. The pen and the bitmap Graphics are
    ''' released in Finally on every path.
    ''' </summary>
    Public Overridable Sub UpdateSettingsGraphicDisplay()
        Dim BitmapAux As Bitmap
        Dim GR_Pic As Graphics = Nothing
        Dim i As Integer
        Dim pointY As Single
        Dim pointX As Single
        Dim curveIndex As Integer
        Dim FormFont As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim PenBackground As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim step1 As Integer
        Dim PresSteg As Integer
        Dim PresMin As Integer
        Dim bounds As Rectangle


        Try

            ' Font Parameter setzen
            FormFont.Dispose()
            ' From here on the shared FontNormal is used for all labels, so the Finally block does
            ' not dispose it.
            FormFont = FontNormal
            ' Screen Variablen setzen
            With prFrmSettings
                curveIndex = .SelectedCurveIndex
                ' Segmentbeschriftung 
                Select Case curveIndex
                    Case 1 ' Pressure
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2 ' Respiration
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3 ' Softstart
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4 ' Maskalarm
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select
                ' If bitmap not available exit function
                If .PicDrawCanvas.Image Is Nothing Then
                    ' With no canvas image there is nothing to draw into. The Finally block still
                    ' runs and disposes the pen.
                    Exit Sub
                End If
                GR_Pic = Graphics.FromImage(.PicDrawCanvas.Image)
                ' Picturbox löschen
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                ' The previous panel Graphics is released before a new one is created, so repeated
                ' calls do not keep old handles alive.
                .GraPnlGraphic = .PnlGraphic.CreateGraphics ' Echtzeitkurvenpanel
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                ' Bitmap löschen
                GR_Pic.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' Go through the four different views, either: Druck, Atemzugfrequenz, Softstart, Maskenalarm 
                PresSteg = CInt(Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Max / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert)
                ' 15, 14, 13
                If PresSteg Mod 5 = 0 Then
                    step1 = 5
                ElseIf PresSteg Mod 3 = 0 Then
                    step1 = 3
                Else
                    step1 = 3
                End If
                ' Pressure limits are the parameter's raw Max and Min divided by its Convert
                ' factor. For example, Max 200, Min 40 and Convert 10 give PresSteg 20 and PresMin
                ' 4. This yields one scale line per displayed hPa unit.
                PresMin = CInt(Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Min / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert)
                ' Vorsicht wenn hier geändert darf, unten auch dasselbe einstellen !!!
                Select Case curveIndex
                    Case 1 ' Pressure
                        ' Each hPa unit gets an equal share of the canvas height. With PicHeight
                        ' 200 and PresSteg 20, StepY is 10 pixels.
                        .StepY = .PicHeight / PresSteg
                        .StepX = .PicWidth / 6
                        PointX = 0
                        PointY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX, PointY)
                        PointX = .PicLeft
                        PointY = .PicTop
                        PenBackground.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Labels run from PresSteg at the top down to 0 at the bottom. Each label
                        ' is centred vertically on its row and right-aligned against PicLeft by
                        ' subtracting the measured label width.
                        For i = 0 To PresSteg
                            .LblTest.Text = CStr(PresSteg - i)
                            PointY = .PicTop + (i * .StepY)
                            .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX - .LblTest.Width, PointY - (.LblTest.Height / 2))
                            ' The top and bottom rows coincide with the canvas edges, so only the
                            ' inner rows get a grid line. Bitmap coordinates subtract PicTop
                            ' because the labels are placed in panel coordinates.
                            If i <> 0 And i <> PresSteg Then
                                GR_Pic.DrawLine(PenBackground, 0, PointY - .PicTop, .PicWidth, PointY - .PicTop)
                            End If
                        Next i
                        ' Picturbox in Bitmap übertragen !
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                    Case 2
                    Case 3
                        .StepY = .PicHeight / PresSteg
                        .StepX = .PicWidth / 20
                        PointX = 0
                        PointY = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX, PointY)
                        PointX = .PicLeft
                        PointY = .PicTop
                        PenBackground.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To PresSteg
                            .LblTest.Text = CStr(PresSteg - i)
                            PointY = .PicTop + (i * .StepY)
                            .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX - .LblTest.Width, PointY - (.LblTest.Height / 2))
                            If i <> 0 And i <> PresSteg Then
                                GR_Pic.DrawLine(PenBackground, 0, PointY - .PicTop, .PicWidth, PointY - .PicTop)
                            End If
                        Next i
                        PenBackground.Color = Color.Black
                        ' Marks the minimum pressure in black. Row i carries the label PresSteg -
                        ' i, so the value PresMin lies at row PresSteg - PresMin. With PresSteg 20
                        ' and PresMin 4, the line is drawn at 16 * StepY, on the row labelled 4.
                        GR_Pic.DrawLine(PenBackground, 0, .StepY * (PresSteg - PresMin), .PicWidth, .StepY * (PresSteg - PresMin))
                        ' Druck als Gerade darstellen zwischen Maximum und Minimum
                        PointX = .PicLeft   ' X-Startkoordinate mit LeftBorder
                        PointY = .PicTop + .PicHeight
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)       ' Schriftfarbe auf Rot setzen
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX, PointY)
                        Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX + .PicWidth - .LblTest.Width, PointY)
                        ' The time axis has 20 columns and draws the 19 inner divisions. Column 10
                        ' is the zero point and is drawn with a black line; the other columns use
                        ' COLOR_FONT.
                        For i = 1 To 19
                            PointX = .PicLeft + (i * .StepX) ' X-Startkoordinate mit LeftBorder
                            ' Even columns 4, 6 and 8 get red labels -60, -40 and -20, matching
                            ' the red "sec." caption on the left. Even columns 12, 14 and 16 get
                            ' black labels 20, 40 and 60, matching the black "min." caption on the
                            ' right.
                            If i < 10 And i >= 4 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr((-(10 - i)) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX - .LblTest.Width / 2, PointY)
                            ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr((i - 10) * 10)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX - .LblTest.Width / 2, PointY)
                            ElseIf i = 10 Then
                                ' Atemzugzeit 0
                                .LblTest.Text = "0"
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX - .LblTest.Width / 2, PointY)
                            End If
                            If i = 10 Then
                                PenBackground.Color = Color.Black
                            Else
                                PenBackground.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            GR_Pic.DrawLine(PenBackground, PointX - .PicLeft, 0, PointX - .PicLeft, .PicHeight)
                        Next i
                        ' Picturbox in Bitmap übertragen !
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                    Case 4
                        ' This view uses a fixed grid: 14 columns for time and 12 rows for a
                        ' symmetric scale around zero. It does not depend on the pressure
                        ' parameter.
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 12
                        PointX = .PicLeft   ' X-Startkoordinate mit LeftBorder
                        PointY = .PicTop
                        For i = 1 To 11
                            ' Rows count upward from the bottom edge. With PicHeight 240, StepY is
                            ' 20, so row 1 lies 20 pixels above the bottom.
                            PointY = .PicTop + .PicHeight - (i * .StepY)  ' Y-Startkoordinate mit TopBorder
                            If i Mod 2 = 1 Then
                                ' Odd rows are labelled i - 6, which gives -5, -3, -1, 1, 3 and 5
                                ' from bottom to top.
                                .LblTest.Text = CStr(i - 6)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX - .LblTest.Width, PointY - .LblTest.Height / 2)
                            End If
                            ' Row 6 is the zero level, which has no label, and is highlighted with
                            ' a red line.
                            If i = 6 Then
                                PenBackground.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                PenBackground.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            GR_Pic.DrawLine(PenBackground, 0, PointY - .PicTop, .PicWidth, PointY - .PicTop)
                        Next i
                        PointX = .PicLeft
                        PointY = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX + .PicWidth - .LblTest.Width, PointY)
                        PenBackground.Color = ColorTranslator.FromOle(COLOR_FONT)
                        For i = 0 To 14
                            PointX = .PicLeft + (i * .StepX)  ' X-Startkoordinate mit LeftBorder
                            ' Every second column is labelled with i * 5, giving 0, 10 and so on
                            ' up to 60. Column 14 is skipped because the "sec." caption sits at
                            ' the right end.
                            If i < 14 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(i * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FormFont, Brush, PointX - .LblTest.Width / 2, PointY)
                            End If
                            ' Vertical grid lines are drawn for columns 1 through 12 only, so the
                            ' first column and the last two stay open.
                            If i <> 0 And i < 13 Then
                                GR_Pic.DrawLine(PenBackground, PointX - .PicLeft, 0, PointX - .PicLeft, .PicHeight)
                            End If
                        Next i
                        ' Picturbox in Bitmap übertragen !
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                End Select
                ' Resets the bitmap selection and hides the auxiliary pictures and panel, so only
                ' the freshly drawn canvas stays visible.
                .SelectedBitmapIndex = 0
                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False
                ' Zeichenbereich neu zeichnen lassen
                .PicDrawCanvas.Invalidate()
            End With
        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "MonoLevel.vb")
            End If
        Finally
            ' The pen was created in this method and is always disposed here. The Graphics is
            ' disposed only when the method got far enough to create it.
            PenBackground.Dispose()
            If GR_Pic IsNot Nothing Then GR_Pic.Dispose()
        End Try

    End Sub


#Region "EndCheck.frm"
    'Windows Dimension Klasse
    Public Overridable Sub DesignViewEndcheck()

        Try
            ' Sizes the dialog to 80% of the main form's width and 70% of its height, centred
            ' within it. Every spacing value below comes from Gap, which is 10% of the dialog
            ' height. For example, a main form 800 pixels high gives a dialog 560 pixels high and
            ' a Gap of 56.
            With PRFrmEndcheck
                'Höhe und Breite des Fensters
                .Height = CInt(PRFrmMain.Height * 0.7)
                .Width = CInt(PRFrmMain.Width * 0.8)

                .Left = CInt((PRFrmMain.Width - .Width) / 2)
                .Top = CInt((PRFrmMain.Height - .Height) / 2)

                'Abstand
                Dim Gap As Integer = CInt(0.1 * .Height)

                'Panels 
                'BasePanel --------------------------------------------------  
                With .PnlBase
                    .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = PRFrmMain.BackColor
                    .Top = 0
                    .Left = 0
                    .Height = prFrmEndcheck.Height
                    .Width = prFrmEndcheck.Width
                End With

                'Headline ---------------------------------------------------
                With .PnlHeadline
                    .BorderStyle = BorderStyle.None
                    .Top = CInt(0.5 * Gap)
                    .Left = Gap
                    .BackColor = PRFrmMain.BackColor
                End With

                With .LblHeadline
                    .BackColor = PRFrmMain.BackColor
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .Top = 0
                    .Left = 0
                    .AutoSize = True
                    ' The headline panel is shrunk to the auto-sized label on the next lines, so
                    ' the label must get its text first.
                    .Text = PRFrmMain.ServiceLng(47)
                End With
                .PnlHeadline.Width = .LblHeadline.Width
                .PnlHeadline.Height = .LblHeadline.Height

                'Items ------------------------------------------------------------------------
                Dim heightItem As Integer
                Dim widthItem As Integer

                With .PnlItems
                    .BackColor = PRFrmMain.BackColor
                    .BorderStyle = BorderStyle.Fixed3D
                    .Top = CInt(1.5 * Gap)
                    .Left = Gap
                    .Width = prFrmEndcheck.Width - (2 * Gap)
                    .Height = prFrmEndcheck.Height - (3 * Gap)
                    ' Six and a half row heights fit into the items panel: five normal rows plus
                    ' the intro row at 1.5 times the height. With Gap 56, the panel height is 560
                    ' - 168 = 392, so heightItem = 392 / 6.5 - 11.2, which rounds to 49.
                    heightItem = CInt(.Height / 6.5 - (0.2 * Gap))
                    widthItem = .Width - Gap
                End With

                'FirmwareInfo -----------------------------------------------------------------
                With .PnlFactory
                    .Height = heightItem
                    .Width = widthItem
                    .Top = CInt(0.17 * Gap)
                    .Left = CInt(0.5 * Gap)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                Dim long1 As Integer
                ' long1 tracks the widest checkbox caption, measured on the test label. All
                ' checkboxes later get this common width.
                .Lbltest.Text = PRFrmMain.ServiceLng(8)
                long1 = .Lbltest.Width

                With .ChkFactory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = CInt((heightItem - .Height) / 2)
                    .Left = CInt(0.2 * Gap)
                    .Text = PRFrmMain.ServiceLng(8)
                End With

                'Memory -----------------------------------------------------------------------
                With .PnlMemory
                    .Height = heightItem
                    .Width = widthItem
                    ' Row n sits at 0.17 * Gap * n + heightItem * (n - 1), so rows are separated
                    ' by about 0.17 * Gap. With Gap 56 and heightItem 49, this row starts at about
                    ' 68.
                    .Top = CInt(0.17 * Gap * 2 + heightItem)
                    .Left = CInt(0.5 * Gap)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.MnuLng(13)
                If long1 < .Lbltest.Width Then long1 = .Lbltest.Width
                With .ChkMemory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = CInt((heightItem - .Height) / 2)
                    .Left = CInt(0.2 * Gap)
                    .Text = PRFrmMain.MnuLng(13)
                End With

                'Counter ----------------------------------------------------------------------
                With .PnlCounter
                    .Height = heightItem
                    .Width = widthItem
                    .Top = CInt(0.17 * Gap * 3 + heightItem * 2)
                    .Left = CInt(0.5 * Gap)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.IniLng(48)
                If long1 < .Lbltest.Width Then long1 = .Lbltest.Width
                With .ChkCounter
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = CInt((heightItem - .Height) / 2)
                    .Left = CInt(0.2 * Gap)
                    .Text = PRFrmMain.IniLng(48)
                End With

                'Language ---------------------------------------------------------------------
                With .PnlLanguage
                    .Height = heightItem
                    .Width = widthItem
                    .Top = CInt(0.17 * Gap * 4 + heightItem * 3)
                    .Left = CInt(0.5 * Gap)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.DeviceLng(10)
                If long1 < .Lbltest.Width Then long1 = .Lbltest.Width
                With .ChkLanguage
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = CInt((heightItem - .Height) / 2)
                    .Left = CInt(0.2 * Gap)
                    .Text = PRFrmMain.DeviceLng(10)
                End With
                ' A fixed, space-padded caption is measured to give one common width for the combo
                ' boxes and text fields in the right-hand column.
                .Lbltest.Text = "QUATENO GMBH        "
                With .CboLanguage
                    .Top = CInt((heightItem - .Height) / 2)
                    .Width = prFrmEndcheck.Lbltest.Width
                    .Left = CInt(widthItem - (0.2 * Gap) - .Width)
                End With

                'Serial ----------------------------------------------------------------------
                With .PnlSerial
                    .Height = heightItem
                    .Width = widthItem
                    .Top = CInt(0.17 * Gap * 5 + heightItem * 4)
                    .Left = CInt(0.5 * Gap)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = (PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") ")
                If long1 < .Lbltest.Width Then long1 = .Lbltest.Width

                With .ChkSerial
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = CInt((heightItem - .Height) / 2)
                    .Left = CInt(0.2 * Gap)
                    .Text = (PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") ")
                End With

                ' The two serial fields copy the combo's height and width and are centred
                ' vertically in their row. The second field is right-aligned first, because the
                ' first field's position is derived from it.
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = CInt((heightItem - .TxtSerial1.Height) / 2)
                .TxtSerial2.Top = CInt((heightItem - .TxtSerial2.Height) / 2)
                .LblSeparate.Top = CInt((heightItem - .LblSeparate.Height) / 2)
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                .TxtSerial2.Left = CInt(widthItem - (0.2 * Gap) - .TxtSerial2.Width)
                .TxtSerial1.Left = CInt(.TxtSerial2.Left - (0.3 * Gap) - .TxtSerial1.Width)
                ' Centres the separator label in the 0.3 * Gap space between the two serial
                ' fields.
                .LblSeparate.Left = CInt(.TxtSerial2.Left - ((.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2) - (.LblSeparate.Width / 2))
                .LblSeparate.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                'Intro ----------------------------------------------------------------------
                With .PnlIntro
                    ' The intro row is 1.5 rows tall so it can hold two controls stacked in its
                    ' upper and lower halves.
                    .Height = CInt(heightItem * 1.5)
                    .Width = widthItem
                    .Top = CInt(0.17 * Gap * 6 + heightItem * 5)
                    .Left = CInt(0.5 * Gap)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.DeviceLng(17)
                If long1 < .Lbltest.Width Then long1 = .Lbltest.Width

                With .ChkIntro
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = CInt((heightItem * 1.5 - .Height) / 2)
                    .Left = CInt(0.2 * Gap)
                    .Text = PRFrmMain.DeviceLng(17)
                End With

                With .CboIntroText
                    ' The intro combo is placed so that two control heights are centred in the
                    ' row. The combo and TxtIntro1 share the upper slot, and TxtIntro2 starts at
                    ' the middle of the row.
                    .Top = CInt((heightItem * 1.5 - (.Height * 2)) / 2)
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = CInt(widthItem - (0.2 * Gap) - .Width)
                End With

                With .TxtIntro1
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = CInt((heightItem * 1.5 - (prFrmEndcheck.CboIntroText.Height * 2)) / 2)
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With

                With .TxtIntro2
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = CInt((heightItem * 1.5) / 2)
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With

                'option settings for the check boxes
                .ChkFactory.Width = CInt(long1 + 0.3 * Gap)
                ' Every checkbox gets the same width, the widest caption plus 0.3 * Gap. This only
                ' works after all six captions have been measured above.
                .ChkMemory.Width = CInt(long1 + 0.3 * Gap)
                .ChkCounter.Width = CInt(long1 + 0.3 * Gap)
                .ChkLanguage.Width = CInt(long1 + 0.3 * Gap)
                .ChkSerial.Width = CInt(long1 + 0.3 * Gap)
                .ChkIntro.Width = CInt(long1 + 0.3 * Gap)

                'text inside the item panels
                .Lbltest.Text = PRFrmMain.MnuLng(2)
                ' long1 is reused here for the wider of the two button captions. The buttons are
                ' made three times that width.
                long1 = .Lbltest.Width
                .Lbltest.Text = PRFrmMain.BtnLng(0)
                If long1 < .Lbltest.Width Then long1 = .Lbltest.Width

                'Option settings for the buttons
                .BtnClose.Width = (3 * long1)
                .BtnSend.Width = (3 * long1)

                'Height of the buttons
                If ((0.5 * Gap) > prFrmEndcheck.CboLanguage.Height) Then
                    ' Buttons are at least as tall as the language combo, and taller when half a
                    ' Gap is larger.
                    .BtnClose.Height = CInt(0.5 * Gap)
                    .BtnSend.Height = CInt(0.5 * Gap)
                Else
                    .BtnClose.Height = .CboLanguage.Height
                    .BtnSend.Height = .CboLanguage.Height
                End If

                'text inside the buttons

                .BtnClose.Text = PRFrmMain.MnuLng(2)
                .BtnSend.Text = PRFrmMain.BtnLng(0)
                ' Places the two buttons on either side of the dialog's horizontal centre, each
                ' 0.2 * Gap away from it.
                .BtnClose.Left = CInt((.Width / 2) - .BtnClose.Width - (0.2 * Gap))
                .BtnSend.Left = CInt((.Width / 2) + (0.2 * Gap))

                'setting the chechboxe values
                EndcheckUpdateDisplayData()

                'Store Check/Uncheck values in public variable
                If .ChkFactory.Checked Then
                    ' EndcheckUpdateDisplayData has just set the checkboxes, so this block must
                    ' follow it. Otherwise EndcheckOptions would mirror stale states.
                    .EndcheckOptions(EndcheckSteps.Para) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Para) = False
                End If

                If .ChkMemory.Checked Then
                    .EndcheckOptions(EndcheckSteps.Memory) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Memory) = False
                End If

                If .ChkCounter.Checked Then
                    .EndcheckOptions(EndcheckSteps.TimeCounters) = True
                Else
                    .EndcheckOptions(EndcheckSteps.TimeCounters) = False
                End If

                If .ChkLanguage.Checked Then
                    .EndcheckOptions(EndcheckSteps.Language) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Language) = False
                End If

                If .ChkSerial.Checked Then
                    .EndcheckOptions(EndcheckSteps.SerialNumber) = True
                Else
                    .EndcheckOptions(EndcheckSteps.SerialNumber) = False
                End If

                If .ChkIntro.Checked Then
                    .EndcheckOptions(EndcheckSteps.IntroText) = True
                Else
                    .EndcheckOptions(EndcheckSteps.IntroText) = False
                End If

                .PnlBase.Visible = True
                ' This flag is only reached when the whole layout succeeded. An exception above
                ' leaves it unchanged.
                .IsInitialized = True
            End With
        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("DesignViewEndcheck, " & ex.ToString, "MonoLevel.vb")
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Returns 1 when therapy is running and 0 when it is not. It returns 2 when the realtime read
    ''' fails, after showing a message box, and also after an exception.
    ''' </summary>
    Public Overridable Function ReturnTherapyRunningState() As Integer
        ' Realtime value 16 is split into eight bits, with tmpDataList(0) holding the least
        ' significant bit. Bit 4 is the therapy-running flag.
        Dim tmpDataList(7) As Byte
        Dim index As Integer
        Dim databyte As Byte
        'Lese daten aus Controller zur Überprüfung
        Try
            ReturnTherapyRunningState = 0
            ' Get faultinfo from PLC and test contents
            If GetRealtimeDataCI() Then
                Databyte = CurrentValues(16)
                For index = 0 To 7
                    ' Repeated Mod 2 and integer division by 2 extract each bit in turn. For
                    ' example, a value of 19 gives bits 1, 1, 0, 0, 1, 0, 0, 0, so bit 4 is 1.
                    tmpDataList(index) = CType(Databyte Mod 2, Byte)
                    Databyte = CType(Databyte \ 2, Byte)
                Next index
                'Therapie läuft
                If (tmpDataList(4) = 1) Then
                    ReturnTherapyRunningState = 1
                    'Therapie läuft nicht
                Else
                    ReturnTherapyRunningState = 0
                End If
            Else
                ' Schreiben der Daten hat nicht funktioniert
                MsgBox(PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)
                ' Result 2 tells callers that the state is unknown because the read failed. The
                ' message box is shown only on this path, not on an exception.
                ReturnTherapyRunningState = 2
                Exit Function
            End If

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "MonoLevel.vb")
            End If
            ReturnTherapyRunningState = 2
        End Try
    End Function

    ''' <summary>
    ''' Switches the turbine off and returns False if any parameter send fails or an exception
    ''' occurs. When the saved AutoState is 1, it is cleared, the parameters are sent with a
    ''' turbine-off request, and AutoState is then restored to 1 and sent again. Otherwise the
    ''' turbine is switched off directly.
    ''' </summary>
    Public Overridable Function TurbineOFF() As Boolean
        'Turbine ausschalten
        Dim AutoState As Integer
        Dim IntValue As Long

        Try
            TurbineOFF = True
            AutoState = Device.DevicePara(ParaNames.AutoState).Saved
            If AutoState = 1 Then
                IntValue = 0
                ' AutoState is cleared and sent before the turbine is switched off. The
                ' turbine-off request goes through EndcheckSendParameters(True), after the send.
                saveParaChanges(ParaNames.AutoState, IntValue)
                TurbineOFF = EndcheckSendParameters(True)
            Else
                TurbineOnOff(0)
            End If
            Application.DoEvents()
            ' A failed first send returns False at once, before the restore step below runs.
            If TurbineOFF = False Then
                Exit Function
            End If
            If AutoState = 1 Then
                ' The short pause follows the turbine-off command before AutoState 1 is written
                ' back and sent without a turbine-off request.
                Thread.Sleep(50)
                IntValue = 1
                saveParaChanges(ParaNames.AutoState, IntValue)
                TurbineOFF = EndcheckSendParameters(False)
            End If
        Catch ex As Exception
            TurbineOFF = False
            If Debugvar Then
                ErrorMessage("TurbineOFF, " & ex.ToString, "MonoLevel.vb")
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds the parameter send buffer and writes it to the device over the shared port. When
    ''' TurbineOff is True, it then switches the turbine off after 50 ms. It returns False on a
    ''' non-zero write result or an exception.
    ''' </summary>
    Public Overridable Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean
        Dim ErrReturnValue As Long
        Try
            EndcheckSendParameters = True
            IniParaSend(79)
            WriteParaSend()
            ' A non-zero return from WriteData is treated as an error code. It is shown to the
            ' user inside the message text.
            ErrReturnValue = DeviceModel.getInstance().PortCommunication.WriteData(65, ParaSend)
            If (ErrReturnValue <> 0) Then
                MsgBox(PRFrmMain.IniLng(4) & CStr(ErrReturnValue) & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                EndcheckSendParameters = False
            End If
            ' The turbine-off step runs even after a failed write. The failure is still reported
            ' through the False result.
            If TurbineOff = True Then
                'Turbine ausschalten
                Thread.Sleep(50)
                TurbineOnOff(0)
            End If
        Catch ex As Exception
            ' An exception before the write also skips the turbine-off step.
            EndcheckSendParameters = False
            If Debugvar Then
                ErrorMessage("EndcheckSendParameters, " & ex.ToString, "MonoLevel.vb")
            End If
        End Try

    End Function
#End Region

End Class
