' Handles a change of the frequency combo box: it flags an unsaved value in red, stores the chosen
' index through prDeviceHandle and then adjusts the dependent settings. For devices outside the
' listed group, newer non-CI firmware gets an inspiration time derived from the new frequency and
' the kept ratio, while older or CI firmware gets its slope combos clamped to their limits. The
' listed devices use calcPoint2IslopeAndEslopeDependencys instead. The settings graphic is
' refreshed last, and exceptions are reported only when Debugvar is set.
#Region "Imports"
Imports ObdeRa.Constants
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.i18n
#End Region

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "CboRsp1_SelectedIndexChanged"
    Public Sub CboRsp1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboRsp1.SelectedIndexChanged
        Dim BigType As Integer
        Dim inspTime As Integer
        Dim FreqMaxCalc As Single
        Dim IE As Integer
        Dim b As Integer
        Dim save As Boolean
        Dim cycleTime As Single
        Try
            If DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Exit Sub
            End If

            ' The cast is done before the device check can fail, so a sender that is not a
            ' ComboBox raises an exception here, which the Catch swallows.
            Dim cbo As ComboBox = CType(sender, ComboBox)
            'Handles the fact that the user can call this function by changing the value 
            'of the control or by using arrow keys. the control event will call for a second
            '"SelectedIndexChanged" event but we don't assign a new SelectedIndex value
            If Not sender Is CboRsp1 And cbo.Name = CboRsp1.Name Then
                CboRsp1.SelectedIndex = cbo.SelectedIndex
            End If
            ' Turns the index back into a frequency value (index * VStep + Min) and compares it
            ' with the saved value, so the text turns red whenever the selection differs from the
            ' stored setting.
            If CboRsp1.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.Frequency).VStep + prDeviceHandle.DevicePara(ParaNames.Frequency).Min <> prDeviceHandle.DevicePara(ParaNames.Frequency).Saved Then
                CboRsp1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboRsp1.ForeColor = Color.Black
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.Frequency, CboRsp1.SelectedIndex)

            If Not (devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2ST20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALS20.ID _
              Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALST20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALST25.ID _
              Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2S20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2ST25.ID) Then
                If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) And _
                  Not DeviceModel.getInstance().CurrentDevice.IsCIProtocoll Then
                    ' These reads happen after SaveParaChanges has been called. For example, if
                    ' Value / Convert is 20, the cycle value is 600 / 20 = 30, and with
                    ' m_ratioToKeep 2 the inspiration value IE is Floor(30 / 3) = 10.
                    FreqMaxCalc = 600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)
                    IE = Math.Floor(FreqMaxCalc / (1 + m_ratioToKeep))
                    Dim maxInspTime As Integer
                    ' With the same numbers, the upper bound is Floor(480 / 20) = 24 and the lower
                    ' bound is Floor(120 / 20) = 6, so IE = 10 falls in the middle branch.
                    maxInspTime = Math.Floor(480 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert))
                    If (maxInspTime > 80) Then
                        maxInspTime = 80
                    End If
                    Dim minInspTime As Integer = Math.Floor(120 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert))
                    save = False
                    ' Only the upper clamp sets save. A value raised to the lower bound leaves the
                    ' ratio label and m_ratioToKeep unchanged.
                    If IE < minInspTime Then
                        CboRsp2.SelectedIndex = (minInspTime - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min) / prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).VStep
                    ElseIf IE > maxInspTime Then
                        CboRsp2.SelectedIndex = (maxInspTime - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min) / prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).VStep
                        save = True
                    Else
                        ' The flag is False only while this index is assigned, so anything that
                        ' reads it during the CboRsp2 change sees False. It is set back to True
                        ' afterwards.
                        m_hasToCalculateRatio = False
                        CboRsp2.SelectedIndex = (IE - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min) / prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).VStep
                        m_hasToCalculateRatio = True
                    End If
                    If save Then
                        cycleTime = 600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)
                        inspTime = prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Value
                        LblRsp4Value.Text = "1:" + Format((cycleTime - inspTime) / inspTime, "0.0")
                        ' The ratio is truncated to two decimals: cycle 30 with inspiration 24
                        ' gives Floor(600 / 24) / 100 = 0.25.
                        m_ratioToKeep = Math.Floor(((cycleTime - inspTime) * 100) / inspTime) / 100
                    End If
                Else
                    BigType = GetDeviceBigType()
                    If BigType = DeviceBigType.VCO Or BigType = DeviceBigType.SVOM Or BigType = DeviceBigType.PCO Then
                        Dim maxIA As Integer = ILimitMax()
                        If CboPress3.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min > maxIA Then
                            CboPress3.SelectedIndex = maxIA - prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min
                        End If
                        ' A result of -1 from ELimit means the expiration slope is not clamped.
                        b = ELimit(0)
                        If b <> -1 And (CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min) > b Then _
                            CboPress4.SelectedIndex = b - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                    End If
                End If
            Else
                calcPoint2IslopeAndEslopeDependencys()
            End If

            ' Runs on every path that reaches this point, including the listed-device branch.
            prDeviceHandle.UpdateSettingsGraphicDisplay()

        Catch exc As Exception
            If Debugvar Then
                ErrorMessage("CboRsp1_SelectedIndexChanged, " & exc.ToString, "FrmSettins.vb")
            End If
        End Try
    End Sub

#End Region

End Class
