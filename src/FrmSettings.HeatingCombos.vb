' Two combo-box handlers flag a pending change to a heating-related setting and pass the new
' selection to prDeviceHandle.SaveParaChanges. Each handler works out the value the selection
' stands for and compares it with the parameter's Saved value. The box turns red when the two
' differ and black when they match. The device type from GetDeviceBigType decides which parameter
' the heating box edits.
Imports Tools
Imports FormatLibrary

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "DECLARATIONS"

#End Region

#Region "Form Events"

    Private Sub CboHeating_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboHeating.SelectedIndexChanged
        Try

            Dim mDeviceType As Integer = GetDeviceBigType()

            ' For these device types, and for the next branch's types, the heating box edits the
            ' LCD parameter.
            If mDeviceType = DeviceBigType.ColorAnalyzer Or mDeviceType = DeviceBigType.UnitComOnBox Then
                ' The index is mapped to a parameter value as index * VStep + Min. For example,
                ' index 3 with VStep 5 and Min 10 gives 25. SaveParaChanges is still given the raw
                ' index.
                If CboHeating.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.LCD).VStep + prDeviceHandle.DevicePara(ParaNames.LCD).Min <> prDeviceHandle.DevicePara(ParaNames.LCD).Saved Then
                    CboHeating.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboHeating.ForeColor = Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.LCD, CboHeating.SelectedIndex)

            ElseIf mDeviceType = DeviceBigType.Refractometer Or mDeviceType = DeviceBigType.SEditor Or mDeviceType = DeviceBigType.Polarimeter Or mDeviceType = DeviceBigType.PlusPoStar Then

                If CboHeating.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.LCD).VStep + prDeviceHandle.DevicePara(ParaNames.LCD).Min <> prDeviceHandle.DevicePara(ParaNames.LCD).Saved Then
                    CboHeating.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboHeating.ForeColor = Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.LCD, CboHeating.SelectedIndex)

            Else

                ' For any other device type, the index is compared with the HeatingDisplay
                ' parameter's Saved value directly, with no step or offset.
                If CboHeating.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.HeatingDisplay).Saved Then
                    CboHeating.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboHeating.ForeColor = Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.HeatingDisplay, CboHeating.SelectedIndex)
            End If

        Catch mException As Exception

            ' The exception is swallowed, and a message appears only when Debugvar is True.
            If Debugvar = True Then ErrorMessage("CboHeating_SelectedIndexChanged, " & mException.ToString, "FrmSettins.vb")

        End Try

    End Sub

    Private Sub CboHeatingStep_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboHeatingStep.SelectedIndexChanged

        Try

            ' This uses the same index * VStep + Min mapping, applied to the HeatingStep
            ' parameter.
            If CboHeatingStep.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.HeatingStep).VStep + prDeviceHandle.DevicePara(ParaNames.HeatingStep).Min <> prDeviceHandle.DevicePara(ParaNames.HeatingStep).Saved Then
                CboHeatingStep.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboHeatingStep.ForeColor = Color.Black
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.HeatingStep, CboHeatingStep.SelectedIndex)

        Catch ex As Exception
            ' Unlike the heating handler, this one logs the failure instead of showing a message.
            log.Error("error in EventHandler CboHeatingStep_SelectedIndexChanged ", ex)
        End Try

    End Sub

#End Region

End Class
