' Edits the device's automatic-mode and ramp parameters from the settings form and greys out or
' enables the controls that depend on them. Each combobox handler passes the chosen index to
' prDeviceHandle.SaveParaChanges and turns its text red while the value differs from the
' parameter's Saved value. After saving, the automatic handler calls handleAutomaticControls. That
' method uses the current device's ID, its software version and the AutoActive and AutoState
' parameters to decide which of the threshold, delay and accuracy controls can be used. Errors are
' caught and reported only through ErrorMessage when Debugvar is set, or through the log.
Imports ObdeRa.devicedef.AcceptedDevices
Imports ObdeRa.paradef
Imports log4net

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Comboboxes"

  ''' <summary>
  ''' Saves the new automatic state first and calls handleAutomaticControls afterwards, so that
  ''' method sees whatever SaveParaChanges recorded. It then adjusts the mask-alarm controls and
  ''' repaints the canvas.
  ''' </summary>
  Private Sub CboAutomatic_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAutomatic.SelectedIndexChanged
    Try
      Dim autoState As Long

      ' The list position is stored directly as the AutoState value. When nothing is selected, -1
      ' is saved.
      autoState = CboAutomatic.SelectedIndex

      prDeviceHandle.SaveParaChanges(ParaNames.AutoState, autoState)

      ' Red marks a pending change that differs from the saved device value; choosing the saved
      ' entry again turns the text black.
      If autoState <> prDeviceHandle.DevicePara(ParaNames.AutoState).Saved Then
        CboAutomatic.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
      Else
        CboAutomatic.ForeColor = System.Drawing.Color.Black
      End If
      handleAutomaticControls()

      ' Mask-alert controls change only when SelectedCurveIndex is 4. States 0 and 2 are handled
      ' identically, state 1 disables all three groups, and any other value (such as -1) leaves
      ' them as they were.
      Select Case autoState
        Case 0
          If SelectedCurveIndex = 4 Then
            PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            CboMaskAlertOnOff.Enabled = True
            ' Alarm delay and pressure difference can be edited only while MaskAlarmState is 1.
            ' Otherwise they are greyed even though the mask-alert switch itself is enabled.
            If prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 1 Then
              PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              CboAlarmDelay.Enabled = True
              PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              CboPressDiff.Enabled = True
            Else
              PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              CboAlarmDelay.Enabled = False
              PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              CboPressDiff.Enabled = False
            End If
          End If
        Case 1
          If SelectedCurveIndex = 4 Then
            PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            CboMaskAlertOnOff.Enabled = False
            PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            CboAlarmDelay.Enabled = False
            PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            CboPressDiff.Enabled = False
          End If
        Case 2
          If SelectedCurveIndex = 4 Then
            PnlMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            LblMASwitch.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            CboMaskAlertOnOff.Enabled = True
            If prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 1 Then
              PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              CboAlarmDelay.Enabled = True
              PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              CboPressDiff.Enabled = True
            Else
              PnlAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              LblAlarmDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              CboAlarmDelay.Enabled = False
              PnlPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              LblPressDiff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              CboPressDiff.Enabled = False
            End If
          End If
      End Select
      ' Forces a repaint so the drawing reflects the new automatic state.
      PicDrawCanvas.Invalidate()
    Catch ex As Exception
      ' Exceptions are swallowed. They are shown only in debug mode, so in normal use a failure
      ' here leaves the controls partly updated.
      If Debugvar Then ErrorMessage("BtnAutomatic_Click, " & ex.ToString(), "FrmSettins.vb")
    End Try
  End Sub

  ''' <summary>
  ''' The method has no Handles clause, so it runs only for controls it is attached to.
  ''' </summary>
  Private Sub TxtPINCode_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

    Try

      ' InStr returns 0 when the typed character is neither a digit nor backspace (Chr(8)). For
      ' example, typing "a" gives 0, so the form beeps and the key is marked handled and dropped.
      If InStr("1234567890" & Chr(8), e.KeyChar) = 0 Then

        Beep()
        e.Handled = True
      End If
    Catch ex As Exception
      If Debugvar Then ErrorMessage("TxtPINCode_KeyPress, " & ex.ToString(), "FrmSettins.vb")
    End Try
  End Sub

  Private Sub CboRampP_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboRampP.SelectedIndexChanged
    Try

      ' Converts the list position into the parameter's real value as index × VStep + Min. For
      ' example, index 3 with VStep 2 and Min 4 gives 10. Because the variable is an Object, the
      ' comparison below is late-bound.
      Dim CboRampChangeP As Object = CboRampP.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.RampAtPressureChange).VStep + prDeviceHandle.DevicePara(ParaNames.RampAtPressureChange).Min
      ' The red/black colouring compares the scaled value with Saved.
      If CboRampChangeP <> prDeviceHandle.DevicePara(ParaNames.RampAtPressureChange).Saved Then
        CboRampP.ForeColor = ColorTranslator.FromOle(COLOR_RED)
      Else
        CboRampP.ForeColor = Color.Black
      End If

      ' SaveParaChanges receives the raw list index, not the scaled value computed above.
      prDeviceHandle.SaveParaChanges(ParaNames.RampAtPressureChange, CboRampP.SelectedIndex)

    Catch ex As Exception
      If Debugvar Then ErrorMessage("CboRampP_TextChanged, " & ex.ToString(), "FrmSettins.vb")
    End Try
  End Sub

  ''' <summary>
  ''' Leaves all controls untouched when there is no device handle or no current device.
  ''' </summary>
  Sub handleAutomaticControls()

    If prDeviceHandle Is Nothing Then Exit Sub

    If devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then Exit Sub

    Try
      ' Device IDs whose threshold, delay and accuracy controls depend on AutoActive and on the
      ' software version. Devices missing from this list and from the POINT check below get all
      ' three controls disabled.
      Dim SeriesATypArray() As String = New String() {
        VECTORETAUTO.ID,
        VECTORETFLEX.ID,
        VECTORETS20.ID,
        VECTORETST20.ID,
        VECTORETIAUTO.ID,
        VECTORETIFLEX.ID,
        VECTORETIS20.ID,
        VECTORETIST20.ID,
        CARATETIAUTO.ID,
        CARATETIFLEX.ID,
        CARATETIS20.ID,
        CARATETIST20.ID,
        devicedef.AcceptedDevices.TREND2AUTO.ID,
        devicedef.AcceptedDevices.TREND2FLEX.ID,
        devicedef.AcceptedDevices.TREND2S20.ID,
        devicedef.AcceptedDevices.TREND2ST20.ID,
        devicedef.AcceptedDevices.VIVA4FLEX.ID,
        devicedef.AcceptedDevices.VIVA4AUTO.ID,
        devicedef.AcceptedDevices.PRISMA4S20.ID,
        devicedef.AcceptedDevices.MELODY4ST20.ID,
        ICARATETIAUTO.ID,
        ICARATETIS20.ID,
        ICARATETIST20.ID,
        VECTORETST30.ID,
        VECTORETIST30.ID,
        devicedef.AcceptedDevices.TREND2ST30.ID,
        devicedef.AcceptedDevices.MELODY4ST30.ID,
        ICARATETIST30.ID,
        CARATETIST30.ID,
        devicedef.AcceptedDevices.POINT2AUTOCPAP.ID,
        devicedef.AcceptedDevices.POINT2CPAP.ID,
        devicedef.AcceptedDevices.CARAAUTOCPAP.ID,
        devicedef.AcceptedDevices.CARACPAP.ID,
        PRUEFENPOINT2.ID,
        ATMOVITALAUTOCPAP.ID,
        ATMOVITALCPAP.ID,
        ATMOIVORYAUTO.ID,
        ATMOIVORYFLEX.ID,
        ATMOIVORYS20.ID,
        ATMOIVORYST20.ID,
        ATMOIVORYST30.ID,
        devicedef.AcceptedDevices.POINT2ST20.ID,
        ATMOVITALST20.ID,
        ATMOVITALST25.ID,
        ATMOVITALS20.ID,
        POINT2S20.ID,
        POINT2ST25.ID
    }
      Dim bRet As Boolean = False
      Dim bRetV4 As Boolean = False
      Dim Devices As devicelog.DeviceModel = devicelog.DeviceModel.getInstance()

      ' POINT and POINTS20 always qualify, with the version-dependent behaviour turned on,
      ' regardless of AutoActive.
      If Devices.CurrentDevice.ID.Equals(POINT.ID) Or Devices.CurrentDevice.ID.Equals(devicedef.AcceptedDevices.POINTS20.ID) Then
        bRetV4 = True
        bRet = True
      ElseIf CType(SeriesATypArray, IList).IndexOf(Devices.CurrentDevice.ID) <> -1 Then
        ' For example, version 1.76 gives False, so AutoState 2 does not disable delay and
        ' accuracy; version 1.77 gives True.
        bRetV4 = Devices.CurrentDevice.SoftwareVersion >= Convert.ToSingle(1.77)
        ' Listed devices qualify only while AutoActive is 0. Otherwise they fall through to the
        ' branch that disables everything.
        If prDeviceHandle.DevicePara(ParaNames.AutoActive).value = 0 Then
          bRet = True
        End If
      End If
      ' Clears only this local reference; the singleton itself is unaffected.
      Devices = Nothing
      If bRet Then
        ' AutoState 0 disables threshold, delay and accuracy together.
        If prDeviceHandle.DevicePara(ParaNames.AutoState).Value = 0 Then

          PnlThreshold.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
          LblThreshold.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
          CboThreshold.Enabled = False

          PnlDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
          LblDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
          CboDelay.Enabled = False

          PnlAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
          LblAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
          CboAccuracy.Enabled = False
        Else

          PnlThreshold.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          LblThreshold.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          CboThreshold.Enabled = True

          ' Threshold stays enabled for every non-zero state. Only newer-version devices (or the
          ' POINT models) treat state 2 specially.
          If bRetV4 Then

            ' In state 2, delay and accuracy are greyed while threshold remains editable. Any
            ' other non-zero state enables all three.
            If prDeviceHandle.DevicePara(ParaNames.AutoState).Value = 2 Then
              PnlDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              LblDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              CboDelay.Enabled = False

              PnlAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              LblAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
              CboAccuracy.Enabled = False
            Else
              PnlDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              LblDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              CboDelay.Enabled = True

              PnlAccuracy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              LblAccuracy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
              CboAccuracy.Enabled = True
            End If
          Else
            ' Older software versions enable delay and accuracy for every non-zero state.
            PnlDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            LblDelay.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            CboDelay.Enabled = True

            PnlAccuracy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            LblAccuracy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            CboAccuracy.Enabled = True
          End If
        End If
      Else
        ' The device is unlisted, or AutoActive is not 0, so all three controls are greyed.
        PnlThreshold.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
        LblThreshold.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
        CboThreshold.Enabled = False

        PnlDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
        LblDelay.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
        CboDelay.Enabled = False

        PnlAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
        LblAccuracy.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
        CboAccuracy.Enabled = False
      End If
    Catch ex As Exception
      ' The error is logged with its message and stack trace and not rethrown, so the caller
      ' continues with the controls as far as they were updated.
      log.ErrorFormat("error while handle automatic controls, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
    End Try

  End Sub

#End Region

End Class
