' Adapts the inherited device behaviour to one device model. It builds the parameter popup, which
' offers a single mode plus inspiratory pressure, and draws axes and grids for the settings
' diagrams. It also converts between the device's raw parameter bytes and the DevicePara entries.
' WriteDeviceParameters decodes a received byte block into DevicePara values. WriteParaSend starts
' from the stored raw bytes and overwrites only the fields whose parameter is marked changed, so
' untouched bytes are sent back as they came. Both conversions finish by copying every Value into
' Saved, and the popup, drawing and conversion methods report caught errors only when Debugvar is
' set.
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.gui


Public Class VivaATMEL
    Inherits Viva

    ''' <summary>
    ''' Runs the base setup first, then replaces the display and timing settings that differ for
    ''' this model; the values 95 and 500 are kept as given.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ShowAll = True
        Me.Bound = Deklarationen.EnumBounds.Bound95
        ' RealTimeData becomes a two-by-one Object array: first dimension 0..1, second dimension 0
        ' only.
        Device.RealTimeData = New Object(1, 0) {}
        WaitTime = 500
    End Sub

    ''' <summary>
    ''' Builds the parameter popup on top of the base layout and adds only the mode and inspiratory
    ''' pressure controls. IsInitialized stays False for the whole build and becomes True only at
    ''' the end.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        Frm.IsInitialized = False
        Try
            Try
                MyBase.DesignView(Frm)

                ' Control listeners are detached while the combos are filled and colored. The
                ' Finally block re-attaches them, so they come back even if building the view
                ' throws.
                Frm.unregisterCtrlListener()

                Dim entries As IList
                ' show mode control
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
                ' initialize labels
                Frm.LblMode.Text = PRFrmMain.DeviceLng(9)

                ' initialize controls
                entries = DeviceMode.getParameterEntryList(New DeviceMode() {DeviceMode.MONOLEVEL})
                ' The mode combo is filled from a list built from MONOLEVEL alone, so this popup
                ' offers exactly one mode.
                ViewUtils.initParameterControl(Frm.CboMode, Device.DevicePara(ParaNames.Mode), entries)
                ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressureInsp), False)
                ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressureInsp)

                ' Runs after both parameter rows are made visible, so the layout accounts for
                ' every shown control.
                Frm.alignControls()

            Catch ex As Exception
                ' The exception is swallowed here; without Debugvar it leaves no trace, and the
                ' method still finishes and sets IsInitialized.
                If Debugvar = True Then
                    ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "MonoLevel")
                End If

            End Try
        Finally
            Frm.registerCtrlListener()


        End Try

        Frm.IsInitialized = True

    End Sub

    ''' <summary>
    ''' Redraws the settings diagram chosen by SelectedCurveIndex. Labels and unit texts go onto the
    ''' panel graphics, while grid lines go onto the canvas bitmap in coordinates relative to the
    ''' picture origin.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        Dim k, i, SelectedIndex As Integer
        Dim picThickness As Integer
        Dim GraphicOut As Drawing.Graphics
        Dim FontNorm As New Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8, Drawing.FontStyle.Regular)
        Dim Left, Top As Single
        Dim pntBackground As New Drawing.Pen(Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND))

        Try
            ' The locally created font is released and the shared FontNormal is used instead, so
            ' FontNorm must not be disposed later in this method.
            FontNorm.Dispose()
            FontNorm = FontNormal
            With prFrmSettings
                Dim AxisMaxPressure As Integer
                SelectedIndex = .SelectedCurveIndex
                ' Index 2 only sets the title; no branch of the drawing Select below handles it,
                ' so that diagram keeps a cleared canvas without axes.
                Select Case SelectedIndex
                    Case 1 ' Pressure
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2 ' Respiration
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3 ' Softstart
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4 ' MaskAlarm
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select

                ' Without a canvas image there is nothing to draw on; leaving here still runs the
                ' Finally block, which disposes the pen while GraphicOut is still Nothing.
                If .PicDrawCanvas.Image Is Nothing Then
                    Exit Sub
                End If

                GraphicOut = Drawing.Graphics.FromImage(.PicDrawCanvas.Image)
                ' The form keeps the panel Graphics between calls, so the previous one is disposed
                ' before a new one is created.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                .GraPnlGraphic.Clear(Drawing.ColorTranslator.FromOle(COLOR_PANEL))
                GraphicOut.Clear(Drawing.ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' Converts the device maximum into display units and rounds it into an Integer.
                ' For example, Max 200 with Convert 10 gives an axis top of 20, and the Y axis
                ' gets one step per unit.
                AxisMaxPressure = Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert
                If AxisMaxPressure Mod 5 = 0 Then
                    picThickness = 5
                Else
                    If AxisMaxPressure Mod 3 = 0 Then
                        picThickness = 3
                    Else
                        picThickness = 3
                    End If
                End If

                ' i holds the minimum inspiratory pressure in display units; only the softstart
                ' diagram uses it, to draw its baseline.
                i = Device.DevicePara(ParaNames.PressureInsp).Min / Device.DevicePara(ParaNames.PressureInsp).Convert
                Select Case SelectedIndex
                    Case 1  ' Pressure
                        ' One display unit of pressure takes StepY pixels. For example, a
                        ' PicHeight of 200 with an axis maximum of 20 gives 10 pixels per unit.
                        .StepY = CSng(.PicHeight / AxisMaxPressure)
                        .StepX = .PicWidth / 6
                        Left = 0
                        Top = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left, Top)
                        Left = .PicLeft
                        Top = .PicTop
                        pntBackground.Color = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For k = 0 To AxisMaxPressure

                            .LblTest.Text = AxisMaxPressure - k ' Y-Werte messen
                            Top = .PicTop + k * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left - .LblTest.Width, Top - .LblTest.Height / 2)
                            If (k <> 0) And (k <> AxisMaxPressure) Then
                                ' Top - PicTop turns the panel coordinate back into a canvas
                                ' coordinate, because the canvas bitmap starts at the picture
                                ' origin.
                                GraphicOut.DrawLine(pntBackground, 0, Top - .PicTop, .PicWidth, Top - .PicTop) ' Horizontalen Strich zeichnen
                            End If

                        Next

                        'the small bitmaps will show us the waveform
                        .VerBitmap1 = DirectCast(.PicAux1.Image, System.Drawing.Bitmap)


                    ' Softstart uses the same pressure Y axis, but its X axis has 20 columns with
                    ' the zero point at column 10.
                    Case 3  ' Softstart
                        .StepY = CSng(.PicHeight / AxisMaxPressure)
                        .StepX = .PicWidth / 20
                        Left = 0
                        Top = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Drawing.Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left, Top)
                        Left = .PicLeft
                        Top = .PicTop
                        pntBackground.Color = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For k = 0 To AxisMaxPressure
                            .LblTest.Text = AxisMaxPressure - k ' Y-Werte messen
                            Top = .PicTop + k * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left - .LblTest.Width, Top - .LblTest.Height / 2)
                            If (k <> 0) And (k <> AxisMaxPressure) Then
                                GraphicOut.DrawLine(pntBackground, 0, Top - .PicTop, .PicWidth, Top - .PicTop) ' Horizontalen Strich 
                            End If

                        Next
                        pntBackground.Color = Drawing.Color.Black
                        ' A black horizontal line marks the minimum pressure i, counted from the
                        ' top as (max - i) steps. For example, a maximum of 20, a minimum of 4 and
                        ' a StepY of 10 put it at y = 160.
                        GraphicOut.DrawLine(pntBackground, 0, .StepY * (AxisMaxPressure - i), .PicWidth, .StepY * (AxisMaxPressure - i))
                        Left = .PicLeft
                        Top = .PicTop + .PicHeight
                        Brush.Color = Drawing.ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left, Top)
                        Brush.Color = Drawing.Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left + .PicWidth - .LblTest.Width, Top)

                        ' Columns 4, 6 and 8 get the red labels -60, -40 and -20, matching the red
                        ' "sec." unit on the left. Columns 12, 14 and 16 get the black labels 20,
                        ' 40 and 60 for the "min." side, and column 10 is labelled 0. Every column
                        ' 1 to 19 gets a vertical line, and only the zero column is black.
                        For k = 1 To 19

                            Left = .PicLeft + k * .StepX ' X-Werte messen
                            ' Timeticks zeichnen
                            If (k < 10) And (k >= 4) And (k Mod 2 = 0) Then
                                .LblTest.Text = (0 - (10 - k)) * 10
                                Brush.Color = Drawing.ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left - .LblTest.Width / 2, Top)
                            ElseIf (k > 10) And (k <= 16) And (k Mod 2 = 0) Then
                                .LblTest.Text = (k - 10) * 10
                                Brush.Color = Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left - .LblTest.Width / 2, Top)
                            ElseIf k = 10 Then
                                .LblTest.Text = 0
                                Brush.Color = Drawing.Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left - .LblTest.Width / 2, Top)
                            End If

                            If k = 10 Then
                                pntBackground.Color = Drawing.Color.Black
                            Else
                                pntBackground.Color = Drawing.ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            GraphicOut.DrawLine(pntBackground, Left - .PicLeft, 0, Left - .PicLeft, .PicHeight)
                        Next
                        'the small bitmaps will show us the waveform

                        'this one is only used to clear the points
                        .HorBitmap1 = DirectCast(.PicAux4.Image, System.Drawing.Bitmap)
                        'this one will show us the rectangle that is drawn
                        .HorBitmap2 = DirectCast(.PicAux4.Image, System.Drawing.Bitmap)

                    ' The mask alarm grid is fixed at 14 columns and 12 rows, whatever the
                    ' device's pressure range.
                    Case 4 ' MaskAlarm
                        .StepX = .PicWidth / 14
                        .StepY = .PicHeight / 12
                        Left = .PicLeft
                        Top = .PicTop

                        ' Rows count upward from the bottom edge. Odd rows are labelled k - 6,
                        ' which gives -5, -3, -1, 1, 3 and 5. Row 6 is the midpoint and gets a red
                        ' line but no label, because its k is even.
                        For k = 1 To 11
                            Top = .PicTop + .PicHeight - k * .StepY
                            If k Mod 2 = 1 Then
                                .LblTest.Text = k - 6
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left - .LblTest.Width, Top - .LblTest.Height / 2)
                            End If
                            If k = 6 Then ' RotMarkierung
                                pntBackground.Color = Drawing.ColorTranslator.FromOle(COLOR_RED)
                            Else
                                pntBackground.Color = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            GraphicOut.DrawLine(pntBackground, 0, Top - .PicTop, .PicWidth, Top - .PicTop)
                        Next

                        Left = .PicLeft
                        Top = .PicTop + .PicHeight
                        Brush.Color = Drawing.Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left + .PicWidth - .LblTest.Width, Top)
                        pntBackground.Color = Drawing.ColorTranslator.FromOle(COLOR_FONT)

                        ' Even columns below 14 are labelled k * 5, from 0 to 60. Vertical lines
                        ' are drawn only for columns 1 through 12, so the outer edges and column
                        ' 13 stay unlined.
                        For k = 0 To 14
                            Left = .PicLeft + k * .StepX ' X-Werte messen
                            If (k < 14) And (k Mod 2 = 0) Then
                                .LblTest.Text = k * 5
                                .GraPnlGraphic.DrawString(.LblTest.Text, FontNorm, Brush, Left - .LblTest.Width / 2, Top)
                            End If
                            If (k <> 0) And (k < 13) Then
                                GraphicOut.DrawLine(pntBackground, Left - .PicLeft, 0, Left - .PicLeft, .PicHeight)
                            End If
                        Next


                        .HorBitmap1 = DirectCast(.PicAux4.Image, System.Drawing.Bitmap)
                        .VerBitmap1 = DirectCast(.PicAux1.Image, System.Drawing.Bitmap)

                End Select

                ' Whichever diagram was drawn, the auxiliary pictures are hidden and the bitmap
                ' selection is reset. Invalidate then forces the canvas to repaint with the new
                ' bitmap content.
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
            If Debugvar = True Then
                ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "Trend200.vb")
            End If
        Finally
            ' Only the pen and the bitmap Graphics are released here; the panel Graphics stays on
            ' the form and is disposed on the next call.
            pntBackground.Dispose()
            If GraphicOut IsNot Nothing Then GraphicOut.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the outgoing parameter block. ParaSend(k) starts as a copy of raw byte k + 16, which
    ''' puts each field at the same offset, minus 16, that WriteDeviceParameters reads it from. Only
    ''' fields whose parameter is marked Changed are overwritten.
    ''' </summary>
    Public Overrides Function WriteParaSend()
        Try
            Dim lngIndexCnt As Long
            Dim iTempValue As Integer
            Dim strTempValue As String

            ' This copy must come first: the bit updates below keep every bit of a byte except the
            ' one they replace, so the remaining bits have to be the stored ones.
            For lngIndexCnt = 0 To UBound(ParaSend)
                ParaSend(lngIndexCnt) = DeviceParameterData(lngIndexCnt + 16)
            Next lngIndexCnt

            If DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then
                ' Each flag update masks out its own bit and subtracts it, which clears the bit,
                ' then ORs in value * mask. For example, byte &H23 with AutoState 0 gives &H22.
                ' Values other than 0 or 1 would spill into neighbouring bits.
                iTempValue = ParaSend(0) And 1
                ParaSend(0) = CByte((ParaSend(0) - iTempValue) Or (1 * DevicePara(ParaNames.AutoState).Value))
            End If
            If DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(0) And 2
                ' The mask alarm bit is stored inverted: a state of 1 writes bit 1 as 0, which
                ' matches the 1 - bit decoding in WriteDeviceParameters.
                ParaSend(0) = CByte((ParaSend(0) - iTempValue) Or (2 * (1 - DevicePara(ParaNames.MaskAlarmState).Value)))
            End If
            If DevicePara(ParaNames.LCD).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(0) And 4
                ParaSend(0) = CByte((ParaSend(0) - iTempValue) Or (4 * DevicePara(ParaNames.LCD).Value))
            End If
            If DevicePara(ParaNames.SoftStartState).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(0) And &H20
                ParaSend(0) = CByte((ParaSend(0) - iTempValue) Or (&H20 * DevicePara(ParaNames.SoftStartState).Value))
            End If
            If DevicePara(ParaNames.DisplayAccuracy).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(0) And &H40
                ParaSend(0) = CByte((ParaSend(0) - iTempValue) Or (&H40 * DevicePara(ParaNames.DisplayAccuracy).Value))
            End If
            If DevicePara(ParaNames.HeatingState).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(0) And &H80
                ParaSend(0) = CByte((ParaSend(0) - iTempValue) Or (&H80 * DevicePara(ParaNames.HeatingState).Value))
            End If
            If DevicePara(ParaNames.PressureInsp).Changed = ParaChangedState.Changed Then
                ParaSend(1) = CByte(DevicePara(ParaNames.PressureInsp).Value)
            End If
            If DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then
                ParaSend(2) = CByte(DevicePara(ParaNames.SoftStartTime).Value)
            End If
            If DevicePara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then
                ParaSend(3) = CByte(DevicePara(ParaNames.MaskTestTime).Value)
            End If
            If DevicePara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then
                ' The mask alarm time is stored on the device at double scale, so a value of 15 is
                ' sent as 30 and halved again when read back.
                ParaSend(4) = DevicePara(ParaNames.MaskAlarmTime).Value * 2
            End If

            If DevicePara(ParaNames.BlockGate).Changed = ParaChangedState.Changed Then
                ParaSend(5) = CByte(DevicePara(ParaNames.BlockGate).Value)
            End If
            If DevicePara(ParaNames.PressureExsp).Changed = ParaChangedState.Changed Then
                ParaSend(6) = CByte(DevicePara(ParaNames.PressureExsp).Value)
            End If

            If DevicePara(ParaNames.SlopeExsp).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(7) And &HF
                ' Only the low nibble of the slope is kept: &HF And 19 gives 3, and the result
                ' replaces bits 0 to 3 without touching the upper flags in byte 7.
                ParaSend(7) = CByte((ParaSend(7) - iTempValue) Or (&HF And DevicePara(ParaNames.SlopeExsp).Value))
            End If
            If DevicePara(ParaNames.BlockTMode).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(7) And &H10
                ParaSend(7) = CByte((ParaSend(7) - iTempValue) Or (&H10 * DevicePara(ParaNames.BlockTMode).Value))
            End If
            If DevicePara(ParaNames.MenuType).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(7) And &H20
                ParaSend(7) = CByte((ParaSend(7) - iTempValue) Or (&H20 * DevicePara(ParaNames.MenuType).Value))
            End If
            If DevicePara(ParaNames.MenuScroll).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(7) And &H40
                ParaSend(7) = CByte((ParaSend(7) - iTempValue) Or (&H40 * DevicePara(ParaNames.MenuScroll).Value))
            End If
            If DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed Then

                If DeviceModel.getInstance.CurrentDevice.SoftwareVersion = 4.9F Then

                    ' Language 1 is sent as &HF8 and any other value as &HF2.
                    ' WriteDeviceParameters maps these two bytes back to 1 and 0.
                    If DevicePara(ParaNames.Language).Value = 1 Then
                        ParaSend(8) = &HF8
                    Else
                        ParaSend(8) = &HF2
                    End If
                Else

                    If DevicePara(ParaNames.Language).Value = 1 Then
                        ParaSend(8) = &HF8
                    Else
                        ParaSend(8) = &HF2
                    End If
                End If

                ParaSend(9) = ParaSend(9)
            End If

            If DevicePara(ParaNames.Frequency).Changed = ParaChangedState.Changed Then
                ParaSend(21) = CByte(DevicePara(ParaNames.Frequency).Value)
            End If
            If DevicePara(ParaNames.InspirationPerCent).Changed = ParaChangedState.Changed Then
                ParaSend(22) = CByte(DevicePara(ParaNames.InspirationPerCent).Value)
            End If
            ' The pressure byte also carries the on/off state: 0 means disabled. For that reason
            ' it is rewritten when either the pressure or the state changes, and a disabled alarm
            ' always sends 0 whatever pressure is set.
            If (DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed) Or (DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed) Then
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(23) = 0
                Else
                    ParaSend(23) = CByte(DevicePara(ParaNames.MaskAlarmPress).Value)
                End If
            End If
            If DevicePara(ParaNames.Trigger).Changed = ParaChangedState.Changed Then
                ParaSend(25) = CByte(DevicePara(ParaNames.Trigger).Value)
            End If

            If DevicePara(ParaNames.DelayTime).Changed = ParaChangedState.Changed Then
                ParaSend(28) = CByte(DevicePara(ParaNames.DelayTime).Value)
            End If

            If DevicePara(ParaNames.SlopeInsp).Changed = ParaChangedState.Changed Then
                iTempValue = ParaSend(35) And &HF
                ParaSend(35) = CByte((ParaSend(35) - iTempValue) Or (&HF And DevicePara(ParaNames.SlopeInsp).Value))
            End If

            If DevicePara(ParaNames.Mode).Changed = ParaChangedState.Changed Then
                ' Bits 5 and 6 of byte 35 hold the mode. BIPAPS clears both bits, BIPAPST sets
                ' &H20 and BIPAPT sets &H40. Any other mode, including the MONOLEVEL offered by
                ' the popup, leaves the byte untouched. For example, &H47 with BIPAPST gives (&H47
                ' - &H40) Or &H20, which is &H27.
                iTempValue = ParaSend(35) And &H60
                'BLOCKED  
                If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                    ParaSend(35) = CByte(ParaSend(35) - iTempValue)
                End If
                'TRIGGERED    BIPAP-ST
                If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value Then
                    ParaSend(35) = CByte(ParaSend(35) - iTempValue Or &H20)
                End If
                'CONTROLLED = BIPAP-T
                If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                    ParaSend(35) = CByte(ParaSend(35) - iTempValue Or &H40)
                End If

            End If
            If DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Then
                ' The PIN always fills exactly four bytes: a shorter PIN is padded with Chr(0),
                ' and from a longer one only the first four characters are taken.
                strTempValue = CStr(DevicePara(ParaNames.PinCode).Value).PadRight(4, Chr(0))
                ParaSend(36) = Asc(Mid(strTempValue, 1, 1))
                ParaSend(37) = Asc(Mid(strTempValue, 2, 1))
                ParaSend(38) = Asc(Mid(strTempValue, 3, 1))
                ParaSend(39) = Asc(Mid(strTempValue, 4, 1))
            End If
            If DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                ' The comparison ignores case. A match is replaced by the six control characters
                ' Chr(0) to Chr(5), and the replacement is written back into the parameter's Value
                ' as well as the outgoing bytes.
                lngIndexCnt = InStr(DevicePara(ParaNames.IntroText).Value, "SydaRia", CompareMethod.Text)
                If lngIndexCnt > 0 Then
                    strTempValue = ""
                    For lngIndexCnt = 0 To 5
                        strTempValue = strTempValue & Chr(lngIndexCnt)
                    Next lngIndexCnt
                    strTempValue = strTempValue & ""
                    DevicePara(ParaNames.IntroText).Value = Replace(DevicePara(ParaNames.IntroText).Value, "SydaRia", strTempValue)

                End If
                strTempValue = DevicePara(ParaNames.IntroText).Value
                ' A text shorter than the 32 bytes of the field is padded with zeros.
                strTempValue = strTempValue.PadRight(32, Chr(0))
                ' ParaSend positions 48 to 79 take text characters 1 to 32, since lngIndexCnt - 47
                ' runs from 1 to 32. Text beyond 32 characters is dropped.
                For lngIndexCnt = 48 To 79
                    ParaSend(lngIndexCnt) = Asc(Mid(strTempValue, lngIndexCnt - 47, 1))
                Next lngIndexCnt
            End If

            ' Every parameter's Saved is set to its current Value, which makes the values just
            ' packed the new baseline.
            For lngIndexCnt = 0 To UBound(DevicePara)
                DevicePara(lngIndexCnt).Saved = DevicePara(lngIndexCnt).Value
            Next
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Decodes one raw parameter block into DevicePara. The clock fields are BCD, the counters are
    ''' two-byte values and two bytes are bit fields. The last two steps copy every Value into
    ''' Saved.
    ''' </summary>
    Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)
        Try
            Dim LngIndexCnt As Integer
            Dim iTempValue As Byte
            Dim arrParaBit(7) As Byte
            Dim bytParaData() As Byte = ParameterRawData
            Dim strTestText As String
            Dim lngPos As Integer

            ' Clock bytes are BCD: the hex digits are read back as decimal, so &H45 becomes 45. A
            ' nibble above 9 makes CInt throw, which skips every later field and lands in the
            ' Catch.
            Device.DevicePara(ParaNames.TimeMinute).Value = CInt(Hex(bytParaData(32)))
            Device.DevicePara(ParaNames.TimeHour).Value = CInt(Hex(bytParaData(31)))
            Device.DevicePara(ParaNames.WeekDay).Value = CInt(Hex(bytParaData(33)))
            Device.DevicePara(ParaNames.DateDay).Value = CInt(Hex(bytParaData(34)))
            Device.DevicePara(ParaNames.DateMonth).Value = CInt(Hex(bytParaData(35)))
            Device.DevicePara(ParaNames.DateYear).Value = CInt(Hex(bytParaData(36)))

            ' The seconds counter is reset before the device time is refreshed. The clock timer is
            ' only started while online.
            prFrmTimesCounters.TotalSecondCounter = 0
            DeviceModel.getInstance.CurrentDevice.updateTime()


            If Online = True Then
                prFrmTimesCounters.TimerNow.Enabled = True
            End If

            ' These counters are stored high byte first. For example, bytes 0 and 1 holding &H01
            ' and &H2C give 1 * 256 + 44, which is 300.
            Device.DevicePara(ParaNames.FilterTime).Value = bytParaData(1) + bytParaData(0) * 256
            Device.DevicePara(ParaNames.BlowerTime).Value = bytParaData(3) + bytParaData(2) * 256
            Device.DevicePara(ParaNames.StandByTime).Value = bytParaData(5) + bytParaData(4) * 256
            Device.DevicePara(ParaNames.TherapyTime).Value = bytParaData(7) + bytParaData(6) * 256

            Device.DevicePara(ParaNames.StandByRealTime).Value = bytParaData(13) + bytParaData(12) * 256
            Device.DevicePara(ParaNames.BlowerRealTime).Value = bytParaData(15) + bytParaData(14) * 256


            iTempValue = bytParaData(16)

            ' Splits byte 16 into eight bits, least significant first. For example, &H25 gives
            ' bits 0, 2 and 5 set.
            For LngIndexCnt = 0 To 7
                arrParaBit(LngIndexCnt) = iTempValue Mod 2
                iTempValue = iTempValue \ 2
            Next LngIndexCnt

            Device.DevicePara(ParaNames.AutoState).Value = arrParaBit(0)
            ' This value is provisional: the mask alarm pressure check further down overwrites
            ' MaskAlarmState.
            Device.DevicePara(ParaNames.MaskAlarmState).Value = 1 - arrParaBit(1)
            Device.DevicePara(ParaNames.LCD).Value = arrParaBit(2)
            Device.DevicePara(ParaNames.AlarmClockState).Value = arrParaBit(3)
            Device.DevicePara(ParaNames.BlowerState).Value = arrParaBit(4)
            Device.DevicePara(ParaNames.SoftStartState).Value = arrParaBit(5)
            Device.DevicePara(ParaNames.DisplayAccuracy).Value = arrParaBit(6)
            Device.DevicePara(ParaNames.HeatingState).Value = arrParaBit(7)

            Device.DevicePara(ParaNames.PressureInsp).Value = bytParaData(17)

            Device.DevicePara(ParaNames.SoftStartTime).Value = bytParaData(18)
            Device.DevicePara(ParaNames.MaskTestTime).Value = bytParaData(19)
            ' The device stores this time doubled; an odd byte yields a half-step value, such as
            ' 31 giving 15.5.
            Device.DevicePara(ParaNames.MaskAlarmTime).Value = bytParaData(20) / 2

            Device.DevicePara(ParaNames.BlockGate).Value = bytParaData(21)
            Device.DevicePara(ParaNames.PressureExsp).Value = bytParaData(22)

            iTempValue = bytParaData(23)

            For LngIndexCnt = 0 To 7
                arrParaBit(LngIndexCnt) = iTempValue Mod 2
                iTempValue = iTempValue \ 2
            Next LngIndexCnt

            Device.DevicePara(ParaNames.BlockTMode).Value = arrParaBit(4)
            Device.DevicePara(ParaNames.MenuType).Value = arrParaBit(5)
            Device.DevicePara(ParaNames.MenuScroll).Value = arrParaBit(6)
            Device.DevicePara(ParaNames.IsBiLevel).Value = arrParaBit(7)
            ' Unlike the counters, this field is read low byte first, from bytes 24 and 25. Byte
            ' 24 alone also selects the language, and any byte other than the two known codes
            ' leaves Language as it was.
            Device.DevicePara(ParaNames.TxtOffset).Value = bytParaData(24) + bytParaData(25) * 256
            If bytParaData(24) = &HF2 Then
                Device.DevicePara(ParaNames.Language).Value = 0
            ElseIf bytParaData(24) = &HF8 Then
                Device.DevicePara(ParaNames.Language).Value = 1
            End If
            Device.DevicePara(ParaNames.AlarmClockHour).Value = CInt(Hex(bytParaData(26)))
            Device.DevicePara(ParaNames.AlarmClockMinute).Value = CInt(Hex(bytParaData(27)))

            Device.DevicePara(ParaNames.Frequency).Value = bytParaData(37)
            Device.DevicePara(ParaNames.InspirationPerCent).Value = bytParaData(38)
            Device.DevicePara(ParaNames.MaskAlarmPress).Value = bytParaData(39)

            ' A pressure byte of 0 means the alarm is off: the state becomes 0 and the pressure is
            ' set to 30. Any other value turns the state on, and this wins over the flag bit
            ' decoded from byte 16.
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 0
                Device.DevicePara(ParaNames.MaskAlarmPress).Value = 30
            Else
                Device.DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            Device.DevicePara(ParaNames.AlarmClockSlumber).Value = bytParaData(40)


            ' A byte of 255 is treated as unset, and the parameter's default Def is used instead.
            If bytParaData(41) = 255 Then
                Device.DevicePara(ParaNames.Trigger).Value = Device.DevicePara(ParaNames.Trigger).Def
            Else
                Device.DevicePara(ParaNames.Trigger).Value = bytParaData(41)
            End If

            If bytParaData(44) = 255 Then
                Device.DevicePara(ParaNames.DelayTime).Value = Device.DevicePara(ParaNames.DelayTime).Def
            Else
                Device.DevicePara(ParaNames.DelayTime).Value = bytParaData(44)
            End If

            Device.DevicePara(ParaNames.FilterCycle).Value = bytParaData(46) + bytParaData(45) * 256
            Device.DevicePara(ParaNames.BlowerCycle).Value = bytParaData(48) + bytParaData(47) * 256
            Device.DevicePara(ParaNames.StandByCycle).Value = bytParaData(50) + bytParaData(49) * 256

            ' The mode is not decoded from the block; it is always reset to 0 here.
            Device.DevicePara(ParaNames.Mode).Value = 0

            ' PIN and serial number are taken byte by byte as characters: four bytes for the PIN,
            ' eight for the serial number. Zero bytes stay in the strings as Chr(0).
            Device.DevicePara(ParaNames.PinCode).Value = Chr(bytParaData(52)) & Chr(bytParaData(53)) & Chr(bytParaData(54)) & Chr(bytParaData(55))
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            For LngIndexCnt = 56 To 63
                Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(bytParaData(LngIndexCnt))
            Next LngIndexCnt

            Device.DevicePara(ParaNames.IntroText).Value = ""

            Dim TmpNumb As Long
            Dim Tmpumbchar As String

            ' The 32 intro text bytes are appended one by one. Seven specific byte values are
            ' swapped for other characters, and every other byte becomes Chr of itself.
            For LngIndexCnt = 64 To 95

                TmpNumb = CType(bytParaData(LngIndexCnt), Long)
                If TmpNumb = &H84 Then
                    Tmpumbchar = Chr(&HE4)

                ElseIf TmpNumb = &H8E Then
                    Tmpumbchar = Chr(&HC4)

                ElseIf TmpNumb = &H81 Then
                    Tmpumbchar = Chr(&HFC)

                ElseIf TmpNumb = &H9A Then
                    Tmpumbchar = Chr(&HDC)

                ElseIf TmpNumb = &H94 Then
                    Tmpumbchar = Chr(&HF6)

                ElseIf TmpNumb = &H99 Then
                    Tmpumbchar = Chr(&HD6)

                ElseIf TmpNumb = &HE0 Then
                    Tmpumbchar = Chr(&HDF)
                Else
                    Tmpumbchar = Chr(bytParaData(LngIndexCnt))

                End If

                Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & Tmpumbchar
            Next LngIndexCnt

            strTestText = ""
            lngPos = InStr(Device.DevicePara(ParaNames.IntroText).Value, strTestText, CompareMethod.Text)
            If lngPos > 0 Then
                Device.DevicePara(ParaNames.IntroText).Value = Replace(Device.DevicePara(ParaNames.IntroText).Value, strTestText, "SydaRia")
            End If

            Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value


            ' Copying Value into Saved for every entry makes the freshly read device values the
            ' baseline for later changes.
            For LngIndexCnt = 0 To UBound(DevicePara)
                DevicePara(LngIndexCnt).Saved = DevicePara(LngIndexCnt).Value
            Next


        Catch ex As Exception


            If Debugvar = True Then
                ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")

            End If
        End Try

    End Function

    ''' <summary>
    ''' Applies the base defaults first, then overrides the ones that differ for this device. Each
    ''' Def is paired with the same Value, so a fresh device starts at its default.
    ''' </summary>
    Public Overrides Function DefStructPara()
        MyBase.DefStructPara()

        Device.DevicePara(ParaNames.PressureInsp).Def = 60
        Device.DevicePara(ParaNames.PressureInsp).Value = 60

        Device.DevicePara(ParaNames.PressureExsp).Def = 60
        Device.DevicePara(ParaNames.PressureExsp).Value = 60


        ' Only the upper limit of the mask alarm pressure is changed here; its default and minimum
        ' come from the base.
        Device.DevicePara(ParaNames.MaskAlarmPress).Max = 40


        Device.DevicePara(ParaNames.Language).Def = 1
        Device.DevicePara(ParaNames.Language).Value = 1
        Device.DevicePara(ParaNames.Language).Factory = True


        Device.DevicePara(ParaNames.BlockGate).Def = 5
        Device.DevicePara(ParaNames.BlockGate).Value = 5
        Device.DevicePara(ParaNames.InspirationPerCent).Def = 40
        Device.DevicePara(ParaNames.InspirationPerCent).Value = 40
        ' &HF8 is the same code that WriteParaSend sends for Language 1, which matches the
        ' Language default of 1 set above.
        Device.DevicePara(ParaNames.TxtOffset).Def = &HF8
        Device.DevicePara(ParaNames.TxtOffset).Value = &HF8
    End Function
End Class
