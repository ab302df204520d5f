' Keeps the device's clock and counters in step with the service program and redraws the settings
' graph. DeleteRSCounters zeroes the standby and blower real-time counters and marks their labels
' red when that differs from the saved value. WriteDateAndTime sends the changed date and time;
' when the blower is running it first asks the user, may switch automatic mode off through
' sendAutomaticONOFF, and switches it back on afterwards. sendAutomaticONOFF records AutoState as
' Saved only after the serial write succeeds, and WriteDateAndTime reads that Saved value to
' decide whether automatic mode must be restored. UpdateSettingsGraphicDisplay draws axis labels
' on the panel and grid lines on the canvas image for the selected curve.
Option Strict Off
Option Explicit On


Imports ObdeRa.devicelog.DeviceModel
Imports InterfaceLibrary.SerialInterface
Imports FormatLibrary.Formatierungen
Imports System.Threading
Imports System.IO.Ports

Partial Public Class BiLevel
    Inherits Device

#Region "Methods"

    ''' <summary>
    ''' deletes the real times of standby and blower.
    '''   - shows deleted counters in form
    '''   - saves the counters as 0
    ''' </summary>
    Public Overridable Function DeleteRSCounters()
        Try
            ' Every counter is reset to this one value, and the display, colour test and saved
            ' parameters below all use it.
            Dim counterValue As Long = 0

            ' The labels are rewritten only in service mode 2, but their colours and the saved
            ' values below change in every mode.
            If Deklarationen.ServiceMode = 2 Then
                'reset of counters in times/counters form
                Deklarationen.prFrmTimesCounters.LblIStandbyValue.Text = CStr(counterValue) & " h"
                Deklarationen.prFrmTimesCounters.LblIBlowerRValue.Text = CStr(counterValue) & " h"
            End If

            ' Because counterValue is 0, the product is always 0, so the label turns red whenever
            ' the saved standby time is non-zero. For example, Saved = 120 gives 0 <> 120, so it
            ' is red; Saved = 0 keeps it black.
            If counterValue * Deklarationen.prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Convert <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Saved Then
                Deklarationen.prFrmTimesCounters.LblIStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                Deklarationen.prFrmTimesCounters.LblIStandbyValue.ForeColor = System.Drawing.Color.Black
            End If

            ' Same test for the blower time: it turns red only if a non-zero blower time was saved
            ' before the reset.
            If counterValue * Deklarationen.prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Convert <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Saved Then
                Deklarationen.prFrmTimesCounters.LblIBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                Deklarationen.prFrmTimesCounters.LblIBlowerRValue.ForeColor = System.Drawing.Color.Black
            End If

            'set standby, blower real time to 0
            Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.StandByRealTime, counterValue)
            ' The saves come after the colour tests because the tests compare against the old
            ' Saved values.
            Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.BlowerRealTime, counterValue)

        Catch ex As Exception
            ' Errors are always logged and are also shown when Debugvar is set. The counters may
            ' be left partly reset.
            log.Error("error in Method DeleteRSCounters", ex)
            ' The dialog is shown only when Debugvar is set; the log entry is written in every
            ' case.
            If Deklarationen.Debugvar Then ErrorMessage("BtnSCDelete_Click, " & ex.ToString(), "BiLevel")
        End Try
    End Function

    ''' <summary>
    ''' Send time and date to device. If time or date changed while the blower runs,
    ''' the automatic mode is switched off before and restored afterwards.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Overridable Function WriteDateAndTime() As Boolean
        ' Of these flags, blowerWasRunning holds the PrBlowerState result for the restore step,
        ' and restartAutomatic records whether automatic mode was switched off.
        Dim mustrestartDeviceSoft As Boolean = False
        Dim restartAutomatic As Boolean = False
        Dim timeDateChanged As Boolean = False
        Dim blowerWasRunning As Boolean = False

        Try
            ' Changed = 1 marks a parameter the user edited. Any one of the five time and date
            ' fields is enough to start the blower-safe sequence below.
            If Device.DevicePara(ParaNames.TimeMinute).Changed = 1 Or
                Device.DevicePara(ParaNames.TimeHour).Changed = 1 Or
                Device.DevicePara(ParaNames.DateDay).Changed = 1 Or
                Device.DevicePara(ParaNames.DateMonth).Changed = 1 Or
                Device.DevicePara(ParaNames.DateYear).Changed = 1 Then
                timeDateChanged = True
            End If

            ' With an unchanged clock, or with the blower stopped, the code goes straight to
            ' SendParameters with no prompt and no extra waits.
            If timeDateChanged And PrBlowerState Then
                blowerWasRunning = True

                ' The Yes/No box defaults to the second button, No, so pressing Enter cancels the
                ' whole write and the function returns False.
                If MsgBox(Deklarationen.PRFrmMain.ServiceLng(38) & vbCrLf & Deklarationen.PRFrmMain.IniLng(30), CInt(MsgBoxStyle.DefaultButton2) + MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Deklarationen.ProgName) = MsgBoxResult.Yes Then
                    'beff. autom. Test im Gerät auf volumeneigene Bedingung:
                    If Device.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        ' Automatic mode is turned off only if the device last confirmed it as on,
                        ' which sendAutomaticONOFF records in AutoState.Saved.
                        restartAutomatic = True
                        If Not sendAutomaticONOFF(False) Then Return False
                        Thread.Sleep(1000)
                    End If
                    ' The "!" command is written straight to the port, and the 7-second pause
                    ' gives the device time before the parameters are sent.
                    devicelog.DeviceModel.getInstance().PortCommunication.write("!") '+1 sec. Datum/Uhrzeit umschreiben
                    Thread.Sleep(7000)
                Else
                    Return False
                End If
            End If

            ' The parameters are sent in every path that is not cancelled, and the second argument
            ' is True. The 1-second pause separates this send from the restore commands.
            SendParameters(False, True)
            Thread.Sleep(1000)

            ' The first PrBlowerState result is reused here, so both blocks run together or
            ' neither runs.
            If blowerWasRunning Then
                ' sendAutomaticONOFF(False) is sent again here before the second "!". Only after
                ' that is automatic mode switched on again.
                If restartAutomatic Then
                    If Not sendAutomaticONOFF(False) Then Return False
                    Thread.Sleep(1000)
                End If
                devicelog.DeviceModel.getInstance().PortCommunication.write("!") '+1 sec. Datum/Uhrzeit umschreiben
                Thread.Sleep(1000)
                'Beff. Autom. Test Zurückschreiben
                If restartAutomatic Then
                    ' This is the last step, so automatic mode is switched on again only after the
                    ' date and time are written. If it fails, the function returns False and
                    ' automatic mode stays off.
                    If Not sendAutomaticONOFF(True) Then Return False
                End If
            End If

            Return True
        Catch ex As Exception
            ' After an exception the function reaches End Function without a Return, so it yields
            ' False, the default value of Boolean.
            log.Error("error in Method WriteDateAndTime", ex)
        End Try
    End Function


    ''' <summary>
    ''' Switches the automatic mode of the device on or off
    ''' </summary>
    ''' <param name="activateAutomatic">activateAutomatic</param>
    Function sendAutomaticONOFF(ByVal activateAutomatic As Boolean) As Boolean
        ' The device state is set in two steps. First the local parameters are staged; then, only
        ' after a good write, AutoState is recorded as confirmed.
        Try
            'Set device on by Parameter Blower Mode
            If activateAutomatic Then
                'BeffAutTest
                saveParaChanges(ParaNames.AutoState, CLng(1))
                ' BlowerState follows the requested mode, 1 with automatic on and 0 with it off.
                ' It is flagged Changed so that it goes into the outgoing parameter block.
                Device.DevicePara(ParaNames.BlowerState).Value = 1
                Device.DevicePara(ParaNames.BlowerState).Changed = 1
            Else
                saveParaChanges(ParaNames.AutoState, CLng(0))
                Device.DevicePara(ParaNames.BlowerState).Value = 0
                Device.DevicePara(ParaNames.BlowerState).Changed = 1
            End If

            'Übernehmen der Einstellungen aus TFT
            IniParaSend(79)
            ' IniParaSend and WriteParaSend prepare ParaSend, which the next line sends with
            ' WriteData.
            WriteParaSend()

            Dim ret As Integer = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(65, ParaSend)
            ' A non-zero return from WriteData is a failure. Its code appears in the message, and
            ' AutoState.Saved keeps its old value.
            If ret <> 0 Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & ret & vbNewLine & Deklarationen.PRFrmMain.IniLng(5) & vbNewLine & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                Return False
            End If
            ' Value and Saved are set alike and Changed is cleared, so AutoState counts as sent
            ' and unedited. WriteDateAndTime relies on this Saved value.
            If activateAutomatic Then
                Device.DevicePara(ParaNames.AutoState).Value = 1
                Device.DevicePara(ParaNames.AutoState).Saved = 1
            Else
                Device.DevicePara(ParaNames.AutoState).Value = 0
                Device.DevicePara(ParaNames.AutoState).Saved = 0
            End If
            Device.DevicePara(ParaNames.AutoState).Changed = 0

            Return True
        Catch ex As Exception
            log.Error("error in Method sendAutomaticONOFF", ex)

        End Try
    End Function


    ''' <summary>
    ''' updates the graphical display of the device
    ''' </summary>
    Overridable Sub UpdateSettingsGraphicDisplay()
        ' XIndex and YIndex are the loop counters for the grid. YIndex first holds the Y-axis
        ' label step and is later reused as a loop counter in curve 1.
        Dim XIndex As Integer
        Dim YIndex As Integer
        Dim X As Single
        Dim Y As Single
        Dim Punkte As Integer
        Dim GraphFont As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim MarkPen As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim MaxZahl As Integer

        Dim BreiteSeitlinks As Integer

        Try

            ' The new font is disposed at once and the shared FontNormal is used instead. Only
            ' MarkPen is disposed in Finally.
            GraphFont.Dispose()
            GraphFont = Deklarationen.FontNormal

            With Deklarationen.prFrmSettings

                ' The curve index 1 to 4 picks both the caption and the drawing branch below. Any
                ' other value changes neither and draws only the cleared background.
                Dim ParameterIndex As Integer = .SelectedCurveIndex

                'Längen abstand abgleich
                Select Case ParameterIndex
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select

                ' Exit Sub still runs the Finally block, so MarkPen is disposed even when there is
                ' no canvas image.
                If .PicDrawCanvas.Image Is Nothing Then Exit Sub
                Using grafikdatei As Graphics = Graphics.FromImage(.PicDrawCanvas.Image)

                ' The panel Graphics is recreated on every call and the previous one is disposed
                ' first. Labels go on the panel in panel coordinates, while grid lines go into the
                ' canvas image in image coordinates, which is why PicTop and PicLeft are
                ' subtracted when lines are drawn.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                grafikdatei.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' MaxZahl is the largest inspiratory pressure in display units. It gives the top
                ' of the Y axis for curves 1 to 3, with one StepY per unit.
                MaxZahl = Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert

                ' This picks the spacing between Y labels: 30 gives 5, 24 gives 3, and 22 falls
                ' back to 5.
                If (MaxZahl Mod 5 = 0) Then
                    YIndex = 5
                ElseIf (MaxZahl Mod 3 = 0) Then
                    YIndex = 3
                Else
                    YIndex = 5
                End If

                Select Case ParameterIndex

                    Case 1
                        ' Each pressure unit gets an equal share of the height. For example,
                        ' PicHeight 300 and MaxZahl 30 give StepY 10, and the width is split into
                        ' 20 time steps.
                        .StepY = CSng(.PicHeight / MaxZahl)
                        .StepX = CSng(.PicWidth / 20)

                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Deklarationen.Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        MarkPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Labels count down from MaxZahl at the top to 0 at the bottom. A label is
                        ' drawn every YIndex units; for MaxZahl 30 that gives 30, 25, …, 0. The
                        ' grid lines skip the top and bottom edges.
                        For Punkte = 0 To MaxZahl
                            .LblTest.Text = CStr(MaxZahl - Punkte)
                            Y = .PicTop + Punkte * .StepY
                            If Punkte Mod YIndex = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width, CSng(Y - .LblTest.Height / 2))
                            End If
                            If (Punkte <> 0) And (Punkte <> MaxZahl) Then
                                grafikdatei.DrawLine(MarkPen, 0, Y - .PicTop, CSng(.PicWidth), Y - .PicTop)
                            End If
                        Next

                        .LblTest.Text = "s"
                        X = .PicLeft + .PicWidth
                        Y = .PicTop + .PicHeight
                        Deklarationen.Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        MarkPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Vertical marks at steps 3, 9, 13 and 19 bound the two 6-step phases of
                        ' the curve.
                        X = 3 * .StepX
                        grafikdatei.DrawLine(MarkPen, X, 0, X, .PicHeight)

                        X = 9 * .StepX
                        grafikdatei.DrawLine(MarkPen, X, 0, X, .PicHeight)

                        X = 13 * .StepX
                        grafikdatei.DrawLine(MarkPen, X, 0, X, .PicHeight)

                        X = 19 * .StepX
                        grafikdatei.DrawLine(MarkPen, X, 0, X, .PicHeight)

                        ' YIndex is reused here as the loop counter. Its label-step value has
                        ' already been used, so this is safe. Steps 13, 15, 17 and 19 get the
                        ' labels 1.5, 1.0, 0.5 and 0.0, and inner lines are drawn only at 15 and
                        ' 17.
                        X = 13 * .StepX
                        For YIndex = 0 To 3
                            If (YIndex <> 0) And (YIndex <> 3) Then _
                             grafikdatei.DrawLine(MarkPen, X + 2 * YIndex * .StepX, 0, X + 2 * YIndex * .StepX, .PicHeight)
                            .LblTest.Text = Format((3 - YIndex) * 0.5, "0.0")
                            ' Y is still PicTop from the reset above, so Y + PicHeight puts these
                            ' labels just below the canvas.
                            .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X + .PicLeft + (2 * YIndex) * .StepX - .LblTest.Width / 2, Y + .PicHeight)
                        Next

                        ' The first phase is labelled the other way round: steps 3, 5, 7 and 9 get
                        ' 0.0, 0.5, 1.0 and 1.5.
                        X = 3 * .StepX
                        For YIndex = 0 To 3
                            If (YIndex <> 0) And (YIndex <> 3) Then _
                             grafikdatei.DrawLine(MarkPen, X + 2 * YIndex * .StepX, 0, X + 2 * YIndex * .StepX, .PicHeight)
                            .LblTest.Text = Format(YIndex * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X + .PicLeft + (2 * YIndex) * .StepX - .LblTest.Width / 2, Y + .PicHeight)
                        Next

                        ' Both vertical bitmap slots take the image of PicAux1, and both
                        ' horizontal slots take the image of PicAux4.
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                    Case 2
                        .StepY = CSng(.PicHeight / MaxZahl)
                        ' Seven columns give six vertical lines at steps 1 to 6.
                        .StepX = CSng(.PicWidth / 7)

                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Deklarationen.Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        MarkPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        For Punkte = 0 To MaxZahl
                            'Balkendiagramm
                            .LblTest.Text = CStr(MaxZahl - Punkte)
                            Y = .PicTop + Punkte * .StepY
                            If Punkte Mod YIndex = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width, CSng(Y - .LblTest.Height / 2))
                            End If
                            If (Punkte <> 0) And (Punkte <> MaxZahl) Then
                                grafikdatei.DrawLine(MarkPen, 0, Y - .PicTop, CSng(.PicWidth), Y - .PicTop)
                            End If
                        Next

                        .LblTest.Text = "%"
                        X = .PicLeft + .PicWidth
                        Y = .PicTop + .PicHeight
                        Deklarationen.Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        MarkPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Step XIndex is labelled 20·(XIndex−1), so the axis runs 0, 20, …, 100
                        ' percent from step 1 to step 6.
                        For XIndex = 1 To 6
                            X = XIndex * .StepX
                            grafikdatei.DrawLine(MarkPen, X, 0, X, .PicHeight)
                            .LblTest.Text = CStr(20 * (XIndex - 1))
                            .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                        Next

                    Case 3
                        .StepY = CSng(.PicHeight / MaxZahl)
                        .StepX = CSng(.PicWidth / 20)

                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Deklarationen.Brush.Color = System.Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        MarkPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For Punkte = 0 To MaxZahl
                            'Balkendiagramm
                            .LblTest.Text = CStr(MaxZahl - Punkte)
                            Y = .PicTop + Punkte * .StepY
                            If Punkte Mod YIndex = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width, CSng(Y - .LblTest.Height / 2))
                            End If
                            If (Punkte <> 0) And (Punkte <> MaxZahl) Then
                                grafikdatei.DrawLine(MarkPen, 0, Y - .PicTop, CSng(.PicWidth), Y - .PicTop)
                            End If
                        Next
                        ' This is how many units the minimum inspiratory pressure lies below the
                        ' top. For example, Max 30 and Min 4 give 26, so the black line falls
                        ' where the Y axis reads 4. The result is converted to an Integer by
                        ' rounding.
                        BreiteSeitlinks = MaxZahl - Device.DevicePara(ParaNames.PressureInsp).Min / Device.DevicePara(ParaNames.PressureInsp).Convert

                        MarkPen.Color = Color.Black
                        grafikdatei.DrawLine(MarkPen, 0, .StepY * BreiteSeitlinks, CSng(.PicWidth), .StepY * BreiteSeitlinks)

                        X = .PicLeft
                        Y = .PicTop + .PicHeight

                        ' The red "sec." on the left and the black "min." on the right tell the
                        ' two halves of the time axis apart.
                        Deklarationen.Brush.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X, Y)

                        Deklarationen.Brush.Color = System.Drawing.Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X + .PicWidth - .LblTest.Width, Y)

                        ' Unlike the other loops, X includes PicLeft here, so the grid line
                        ' subtracts it again. Red labels at steps 4, 6 and 8 read −60, −40 and
                        ' −20, and black labels at steps 12, 14 and 16 read 20, 40 and 60.
                        For XIndex = 1 To 19
                            X = .PicLeft + XIndex * .StepX

                            If (XIndex < 10) And (XIndex >= 4) And (XIndex Mod 2 = 0) Then
                                .LblTest.Text = CStr(-(10 - XIndex) * 10)
                                Deklarationen.Brush.Color = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width / 2, Y)
                            ElseIf (XIndex > 10) And (XIndex <= 16) And (XIndex Mod 2 = 0) Then
                                .LblTest.Text = CStr((XIndex - 10) * 10)
                                Deklarationen.Brush.Color = System.Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width / 2, Y)
                            ElseIf XIndex = 10 Then
                                .LblTest.Text = CStr(0)
                                Deklarationen.Brush.Color = System.Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width / 2, Y)
                            End If
                            ' The line at step 10, the zero point, is drawn in black; every other
                            ' line uses COLOR_FONT.
                            If XIndex = 10 Then
                                MarkPen.Color = Color.Black
                            Else
                                MarkPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            grafikdatei.DrawLine(MarkPen, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                    Case 4
                        ' The grid is 14 columns by 12 rows, and the rows are counted upward from
                        ' the bottom edge.
                        .StepX = CSng(.PicWidth / 14)
                        .StepY = CSng(.PicHeight / 12)
                        X = .PicLeft
                        Y = .PicTop
                        ' Linien
                        For Punkte = 1 To 11
                            Y = .PicTop + .PicHeight - Punkte * .StepY
                            ' Odd rows get the label Punkte − 6, so rows 1 to 11 read −5, −3, −1,
                            ' 1, 3 and 5. Row 6, the zero line, is drawn in red.
                            If Punkte Mod 2 = 1 Then
                                .LblTest.Text = CStr(Punkte - 6)
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width, CSng(Y - .LblTest.Height / 2))
                            End If
                            If Punkte = 6 Then
                                MarkPen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                MarkPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            grafikdatei.DrawLine(MarkPen, 0, Y - .PicTop, CSng(.PicWidth), Y - .PicTop)
                        Next

                        X = .PicLeft
                        Y = .PicTop + .PicHeight
                        Deklarationen.Brush.Color = System.Drawing.Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X + .PicWidth - .LblTest.Width, Y)
                        MarkPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Even columns 0 to 12 get the labels 0, 5, …, 60, and grid lines are
                        ' drawn only at columns 1 to 12.
                        For XIndex = 0 To 14
                            X = .PicLeft + XIndex * .StepX
                            If (XIndex < 14) And (XIndex Mod 2 = 0) Then
                                .LblTest.Text = CStr(XIndex * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphFont, Deklarationen.Brush, X - .LblTest.Width / 2, Y)
                            End If
                            If (XIndex <> 0) And (XIndex < 13) Then _
                            grafikdatei.DrawLine(MarkPen, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                End Select
                End Using

                ' After drawing, the auxiliary pictures are hidden and the bitmap selection is
                ' reset to 0. Invalidate makes the canvas repaint its updated image.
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
            ' Drawing errors are reported only when Debugvar is set; otherwise they are dropped
            ' without a log entry.
            If Deklarationen.Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString(), "BiLevel.vb")
        Finally
            MarkPen.Dispose()
        End Try
    End Sub

#End Region

End Class
