' Colours the pressure-setting panels and labels to match whether PnlPressure is enabled, and the
' current device's type, mode, trigger, target volume and model ID decide which of them stay
' active. It also drives the settings graphic. Both Paint handlers hand drawing to prDeviceHandle.
' The canvas mouse handlers share IsMouseDown, SelectedBitmapIndex and MousePoint: MouseDown must
' first hit one of five rectangles, MouseMove then updates MousePoint and invalidates the canvas,
' and MouseUp or a move over PnlGraphic ends the drag.
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.Deklarationen     ''required for constants like COLOR_PANEL
Imports log4net

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form


#Region "variables"

#End Region


#Region " pressure panel enable "


    ''' <summary>
    ''' When the panel is enabled, every control is first set to COLOR_PANEL, and the
    ''' device-specific checks below then override some of them. The order matters: moving a check
    ''' above the bulk assignments would let them undo it. For example, with big type 13, Mode 5 and
    ''' Trigger 0, Press6 is first painted COLOR_PANEL and then greyed and its combo disabled.
    ''' </summary>
    Private Sub PnlPressure_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlPressure.EnabledChanged

        Try

            If PnlPressure.Enabled Then

                PnlPress1.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblPress1.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                PnlPress2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblPress2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                PnlPress3.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblPress3.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                PnlPress4.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblPress4.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                PnlPress5.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblPress5.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                PnlPress6.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblPress6.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

                ' change color
                CboPress6.Enabled = True

                PnlIFLEX.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblIFLEX.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                PnlEFLEX.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                LblEFLEX.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

                ' Only big types 13 and 15 can grey the sixth pressure, and only when the Mode
                ' parameter is 5 and Trigger is 0. Any other mode or trigger leaves Press6 in
                ' panel colour.
                If (GetDeviceBigType() = 13) Or _
                    (GetDeviceBigType() = 15) Then
                    If (prDeviceHandle.DevicePara(ParaNames.Mode).Value = 5) Then
                        If (prDeviceHandle.devicepara(ParaNames.Trigger).value = 0) Then
                            PnlPress6.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblPress6.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            CboPress6.Enabled = False    ' change color
                        End If
                    End If
                End If

                ' Only big type 15 activates the target-volume and inspiration-time panels here.
                ' Add-pressure follows TargetVolume: a value of 0 greys it and disables its combo,
                ' and any other value shows and enables it.
                If (GetDeviceBigType() = 15) Then
                    PnlTVolume.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblTVolume.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    PnlMinInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblMinInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    PnlMaxInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    LblMaxInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

                    If (prDeviceHandle.DevicePara(ParaNames.TargetVolume).Value = 0) Then
                        PnlAddPressure.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblAddPressure.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        CboAddPressure.Enabled = False    ' change color
                    Else
                        PnlAddPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        LblAddPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        CboAddPressure.Enabled = True     ' change color
                    End If
                End If

                ' The null check on CurrentDevice keeps the ID comparisons from running when no
                ' device is selected. For the listed models, the inspiration-time panels are
                ' coloured only when neither ParaNames constant equals -1. This also covers models
                ' whose big type is not 15.
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    If (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VECTORETST20.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VECTORETIST20.ID) _
                    Or (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.CARATETIST20.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ICARATETIST20.ID) _
                    Or (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.TREND2ST20.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.MELODY4ST20.ID) _
                    Or (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOIVORYST20.ID) Then
                        If (ParaNames.MinimumInspirationTime <> -1 And ParaNames.MaximumInspirationTime <> -1) Then
                            PnlMinInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            LblMinInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            PnlMaxInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            LblMaxInspTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        End If
                    End If
                End If

            Else
                ' panel pressure is disabled

                ' then set background color of each pressure panel to background color
                PnlPress1.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblPress1.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlPress2.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblPress2.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlPress3.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblPress3.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlPress4.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblPress4.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlPress5.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblPress5.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlPress6.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblPress6.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                ' In the disabled branch, every panel and label, including the type-15-only ones,
                ' goes to background colour whatever the device type. CboPress6 and CboAddPressure
                ' keep their current Enabled state here.
                PnlIFLEX.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblIFLEX.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlEFLEX.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblEFLEX.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                PnlTVolume.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblTVolume.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlAddPressure.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblAddPressure.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                PnlMinInspTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblMinInspTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlMaxInspTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblMaxInspTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

            End If


        Catch ex2 As Exception
            ' The exception is logged through log4net rather than rethrown, so a failure in a
            ' device lookup leaves the colours partly updated but does not break the UI event.
            log.ErrorFormat("error in eventhandler PnlPressure_EnabledChanged " & ex2.ToString, ex2.StackTrace)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' draw graphic in panel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PnlGraphic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlGraphic.Paint

        Try

            ' Redrawing is delegated entirely to the device handle, so what appears in PnlGraphic
            ' depends on the device's own drawing code.
            prDeviceHandle.UpdateSettingsGraphicDisplay()

        Catch ex2 As Exception
            ' Errors are shown only when Debugvar is True; otherwise the paint failure is silently
            ' ignored.
            If Debugvar = True Then _
                ErrorMessage("PnlGraphic_Paint, " & ex2.ToString, "FrmSettins.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Hit-tests the press point against VerRect1 to VerRect3 and then HorRect1 to HorRect2, and
    ''' the first match wins. Indices 1 to 3 are the vertical rectangles and 4 to 5 the horizontal
    ''' ones. A point inside both VerRect2 and HorRect1 therefore selects 2.
    ''' </summary>
    Private Sub PicDrawCanvas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicDrawCanvas.MouseDown
        Dim myResult As Boolean

        Try

            ' IsMouseDown is cleared first so that a press outside every rectangle starts no drag.
            ' SelectedBitmapIndex is not reset in that case and keeps its previous value.
            IsMouseDown = False
            MousePoint.X = e.X
            MousePoint.Y = e.Y
            myResult = PointInRect(MousePoint, VerRect1)
            If myResult = True Then
                IsMouseDown = True
                SelectedBitmapIndex = 1
            Else
                myResult = PointInRect(MousePoint, VerRect2)
                If myResult = True Then
                    IsMouseDown = True
                    SelectedBitmapIndex = 2
                Else
                    myResult = PointInRect(MousePoint, VerRect3)
                    If myResult = True Then
                        IsMouseDown = True
                        SelectedBitmapIndex = 3
                    Else
                        myResult = PointInRect(MousePoint, HorRect1)
                        If myResult = True Then
                            IsMouseDown = True
                            SelectedBitmapIndex = 4
                        Else
                            myResult = PointInRect(MousePoint, HorRect2)
                            If myResult = True Then
                                IsMouseDown = True
                                SelectedBitmapIndex = 5
                            End If
                        End If
                    End If
                End If
            End If

            If IsMouseDown = True Then
                ' Indices 4 and 5 (the HorRect hits) get the VSplit cursor, and indices 1 to 3
                ' (the VerRect hits) get HSplit.
                If SelectedBitmapIndex >= 4 Then
                    PicDrawCanvas.Cursor = Cursors.VSplit
                Else
                    PicDrawCanvas.Cursor = Cursors.HSplit
                End If
            End If
        Catch ex2 As Exception
            If Debugvar = True Then _
                ErrorMessage("PicDrawCanvas_MouseDown, " & ex2.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub PicDrawCanvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicDrawCanvas.MouseUp

        Try

            ' Ending the drag, resetting the cursor and invalidating makes the canvas repaint once
            ' more after the button is released.
            IsMouseDown = False
            PicDrawCanvas.Cursor = Cursors.Default
            PicDrawCanvas.Invalidate()

        Catch ex2 As Exception
            If Debugvar = True Then _
                ErrorMessage("PicDrawCanvas_MouseUp, " & ex2.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub PicDrawCanvas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicDrawCanvas.MouseMove

        Try

            ' Both the drag flag and the left button are required, so moving with no button, or
            ' with another button, after a hit changes nothing. Each qualifying move stores the
            ' new position and forces PicDrawCanvas_Paint to run again.
            If IsMouseDown = True And e.Button = Windows.Forms.MouseButtons.Left Then
                MousePoint.X = e.X
                MousePoint.Y = e.Y
                PicDrawCanvas.Invalidate()
            End If

        Catch ex2 As Exception
            If Debugvar = True Then _
                ErrorMessage("PicDrawCanvas_MouseMove, " & ex2.ToString, "FrmSettins.vb")
        End Try

    End Sub

    ''' <summary>
    ''' draw graphic in panel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PicDrawCanvas_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicDrawCanvas.Paint
        Try

            ' The PaintEventArgs is passed straight through, so the device handle draws on the
            ' canvas's own Graphics for this paint cycle.
            prDeviceHandle.ShowGraphicDeviceSettings(e)

        Catch ex2 As Exception
            If Debugvar = True Then _
                ErrorMessage("PicDrawCanvas_Paint, " & ex2.ToString, "FrmSettins.vb")
        End Try
    End Sub

    Private Sub PnlGraphic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlGraphic.MouseMove

        Try
            ' A move reported by PnlGraphic clears the drag flag and the canvas cursor, so later
            ' canvas moves no longer update MousePoint until a new MouseDown hits a rectangle.
            IsMouseDown = False
            PicDrawCanvas.Cursor = Cursors.Default

        Catch ex2 As Exception
            If Debugvar = True Then _
                ErrorMessage("PnlGraphic_MouseMove, " & ex2.ToString, "FrmSettins.vb")
        End Try
    End Sub

End Class
