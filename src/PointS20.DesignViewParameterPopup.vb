' Builds the parameter popup for this device and rebuilds the pressure lists on the settings form.
' DesignView runs the base layout and detaches the form's control listeners. It then limits the
' mode list to CPAP and BIPAPS and shows or hides the pressure, slope and trigger rows according
' to the current mode, reattaching the listeners in a Finally block. IsInitialized stays False
' during this work. changeAllPressureUnits refills four combo boxes on PRFrmSettings by stepping
' each parameter from Min to Max, dividing each step by Convert and adding the current unit, then
' selects the entry that matches the stored value.
Imports ObdeRa.devicedef
Imports System.Windows.forms
Imports ObdeRa.gui.ViewUtils

Partial Public Class PointS20
    Inherits MonoLevel

#Region "DesignView"

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)

        Frm.IsInitialized = False       'avoid multiple events, while initializing the window

        Try

            Dim lst As IList
            Dim modes() As DeviceMode

            Try
                ' The base layout runs first, so the mode-specific rows set up below are applied
                ' after whatever it configures.
                MyBase.DesignView(Frm)

                ' Listeners are detached so filling the combo boxes here raises no change
                ' handling; the Finally block below always reattaches them, even after an error.
                Call Frm.unregisterCtrlListener()

                'Modus initialisieren
                '-------------------------------------

                ReDim modes(1)      'show only available modes
                ' ReDim modes(1) gives exactly two slots, indices 0 and 1, so the mode combo box
                ' lists only CPAP and BIPAPS.
                modes(0) = DeviceMode.CPAP
                modes(1) = DeviceMode.BIPAPS

                lst = DeviceMode.getParameterEntryList(modes)
                ' The mode combo box receives the filtered entry list as its third argument, where
                ' the pressure rows pass False.
                initParameterControl(Frm.CboMode, DevicePara(Deklarationen.ParaNames.Mode), lst)
                colorControl(Frm.CboMode, ParaNames.Mode)

                'Druck---------------------
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)

                ' Row 1 shows PressCPAP in CPAP mode and PressureInsp in BIPAPS mode. For any
                ' other mode value the row is still visible, but its label and combo box are left
                ' as they were.
                If (DevicePara(ParaNames.Mode).Value = DeviceMode.CPAP.Value) Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                    initParameterControl(Frm.cboPress1, DevicePara(ParaNames.PressCPAP), False)
                    colorControl(Frm.cboPress1, Deklarationen.ParaNames.PressCPAP)
                ElseIf (DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(41)
                    initParameterControl(Frm.cboPress1, DevicePara(ParaNames.PressureInsp), False)
                    colorControl(Frm.cboPress1, Deklarationen.ParaNames.PressureInsp)
                End If

                ' Rows 2 to 6 (expiratory pressure, both slopes, both triggers) each test the mode
                ' on their own. They are filled and shown only in BIPAPS mode and hidden
                ' otherwise.
                If (DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                    Frm.LblPress2.Text = PRFrmMain.DeviceLng(42)
                    initParameterControl(Frm.cboPress2, DevicePara(ParaNames.PressureExsp), False)
                    colorControl(Frm.cboPress2, Deklarationen.ParaNames.PressureExsp)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
                End If

                If (DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                    Frm.LblPress3.Text = PRFrmMain.DeviceLng(43)
                    initParameterControl(Frm.cboPress3, DevicePara(ParaNames.SlopeInsp), False)
                    colorControl(Frm.cboPress3, Deklarationen.ParaNames.SlopeInsp)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
                End If

                If (DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                    Frm.LblPress4.Text = PRFrmMain.DeviceLng(44)
                    initParameterControl(Frm.cboPress4, DevicePara(ParaNames.SlopeExsp), False)
                    colorControl(Frm.cboPress4, Deklarationen.ParaNames.SlopeExsp)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If

                If (DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                    Frm.LblPress5.Text = PRFrmMain.DeviceLng(57)
                    initParameterControl(Frm.cboPress5, DevicePara(ParaNames.ITrigger), False)
                    colorControl(Frm.cboPress5, Deklarationen.ParaNames.ITrigger)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                End If

                If (DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value) Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, True)
                    Frm.LblPress6.Text = PRFrmMain.DeviceLng(58)
                    initParameterControl(Frm.cboPress6, DevicePara(ParaNames.ETrigger), False)
                    colorControl(Frm.cboPress6, Deklarationen.ParaNames.ETrigger)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, False)
                End If

                ' Alignment runs after every row's visibility is set, so the layout reflects the
                ' rows hidden above.
                Call Frm.alignControls()

            Catch ex As Exception
                ' Errors are reported only when Debugvar is set and are otherwise swallowed. The
                ' Finally block still runs either way.
                If (Debugvar) Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "VetHS")
            End Try
        Finally
            Call Frm.registerCtrlListener()
        End Try

        ' This is reached only after the listeners are back, so events count as real user changes
        ' from here on.
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' sets all pressure units to new settings
    ''' </summary>
    Public Sub changeAllPressureUnits()

        Try

            Dim i As Integer
            ' Every entry gets the same unit text, taken from the current PressureUnit setting.
            Dim strPress As String = getUnitString(CInt(DevicePara(ParaNames.PressureUnit).Value))
            Dim SettingsForm As FrmSettings = PRFrmSettings

            With SettingsForm.CboSPress
                .Items.Clear()
                i = 0
                ' A mode value of 0 selects the soft-pressure range for CPAP, and any other value
                ' selects the BIPAP one.
                If (DevicePara(ParaNames.Mode).Value = 0) Then
                    ' Example: with Min 40, VStep 5, Max 200 and Convert 10, i runs from 0 to 32,
                    ' giving 33 entries from "4.0" to "20.0" followed by the unit string.
                    Do While (i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) <= DevicePara(ParaNames.SoftPressCPAP).Max
                        .Items.Add(Format(((i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).Convert), "0.0") & " " & strPress)
                        i = i + 1
                    Loop
                    ' The index reverses the loop's formula. With the numbers above, a stored
                    ' Value of 100 gives (100-40)/5 = 12, the entry "10.0". CInt rounds a
                    ' fractional result to the nearest index.
                    .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressCPAP).Value - DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).VStep)
                Else
                    Do While (i * DevicePara(ParaNames.SoftPressBIPAP).VStep + DevicePara(ParaNames.SoftPressBIPAP).Min) <= DevicePara(ParaNames.SoftPressBIPAP).Max
                        .Items.Add(Format(((i * DevicePara(ParaNames.SoftPressBIPAP).VStep + DevicePara(ParaNames.SoftPressBIPAP).Min) / DevicePara(ParaNames.SoftPressBIPAP).Convert), "0.0") & " " & strPress)
                        i = i + 1
                    Loop
                    .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressBIPAP).Value - DevicePara(ParaNames.SoftPressBIPAP).Min) / DevicePara(ParaNames.SoftPressBIPAP).VStep)
                End If
            End With

            With SettingsForm.CboPress1
                .Items.Clear()
                i = 0
                ' The entries always come from PressCPAP's range. The selected index is derived
                ' from PressCPAP in mode 0 and from PressureInsp's own Min and VStep otherwise.
                Do While (i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min) <= DevicePara(ParaNames.PressCPAP).Max
                    .Items.Add(Format(((i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).Convert), "0.0") & " " & strPress)
                    i = i + 1
                Loop
                If (DevicePara(ParaNames.Mode).Value = 0) Then
                    .SelectedIndex = CInt((DevicePara(ParaNames.PressCPAP).Value - DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).VStep)
                Else
                    .SelectedIndex = CInt((DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep)
                End If
            End With

            With SettingsForm.CboPress2
                .Items.Clear()
                i = 0
                Do While (i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) <= DevicePara(ParaNames.PressureExsp).Max
                    .Items.Add(Format(((i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).Convert), "0.0") & " " & strPress)
                    i = i + 1
                Loop
                ' The expiratory list is filled and selected the same way in every mode.
                .SelectedIndex = CInt((DevicePara(ParaNames.PressureExsp).Value - DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).VStep)
            End With

            ' Druck-Wechsel-Alarm
            With SettingsForm.CboPressDiff
                .Items.Clear()
                i = 0
                Do While (i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) <= DevicePara(ParaNames.MaskAlarmPress).Max
                    ' The "+/- " prefix marks each entry as a symmetric window around the set
                    ' pressure.
                    .Items.Add("+/- " & Format(((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert), "0.0") & " " & strPress)
                    i = i + 1
                Loop
                ' If the computed index falls outside the list, the assignment throws. The Catch
                ' below logs it, and any boxes not yet rebuilt keep their old entries.
                .SelectedIndex = CInt((DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep)
            End With
        Catch ex As Exception
            ' Failures are logged rather than rethrown, so a caller cannot tell whether all four
            ' lists were rebuilt.
            log.ErrorFormat("Error in method changeAllPressureUnits " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub
#End Region

End Class
