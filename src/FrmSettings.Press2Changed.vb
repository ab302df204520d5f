' Handles a change in the CboPress2 combo box on the settings form: it clamps the selection
' against the other pressure combos, marks the combo red when it differs from the saved device
' value, and records the new index with prDeviceHandle. Which parameter the combo edits, and which
' combos limit it, depend on the device big type and the current Mode value. After saving, some
' branches adjust the dependent slope settings. The drawing canvas is repainted at the end.
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    Public Sub CboPress2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboPress2.SelectedIndexChanged
        Try
            ' Until IsInitialized is true, index changes are ignored and nothing is saved.
            If IsInitialized = False Then Exit Sub
            If DeviceModel.getInstance.CurrentDevice Is Nothing Then Exit Sub
            Dim tmpCbo As ComboBox = CType(sender, ComboBox)
            ' If the event comes from a different ComboBox that has the same name, its index is
            ' copied onto CboPress2 so that the rest of the handler works on CboPress2.
            If (sender Is CboPress2) = False And tmpCbo.Name = CboPress2.Name Then
                CboPress2.SelectedIndex = tmpCbo.SelectedIndex
            End If
            Dim bigtype As Integer = GetDeviceBigType()
            If bigtype = devicedef.EnDeviceBigType.ATMOCOR_Z2C Or bigtype = devicedef.EnDeviceBigType.ATMOCOR_S2C_COMP Or bigtype = devicedef.EnDeviceBigType.ATMOCOR_S21_COMP Then
                ' In Mode 0 the handler returns before the repaint at the end, so nothing is saved
                ' or redrawn.
                If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                    Exit Sub
                ElseIf prDeviceHandle.DevicePara(ParaNames.Mode).Value = 1 Then
                    ' Because this is an ElseIf, the cap from CboPress3 is only applied when the
                    ' CboPress1 cap did not apply. Setting SelectedIndex to a new value raises
                    ' this event again, so the handler re-runs with the clamped index.
                    If CboPress2.SelectedIndex > CboPress1.SelectedIndex Then
                        CboPress2.SelectedIndex = CboPress1.SelectedIndex
                    ElseIf CboPress2.SelectedIndex > CboPress3.SelectedIndex Then
                        CboPress2.SelectedIndex = CboPress3.SelectedIndex
                    End If
                    ' The index is turned into a device value as index * VStep + Min, e.g. index
                    ' 3, VStep 10, Min 50 gives 80. That value is compared with Saved to show
                    ' unsaved changes in red.
                    If (CboPress2.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MinPress).VStep) + prDeviceHandle.DevicePara(ParaNames.MinPress).Min <> prDeviceHandle.DevicePara(ParaNames.MinPress).Saved Then
                        CboPress2.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboPress2.ForeColor = Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.MinPress, CboPress2.SelectedIndex)
                ElseIf prDeviceHandle.DevicePara(ParaNames.Mode).Value = 2 Then
                    ' In Mode 2 the same combo edits FlexLevel instead of MinPress, with no
                    ' clamping.
                    If (CboPress2.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.FlexLevel).VStep) + prDeviceHandle.DevicePara(ParaNames.FlexLevel).Min <> prDeviceHandle.DevicePara(ParaNames.FlexLevel).Saved Then
                        CboPress2.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboPress2.ForeColor = Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.FlexLevel, CboPress2.SelectedIndex)
                End If
            ElseIf bigtype = devicedef.EnDeviceBigType.ATMODUSTY Then
                ' For this type the combo edits PressureExsp and may not be above CboPress1. It
                ' continues with the clamped index instead of returning.
                If CboPress1.SelectedIndex < CboPress2.SelectedIndex Then
                    CboPress2.SelectedIndex = CboPress1.SelectedIndex
                End If
                If (CboPress2.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.PressureExsp).VStep) + prDeviceHandle.DevicePara(ParaNames.PressureExsp).Min <> prDeviceHandle.DevicePara(ParaNames.PressureExsp).Saved Then
                    CboPress2.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress2.ForeColor = Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.PressureExsp, CboPress2.SelectedIndex)

                CheckI_ESlopes()

            ElseIf bigtype = devicedef.EnDeviceBigType.ATMOSTAR_S Or _
                   bigtype = devicedef.EnDeviceBigType.ATMOCOR_M Or _
                   bigtype = devicedef.EnDeviceBigType.ATMOSTAR_SL Or _
                   bigtype = devicedef.EnDeviceBigType.ATMOSTAR_Z1Z2 Or _
                   bigtype = devicedef.EnDeviceBigType.ATMOLOG_AL Then
                ' With Mode 0 none of these types save anything, but the canvas is still
                ' repainted.
                If prDeviceHandle.DevicePara(ParaNames.Mode).Value > 0 Then

                    ' ATMO Vital / Ivory
                    If CboPress2.SelectedIndex < CboSPress.SelectedIndex Then
                        ' Returning here leaves the save to the event that this assignment raises.
                        CboPress2.SelectedIndex = CboSPress.SelectedIndex
                        Exit Sub
                    End If

                    ' For these Ivory models from software 4.3, the expiratory pressure must stay
                    ' at least 200 below the inspiratory pressure.
                    If (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYS20.ID Or DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST20.ID Or DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST30.ID) _
                    And DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(4.3) Then
                        Dim Inspvalue As Integer = CInt(prDeviceHandle.getSelectedParameterValue(CboPress1.SelectedIndex, ParaNames.PressureInsp))
                        Dim Expvalue As Integer = CInt(prDeviceHandle.getSelectedParameterValue(CboPress2.SelectedIndex, ParaNames.PressureExsp))
                        If ((Expvalue + 200) > Inspvalue) Then
                            ' The highest allowed value is converted back to an index. For
                            ' example, Insp 1500, Min 300 and VStep 100 give (1500 - 200 - 300) /
                            ' 100 = 10. CInt rounds a fractional result to the nearest integer.
                            CboPress2.SelectedIndex = CInt((Inspvalue - 200 - prDeviceHandle.DevicePara(ParaNames.PressureExsp).Min) / prDeviceHandle.DevicePara(ParaNames.PressureExsp).VStep)
                            Exit Sub
                        End If
                    End If

                    ' The expiratory index may not exceed the inspiratory index. Like the other
                    ' clamps, it returns and lets the re-raised event do the save.
                    If CboPress2.SelectedIndex > CboPress1.SelectedIndex Then
                        CboPress2.SelectedIndex = CboPress1.SelectedIndex
                        Exit Sub
                    End If

                    If (CboPress2.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.PressureExsp).VStep) + prDeviceHandle.DevicePara(ParaNames.PressureExsp).Min <> prDeviceHandle.DevicePara(ParaNames.PressureExsp).Saved Then
                        CboPress2.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboPress2.ForeColor = Color.Black
                    End If

                    prDeviceHandle.SaveParaChanges(ParaNames.PressureExsp, CboPress2.SelectedIndex)

                    ' The device list here is the same as the one below. Listed devices get the
                    ' point2 slope calculation, and all others get CheckI_ESlopes.
                    If Not (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID) Then

                        CheckI_ESlopes()

                    End If

                    If DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                        DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID Then

                        Calcpoint2IslopeAndEslopeDependencys()

                    ElseIf bigtype = devicedef.EnDeviceBigType.ATMOLOG_AL _
                    Or bigtype = devicedef.EnDeviceBigType.ATMOSTAR_SL And DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.141) Then

                        ' The minimum expiratory slope is looked up by the gap in index steps
                        ' between CboPress1 and CboPress2.
                        Dim tmpELimitMin As Integer = ELimitMin(CboPress1.SelectedIndex - CboPress2.SelectedIndex)
                        ' CboPress4's index plus the SlopeExsp Min is taken as its slope value. If
                        ' that is below the minimum, the index is raised to reach it.
                        If CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min < tmpELimitMin Then
                            CboPress4.SelectedIndex = CInt(tmpELimitMin - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min)
                        End If

                    End If
                End If

            End If
            ' The repaint runs on each path that reaches the end, including Mode 0 of the last
            ' group. It is skipped by every early Exit Sub.
            PicDrawCanvas.Invalidate()
        Catch myException As Exception
            ' Exceptions are only logged, not rethrown, so the combo keeps whatever index was last
            ' set.
            log.ErrorFormat("Error in Eventhandler CboPress2_SelectedIndexChanged" + myException.ToString, myException.StackTrace)
        End Try


    End Sub

End Class
