' Keeps the settings form's panels in step with user actions. Clicking the therapy panel is mapped
' to one of four corner rectangles. The matching settings panel is enabled, the others are
' disabled, SelectedCurveIndex is recorded and the device handle redraws the settings graphic.
' When the softstart panel's Enabled state flips, the panel and label colours change. On enabling,
' the softstart pressure combo is resynchronised from the device parameter for the current mode.
' The softstart, respiration, FLEX and mask alarm panels, SelectedCurveIndex and prDeviceHandle
' are shared between these handlers.
Imports log4net

Imports System.ComponentModel
Imports ObdeRa.gui
Imports System.Drawing.Drawing2D
Imports Tools
Imports ClassLibrary.GraphicDisplay
Imports nunit.framework


Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs whenever PnlSoftstart.Enabled changes, so a panel enabled through
    ''' ViewUtils.enableControl in CheckMousePosition also passes through here.
    ''' </summary>
    Private Sub PnlSoftstart_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlSoftstart.EnabledChanged

        Try
            If PnlSoftstart.Enabled Then
                PnlSTime.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                Me.LblSTime.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                PnlSPress.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                Me.LblSPress.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

                PnlMaskTest.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                Me.LblMaskTest.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

                ' Setting SelectedIndex on an empty combo throws, so the resync is skipped until
                ' the items are filled.
                If Me.CboSPress.Items.Count > 0 Then

                    ' The combo index is the parameter's offset from its minimum in steps, e.g.
                    ' Value 6, Min 4, VStep 0.5 gives (6-4)/0.5 = 4. CInt rounds a non-whole
                    ' quotient to the nearest integer. Mode 0 reads the CPAP value, 1 APAP, 2 Flex
                    ' and 3 to 5 BIPAP. Any other mode leaves the current selection unchanged.
                    If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                        Me.CboSPress.SelectedIndex = CInt((prDeviceHandle.DevicePara(ParaNames.SoftPressCPAP).Value - prDeviceHandle.DevicePara(ParaNames.SoftPressCPAP).Min) / prDeviceHandle.DevicePara(ParaNames.SoftPressCPAP).VStep)

                    ElseIf prDeviceHandle.DevicePara(ParaNames.Mode).Value = 1 Then

                        Me.CboSPress.SelectedIndex = CInt((prDeviceHandle.DevicePara(ParaNames.SoftPressAPAP).Value - prDeviceHandle.DevicePara(ParaNames.SoftPressAPAP).Min) / prDeviceHandle.DevicePara(ParaNames.SoftPressAPAP).VStep)

                    ElseIf prDeviceHandle.DevicePara(ParaNames.Mode).Value = 2 Then
                        Me.CboSPress.SelectedIndex = CInt((prDeviceHandle.DevicePara(ParaNames.SoftPressFlex).Value - prDeviceHandle.DevicePara(ParaNames.SoftPressFlex).Min) / prDeviceHandle.DevicePara(ParaNames.SoftPressFlex).VStep)

                    ElseIf prDeviceHandle.DevicePara(ParaNames.Mode).Value = 3 Or prDeviceHandle.DevicePara(ParaNames.Mode).Value = 4 Or prDeviceHandle.DevicePara(ParaNames.Mode).Value = 5 Then
                        Me.CboSPress.SelectedIndex = CInt((prDeviceHandle.DevicePara(ParaNames.SoftPressBIPAP).Value - prDeviceHandle.DevicePara(ParaNames.SoftPressBIPAP).Min) / prDeviceHandle.DevicePara(ParaNames.SoftPressBIPAP).VStep)

                    End If

                End If

            Else

                ' A disabled panel is painted with the form background so it looks inactive.
                PnlSTime.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                Me.LblSTime.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlSPress.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                Me.LblSPress.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                PnlMaskTest.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                Me.LblMaskTest.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
            End If


        Catch ex As Exception
            ' Errors are only reported when Debugvar is set; otherwise they are swallowed.
            If Debugvar = True Then
                ErrorMessage("PnlSoftstart_EnabledChanged, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try
    End Sub


    Private Sub PnlTherapy_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlTherapy.MouseDown
        Dim pt As System.Drawing.Point
        Try
            ' Mouse coordinates are relative to PnlTherapy, so the corner rectangles must use that
            ' panel's coordinate space.
            pt.X = e.X
            pt.Y = e.Y
            CheckMousePosition(pt)
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("PointInRect, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try
    End Sub


    'Prüft ob ein Punkt in einem Rechteck liegt
    Public Function PointInRect(ByVal p As System.Drawing.Point, ByVal rect As Drawing.Rectangle) As Boolean
        Try
            ' Both edges are inclusive, so with X 10 and Width 20, p.X of 30 counts as inside. If
            ' an exception is caught, the function ends without Return and yields False.
            If ((p.X >= rect.X And p.X <= rect.X + rect.Width) And (p.Y >= rect.Y And p.Y <= rect.Y + rect.Height)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("PointInRect, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try
    End Function


    'Prüft ob ein Punkt in einem Rechteck liegt
    Public Function PointInRect(ByVal p As System.Drawing.PointF, ByVal rect As Drawing.Rectangle) As Boolean
        Try
            ' Same inclusive test for a floating-point point, e.g. X 30.0 against X 10, Width 20
            ' is inside.
            If ((p.X >= rect.X And p.X <= rect.X + rect.Width) And (p.Y >= rect.Y And p.Y <= rect.Y + rect.Height)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("PointInRect, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try
    End Function


    'Die Position des Mauszeigers auswerten
    Private Sub CheckMousePosition(ByVal p As System.Drawing.Point)
        Dim reload As Boolean = False
        Try
            ' The top-left rectangle selects the pressure curve (index 1). The other panels are
            ' disabled even when PnlPressure is hidden, but the index and redraw only follow if it
            ' is visible.
            If PointInRect(p, TLRect) Then
                ' Clicking the curve that is already selected returns at once, so no panel states
                ' change and no redraw happens.
                If Me.SelectedCurveIndex = 1 Then Return
                ViewUtils.enableControl(PnlPressure, True)
                ViewUtils.enableControl(PnlRespiration, False)
                ViewUtils.enableControl(PnlFLEXsettings, False)
                ViewUtils.enableControl(PnlSoftstart, False)
                ViewUtils.enableControl(PnlMaskAlarm, False)

                If PnlPressure.Visible Then
                    Me.SelectedCurveIndex = 1
                    reload = True
                End If
            End If

            If PointInRect(p, TRRect) Then
                ' In the top-right rectangle the FLEX panel takes precedence (index 5).
                ' PnlRespiration's enabled state is not touched in this branch.
                If PnlFLEXsettings.Visible Then
                    If Me.SelectedCurveIndex = 5 Then Return

                    ViewUtils.enableControl(PnlPressure, False)
                    ViewUtils.enableControl(PnlFLEXsettings, True)
                    ViewUtils.enableControl(PnlSoftstart, False)
                    ViewUtils.enableControl(PnlMaskAlarm, False)
                    Me.SelectedCurveIndex = 5
                    reload = True
                Else
                    ' Without a visible FLEX panel, a visible respiration panel selects index 2.
                    ' If neither is visible, the click has no effect.
                    If PnlRespiration.Visible Then
                        If Me.SelectedCurveIndex = 2 Then Return

                        ViewUtils.enableControl(PnlPressure, False)
                        ViewUtils.enableControl(PnlRespiration, True)
                        ViewUtils.enableControl(PnlSoftstart, False)
                        ViewUtils.enableControl(PnlMaskAlarm, False)
                        Me.SelectedCurveIndex = 2
                        reload = True
                    End If

                End If
            End If

            ' The bottom-left rectangle selects softstart (index 3). Enabling PnlSoftstart raises
            ' its EnabledChanged handler above.
            If PointInRect(p, BLRect) Then
                If Me.SelectedCurveIndex = 3 Then Return

                ViewUtils.enableControl(PnlPressure, False)
                ViewUtils.enableControl(PnlRespiration, False)
                ViewUtils.enableControl(PnlFLEXsettings, False)
                ViewUtils.enableControl(PnlSoftstart, True)
                ViewUtils.enableControl(PnlMaskAlarm, False)
                If PnlSoftstart.Visible Then
                    Me.SelectedCurveIndex = 3
                    reload = True
                End If
            End If

            ' The bottom-right rectangle selects the mask alarm (index 4).
            If PointInRect(p, BRRect) Then
                If Me.SelectedCurveIndex = 4 Then Return

                ViewUtils.enableControl(PnlPressure, False)
                ViewUtils.enableControl(PnlRespiration, False)
                ViewUtils.enableControl(PnlFLEXsettings, False)
                ViewUtils.enableControl(PnlSoftstart, False)
                ViewUtils.enableControl(PnlMaskAlarm, True)
                If PnlMaskAlarm.Visible Then
                    Me.SelectedCurveIndex = 4
                    reload = True
                End If
            End If

            ' The graphic is redrawn only when a new curve index was actually stored.
            If reload Then
                prDeviceHandle.UpdateSettingsGraphicDisplay()
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method CheckMousePosition" & ex.ToString, ex.StackTrace)
        End Try
    End Sub

End Class
