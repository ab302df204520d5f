' Redraws the settings-form graphic for the selected curve and resets single time counters on the
' times-and-counters form. UpdateSettingsGraphicDisplay reads the curve index from prFrmSettings
' and sets a title. It clears the panel and the canvas bitmap, takes the vertical grid bound from
' the pressure limit of the current mode, writes axis labels on the panel, draws grid lines into
' the canvas bitmap, and then invalidates the canvas. Each delete handler sets one counter to
' zero, shows it in a text box or a label depending on ServiceMode, colors the display red when
' zero differs from the saved value, and passes zero to SaveParaChanges. Exceptions are caught and
' reported only when Debugvar is True.
Imports Tools.SerialIO
Imports Tools.CustomIO
Imports log4net

Partial Public Class FlexTREND1700
    Inherits Device

#Region "Public Interface"

    ''' <summary>
    ''' Text goes onto the panel through GraPnlGraphic, which uses panel coordinates offset by
    ''' PicLeft and PicTop. Grid lines go into the canvas bitmap through gp1, which uses bitmap
    ''' coordinates. This is why every DrawLine call subtracts PicLeft or PicTop from the panel
    ''' position.
    ''' </summary>
    Public Sub UpdateSettingsGraphicDisplay()
        Dim IBound As Integer
        Dim curveIndex As Integer
        Dim UpperGridBound As Integer
        Dim h As Single
        Dim ee As Integer
        Dim fnt1 As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8, System.Drawing.FontStyle.Regular)
        Dim TempSingle As Single
        Dim gp1 As Drawing.Graphics
        Dim pnt1 As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))

        Try

            'Shorthand
            fnt1.Dispose()
            ' fnt1 now refers to the shared FontNormal, and the Finally block does not dispose it,
            ' so the font stays usable for later redraws.
            fnt1 = FontNormal

            With prFrmSettings
                'Get the curve index from the form
                curveIndex = .SelectedCurveIndex

                'Set the correct title
                Select Case curveIndex
                    ' Only indexes 1 to 4 set a title, so any other index keeps the previous title
                    ' text. Index 2 gets a title, but its drawing case below is empty.
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select

                'Make sure we have a valid bitmap to work with
                If .PicDrawCanvas.Image Is Nothing Then
                    ' Leaving here still runs the Finally block: pnt1 is disposed, and gp1 is
                    ' still Nothing, so its Dispose is skipped.
                    Exit Sub
                End If

                'Create the graphic object to draw an the image in the picturebox
                gp1 = Drawing.Graphics.FromImage(.PicDrawCanvas.Image)

                'Create the graphic object to paint on the background panel
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                ' The previous panel Graphics kept on the form is disposed first, so repeated
                ' redraws do not leave undisposed Graphics objects behind.
                .GraPnlGraphic = .PnlGraphic.CreateGraphics

                'Clear the background
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))

                'Reset the image
                gp1.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))


                ' The grid bound is the parameter's Max divided by its Convert factor, stored as
                ' an Integer. For example, a Max of 200 with a Convert of 10 gives 20 rows. Mode 0
                ' uses the CPAP pressure limit, and every other mode uses the Flex pressure limit.
                If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                    UpperGridBound = Device.DevicePara(ParaNames.PressCPAP).Max / Device.DevicePara(ParaNames.PressCPAP).Convert
                Else
                    UpperGridBound = Device.DevicePara(ParaNames.PressFlex).Max / Device.DevicePara(ParaNames.PressFlex).Convert
                End If


                'Define mode
                If (UpperGridBound Mod 5) = 0 Then
                    IBound = 5
                ElseIf (UpperGridBound Mod 3) = 0 Then
                    IBound = 3
                Else
                    IBound = 3
                End If

                Select Case curveIndex
                    Case 1
                        'Pressure graphic
                        'Calculate the required metrics
                        .StepX = (.PicWidth / 6)
                        ' The width is split into 6 columns, and each pressure unit gets one row
                        ' of height StepY.
                        .StepY = (.PicHeight / UpperGridBound)

                        'Draw the fixed symbol
                        h = 0
                        TempSingle = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h, TempSingle)

                        'Reset the position
                        h = .PicLeft
                        TempSingle = .PicTop

                        'Reset the pen for drawing
                        pnt1.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        ' Labels run from UpperGridBound at the top down to 0 at the bottom. Each
                        ' label is shifted left by LblTest.Width so it ends at the picture edge,
                        ' and shifted up by half of LblTest.Height to center it on its row. Lines
                        ' are drawn only for interior rows, because the first and last rows sit on
                        ' the bitmap border. With a bound of 20, this gives 21 labels and 19
                        ' lines.
                        For ee = 0 To UpperGridBound
                            .LblTest.Text = CStr(UpperGridBound - ee)
                            TempSingle = .PicTop + (ee * .StepY)

                            .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h - .LblTest.Width, TempSingle - (.LblTest.Height / 2))

                            If (ee <> 0) And (ee <> UpperGridBound) Then
                                gp1.DrawLine(pnt1, 0, TempSingle - .PicTop, .PicWidth, TempSingle - .PicTop)
                            End If
                        Next ee

                        'Determine bitmaps
                        Select Case prDeviceHandle.DevicePara(ParaNames.Mode).Value
                            Case 0
                                'Those bitmaps are used frequently, so we keep them handy
                                .VerBitmap1 = .PicAux1.Image
                            Case Else
                                .VerBitmap1 = .PicAux1.Image
                                .VerBitmap2 = .PicAux1.Image
                                .VerBitmap3 = .PicAux1.Image
                        End Select


                    ' Curve 2 draws no scale or grid, so it shows only the cleared background.
                    Case 2

                    Case 3
                        'Calculate the required metrics
                        .StepX = (.PicWidth / 20)            'there's a total of 20 steps for 120 seconds
                        .StepY = (.PicHeight / UpperGridBound)

                        'Draw the fixed symbol
                        h = 0
                        TempSingle = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h, TempSingle)

                        'Reset the position
                        h = .PicLeft
                        TempSingle = .PicTop

                        'Reset the pen for drawing
                        pnt1.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        ' The vertical pressure scale and its row lines are built the same way as
                        ' for curve 1.
                        For ee = 0 To UpperGridBound
                            .LblTest.Text = CStr(UpperGridBound - ee)
                            TempSingle = .PicTop + (ee * .StepY)

                            .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h - .LblTest.Width, TempSingle - (.LblTest.Height / 2))

                            If (ee <> 0) And (ee <> UpperGridBound) Then
                                gp1.DrawLine(pnt1, 0, TempSingle - .PicTop, .PicWidth, TempSingle - .PicTop)
                            End If
                        Next ee

                        'Draw the fixed symbol
                        h = .PicLeft
                        ' The unit labels sit just below the picture: "sec." in red at the left
                        ' end and "min." in black at the right end.
                        TempSingle = .PicTop + .PicHeight
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h, TempSingle)

                        'Draw the fixed symbol
                        Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h + .PicWidth - .LblTest.Width, TempSingle)

                        ' Columns 1 to 19 are walked, and column 10 is treated as zero. Red labels
                        ' appear at columns 4, 6 and 8 (-60, -40, -20). Column 10 is labeled 0.
                        ' Black labels appear at columns 12, 14 and 16 (20, 40, 60). The odd
                        ' columns and columns 17 to 19 get lines but no text.
                        For ee = 1 To 19
                            h = .PicLeft + (ee * .StepX)

                            If (ee < 10) And (ee >= 4) And (ee Mod 2 = 0) Then
                                .LblTest.Text = CStr(-(10 - ee) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h - (.LblTest.Width / 2), TempSingle)
                            ElseIf (ee > 10) And (ee <= 16) And (ee Mod 2 = 0) Then
                                .LblTest.Text = CStr((ee - 10) * 10)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h - (.LblTest.Width / 2), TempSingle)
                            ElseIf (ee = 10) Then
                                .LblTest.Text = CStr(0)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h - (.LblTest.Width / 2), TempSingle)
                            End If

                            ' The zero column is drawn in black, and all other columns use
                            ' COLOR_FONT. Each label is centered by subtracting half of
                            ' LblTest.Width.
                            If ee = 10 Then
                                pnt1.Color = Color.Black
                            Else
                                pnt1.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            gp1.DrawLine(pnt1, h - .PicLeft, 0, h - .PicLeft, .PicHeight)
                        Next ee

                        .HorBitmap1 = .PicAux4.Image
                        .HorBitmap2 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image

                    Case 4
                        'Calculate the required metrics
                        .StepX = (.PicWidth / 14)            'there's a total of 14 steps for 66 seconds
                        ' The height is split into 10 fixed rows, independent of the pressure
                        ' bound computed above.
                        .StepY = (.PicHeight / 10)

                        'Prepare the static stuff
                        h = .PicLeft
                        TempSingle = .PicTop

                        ' Row ee is measured upward from the bottom edge. Odd rows are labeled ee
                        ' - 5, giving -4, -2, 0, 2 and 4. Row 5, the zero line, is drawn in red,
                        ' and the other rows use the background color.
                        For ee = 1 To 9
                            TempSingle = (.PicTop + .PicHeight) - (ee * .StepY)

                            If (ee Mod 2 = 1) Then
                                .LblTest.Text = CStr(ee - 5.0)
                                .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h - .LblTest.Width, TempSingle - (.LblTest.Height / 2))
                            End If

                            If (ee = 5) Then
                                pnt1.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                pnt1.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            gp1.DrawLine(pnt1, 0, TempSingle - .PicTop, .PicWidth, TempSingle - .PicTop)
                        Next ee

                        h = .PicLeft
                        TempSingle = .PicTop + .PicHeight

                        'Draw the fixed symbol
                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h + .PicWidth - .LblTest.Width, TempSingle)

                        pnt1.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Even columns below 14 are labeled ee * 5, giving 0, 10, ... 60. Vertical
                        ' lines are drawn only for columns 1 to 12, so columns 13 and 14 get no
                        ' line.
                        For ee = 0 To 14
                            h = .PicLeft + (ee * .StepX)

                            If (ee < 14) And (ee Mod 2 = 0) Then
                                .LblTest.Text = CStr(ee * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, fnt1, Brush, h - (.LblTest.Width / 2), TempSingle)
                            End If

                            If (ee <> 0) And (ee < 13) Then
                                gp1.DrawLine(pnt1, h - .PicLeft, 0, h - .PicLeft, .PicHeight)
                            End If
                        Next ee

                        .HorBitmap1 = .PicAux4.Image
                        .VerBitmap1 = .PicAux1.Image
                    Case Else

                End Select

                'Make sure we start with the fist bitmap
                .SelectedBitmapIndex = 0

                'Hide all bitmaps, they are only needed to read their resources
                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False

                'Draw everything
                .PicDrawCanvas.Invalidate()
            End With
        Catch ex As Exception
            If Debugvar = True Then
                ' Errors are silent unless Debugvar is True.
                ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString(), "AutoCPAP.vb")
            End If
        Finally
            ' The Finally block runs on every exit path, including the early Exit Sub. gp1 is
            ' checked because it stays Nothing when the method exits before creating it.
            pnt1.Dispose()
            If gp1 IsNot Nothing Then
                gp1.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The function is declared without a return type and has no Return statement, so callers
    ''' receive Nothing. Its effect comes only from the form and parameter updates.
    ''' </summary>
    Public Function FADeleteClicked()
        Dim newval As Long
        Try

            newval = 0
            ' ServiceMode 2 writes "0" into the editable text box. Every other mode writes the
            ' read-only label, formatted with one decimal as "0.0 h".
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtFilterAge.Text = CStr(newval)
            Else
                prFrmTimesCounters.LblFilterAgeValue.Text = Format(newval, "0.0") & " h"
            End If

            'Check if change occured
            If CObj(newval * 60) <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If
            ' The unscaled value, 0, is handed to SaveParaChanges, even though the comparison
            ' above used the value times 60.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, newval)

        Catch ex As Exception

            If Debugvar = True Then
                ErrorMessage("FADeleteClicked, " & ex.ToString(), "AutoCPAP")
            End If

        End Try
    End Function
    ''' <summary>
    ''' Same pattern as FADeleteClicked, but for StandByTime. Here the parameter's own Convert
    ''' factor scales the value instead of a fixed 60, and both the text box and the label are
    ''' recolored.
    ''' </summary>
    Public Function SBDeleteClicked()
        Dim newval As Long
        Try
            newval = 0
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtStandby.Text = CStr(newval)
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format(newval, "0.0") & " h"
            End If

            'Check if change occured
            If newval * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, newval)

        Catch ex As Exception

            If Debugvar = True Then
                ErrorMessage("BtnSBDelete_Click, " & ex.ToString(), "FrmTimesCounters")
            End If

        End Try
    End Function
    ''' <summary>
    ''' Resets the blower counter in the same way, comparing against the saved BlowerTime value
    ''' through its Convert factor.
    ''' </summary>
    Public Function BlowerDeleteClicked()
        Dim newval As Long
        Try
            newval = 0
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtBlowerR.Text = CStr(newval)
            Else
                prFrmTimesCounters.LblBlowerRValue.Text = Format(newval, "0.0") & " h"
            End If

            'Check if change occured
            If newval * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, newval)

        Catch ex As Exception

            If Debugvar = True Then
                ErrorMessage("BtnBlowerRDelete_Click, " & ex.ToString(), "FrmTimesCounters")
            End If

        End Try
    End Function
    ''' <summary>
    ''' Resets the therapy counter with the same display, comparison and save sequence, using
    ''' TherapyTime.
    ''' </summary>
    Public Function TherapyDeleteClicked()
        Dim newval As Long

        Try
            newval = 0
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtTherapy.Text = CStr(newval)
            Else
                prFrmTimesCounters.LblTherapyValue.Text = Format(newval, "0.0") & " h"
            End If

            'Check if change occured
            If newval * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.TxtTherapy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtTherapy.ForeColor = Color.Black
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If
            ' SaveParaChanges receives 0 regardless of which color was chosen above.
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, newval)

        Catch ex As Exception

            If Debugvar = True Then
                ErrorMessage("BtnTherapyDelete_Click, " & ex.ToString(), "FrmTimesCounters")
            End If

        End Try
    End Function

#End Region

End Class
