' Sets up this device type's parameter set on construction and fills the parameter popup, the
' settings form and the counters form from the shared DevicePara table. The constructor runs
' DefStructPara and DefStructPatient after the base constructor, so the defaults set here are in
' place before any form reads them. DesignView for the popup shows the mode combo and the pressure
' and flex controls that fit the current Mode value. changeAllPressureUnits rebuilds every
' pressure combo of the settings form in the current unit. The counters DesignView picks a layout
' from the current device's SoftwareVersion.
Imports ObdeRa.gui
Imports ObdeRa.common
Public Class VETHFLEX
    Inherits VetT2
    ''' <summary>
    ''' Base construction runs first, then this class's parameter and patient definitions, so
    ''' DevicePara holds the overridden defaults from DefStructPara.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        DefStructPara()
        DefStructPatient()
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' IsInitialized stays False and control listeners stay unregistered while the controls are
    ''' filled, so these programmatic changes are not handled as user edits. The Finally block
    ''' re-registers the listeners even if a step throws. IsInitialized is set True afterwards in
    ''' every case, because the Catch swallows the error.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        Dim LListParameter As IList
        Frm.IsInitialized = False
        Try
            MyBase.DesignView(Frm)
            'Wir wollen Kontrollaenderungen in dieser Funktion nicht mitbekommen
            Frm.unregisterCtrlListener()
            ' The mode combo's entries are built from the CPAP and FPAP modes only.
            LListParameter = devicedef.DeviceMode.getParameterEntryList(New devicedef.DeviceMode() {devicedef.DeviceMode.CPAP, devicedef.DeviceMode.FPAP})
            'Den Listern werden die Werte der Parameter zugewiesen
            gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), LListParameter)
            gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
            ' The inspiration pressure control is made visible in every mode, but CboPress1 is
            ' filled only when Mode equals the CPAP or FPAP value; for any other Mode value it
            ' keeps its earlier content.
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
            If (DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value) Then
                Frm.LblPress1.Text = prFrmMain.DeviceLng(7)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
            ElseIf (DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value) Then
                Frm.LblPress1.Text = prFrmMain.DeviceLng(7)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressFlex), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)
            End If

            ' The test compares the ParaNames.IFlex constant itself with -1, not a parameter
            ' value. In FPAP mode exactly one of this ESlope block and the IFlex block below is
            ' shown, decided by that comparison; outside FPAP both are hidden.
            If (DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value And _
                ParaNames.IFlex = -1) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                Frm.LblPress4.Text = prFrmMain.DeviceLng(53)
                gui.ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.FlexLevel), False)
                gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.FlexLevel)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
            End If
            If (DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value And _
                ParaNames.IFlex <> -1) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, True)
                Frm.LblIFlex.Text = ResourceTools.getResourceString(prFrmMain.DeviceLng, 89, "I-FLEX")
                gui.ViewUtils.initParameterControl(Frm.CboIFLEX, DevicePara(ParaNames.IFlex), False)
                gui.ViewUtils.colorControl(Frm.CboIFLEX, ParaNames.IFlex)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, False)
            End If
            ' The EFlex block does not depend on the two blocks above: in FPAP mode it is shown
            ' whenever ParaNames.EFlex is not -1.
            If (DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value And _
                ParaNames.EFlex <> -1) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, True)
                Frm.LblEFlex.Text = ResourceTools.getResourceString(prFrmMain.DeviceLng, 90, "E-FLEX")
                gui.ViewUtils.initParameterControl(Frm.CboEFLEX, DevicePara(ParaNames.EFlex), False)
                gui.ViewUtils.colorControl(Frm.CboEFLEX, ParaNames.EFlex)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, False)
            End If
            'Die Samples auf allen Parametern werden angepasst
            Frm.alignControls()

        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise the popup may stay partly
            ' filled without notice.
            If Debugvar Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "VetHFlex")
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub
    ''' <summary>
    ''' Uebersetze die Steuerelement des Druckes in dem Einstellfenster
    ''' </summary>
    ''' <remarks>Diese Funktion wird benoetigt um bei einem Umstellung der Einheit den Druck in der Einstellleiste anzupassen</remarks>
    Public Sub changeAllPressureUnits()
        Dim i As Integer
        Dim Einheit As String
        Try
            ' The unit string comes from the PressureUnit parameter and is appended to every entry
            ' built below.
            Einheit = gui.ViewUtils.getUnitString(CInt(DevicePara(ParaNames.PressureUnit).Value))


            ' Soft pressure
            With prFrmSettings.CboSPress
                .Items.Clear()
                i = 0
                ' Mode 0 uses the SoftPressCPAP range and Mode 1 uses SoftPressAPAP. Any other
                ' value, including the default 2 from DefStructPara, uses SoftPressFlex.
                If DevicePara(ParaNames.Mode).Value = 0 Then
                    ' Each entry is Min plus i steps, divided by Convert and shown with one
                    ' decimal. With Min 40, VStep 5, Max 200 and Convert 10, the loop adds 33
                    ' entries from "4.0" to "20.0". The loop stops at the first step above Max, so
                    ' a Max that is off the step grid gets no entry.
                    While i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min <= DevicePara(ParaNames.SoftPressCPAP).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).Convert, "0.0") & " " & Einheit)
                        i = i + 1
                    End While
                    ' The index is (Value − Min) / VStep; Value 100 in that example gives 12, the
                    ' entry "10.0". CInt rounds an off-grid result to the nearest index, with ties
                    ' to even. An index outside the list throws, and since one Try covers all
                    ' combos, every combo after that point is left unbuilt.
                    .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressCPAP).Value - DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).VStep)
                ElseIf DevicePara(ParaNames.Mode).Value = 1 Then
                    While i * DevicePara(ParaNames.SoftPressAPAP).VStep + DevicePara(ParaNames.SoftPressAPAP).Min <= DevicePara(ParaNames.SoftPressAPAP).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.SoftPressAPAP).VStep + DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).Convert, "0.0") & " " & Einheit)
                        i = i + 1
                    End While
                    .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressAPAP).Value - DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).VStep)
                Else
                    While i * DevicePara(ParaNames.SoftPressFlex).VStep + DevicePara(ParaNames.SoftPressFlex).Min <= DevicePara(ParaNames.SoftPressFlex).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.SoftPressFlex).VStep + DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).Convert, "0.0") & " " & Einheit)
                        i = i + 1
                    End While
                    .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressFlex).Value - DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).VStep)
                End If
            End With
            With prFrmSettings.CboPress1
                .Items.Clear()
                i = 0
                ' Outside mode 0 the list is rebuilt from the PressFlex range, the same range
                ' the index comes from.
                While i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min <= DevicePara(ParaNames.PressCPAP).Max
                    .Items.Add(Format((i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).Convert, "0.0") & " " & Einheit)
                    i = i + 1
                End While
                ' In mode 0 the PressCPAP list built above is kept; otherwise it is cleared before
                ' the PressFlex list is built.
                If DevicePara(ParaNames.Mode).Value = 0 Then
                    .SelectedIndex = CInt((DevicePara(ParaNames.PressCPAP).Value - DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).VStep)
                Else
                    .Items.Clear()
                    i = 0
                    While i * DevicePara(ParaNames.PressFlex).VStep + DevicePara(ParaNames.PressFlex).Min <= DevicePara(ParaNames.PressFlex).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.PressFlex).VStep + DevicePara(ParaNames.PressFlex).Min) / DevicePara(ParaNames.PressFlex).Convert, "0.0") & " " & Einheit)
                        i = i + 1
                    End While
                    .SelectedIndex = CInt((DevicePara(ParaNames.PressFlex).Value - DevicePara(ParaNames.PressFlex).Min) / DevicePara(ParaNames.PressFlex).VStep)
                End If
            End With
            With prFrmSettings.CboThreshold
                .Items.Clear()
                i = 0
                While i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min <= DevicePara(ParaNames.AutoPress).Max
                    ' Each threshold entry shows half the converted value, a slash, then the full
                    ' value: AutoPress 100 with Convert 10 reads "5.0 / 10.0" plus the unit.
                    .Items.Add(Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert / 2, "0.0") & " / " & Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert, "0.0") & " " & Einheit)
                    i = i + 1
                End While
                .SelectedIndex = CInt((DevicePara(ParaNames.AutoPress).Value - DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).VStep)
            End With
            With prFrmSettings.CboAccuracy
                .Items.Clear()
                i = 0
                While i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min <= DevicePara(ParaNames.AutoPress2).Max
                    .Items.Add(Format((i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).Convert, "0.0") & " " & Einheit)
                    i = i + 1
                End While
                .SelectedIndex = CInt((DevicePara(ParaNames.AutoPress2).Value - DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).VStep)
            End With
            'Der Alarm wird auch geaendert
            With prFrmSettings.CboPressDiff
                .Items.Clear()
                i = 0
                While i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min <= DevicePara(ParaNames.MaskAlarmPress).Max
                    ' Alarm entries get a "+/- " prefix and otherwise follow the same step,
                    ' convert and index rules as the other combos.
                    .Items.Add("+/- " & Format((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") & " " & Einheit)
                    i = i + 1
                End While
                .SelectedIndex = CInt((DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep)
            End With
        Catch ex As Exception
            ' The message text is built by concatenation, and the stack trace is passed as the
            ' format argument.
            log.ErrorFormat("Error in method changeAllPressureUnits " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' defines the parameters that are needed for this type of device
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function DefStructPara() As Object
        'alles Definieren, was bei allen SollParas drin ist, die die ganze Zeit nicht veraendert werden
        MyBase.DefStructPara()
        ' These defaults are set after the base definitions and replace theirs. A default Mode of
        ' 2 is neither 0 nor 1, so changeAllPressureUnits takes its Flex branches for it.
        DevicePara(ParaNames.PinCode).Def = 0
        DevicePara(ParaNames.Mode).Def = 2
    End Function
    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters) As Object
        ' When there is no current device, neither counters layout is applied and the form is left
        ' as it is.
        If devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
            ' Firmware from software version 2 on gets the Pritelix counters layout; older
            ' versions get the Quateno one.
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2 Then
                designCountersFormOfPritelix()
            Else
                designCountersFormOfQuateno()
            End If
        End If

    End Function
End Class
