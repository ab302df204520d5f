' Handles device and patient parameter edits, resets the device to factory parameters, and draws
' the axes of the settings graph. The saveParaChanges overloads compare an entered value with the
' parameter's Saved value, set its Changed flag to 1 or 0, and store the new Value. Indexes below
' 256 address Device.DevicePara, and 256 and above address Device.PatientPara at ParaIndex - 256.
' DeleteFactory stages factory defaults with Changed = 1, sends them and the clock, reads the
' device back, and clears each flag whose value matches its default. UpdateSettingsGraphicDisplay
' puts scale labels on the panel and grid lines into the canvas image for the selected curve.
Imports System
Imports System.Threading

Imports System.Drawing
Imports System.Windows.Forms


Imports ObdeRa.common
Imports ObdeRa.gui

Partial Public Class PointCPAP

    Inherits MonoLevel

    ''' <summary>
    ''' Only the listed parameter cases are handled, and any other index is ignored without changing
    ''' Value or Changed. The function sets no return value.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)

        Dim SavedFirstChar As Char
        Dim NewFirstChar As Char

        Dim i As Integer
        Dim lCnt As Integer
        Dim lTemp As Integer

        ' Indexes 0 to 255 are device parameters, and 256 and above are patient parameters offset
        ' by 256.
        If ParaIndex < 256 Then
            Select Case ParaIndex

                Case Deklarationen.ParaNames.SerialNumber
                    ' The serial number uses an exact string comparison, so a case or whitespace
                    ' difference counts as a change.
                    If Device.DevicePara(ParaIndex).Saved = sValue Then Device.DevicePara(ParaIndex).Changed = 0 Else Device.DevicePara(ParaIndex).Changed = 1
                    Device.DevicePara(ParaIndex).Value = sValue

                Case Deklarationen.ParaNames.IntroText
                    ' Trim plus CompareMethod.Text makes the intro text unchanged when it differs
                    ' only in surrounding blanks or letter case.
                    If StrComp(Trim(Device.DevicePara(ParaIndex).Saved), Trim(sValue), CompareMethod.Text) = 0 Then
                        Device.DevicePara(ParaIndex).Changed = 0
                    Else
                        ' When the texts differ, they still count as unchanged if both begin with
                        ' Chr(0), so two null-led texts are treated as equal whatever follows.
                        SavedFirstChar = Left(Device.DevicePara(ParaIndex).Saved, 1)
                        NewFirstChar = Left(Trim(sValue), 1)
                        If SavedFirstChar = Chr(0) And NewFirstChar = Chr(0) Then Device.DevicePara(ParaIndex).Changed = 0 Else Device.DevicePara(ParaIndex).Changed = 1
                    End If
                    Device.DevicePara(ParaIndex).Value = sValue

                Case Deklarationen.ParaNames.Language

                    ' The language is stored as its position in PRFrmMain.LngLng, not as the name.
                    ' If no entry matches, the For loop leaves lTemp at UBound + 1.
                    For lTemp = 0 To UBound(PRFrmMain.LngLng)
                        If StrComp(sValue, PRFrmMain.LngLng(lTemp), CompareMethod.Text) = 0 Then Exit For
                    Next
                    ' A name not in the list reverts Value to Saved and clears the flag instead of
                    ' storing an unknown language.
                    If lTemp > UBound(PRFrmMain.LngLng) Then
                        Device.DevicePara(ParaIndex).Value = Device.DevicePara(ParaIndex).Saved
                        Device.DevicePara(ParaIndex).Changed = 0
                    Else
                        ' For example, a name matching LngLng(2) stores 2 and is flagged only if
                        ' Saved is not 2.
                        If lTemp <> Device.DevicePara(ParaIndex).Saved Then
                            Device.DevicePara(ParaIndex).Changed = 1
                        Else
                            Device.DevicePara(ParaIndex).Changed = 0
                        End If
                        Device.DevicePara(ParaIndex).Value = lTemp
                    End If

            End Select
        Else
            ' Patient slots 0–5 and 12–15 are string values. Slot 7 is a date and goes through the
            ' DateTime overload.
            Select Case ParaIndex - 256
                Case 0, 1, 2, 3, 4, 5, 12, 13, 14, 15
                    If Device.PatientPara(ParaIndex - 256).Saved = sValue Then Device.PatientPara(ParaIndex - 256).Changed = 0 Else Device.PatientPara(ParaIndex - 256).Changed = 1
                    Device.PatientPara(ParaIndex - 256).Value = sValue
            End Select
        End If
    End Function

    ''' <summary>
    ''' Only patient slot 7 (ParaIndex 263) is handled. The date is packed into one integer and
    ''' compared with Saved like the string values.
    ''' </summary>
    Public Overridable Overloads Sub saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As DateTime)

        Dim lValue As Integer

        If ParaIndex >= 256 Then
            Select Case ParaIndex - 256
                Case 7
                    ' Day sits in the low byte, month in the next byte, and year from bit 16 up.
                    ' For example, day 15 and month 3 give 15 + 3*256 = 783 in the low 16 bits,
                    ' and the year is multiplied by 65536 and added.
                    lValue = dValue.Day + dValue.Month * 256 + dValue.Year * 256 * 256
                    If Device.PatientPara(ParaIndex - 256).Saved = lValue Then Device.PatientPara(ParaIndex - 256).Changed = 0 Else Device.PatientPara(ParaIndex - 256).Changed = 1
                    Device.PatientPara(ParaIndex - 256).Value = lValue

            End Select
        End If

    End Sub

#Region "Update functions"

    ''' <summary>
    ''' Assigns the fixed view positions for this device. An exception is reported only when
    ''' Debugvar is set.
    ''' </summary>
    Public Overrides Sub DefViewIndex()

        Try
            Deklarationen.ViewPatient = 0
            Deklarationen.ViewSettings = 1
            Deklarationen.ViewTherapy = 2
            Deklarationen.ViewDataEvents = 3
            Deklarationen.ViewTimesCounters = 4

        Catch ex As System.Exception
            If Deklarationen.Debugvar Then ErrorMessage("DefViewIndex, " & ex.ToString(), "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' The sequence is: erase memory, delete patient data, reset factory parameters, send the
    ''' clock, read back and verify. A send, read or verify error shows a message and returns before
    ''' the realtime read and view refresh. Exceptions are logged and shown, not passed on.
    ''' </summary>
    Public Overrides Function DeleteFactory()

        Dim lTxt As String
        Dim i As Integer

        Dim Y As Integer
        Dim Temp As Integer
        Dim SerNumber As Boolean = False
        Dim ModeChanged As Boolean = False

        Try

            ' The memory erase comes first, followed by a 500 ms pause before the next device
            ' commands.
            Deklarationen.prDeviceHandle.DeleteMemory()

            Thread.CurrentThread.Sleep(500)

            lTxt = ObdeRa.common.ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data Export")
            ChangeProgressCaption(lTxt)
            lTxt = ObdeRa.common.ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
            ChangeProgressComment(lTxt)

            Deklarationen.prDeviceHandle.DeletePatientData()

            lTxt = ObdeRa.common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(lTxt)

            ' Every Factory parameter gets its Def value and Changed = 1. The verification loop
            ' below checks only parameters that are still flagged.
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Factory Then
                    Device.DevicePara(i).Changed = 1
                    Device.DevicePara(i).Value = Device.DevicePara(i).Def
                End If
            Next
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()

            ' ParaSend is reused as the clock block: byte 0 is 0, bytes 1–3 are seconds, minutes
            ' and hours, byte 4 is &HFF, and bytes 5–7 are day, month and the year's last two
            ' digits.
            Deklarationen.ParaSend(0) = 0

            ' Now is read once so all fields come from the same instant. Separate calls could
            ' straddle a minute or day rollover and send mixed time parts.
            Dim dtNow As Date = Now
            Temp = Second(dtNow)
            Deklarationen.ParaSend(1) = CByte(Temp)
            Temp = Minute(dtNow)
            Deklarationen.ParaSend(2) = CByte(Temp)
            Temp = Hour(dtNow)
            Deklarationen.ParaSend(3) = CByte(Temp)
            Deklarationen.ParaSend(4) = &HFF

            Temp = DateAndTime.Day(dtNow)
            Deklarationen.ParaSend(5) = CByte(Temp)
            Temp = Month(dtNow)
            Deklarationen.ParaSend(6) = CByte(Temp)
            Temp = Year(dtNow)
            ' Only two year digits fit, so Mod 100 maps a year ending in 24 to 24.
            Temp = Temp Mod 100
            Deklarationen.ParaSend(7) = CByte(Temp)

            ' A non-zero result is an error code and is shown in the message box.
            Y = ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, Deklarationen.ParaSend, Deklarationen.prDeviceHandle.GetBlockNumber(16))

            ' Msg records that an error message was already shown, so a later read failure does
            ' not show a second one.
            Dim Msg As Boolean = False
            If Y <> 0 Then

                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & Y & vbCrLf & _
                Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)

                Msg = True
            End If
            Thread.CurrentThread.Sleep(50)

            lTxt = ObdeRa.common.ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(lTxt)

            ' Reads the parameter block back with command 0. A non-zero return is reported as code
            ' 1070 unless the send error was already shown.
            If ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.ReadData(CType(0, Byte), ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Msg = False Then
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1070" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                End If
                Msg = True
            End If

            ' After any send or read error, the method returns before parsing the data, verifying,
            ' or refreshing views.
            If Msg Then Exit Function

            ' The raw read-back is kept in DeviceParameterData and also passed to
            ' WriteDeviceParameters.
            Deklarationen.DeviceParameterData = ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.Data
            WriteDeviceParameters(99, ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.Data)

            ' A failed plausibility check shows message 1060, but the method carries on with
            ' verification.
            If Not PlausibilityPara() Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & vbCrLf & Deklarationen.PRFrmMain.IniLng(34) & vbCrLf & Deklarationen.PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
            End If

            ' Y is reused as a loop index. Each still-flagged Factory parameter whose Value equals
            ' Def is cleared. It also records whether the serial number or mode was among the
            ' reset values.
            For Y = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(Y).Changed = 1 And Device.DevicePara(Y).Factory Then
                    If Device.DevicePara(Y).Def = Device.DevicePara(Y).Value Then
                        If Y = Deklarationen.ParaNames.SerialNumber Then SerNumber = True
                        If Y = Deklarationen.ParaNames.SerialNumber Then SerNumber = True
                        If Y = Deklarationen.ParaNames.Mode Then ModeChanged = True
                        Device.DevicePara(Y).Changed = 0
                    Else
                        ' A mismatch on index 18 neither keeps the flag nor sets Msg. Any other
                        ' mismatch keeps Changed = 1 and leads to message 1080.
                        If Y <> 18 Then
                            Msg = True
                            Device.DevicePara(Y).Changed = 1
                        End If
                    End If
                End If
            Next

            ' Any mismatch stops the method before the realtime read and view refresh.
            If Msg Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1080" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                Exit Function
            End If

            ' Because And evaluates both operands, GetRealtimeDataRCI is called up to four times
            ' (Y from 0 to 3). Its result does not stop the refresh that follows.
            Y = 0
            While Not GetRealtimeDataRCI() And Y <= 2
                Y = Y + 1
            End While

            ' The two flags tell the main form whether the serial number or the mode was reset.
            Deklarationen.PRFrmMain.updateCurrentDeviceData(SerNumber, ModeChanged)

            ' Redraws the patient, settings, and times/counters views from the updated parameters.
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)

        Catch ex As Exception
            ' Exceptions from any step are logged and shown with the exception text. They are not
            ' rethrown.
            log.Error("error, while tried to delete memory and send factory settings", ex)
            MsgBox(Deklarationen.PRFrmMain.IniLng(4) + ex.Message + vbNewLine + Deklarationen.PRFrmMain.IniLng(5) + vbNewLine + Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
        End Try


    End Function

#End Region

#Region "Update display functions"

    ''' <summary>
    ''' Scale labels are drawn straight onto the panel's screen graphics, and grid lines go into
    ''' PicDrawCanvas.Image. The curve chosen by SelectedCurveIndex (1–4) decides the layout, and
    ''' the canvas is invalidated at the end to repaint.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        Dim Labelsource As String
        Dim sComment As String
        Dim CurvePressure As Bitmap
        Dim CurveRespiration As Bitmap
        Dim CurveSoftstart As Bitmap
        Dim CurveMaskAlarm As Bitmap
        Dim index As Integer
        Dim graphicCanvas As Graphics = Nothing
        Dim i As Integer
        Dim top As Single
        Dim left As Single
        Dim linePen As Pen = New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))

        Dim diffStep As Integer

        Dim stepSize As Integer
        Dim GraphicsFont As Font = New Drawing.Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim fontBrush As Color

        Try
            ' The font created above is disposed at once and replaced by the shared FontNormal,
            ' which is why Finally does not dispose GraphicsFont.
            GraphicsFont.Dispose()
            GraphicsFont = FontNormal

            With prFrmSettings

                index = .SelectedCurveIndex

                Select Case index

                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text

                End Select

                ' Without a canvas image there is nothing to draw into. Finally still disposes the
                ' pen.
                If .PicDrawCanvas.Image Is Nothing Then

                    Exit Sub
                End If

                'Definitions
                graphicCanvas = Graphics.FromImage(.PicDrawCanvas.Image)

                ' GraPnlGraphic is kept on the form between calls, so the previous panel graphics
                ' is disposed before a new one is created.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))

                graphicCanvas.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                Dim CpapFlex As Integer

                ' The pressure scale runs from 0 to the parameter's Max divided by Convert:
                ' PressCPAP in mode 0 and PressFlex otherwise. For example, Max 200 and Convert 10
                ' give CpapFlex = 20.
                If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                    CpapFlex = Device.DevicePara(ParaNames.PressCPAP).Max / Device.DevicePara(ParaNames.PressCPAP).Convert
                Else
                    CpapFlex = Device.DevicePara(ParaNames.PressFlex).Max / Device.DevicePara(ParaNames.PressFlex).Convert
                End If

                If (CpapFlex Mod 5) = 0 Then
                    stepSize = 5
                ElseIf (CpapFlex Mod 3) = 0 Then
                    stepSize = 3
                Else
                    stepSize = 3
                End If
                ' The unit label text comes from the PressureUnit parameter value.
                Labelsource = ViewUtils.getUnitString(Device.DevicePara(ParaNames.PressureUnit).Value)

                Select Case index

                    Case 1

                        '***************************************************************************************

                        .StepX = .PicWidth / 6
                        ' There is one row per pressure unit. For example, PicHeight 200 with
                        ' CpapFlex 20 gives StepY = 10.
                        .StepY = .PicHeight / CpapFlex
                        left = 0

                        top = .LblGraphic.Top + .LblGraphic.Height

                        .LblTest.Text = Labelsource

                        Brush.Color = Color.Black

                        ' The unit label goes at the panel's left edge, just below LblGraphic.
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left, top)
                        left = .PicLeft
                        top = .PicTop

                        linePen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Labels run from CpapFlex at the top to 0 at the bottom. Setting
                        ' LblTest.Text lets its Width and Height right-align and centre each label
                        ' left of the plot.
                        For i = 0 To CpapFlex
                            .LblTest.Text = CType(CpapFlex - i, String)
                            top = .PicTop + i * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left - .LblTest.Width, top - .LblTest.Height / 2)
                            ' The top and bottom edges get no grid line. Canvas coordinates are
                            ' relative to the image, hence top - PicTop.
                            If i <> 0 And i <> CpapFlex Then
                                graphicCanvas.DrawLine(linePen, 0, top - .PicTop, .PicWidth, top - .PicTop)
                            End If
                        Next

                        If Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        Else
                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                            .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                            .VerBitmap3 = CType(.PicAux1.Image, Bitmap)
                        End If

                    Case 2

                        '***************************************************************************************

                    Case 3

                        '***************************************************************************************

                        .StepY = .PicHeight / CpapFlex
                        ' The time axis has 20 columns, with column 10 as the zero line between
                        ' the "sec." part and the "min." part.
                        .StepX = .PicWidth / 20

                        left = 0

                        top = .LblGraphic.Top + .LblGraphic.Height

                        .LblTest.Text = Labelsource

                        Brush.Color = Color.Black

                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left, top)

                        left = .PicLeft
                        top = .PicTop

                        linePen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To CpapFlex
                            .LblTest.Text = CType(CpapFlex - i, String)
                            top = .PicTop + i * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left - .LblTest.Width, top - .LblTest.Height / 2)
                            If i <> 0 And i <> CpapFlex Then
                                graphicCanvas.DrawLine(linePen, 0, top - .PicTop, .PicWidth, top - .PicTop)
                            End If
                        Next


                        ' The axis captions go along the bottom edge: "sec." in red at the left
                        ' and "min." in black at the right.
                        left = .PicLeft
                        top = .PicTop + .PicHeight

                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)

                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left, top)

                        Brush.Color = Color.Black

                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left + .PicWidth - .LblTest.Width, top)

                        For i = 1 To 19
                            'Zeit
                            left = .PicLeft + i * .StepX
                            ' Even columns 4–8 get red labels -(10 - i)*10, giving -60, -40 and
                            ' -20. Columns 12–16 get black labels (i - 10)*10, giving 20, 40 and
                            ' 60, and column 10 is labelled 0.
                            If i < 10 And i >= 4 And (i Mod 2) = 0 Then
                                .LblTest.Text = CType((-(10 - i) * 10), String)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left - .LblTest.Width / 2, top)
                            Else
                                If i > 10 And i <= 16 And (i Mod 2) = 0 Then
                                    .LblTest.Text = CType(((i - 10) * 10), String)
                                    Brush.Color = Color.Black
                                    .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left - .LblTest.Width / 2, top)
                                Else
                                    If i = 10 Then
                                        .LblTest.Text = CType(0, String)
                                        Brush.Color = Color.Black
                                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left - .LblTest.Width / 2, top)
                                    End If
                                End If
                            End If

                            ' The zero column is drawn black and the other vertical lines in
                            ' COLOR_FONT.
                            If i = 10 Then
                                linePen.Color = Color.Black
                            Else
                                linePen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If


                            graphicCanvas.DrawLine(linePen, left - .PicLeft, 0, left - .PicLeft, .PicHeight)

                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                        '***************************************************************************************
                    Case 4

                        ' The grid has 14 columns and 10 rows, so rows 1–9 are inner lines counted
                        ' up from the bottom.
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 10

                        '***************************************************************************************

                        left = .PicLeft
                        top = .PicTop

                        For i = 1 To 9
                            top = .PicTop + .PicHeight - i * .StepY
                            ' Odd rows are labelled i - 5, so rows 1, 3, 5, 7 and 9 read -4, -2,
                            ' 0, 2 and 4. Row 5 is the zero line and is drawn red.
                            If i Mod 2 = 1 Then
                                .LblTest.Text = CType(i - 5, String)
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left - .LblTest.Width, top - .LblTest.Height / 2)
                            End If
                            If i = 5 Then
                                linePen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                linePen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If

                            graphicCanvas.DrawLine(linePen, 0, top - .PicTop, .PicWidth, top - .PicTop)
                        Next

                        left = .PicLeft
                        top = .PicTop + .PicHeight

                        Brush.Color = Color.Black

                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left + .PicWidth - .LblTest.Width, top)

                        linePen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        For i = 0 To 14
                            'Zeit
                            left = .PicLeft + i * .StepX

                            ' Even columns below 14 are labelled i*5, from 0 to 60. Vertical lines
                            ' are drawn only for columns 1–12.
                            If i < 14 And i Mod 2 = 0 Then
                                .LblTest.Text = CType(i * 5, String)
                                .GraPnlGraphic.DrawString(.LblTest.Text, GraphicsFont, Brush, left - .LblTest.Width / 2, top)
                            End If
                            If i <> 0 And i < 13 Then
                                graphicCanvas.DrawLine(linePen, left - .PicLeft, 0, left - .PicLeft, .PicHeight)
                            End If
                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                End Select


                ' Resets the selected bitmap and hides all auxiliary pictures and panel 2, so the
                ' next paint shows only the fresh grid.
                .SelectedBitmapIndex = 0
                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False
                .PicDrawCanvas.Invalidate()

            End With
        Catch ex As System.Exception
            ' Drawing errors are reported only when Debugvar is set. Otherwise the graph is left
            ' partly drawn.
            If Deklarationen.Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString(), "AutoCPAP.vb")
        Finally
            ' Only the canvas graphics and the pen are disposed here. GraPnlGraphic stays on the
            ' form for the next call.
            If graphicCanvas IsNot Nothing Then graphicCanvas.Dispose()
            linePen.Dispose()
        End Try

    End Sub

#End Region

End Class
