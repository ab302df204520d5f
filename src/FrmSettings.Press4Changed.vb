' Maps the fourth pressure-row combo box onto whichever device parameter it currently stands for:
' pressure step, expiratory slope or flex level, chosen from the device mode and the device type.
' Each branch may first clamp the index into a range that depends on other boxes. It then colours
' the box red when the mapped value differs from the saved one, and records the index through
' prDeviceHandle.SaveParaChanges. Setting SelectedIndex to a new value raises this same handler
' again, so branches that clamp and exit leave saving to that re-entered call. The canvas is
' repainted at the end, and any exception is logged rather than rethrown.
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for every index change, including those caused by the clamping inside this method, so
    ''' each path must end in a consistent state when re-entered.
    ''' </summary>
    Sub CboPress4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboPress4.SelectedIndexChanged 'B-CP PSV S
        Try

            ' coupling devicetype specific ramp timedependencys
            If Not IsInitialized Then
                Exit Sub
            End If
            If devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Exit Sub
            End If

            Dim lMin As Integer
            Dim lMax As Integer

            Dim cboThisBox As ComboBox
            cboThisBox = CType(sender, ComboBox) 'remaped by comparing Name (not equal objects)
            ' A different ComboBox object with the same name is synchronised into CboPress4 by
            ' index; that assignment re-raises this handler with CboPress4 as the sender.
            If sender IsNot CboPress4 And cboThisBox.Name = CboPress4.Name Then
                CboPress4.SelectedIndex = cboThisBox.SelectedIndex
            End If

            Dim lActDeviceBigType As Integer = GetDeviceBigType()
            Dim lDeviceType As System.Type = prDeviceHandle.GetType()

            If Device.isCpapAndApapUsed() Then

                ' In mode 0 the box carries no parameter, so the change is neither coloured nor
                ' saved.
                If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                    'nur für BPAP (pmn plus B usw.)
                    Exit Sub
                End If

                ' Mapped value = index * VStep + Min. For example, index 3, VStep 2 and Min 4 give
                ' 10, and the box turns red unless Saved is 10.
                If CboPress4.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.PressStep).VStep + prDeviceHandle.DevicePara(ParaNames.PressStep).Min <> prDeviceHandle.DevicePara(ParaNames.PressStep).Saved Then
                    CboPress4.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress4.ForeColor = System.Drawing.Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.PressStep, CboPress4.SelectedIndex)

                '$20130422 Slopes
            ElseIf lActDeviceBigType = ePRODTYP.eDEVICE_ABGS_ATMO_EPAP Then
                Dim lPressDiff_SE, lMin_SE, lMax_SE, lSlopeExSp As Integer

                ' A result of -1 from ELimit disables both clamps below.
                lPressDiff_SE = ELimit(CboPress1.SelectedIndex - CboPress2.SelectedIndex)
                lMin_SE = CInt(prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min)
                lMax_SE = CInt(prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Max)

                ' The range check counts one unit per index (index + Min), while the colour check
                ' below scales by VStep.
                lSlopeExSp = CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min

                If lPressDiff_SE <> -1 Then
                    ' With Min 1 and Max 10, index 12 gives 13, which is above 10, so the index
                    ' becomes 9. No Exit Sub follows, so this call goes on to colour and save
                    ' using the corrected index.
                    If lSlopeExSp > lMax_SE Then
                        CboPress4.SelectedIndex = lMax_SE - lMin_SE
                    End If
                    ' Raises the slope so it is never below the limit derived from the
                    ' Press1/Press2 difference.
                    If lSlopeExSp < lPressDiff_SE Then
                        CboPress4.SelectedIndex = lPressDiff_SE - lMin_SE
                    End If
                End If

                If CboPress4.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SlopeExsp).VStep + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min <> prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Saved Then
                    CboPress4.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress4.ForeColor = System.Drawing.Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.SlopeExsp, CboPress4.SelectedIndex)

            ElseIf Device.isOnlyCpapAndFlexUsed() Then
                If CboPress4.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.FlexLevel).VStep + prDeviceHandle.DevicePara(ParaNames.FlexLevel).Min <> prDeviceHandle.DevicePara(ParaNames.FlexLevel).Saved Then
                    CboPress4.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress4.ForeColor = System.Drawing.Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.FlexLevel, CboPress4.SelectedIndex)

            ElseIf lActDeviceBigType = ePRODTYP.eDEVICE_ABGS Or lActDeviceBigType = ePRODTYP.eDEVICE_SELECTA_NIGHT Or lActDeviceBigType = ePRODTYP.eDEVICE_ESPRIT Or lActDeviceBigType = ePRODTYP.eDEVICE_ABGS_MIT_FLEX Then
                '$20141016 t-rampE rampE auslesbar by RS232 only
                'auf Gerät muss synchrongesetzt werden (E-Rampe-Zeit <= t-rampe)
                'rmp-time muss kleiner als max. ezeit werden
                If devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID _
                    Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID _
                    Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID _
                    Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID _
                    Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID _
                    Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID Then
                    ' These six device IDs get their inspiratory and expiratory slope dependencies
                    ' from a dedicated calculation instead of CheckI_ESlopes.
                    Call Calcpoint2IslopeAndEslopeDependencys()
                Else
                    Call CheckI_ESlopes() 'B-EPAP  ramp but devices may not have EPAP
                    '=====================================================================================================================
                    If (lActDeviceBigType = ePRODTYP.eDEVICE_ESPRIT) And (devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= System.Convert.ToSingle(2.141)) Then
                        '$20141016 t-rampE rampE auslesbar by RS232 only
                        'auf Gerät muss synchrongesetzt werden (E-Rampe-Zeit <= t-rampe)
                        'rmp-time muss kleiner als max. ezeit werden
                        lMin = ELimitMin(CboPress1.SelectedIndex - CboPress2.SelectedIndex)

                        ' For ESPRIT with SoftwareVersion at least 2.141, the slope may not fall
                        ' below ELimitMin of the pressure difference. After the index is raised,
                        ' the method exits and the re-entered call does the colouring and saving.
                        If CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min < lMin Then
                            CboPress4.SelectedIndex = lMin - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                            Exit Sub
                        End If
                    End If
                    '=====================================================================================================================
                End If

                If CboPress4.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SlopeExsp).VStep + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min <> prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Saved Then
                    CboPress4.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress4.ForeColor = System.Drawing.Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.SlopeExsp, CboPress4.SelectedIndex)

            ElseIf lActDeviceBigType = ePRODTYP.eDEVICE_WAT Then
                ' For this device type the slope is kept between ELimitMin and ELimitMax.
                lMin = ELimitMin(CboPress1.SelectedIndex - CboPress2.SelectedIndex)

                If CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min < lMin Then
                    CboPress4.SelectedIndex = lMin - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                    Exit Sub
                End If 'T-E-verz min-time abhängig/ s. CalcDecontime

                lMax = ELimitMax()
                ' When the lower bound exceeds the upper one, the inspiration box is reset
                ' instead. With Frequency.Value 150 and Convert 10, lTimePro = Floor(600 / 15) =
                ' 40. With lMin 12, the inspiration value becomes 28, written as an index relative
                ' to InspirationPerTime.Min.
                If lMin > lMax Then
                    Dim lTimePro As Integer = CInt(Math.Floor(600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)))
                    Dim lInspiration As Integer = lTimePro - lMin
                    CboRsp2.SelectedIndex = lInspiration - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min
                End If

                ' Upper clamp. Like the lower one, it exits and relies on the re-raised event to
                ' save.
                If CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min > lMax Then
                    CboPress4.SelectedIndex = lMax - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                    Exit Sub
                End If

                If CboPress4.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SlopeExsp).VStep + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min <> prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Saved Then
                    CboPress4.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboPress4.ForeColor = System.Drawing.Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.SlopeExsp, CboPress4.SelectedIndex)
            End If

            ' Forces the pressure curve to be redrawn with the new value.
            PicDrawCanvas.Invalidate()

        Catch ex As System.Exception
            ' Errors are only logged, so a failure leaves the box and the stored parameter as they
            ' were at that point.
            log.ErrorFormat("error in method CboPress4_SelectedIndexChanged " & ex.ToString(), ex.StackTrace)
        End Try

    End Sub 'E-CP PSV
End Class
