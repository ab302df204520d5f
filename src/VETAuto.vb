' Adapts the VetT2 device model to a device with CPAP, APAP and FPAP therapy modes, driving two
' forms from its DevicePara parameter table. DesignView fills the parameter popup. It chooses
' which pressure and flex parameters go into the shared label and combo slots for the current
' mode, and hides the slots that mode does not use. changeAllPressureUnits rebuilds the settings
' form's pressure lists so each entry is shown in the unit held by the PressureUnit parameter,
' then reselects the entry that matches each stored value. Both read the mode from DevicePara each
' time they run, so the mode parameter must be set before they are called.
Imports log4net
Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection

''' <summary>
''' Device model that reuses VetT2 and overrides its popup layout, view creation and tab indices.
''' </summary>
Public Class VETAuto
    Inherits VetT2

    ''' <summary>
    ''' One logger shared by all instances, named after the declaring class found through
    ''' reflection; only changeAllPressureUnits writes to it.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' constructor
    ''' </summary>
    Public Sub New()
        DefStructPara()
        DefStructPatient()
        ' No initial wait, and 200 between waits, for this device.
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' set pressure control dependent on actual therapy mode 
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized stays False while the controls are refilled, and control listeners are
        ' unregistered for the same span. IsInitialized becomes True only after the Finally block
        ' has registered the listeners again.
        Frm.IsInitialized = False
        Try
            Try

                ' The base layout runs first, so the slot assignments below take precedence for
                ' every control they touch.
                MyBase.DesignView(Frm)
                'unregister listener
                Frm.unregisterCtrlListener()

                'init control for therapy mode
                Dim lStates As Collections.IList = devicedef.DeviceMode.getParameterEntryList(New devicedef.DeviceMode() {devicedef.DeviceMode.CPAP,
                                                                                                                devicedef.DeviceMode.APAP,
                                                                                                                devicedef.DeviceMode.FPAP})
                ' The mode combo offers only CPAP, APAP and FPAP, whatever other modes devicedef
                ' defines.
                gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), lStates)
                gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

                ' Slot 1 is always shown, and its parameter follows the mode: StartPress in APAP,
                ' PressCPAP in CPAP, PressFlex in FPAP. CPAP and FPAP share label text 7. With any
                ' other mode value the slot stays visible but keeps whatever the base view put
                ' there.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(1)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.StartPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.StartPress)
                ElseIf DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
                ElseIf DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)
                End If

                ' Slot 2 holds MinPress in APAP. In FPAP it holds FlexLevel only when
                ' ParaNames.IFlex is -1, which is also the case in which the IFlex block below
                ' stays hidden. In CPAP and all other cases the slot is hidden again.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then
                    Frm.LblPress2.Text = PRFrmMain.DeviceLng(2)
                    gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.MinPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.MinPress)
                ElseIf DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value And ParaNames.IFlex = -1 Then
                    Frm.LblPress2.Text = PRFrmMain.DeviceLng(53)
                    gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.FlexLevel), False)
                    gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.FlexLevel)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
                End If

                ' The ISlope and ESlope control groups are reused here: in APAP they carry
                ' MaxPress in CboPress3 and PressStep in CboPress4, and both groups are hidden in
                ' every other mode.
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                    Frm.LblPress3.Text = PRFrmMain.DeviceLng(3)
                    gui.ViewUtils.initParameterControl(Frm.CboPress3, DevicePara(ParaNames.MaxPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress3, ParaNames.MaxPress)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
                End If

                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                    Frm.LblPress4.Text = PRFrmMain.DeviceLng(4)
                    gui.ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.PressStep), False)
                    gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.PressStep)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If

                ' IFlex shows in FPAP or APAP only when ParaNames.IFlex is not -1, with DeviceLng
                ' entry 89 as label and I-FLEX passed as default text. Example: FPAP with IFlex =
                ' -1 shows FlexLevel in slot 2 and hides IFlex, so FlexLevel and IFlex never
                ' appear together.
                If (DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value) And ParaNames.IFlex <> -1 Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, True)
                    Frm.LblIFlex.Text = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 89, "I-FLEX")
                    gui.ViewUtils.initParameterControl(Frm.CboIFLEX, DevicePara(ParaNames.IFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboIFLEX, ParaNames.IFlex)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, False)
                End If

                ' EFlex is tested on its own index, independently of IFlex, so it can show beside
                ' FlexLevel or beside IFlex.
                If (DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.APAP.Value) And ParaNames.EFlex <> -1 Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, True)
                    Frm.LblEFlex.Text = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 90, "E-FLEX")
                    gui.ViewUtils.initParameterControl(Frm.CboEFLEX, DevicePara(ParaNames.EFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboEFLEX, ParaNames.EFlex)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, False)
                End If

                ' Runs after every visibility change above, so it works on the final set of
                ' visible slots.
                Frm.alignControls()
            Catch ex As Exception
                ' Errors are reported only when Debugvar is set. Otherwise the popup is left
                ' partly filled without notice, yet listeners are still re-registered and
                ' IsInitialized still becomes True.
                If Debugvar Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "VETAuto")
            End Try
        Finally
            'register listener
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Every list below follows one pattern. Entry i is Min + i*VStep for i = 0, 1, … while not
    ''' above Max, shown divided by Convert, and the selected index is (Value - Min) / VStep rounded
    ''' by CInt. Example: Min 40, VStep 5, Max 200 and Convert 10 give 33 entries from 4.0 to 20.0,
    ''' and Value 100 selects index 12, which reads 10.0. The loops rely on a positive VStep. A
    ''' Value that lands outside the list makes the index assignment throw, ending at the Catch with
    ''' the later lists unchanged.
    ''' </summary>
    Public Sub changeAllPressureUnits()
        Try
            ' The unit text is taken once from the PressureUnit value and appended to each
            ' pressure entry; FlexLevel entries use their own Unit instead.
            Dim sunit As String = gui.ViewUtils.getUnitString(CInt(DevicePara(ParaNames.PressureUnit).Value))
            With Deklarationen.prFrmSettings
                'softrise time in appropriate step size
                With .cboSPress
                    ' Each list is cleared before refilling, so repeated calls replace entries
                    ' rather than append to them.
                    .Items.Clear()
                    Dim i As Integer = 0
                    ' The mode is tested as the raw numbers 1, 0 and 2, each picking its own
                    ' soft-pressure parameter; for any other mode value this list stays empty.
                    If DevicePara(ParaNames.Mode).Value = 1 Then
                        Do While (i * DevicePara(ParaNames.SoftPressAPAP).VStep + DevicePara(ParaNames.SoftPressAPAP).Min) <= DevicePara(ParaNames.SoftPressAPAP).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.SoftPressAPAP).VStep + DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).Convert, "0.0") & " " & sunit)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressAPAP).Value - DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).VStep)
                    ElseIf DevicePara(ParaNames.Mode).Value = 0 Then
                        Do While (i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) <= DevicePara(ParaNames.SoftPressCPAP).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).Convert, "0.0") & " " & sunit)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressCPAP).Value - DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).VStep)
                    ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                        Do While (i * DevicePara(ParaNames.SoftPressFlex).VStep + DevicePara(ParaNames.SoftPressFlex).Min) <= DevicePara(ParaNames.SoftPressFlex).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.SoftPressFlex).VStep + DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).Convert, "0.0") & " " & sunit)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((DevicePara(ParaNames.SoftPressFlex).Value - DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).VStep)
                    End If
                End With

                'starting pressure in appropriate step size
                With .CboPress1
                    .Items.Clear()
                    Dim i As Integer = 0
                    ' The list comes from the range the index below is taken from: PressCPAP in
                    ' CPAP, PressFlex in FPAP and StartPress otherwise.
                    Dim ListPara As Integer = ParaNames.StartPress
                    If DevicePara(ParaNames.Mode).Value = 0 Then ListPara = ParaNames.PressCPAP
                    If DevicePara(ParaNames.Mode).Value = 2 Then ListPara = ParaNames.PressFlex
                    Do While (i * DevicePara(ListPara).VStep + DevicePara(ListPara).Min) <= DevicePara(ListPara).Max
                        .Items.Add(Format((i * DevicePara(ListPara).VStep + DevicePara(ListPara).Min) / DevicePara(ListPara).Convert, "0.0") & " " & sunit)
                        i += 1
                    Loop
                    ' A selection is made only for modes 1, 0 and 2; for other values the
                    ' StartPress list is filled but left with no selected entry.
                    If DevicePara(ParaNames.Mode).Value = 1 Then
                        .SelectedIndex = CInt((DevicePara(ParaNames.StartPress).Value - DevicePara(ParaNames.StartPress).Min) / DevicePara(ParaNames.StartPress).VStep)
                        'catch the cpap/flex/auto mode and set amongst selected sip unit the global cpap/flex value
                    ElseIf DevicePara(ParaNames.Mode).Value = 0 Then
                        .SelectedIndex = CInt((DevicePara(ParaNames.PressCPAP).Value - DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).VStep)
                    ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                        .SelectedIndex = CInt((DevicePara(ParaNames.PressFlex).Value - DevicePara(ParaNames.PressFlex).Min) / DevicePara(ParaNames.PressFlex).VStep)
                    End If
                End With
                'end expiration pressure in appropriate step size
                With .CboPress2
                    .Items.Clear()
                    Dim i As Integer = 0
                    ' Only modes 1 and 2 fill this list; in mode 0 or any other mode it stays
                    ' empty after the Clear.
                    If DevicePara(ParaNames.Mode).Value = 1 Then
                        i = 0
                        Do While (i * DevicePara(ParaNames.MinPress).VStep + DevicePara(ParaNames.MinPress).Min) <= DevicePara(ParaNames.MinPress).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.MinPress).VStep + DevicePara(ParaNames.MinPress).Min) / DevicePara(ParaNames.MinPress).Convert, "0.0") & " " & sunit)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((DevicePara(ParaNames.MinPress).Value - DevicePara(ParaNames.MinPress).Min) / DevicePara(ParaNames.MinPress).VStep)
                        'catch the flex/auto mode and set amongst selected sip unit the global flex value
                    ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                        i = 0
                        Do While (i * DevicePara(ParaNames.FlexLevel).VStep + DevicePara(ParaNames.FlexLevel).Min) <= DevicePara(ParaNames.FlexLevel).Max
                            ' FlexLevel entries skip the 0.0 format and the pressure unit. For
                            ' example, Min 0, VStep 1 and Convert 1 give 0, 1, 2 and so on, each
                            ' followed by the parameter's own Unit.
                            .Items.Add((i * DevicePara(ParaNames.FlexLevel).VStep + DevicePara(ParaNames.FlexLevel).Min) / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit)
                            i += 1
                        Loop
                        .SelectedIndex = CInt((DevicePara(ParaNames.FlexLevel).Value - DevicePara(ParaNames.FlexLevel).Min) / DevicePara(ParaNames.FlexLevel).VStep)
                    End If
                End With

                'maximum inspiration pressure in appropriate step size
                With .CboPress3
                    .Items.Clear()
                    Dim i As Integer = 0
                    ' MaxPress is listed in every mode, unlike the mode-dependent lists above.
                    Do While (i * DevicePara(ParaNames.MaxPress).VStep + DevicePara(ParaNames.MaxPress).Min) <= DevicePara(ParaNames.MaxPress).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.MaxPress).VStep + DevicePara(ParaNames.MaxPress).Min) / DevicePara(ParaNames.MaxPress).Convert, "0.0") & " " & sunit)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((DevicePara(ParaNames.MaxPress).Value - DevicePara(ParaNames.MaxPress).Min) / DevicePara(ParaNames.MaxPress).VStep)
                End With

                With .cboThreshold
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) <= DevicePara(ParaNames.AutoPress).Max
                        ' Each entry shows half the converted value, then the value itself. For
                        ' example, raw 20 with Convert 10 reads 1.0 / 2.0 followed by the unit.
                        .Items.Add(Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert / 2, "0.0") & " / " & Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert, "0.0") & " " & sunit)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((DevicePara(ParaNames.AutoPress).Value - DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).VStep)
                End With

                With .CboAccuracy
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) <= DevicePara(ParaNames.AutoPress2).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).Convert, "0.0") & " " & sunit)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((DevicePara(ParaNames.AutoPress2).Value - DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).VStep)
                End With
                With .cboPressDiff
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) <= DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Entries read as a plus-or-minus amount; raw 15 with Convert 10 gives +/-
                        ' 1.5 followed by the unit.
                        .Items.Add("+/- " & Format((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") & " " & sunit)
                        i += 1
                    Loop
                    .SelectedIndex = CInt((DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep)
                End With
            End With
        Catch ex As Exception
            ' The exception text goes to the log, and any lists rebuilt before the failure keep
            ' their new items.
            log.ErrorFormat("Error in method changeAllPressureUnits " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the base build its views but returns Nothing to the caller instead of the base result.
    ''' </summary>
    Public Overrides Function CreateViews() As Object
        MyBase.CreateViews()

        Return Nothing
    End Function


    Public Overrides Sub DefViewIndex()
        'for the Tabstrip in the DeviceTypeView
        Try
            ' Fixed tab indices 0 to 5, one per view, for the tab strip.
            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewStatistics = 4
            ViewTimesCounters = 5
        Catch ex As Exception
            If Debugvar Then ErrorMessage("DefViewIndex, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

End Class
