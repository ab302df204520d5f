' Keeps the settings form's EDS, target volume and additional pressure combo boxes in step with
' the device parameters held by prDeviceHandle. Each handler turns the selected index into a
' parameter value as index * VStep + Min. It shows the text in red when that value differs from
' the parameter's Saved value, then passes the index to SaveParaChanges. The volume and additional
' pressure handlers also limit the selection against the inspiration pressure. The volume handler
' then enables or disables the additional pressure box.
Imports Tools
Imports FormatLibrary
Imports log4net


Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Members"

#End Region

#Region "Event-Handling"
#Region "combobox- events"
    Private Sub CboEDS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboEDS.SelectedIndexChanged
        Try
            ' Index and value are linked linearly. For example, with VStep 5 and Min 10, index 3
            ' stands for 25, and the box turns red unless Saved is 25.
            If (CboEDS.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.EDS).VStep + prDeviceHandle.DevicePara(ParaNames.EDS).Min <> prDeviceHandle.DevicePara(ParaNames.EDS).Saved) Then
                CboEDS.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboEDS.ForeColor = Color.Black
            End If
            ' The index is passed to SaveParaChanges, not the computed value.
            prDeviceHandle.SaveParaChanges(ParaNames.EDS, CboEDS.SelectedIndex)
        Catch ex As Exception
            log.Error("error during EDS_selection in Eventhandler :  CboEDS_SelectedIndexChanged", ex)
        End Try
    End Sub
    Public Sub CboTVolume_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboTVolume.SelectedIndexChanged
        Dim senderCbo As ComboBox
        Dim PinspirationMax As Single
        Try

            senderCbo = sender
            ' Other combo boxes may be wired to this handler. They are mirrored only when their
            ' Tag equals the target volume parameter's Name.
            Dim copy As Boolean = Not (sender Is CboTVolume)

            If copy And prDeviceHandle.DevicePara(ParaNames.TargetVolume).Name = Convert.ToString(senderCbo.Tag) Then
                ' Setting SelectedIndex to a different value raises SelectedIndexChanged again
                ' with CboTVolume as sender, so the mirrored choice runs through the same checks.
                Me.CboTVolume.SelectedIndex = senderCbo.SelectedIndex
            End If

            If CboTVolume.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.TargetVolume).VStep + prDeviceHandle.DevicePara(ParaNames.TargetVolume).Min <> prDeviceHandle.DevicePara(ParaNames.TargetVolume).Saved Then
                CboTVolume.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboTVolume.ForeColor = Color.Black
            End If

            ' The inspiration pressure is taken live from CboPress1's index and divided by Convert
            ' to get display units.
            PinspirationMax = (CboPress1.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.PressureInsp).VStep + prDeviceHandle.DevicePara(ParaNames.PressureInsp).Min) / prDeviceHandle.DevicePara(ParaNames.PressureInsp).Convert
            Const MaxVolumeInsp As Integer = 28
            ' When that pressure is 28 or more, the target volume is forced back to the first
            ' entry before it is saved.
            If (PinspirationMax >= MaxVolumeInsp) Then
                Me.CboTVolume.SelectedIndex = 0
            End If

            ' The enable check below reads the TargetVolume Value after this save, so it must stay
            ' after the save call.
            prDeviceHandle.SaveParaChanges(ParaNames.TargetVolume, CboTVolume.SelectedIndex)

            'enable or disable the combobox cboaddpressure by checking cbotvolume
            If Not prDeviceHandle.DevicePara(ParaNames.TargetVolume).Value = 0 And PnlPressure.Enabled Then
                PnlAddPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Me.LblAddPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Me.CboAddPressure.Enabled = True
            Else
                PnlAddPressure.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Me.LblAddPressure.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Me.CboAddPressure.Enabled = False
            End If
        Catch ex As Exception
            log.ErrorFormat("error during TVolume_selection in Eventhandler :  CboTVolume_SelectedIndexChanged" & ex.ToString, ex.StackTrace)
        End Try
    End Sub
    Public Sub CboAddPressure_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAddPressure.SelectedIndexChanged
        Dim senderCbo As ComboBox
        Dim PinspirationMax As Single
        Dim Pinspiration As Single
        Dim newvalue As Single
        Try
            senderCbo = sender
            Dim copy As Boolean = Not (sender Is CboAddPressure)

            If copy And prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Name = Convert.ToString(senderCbo.Tag) Then
                CboAddPressure.SelectedIndex = senderCbo.SelectedIndex
            End If

            If CboAddPressure.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).VStep + prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Min <> prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Saved Then
                CboAddPressure.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboAddPressure.ForeColor = Color.Black
            End If
            ' Unlike the volume handler, this uses the stored PressureInsp Value rather than the
            ' CboPress1 selection.
            Pinspiration = prDeviceHandle.DevicePara(ParaNames.PressureInsp).Value / prDeviceHandle.DevicePara(ParaNames.PressureInsp).Convert
            ' The additional pressure may not push the total above 30, so the headroom is 30 minus
            ' the inspiration pressure.
            PinspirationMax = 30 - Pinspiration

            '               AdditionalPressure * vstep + min
            '      value = --------------------------------
            '                          convert
            newvalue = (CboAddPressure.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).VStep + prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Min) / prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Convert
            ' A choice over the headroom is not saved here. Lowering SelectedIndex re-raises this
            ' event, and the saving happens on that pass.
            If newvalue > PinspirationMax Then
                ' With less than 1 of headroom, only the first entry is allowed. For example, an
                ' inspiration pressure of 29.5 leaves 0.5.
                If (PinspirationMax < 1) Then
                    CboAddPressure.SelectedIndex = 0
                Else
                    ' This inverts the value formula and rounds down. For example, with
                    ' Pinspiration 25, Convert 1, Min 0 and VStep 1, the headroom is 5. Picking
                    ' index 8 gives 8 > 5, so the index becomes Floor(5) = 5.
                    CboAddPressure.SelectedIndex = CInt(Math.Floor((PinspirationMax * prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Convert - prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Min) / prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).VStep))
                End If
            Else
                prDeviceHandle.SaveParaChanges(ParaNames.AdditionalPressure, CboAddPressure.SelectedIndex)
            End If

        Catch ex As Exception
            log.ErrorFormat("error during AdditionalPressure_selection in Eventhandler :  CboAddPressure_SelectedIndexChanged" & ex.ToString, ex.StackTrace)
        End Try
    End Sub
#End Region
#End Region

End Class
