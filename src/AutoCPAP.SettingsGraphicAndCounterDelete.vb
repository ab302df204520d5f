' Draws the scale grid for the curve chosen on the settings form, and provides reset handlers for
' the device's time counters. UpdateSettingsGraphicDisplay reads the form's SelectedCurveIndex and
' sets the graph title. It then derives a pressure ceiling from the device's mode parameter and
' paints axis labels onto the panel and grid lines into the canvas bitmap. Last, it hides the
' auxiliary pictures and invalidates the canvas. Each delete handler sets one counter to zero and
' shows it in the control the service mode selects. Both controls turn red when the scaled zero
' differs from the saved parameter value, and the change is then recorded through SaveParaChanges.
' Every routine reports exceptions only when Debugvar is set and otherwise swallows them.
Option Strict Off
Option Explicit On

#Region "Imports"

Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.VisualBasic

Imports log4net

Imports ZMDCommands = ObdeRa.Deklarationen.ParameterManager.CMDType
Imports ZMDTypes = ObdeRa.Deklarationen.DeviceSendDataType

#End Region

Partial Public Class AutoCPAP
    Inherits Device

    ''' <summary>
    ''' Redraws the empty chart frame. Labels go to the panel through FrmSettings.GraPnlGraphic in
    ''' panel coordinates. Grid lines go into the canvas image, whose origin sits at PicLeft/PicTop
    ''' on the panel, so PicTop or PicLeft is subtracted from every line position.
    ''' </summary>
    Public Overridable Sub UpdateSettingsGraphicDisplay()

        Dim LeftSpace As Integer
        ' Graphics over the canvas bitmap, created and disposed in each call; the panel's Graphics
        ' instead stays on the form between calls.
        Dim GraPnlGraphic As Graphics
        Dim Pen As Pen
        Dim Font As Font

        Dim i As Integer
        Dim y As Single
        Dim x As Single

        Dim AutoCPAP_Modes As Integer

        ' Top value of the vertical pressure scale in display units, taken from the parameter that
        ' the mode value selects below.
        Dim Max As Integer

        Dim FrmSettings As FrmSettings

        ' Init
        Font = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)

        'Curve color
        Pen = New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))

        Try

            ' The font built above is released at once and the shared FontNormal is used instead,
            ' so FontNormal is what every DrawString here draws with; Finally does not dispose it.
            Font.Dispose()
            Font = FontNormal
            FrmSettings = prFrmSettings 'Set Form

            ' Set Current Mode
            AutoCPAP_Modes = FrmSettings.SelectedCurveIndex

            ' Select Mode
            Select Case AutoCPAP_Modes

                ' Index values 1 to 4 pick the graph title from the matching form label; any other
                ' index leaves the title as it was.
                Case 1 'Pressure
                    FrmSettings.LblGraphic.Text = FrmSettings.LblPressure.Text

                Case 2 'Respiration
                    FrmSettings.LblGraphic.Text = FrmSettings.LblRespiration.Text

                Case 3 'Soft start
                    FrmSettings.LblGraphic.Text = FrmSettings.LblSoftstart.Text


                Case 4 'Mask alarm
                    FrmSettings.LblGraphic.Text = FrmSettings.LblMaskAlarm.Text

            End Select

            ' Image for Drawing exist ?, than draw
            If FrmSettings.PicDrawCanvas.Image Is Nothing = True Then

                ' Without a canvas image there is nothing to draw into; Finally still runs and
                ' disposes only the Pen, because GraPnlGraphic is still Nothing.
                Exit Sub

            End If

            ' Object Init
            GraPnlGraphic = Graphics.FromImage(FrmSettings.PicDrawCanvas.Image)
            ' The panel Graphics from the previous call is released before a new one is taken, so
            ' the form holds only one at a time.
            If FrmSettings.GraPnlGraphic IsNot Nothing Then FrmSettings.GraPnlGraphic.Dispose()
            FrmSettings.GraPnlGraphic = FrmSettings.PnlGraphic.CreateGraphics

            ' Clear Areas
            FrmSettings.GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
            ' Both surfaces are wiped before drawing, so scale lines from a previously selected
            ' curve do not remain.
            GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

            'Determines max press scale value of MinMaxHours scaling
            If DevicePara(ParaNames.Mode).Value = 0 Then

                ' Max is the parameter's raw maximum divided by its Convert factor, rounded on
                ' assignment to Integer. For example, a maximum of 200 with Convert 10 gives a
                ' scale top of 20. Mode 0 uses PressCPAP, mode 1 StartPress and mode 2 PressFlex.
                Max = DevicePara(ParaNames.PressCPAP).Max / _
                      DevicePara(ParaNames.PressCPAP).Convert

            ElseIf DevicePara(ParaNames.Mode).Value = 1 Then

                Max = DevicePara(ParaNames.StartPress).Max / _
                      DevicePara(ParaNames.StartPress).Convert

            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then

                Max = DevicePara(ParaNames.PressFlex).Max / _
                      DevicePara(ParaNames.PressFlex).Convert

            End If


            'Set Width of Scale
            If Max Mod 5 = 0 Then
                ' Multiples of 5 get 5 and anything else gets 3; for example Max 20 gives 5, while
                ' Max 9 or 7 gives 3.
                LeftSpace = 5 'Value move to left

            ElseIf Max Mod 3 = 0 Then
                LeftSpace = 3  'Value move to left

            Else
                LeftSpace = 3  'Value move to left
            End If

            'Create Scale
            Select Case AutoCPAP_Modes

                Case 1 'Pressure
                    ' Horizontal lines and Scale 
                    FrmSettings.StepX = FrmSettings.PicWidth / 6
                    ' One vertical step per pressure unit; for example PicHeight 200 and Max 20
                    ' give a StepY of 10.
                    FrmSettings.StepY = FrmSettings.PicHeight / Max

                    x = 0

                    ' The unit caption sits just below the title label, at the panel's left edge.
                    y = FrmSettings.LblGraphic.Top + FrmSettings.LblGraphic.Height

                    'Change Mode Label
                    FrmSettings.LblTest.Text = "hPa"
                    ' Brush is shared across the drawing steps, so its colour is set before each
                    ' group of captions.
                    Brush.Color = Color.Black
                    FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, x, y)

                    x = FrmSettings.PicLeft
                    y = FrmSettings.PicTop
                    Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)


                    ' Labels run from Max at PicTop down to 0 at PicTop+PicHeight; with Max 20 and
                    ' StepY 10, i=5 writes "15" at PicTop+50. LblTest's Width and Height offset
                    ' the text so it ends left of PicLeft and is vertically centred on its line.
                    For i = 0 To Max

                        FrmSettings.LblTest.Text = CStr(Max - i)

                        y = FrmSettings.PicTop + i * FrmSettings.StepY
                        FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, _
                                                             Brush, x - FrmSettings.LblTest.Width, _
                                                             CSng(y - (FrmSettings.LblTest.Height / 2)))

                        'Value Line
                        Dim IsHorizontalLine As Boolean = ((i <> 0) And (i <> Max))
                        ' The top and bottom edges (i=0 and i=Max) get no line; only the interior
                        ' ticks are drawn.
                        If IsHorizontalLine Then
                            GraPnlGraphic.DrawLine(Pen, 0, y - FrmSettings.PicTop, FrmSettings.PicWidth, y - FrmSettings.PicTop)
                        End If

                    Next i

                    ' Mode 0 assigns only VerBitmap1. Other modes assign VerBitmap1, VerBitmap2
                    ' and VerBitmap3, all from the PicAux1 image.
                    If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then

                        FrmSettings.VerBitmap1 = CType(FrmSettings.PicAux1.Image, Bitmap) 'Pressure

                    Else
                        FrmSettings.VerBitmap1 = CType(FrmSettings.PicAux1.Image, Bitmap) 'Pressure
                        FrmSettings.VerBitmap2 = CType(FrmSettings.PicAux1.Image, Bitmap) 'Number Breaths
                        FrmSettings.VerBitmap3 = CType(FrmSettings.PicAux1.Image, Bitmap) 'Alarm Mask
                    End If

                ' The respiration curve gets only its title and the cleared surfaces.
                Case 2 'Do Nothing

                Case 3 'Soft start

                    'Horizontal Scale
                    FrmSettings.StepX = FrmSettings.PicWidth / 20
                    ' Twenty horizontal steps; the pressure axis that follows is built the same
                    ' way as for Pressure.
                    FrmSettings.StepY = FrmSettings.PicHeight / Max

                    x = 0

                    y = FrmSettings.LblGraphic.Top + FrmSettings.LblGraphic.Height

                    FrmSettings.LblTest.Text = "hPa"
                    Brush.Color = Color.Black
                    FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, x, y)

                    x = FrmSettings.PicLeft
                    y = FrmSettings.PicTop
                    Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)


                    For i = 0 To Max

                        FrmSettings.LblTest.Text = CStr(Max - i)

                        y = FrmSettings.PicTop + i * FrmSettings.StepY
                        FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, x - FrmSettings.LblTest.Width, _
                                               CSng(y - FrmSettings.LblTest.Height / 2))

                        'Value Line
                        Dim IsHorizontalLine As Boolean = ((i <> 0) And (i <> Max))
                        If IsHorizontalLine Then
                            GraPnlGraphic.DrawLine(Pen, 0, y - FrmSettings.PicTop, FrmSettings.PicWidth, y - FrmSettings.PicTop)
                        End If

                    Next i


                    'Vertical lines and Scale 1 bis 19
                    x = FrmSettings.PicLeft
                    ' The x-axis captions sit on the bottom edge of the plot area.
                    y = FrmSettings.PicTop + FrmSettings.PicHeight

                    Brush.Color = ColorTranslator.FromOle(COLOR_RED)


                    ' Skalierung X
                    FrmSettings.LblTest.Text = "sec."
                    ' "sec." is drawn in red at the left end and "min." in black at the right end,
                    ' matching the red negative and black positive tick labels below.
                    FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, x, y)
                    Brush.Color = Color.Black
                    FrmSettings.LblTest.Text = "min."
                    FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, _
                                           x + FrmSettings.PicWidth - FrmSettings.LblTest.Width, y)

                    i = 1
                    ' Ticks run from i=1 to 19, with i=10 as zero. Even i from 4 to 8 label -60,
                    ' -40 and -20 in red; even i from 12 to 16 label 20, 40 and 60 in black. Odd
                    ' ticks and ticks 2 and 18 stay unlabelled.
                    Do While i <= 19
                        x = FrmSettings.PicLeft + i * FrmSettings.StepX


                        If i < 10 And i >= 4 And i Mod 2 = 0 Then
                            FrmSettings.LblTest.Text = CStr(-(10 - i) * 10)
                            Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                            FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, _
                                                   x - FrmSettings.LblTest.Width / 2, _
                                                   y)

                        ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                            FrmSettings.LblTest.Text = CStr((i - 10) * 10)
                            Brush.Color = Color.Black
                            FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, _
                                                   x - FrmSettings.LblTest.Width / 2, y)

                        ElseIf i = 10 Then
                            FrmSettings.LblTest.Text = "0"
                            Brush.Color = Color.Black
                            FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, _
                                                   x - FrmSettings.LblTest.Width / 2, y)
                        End If

                        ' The zero line at i=10 is drawn black and all other vertical lines in
                        ' COLOR_FONT.
                        If i = 10 Then
                            Pen.Color = Color.Black
                        Else
                            Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        End If

                        GraPnlGraphic.DrawLine(Pen, x - FrmSettings.PicLeft, 0, x - FrmSettings.PicLeft, FrmSettings.PicHeight)

                        i += 1
                    Loop


                    ' HorBitmap1 and HorBitmap2 both take the PicAux4 image.
                    FrmSettings.HorBitmap1 = CType(FrmSettings.PicAux4.Image, Bitmap)
                    FrmSettings.HorBitmap2 = CType(FrmSettings.PicAux4.Image, Bitmap)
                    FrmSettings.VerBitmap1 = CType(FrmSettings.PicAux1.Image, Bitmap)


                Case 4 'Mask alarm

                    'Horizontal lines and Scale
                    FrmSettings.StepX = FrmSettings.PicWidth / 14
                    ' Ten vertical steps; lines at i=1 to 9 are measured up from the bottom edge.
                    FrmSettings.StepY = FrmSettings.PicHeight / 10

                    x = FrmSettings.PicLeft
                    y = FrmSettings.PicTop


                    For i = 1 To 9

                        y = FrmSettings.PicTop + FrmSettings.PicHeight - i * FrmSettings.StepY

                        ' Odd i writes i-5, giving -4, -2, 0, 2 and 4 from bottom to top; the i=5
                        ' line, at value 0, is drawn red.
                        If i Mod 2 = 1 Then
                            FrmSettings.LblTest.Text = CStr(i - 5)
                            ' This path sets no Brush colour before these labels, so they use
                            ' whatever colour the shared Brush currently holds.
                            FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, _
                                                   x - FrmSettings.LblTest.Width, _
                                                   y - FrmSettings.LblTest.Height / 2)
                        End If


                        If i = 5 Then
                            Pen.Color = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            Pen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        End If
                        GraPnlGraphic.DrawLine(Pen, 0, y - FrmSettings.PicTop, FrmSettings.PicWidth, y - FrmSettings.PicTop)

                    Next i

                    x = FrmSettings.PicLeft
                    y = FrmSettings.PicTop + FrmSettings.PicHeight

                    Brush.Color = Color.Black

                    'Skalierung X
                    FrmSettings.LblTest.Text = "sec."
                    ' Only "sec." is drawn here, right-aligned at the end of the x axis.
                    FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, _
                                           x + FrmSettings.PicWidth - FrmSettings.LblTest.Width, _
                                           y)

                    Pen.Color = ColorTranslator.FromOle(COLOR_FONT)
                    ' Even i below 14 writes i*5, giving 0 to 60 in steps of 10. Lines are drawn
                    ' only for i=1 to 12, which leaves the edges and the last step open.
                    For i = 0 To 14
                        x = FrmSettings.PicLeft + i * FrmSettings.StepX

                        If i < 14 And i Mod 2 = 0 Then
                            FrmSettings.LblTest.Text = CStr(i * 5)
                            FrmSettings.GraPnlGraphic.DrawString(FrmSettings.LblTest.Text, Font, Brush, _
                                                 x - FrmSettings.LblTest.Width / 2, _
                                                 y)
                        End If

                        If i <> 0 And i < 13 Then GraPnlGraphic.DrawLine(Pen, x - FrmSettings.PicLeft, 0, x - FrmSettings.PicLeft, FrmSettings.PicHeight)
                    Next


                    FrmSettings.HorBitmap1 = CType(FrmSettings.PicAux4.Image, Bitmap)
                    FrmSettings.VerBitmap1 = CType(FrmSettings.PicAux1.Image, Bitmap)

            End Select


            'Clears Pressure, Number, Alarm Pens
            FrmSettings.SelectedBitmapIndex = 0

            ' After SelectedBitmapIndex is reset, all auxiliary pictures and PnlAux2 are hidden so
            ' that only the fresh scale shows.
            FrmSettings.PicAux1.Visible = False
            FrmSettings.PicAux2.Visible = False
            FrmSettings.PicAux3.Visible = False

            FrmSettings.PicAux4.Visible = False
            FrmSettings.PicAux5.Visible = False
            FrmSettings.PnlAux2.Visible = False


            ' Invalidate makes the picture box repaint with the bitmap just drawn into; the panel
            ' text was drawn straight onto the control.
            FrmSettings.PicDrawCanvas.Invalidate()

            ' Set Handle to Nothing
            FrmSettings = Nothing


        Catch ex As Exception

            ' Exceptions are reported only in debug mode; otherwise the redraw stops silently at
            ' the failing step.
            If Debugvar Then
                ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "AutoCPAP.vb")
            End If

        Finally
            ' Only the local canvas Graphics and the Pen are released here; the panel Graphics
            ' stays on the form until the next call.
            If GraPnlGraphic IsNot Nothing Then GraPnlGraphic.Dispose()
            Pen.Dispose()
        End Try

    End Sub


#Region "FilterAge"

    ''' <summary>
    ''' Declared without a return type, so it returns Object, and having no Return it yields
    ''' Nothing; the other delete handlers are declared the same way.
    ''' </summary>
    Public Function FADeleteClicked()
        Dim TimeMinutes As Long

        Try

            TimeMinutes = 0


            ' The PHTController service mode shows the counter as a plain number in an editable
            ' text box. Other modes show a label formatted with one decimal and " h", for example
            ' "0.0 h".
            If Deklarationen.ServiceMode = ServiceModes.PHTController Then
                prFrmTimesCounters.TxtFilterAge.Text = CStr(TimeMinutes)
            Else
                prFrmTimesCounters.LblFilterAgeValue.Text = Format(TimeMinutes, "0.0") & " h"
            End If

            ' Before comparing with Saved, the minute value is multiplied by 60. With TimeMinutes
            ' 0, the value turns red unless Saved is already 0. Both the label and TxtFilterAge
            ' are recolored.
            If TimeMinutes * 60 <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.TxtFilterAge.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtFilterAge.ForeColor = Color.Black
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If

            ' Runs after the colour check, so that check compares against Saved as it stood before
            ' this call.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, TimeMinutes)

        Catch ex As Exception

            If Debugvar Then
                ErrorMessage("FADeleteClicked, " & ex.ToString, "AutoCPAP")
            End If

        End Try

    End Function

#End Region

#Region "StandBy"

    Public Function SBDeleteClicked()
        Dim TimeMinutes As Long

        Try

            TimeMinutes = 0

            If Deklarationen.ServiceMode = ServiceModes.PHTController Then
                prFrmTimesCounters.TxtStandby.Text = CStr(TimeMinutes)
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format(TimeMinutes, "0.0") & " h"
            End If

            ' Unlike the filter counter's fixed factor of 60, this scales by the parameter's own
            ' Convert. Zero times any factor is 0, so the controls turn red exactly when Saved is
            ' non-zero.
            If TimeMinutes * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> _
                                    prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If

            ' Records the zeroed standby counter through the device's parameter change routine.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, TimeMinutes)

        Catch ex As Exception

            If Debugvar Then
                ErrorMessage("BtnSBDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Function

#End Region

#Region "Blower Remain"

    Public Function BlowerDeleteClicked()
        Dim TimeMinutes As Long

        Try

            TimeMinutes = 0

            If Deklarationen.ServiceMode = ServiceModes.PHTController Then
                prFrmTimesCounters.TxtBlowerR.Text = CStr(TimeMinutes)
            Else
                prFrmTimesCounters.LblBlowerRValue.Text = Format(TimeMinutes, "0.0") & " h"
            End If

            ' Same rule as standby: red whenever the saved blower value is non-zero, black when it
            ' is already 0.
            If TimeMinutes * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> _
                                                prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If

            ' Records the zeroed blower counter after its colours are set.
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, TimeMinutes)

        Catch ex As Exception

            If Debugvar Then
                ErrorMessage("BtnBlowerRDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Function

#End Region

#Region "Therapy"

    Public Function TherapyDeleteClicked()
        Dim TimeMinutes As Long

        Try

            TimeMinutes = 0

            If Deklarationen.ServiceMode = ServiceModes.PHTController Then
                prFrmTimesCounters.TxtTherapy.Text = CStr(TimeMinutes)
            Else
                prFrmTimesCounters.LblTherapyValue.Text = Format(TimeMinutes, "0.0") & " h"
            End If

            ' Same comparison for therapy time; with TimeMinutes at 0, the colour depends only on
            ' whether Saved is 0.
            If TimeMinutes * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> _
                            prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.TxtTherapy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtTherapy.ForeColor = Color.Black
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If

            ' Records the zeroed therapy counter through the same parameter change routine as the
            ' other handlers.
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, TimeMinutes)


        Catch ex As Exception

            If Debugvar Then
                ErrorMessage("BtnTherapyDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If

        End Try

    End Function

#End Region

End Class
