' Validates a change in the CboRsp2 combo, stores it as the inspiration setting of the current
' device, refreshes the I:E ratio label and redraws the preview canvas. Newer non-CI devices
' outside the six listed IDs keep an inspiration time clamped by pressure and frequency limits,
' while the rest keep an inspiration percentage. Each clamp reassigns CboRsp2.SelectedIndex and
' exits, so the handler runs again on the corrected index and saves only once the value passes
' every check. m_hasToCalculateRatio and m_ratioToKeep are form state shared with the rest of the
' form.
Option Strict Off
Option Explicit On
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

	'UPGRADE_WARNING: Event CboRsp2.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Public Sub CboRsp2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboRsp2.SelectedIndexChanged
        Try

            ' With no connected device there are no parameters to read, so the change is ignored.
            If (DeviceModel.getInstance.CurrentDevice Is Nothing) Then
                Exit Sub
            End If

            'still not sure about this.... if you change Hold by the mouse wheel when the form is not active, 
            'the CBO isn't synchronized, should be fixed
            'looks like it is a special feature for mouse wheel of a mouse not for mouse wheel of touch pad

            Dim sndr As ComboBox = CType(sender, ComboBox)

            ' Another combo with the same name can raise this event, such as one changed by the
            ' mouse wheel. Its index is copied so CboRsp2 matches it.
            If sender IsNot CboRsp2 And sndr.Name = CboRsp2.Name Then CboRsp2.SelectedIndex = sndr.SelectedIndex

            ' Takes the time-based path only for software 2.13 or later, without the CI protocol,
            ' and not for any of the six excluded IDs. All other devices use the percentage
            ' branch.
            If DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) _
            And DeviceModel.getInstance.CurrentDevice.IsCIProtocoll = False _
            And DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.POINT2ST20.ID _
            And DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.ATMOVITALS20.ID _
            And DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.ATMOVITALST20.ID _
            And DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.ATMOVITALST25.ID _
            And DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.POINT2S20.ID _
            And DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.POINT2ST25.ID Then

                ' Converts the index to a value as index * VStep + Min and compares it with the
                ' saved value. Red marks a change that has not been sent yet.
                If CboRsp2.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).VStep _
                        + prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min <> _
                        prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Saved Then
                    CboRsp2.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboRsp2.ForeColor = Color.Black
                End If

                ' The limit depends on the index difference between the two pressure combos. It is
                ' applied below as a lower bound on the index.
                Dim nMaxVal As Integer = ILimit(CboPress1.SelectedIndex - CboPress2.SelectedIndex)

                If nMaxVal - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min > CboRsp2.SelectedIndex Then
                    ' Setting the flag makes the next pass recompute the ratio. Changing
                    ' SelectedIndex raises this event again, which is why the handler exits here.
                    m_hasToCalculateRatio = True
                    CboRsp2.SelectedIndex = nMaxVal - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min
                    Exit Sub
                End If

                Dim nMinVal As Integer = ELimitMin(CboPress1.SelectedIndex - CboPress2.SelectedIndex)

                ' The 600 / f cycle value uses the frequency as Value / Convert. For example, f =
                ' 20 gives 30.
                Dim nMinInspDependsOnPressure As Integer = Math.Floor(600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert))
                Dim nValMin As Integer = nMinInspDependsOnPressure - nMinVal
                If nValMin - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min < CboRsp2.SelectedIndex Then
                    m_hasToCalculateRatio = True
                    ' Lowers the index to the upper bound, which is the cycle value minus the
                    ' pressure-dependent minimum.
                    CboRsp2.SelectedIndex = nValMin - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min
                    Exit Sub
                End If

                ' 480 / f is 80% of the 600 / f cycle and is capped at 80. For example, f = 5
                ' gives 96, which is capped to 80.
                Dim nValMax As Integer = Math.Floor(480 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert))
                If nValMax > 80 Then
                    nValMax = 80
                End If

                ' 120 / f is 20% of the cycle, the smallest allowed inspiration value. For
                ' example, f = 20 gives 6.
                Dim nValMaxExsp As Integer = Math.Floor(120 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert))

                Dim nValMaxInsp As Integer

                nValMaxInsp = CboRsp2.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).VStep + prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min
                If nValMaxInsp < nValMaxExsp Then
                    m_hasToCalculateRatio = True
                    ' Converts the value back to an index. With Option Strict Off, the division
                    ' result is rounded into the Integer index.
                    CboRsp2.SelectedIndex = (nValMaxExsp - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min) / prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).VStep
                    Exit Sub
                End If

                If nValMaxInsp > nValMax Then
                    m_hasToCalculateRatio = True
                    CboRsp2.SelectedIndex = (nValMax - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min) / prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).VStep
                    Exit Sub
                End If

                ' Reached only once every clamp has passed, so only a checked index is saved.
                prDeviceHandle.SaveParaChanges(ParaNames.InspirationPerTime, CboRsp2.SelectedIndex)

                If Me.m_hasToCalculateRatio Then
                    Dim inspmaxTime As Single = 600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)
                    Dim insptime As Integer = prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Value

                    ' The label shows 1:(cycle - insp) / insp. For example, cycle 30 and insp 10
                    ' give "1:2.0".
                    LblRsp4Value.Text = "1:" & Format((inspmaxTime - insptime) / insptime, "0.0")
                    ' The ratio is truncated to two decimals. For example, 2.067 becomes 2.06.
                    Me.m_ratioToKeep = Math.Floor((inspmaxTime - insptime) * 100 / insptime) / 100
                End If

                ' The flag is left True, so later passes recompute the ratio unless other code
                ' clears it.
                Me.m_hasToCalculateRatio = True
            Else
                If CboRsp2.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.InspirationPerCent).VStep _
                        + prDeviceHandle.DevicePara(ParaNames.InspirationPerCent).Min _
                        <> prDeviceHandle.DevicePara(ParaNames.InspirationPerCent).Saved Then
                    CboRsp2.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboRsp2.ForeColor = Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.InspirationPerCent, CboRsp2.SelectedIndex)

                Dim inspmaxTime As Single = 60 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)
                ' The cycle length cancels out, leaving (100 - p) / p for p = Value / Convert. For
                ' example, p = 33 gives 67 / 33, shown as "1:2.0".
                LblRsp4Value.Text = "1:" & Format(inspmaxTime * (1 - 0.01 * prDeviceHandle.DevicePara(ParaNames.InspirationPerCent).Value / prDeviceHandle.DevicePara(ParaNames.InspirationPerCent).Convert) _
                    / (inspmaxTime * 0.01 * prDeviceHandle.DevicePara(ParaNames.InspirationPerCent).Value / prDeviceHandle.DevicePara(ParaNames.InspirationPerCent).Convert), "0.0")
            End If

            ' The six IDs excluded from the time path get their own slope dependency calculation.
            If DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST20.ID _
            Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALS20.ID _
            Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST20.ID _
            Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST25.ID _
            Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2S20.ID _
            Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST25.ID Then
                Calcpoint2IslopeAndEslopeDependencys()
            Else
                Dim nBigType As Integer = GetDeviceBigType()
                ' For these device types, the slope combos are clamped again because their limits
                ' depend on the new inspiration setting.
                If nBigType = 6 Or nBigType = 7 Or nBigType = 13 Or nBigType = 15 Then
                    Dim nMax As Integer = ILimitMax()
                    If CboPress3.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min > nMax Then
                        CboPress3.SelectedIndex = nMax - prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min
                    End If

                    ' ELimit returns -1 when there is no limit, and in that case the exhalation
                    ' slope is left as it is.
                    Dim dMin As Integer = ELimit(0)
                    If dMin <> -1 And CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min > dMin Then
                        CboPress4.SelectedIndex = dMin - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                    End If
                End If
            End If

            ' Repaints the canvas so it shows the new settings.
            PicDrawCanvas.Invalidate()

        Catch ex As System.Exception
            ' Exceptions are only reported when Debugvar is set. Otherwise they are dropped and
            ' the form stays as it is.
            If Debugvar Then ErrorMessage("CboRsp2_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try
    End Sub

End Class
