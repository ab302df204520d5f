Option Strict Off
Option Explicit On 
Partial Public Class FrmSettings
	Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' Limits the soft-pressure choice to the pressure setting, stores it for the active mode, marks
  ''' unsaved values red, then redraws the chart.
  ''' </summary>
  Private Sub CboSPress_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboSPress.SelectedIndexChanged
    Try
      'This two forms have a shared usercontrol with sliders
      'The Handlers are called hard coded from the shared userconrol
      'At the beginngin while initialisiyng and loading the form and therafter before the user has switched to the screen with sliders
      'in such a moment "prDeviceHandle" is nothing and an exeption will be invoked
      'by this return statement this will be avoided
      If Not IsInitialized Then Return
      ' Assigning a different index raises this event again, so the rest runs once with the
      ' limited value before this call goes on.
      If CboSPress.SelectedIndex > CboPress1.SelectedIndex Then CboSPress.SelectedIndex = CboPress1.SelectedIndex
      If prDeviceHandle.DevicePara(ParaNames.Mode).value = 1 Then
        ' in APAP mode
        If CboSPress.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SoftPressAPAP).VStep + prDeviceHandle.DevicePara(ParaNames.SoftPressAPAP).Min <> prDeviceHandle.DevicePara(ParaNames.SoftPressAPAP).Saved Then
          CboSPress.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
        Else
          CboSPress.ForeColor = Drawing.Color.Black
        End If
        ' The index is passed here, not the computed value.
        prDeviceHandle.SaveParaChanges(ParaNames.SoftPressAPAP, CboSPress.SelectedIndex)
      Else
        If prDeviceHandle.DevicePara(ParaNames.Mode).value = 0 Then
          ' in CPAP mode
          If CboSPress.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SoftPressCPAP).VStep + prDeviceHandle.DevicePara(ParaNames.SoftPressCPAP).Min <> prDeviceHandle.DevicePara(ParaNames.SoftPressCPAP).Saved Then
            CboSPress.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
          Else
            CboSPress.ForeColor = Drawing.Color.Black
          End If
          prDeviceHandle.SaveParaChanges(ParaNames.SoftPressCPAP, CboSPress.SelectedIndex)
        Else
          If prDeviceHandle.DevicePara(ParaNames.Mode).value = 2 Then
            ' in Flex mode
            If CboSPress.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SoftPressFlex).VStep + prDeviceHandle.DevicePara(ParaNames.SoftPressFlex).Min <> prDeviceHandle.DevicePara(ParaNames.SoftPressFlex).Saved Then
              CboSPress.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
              CboSPress.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.SoftPressFlex, CboSPress.SelectedIndex)
          Else
            ' Modes 3 to 6 share the BIPAP setting, which is also limited by CboPress2; any other
            ' mode value stores nothing.
            If prDeviceHandle.DevicePara(ParaNames.Mode).value = 3 Or prDeviceHandle.DevicePara(ParaNames.Mode).value = 4 Or prDeviceHandle.DevicePara(ParaNames.Mode).value = 5 Or prDeviceHandle.DevicePara(ParaNames.Mode).value = 6 Then
              If CboSPress.SelectedIndex > CboPress2.SelectedIndex Then CboSPress.SelectedIndex = CboPress2.SelectedIndex
              ' in BIPAP mode
              If CboSPress.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SoftPressBIPAP).VStep + prDeviceHandle.DevicePara(ParaNames.SoftPressBIPAP).Min <> prDeviceHandle.DevicePara(ParaNames.SoftPressBIPAP).Saved Then
                CboSPress.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
              Else
                CboSPress.ForeColor = Drawing.Color.Black
              End If
              prDeviceHandle.SaveParaChanges(ParaNames.SoftPressBIPAP, CboSPress.SelectedIndex)
            End If
          End If
        End If
      End If

      ' Redrawn in every mode, even when nothing was stored.
      PicDrawCanvas.Invalidate()
    Catch ex As Exception
      ' Errors are swallowed and only shown when Debugvar is set.
      If Debugvar Then ErrorMessage("CboSPress_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
    End Try
  End Sub

End Class
