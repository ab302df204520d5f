' Defines a device class for a group of pressure devices: it builds on VetT2, sets its own timing
' values and view slot order, and adapts the parameter popup and the settings lists to the current
' device and mode. DesignView(FrmParameterPopup) picks the allowed modes from the current device
' ID, then shows, relabels and binds the pressure and flex rows that the stored Mode value calls
' for. changeAllPressureUnits rebuilds every pressure list on prFrmSettings in the current
' pressure unit and reselects each stored value. Both methods read the shared DevicePara table,
' and DesignView also reads the DeviceModel singleton, so these have to be filled before either
' runs.
Imports ObdeRa.common
Imports ObdeRa.constants
Imports ObdeRa.controls
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.e
Imports ObdeRa.file


Imports ObdeRa.gui
Imports ObdeRa.lib
Imports ObdeRa.comm
Imports ObdeRa.endereignisdialog

''' <summary>
''' Takes its parameter table, views and form fields (DevicePara, prFrmSettings, WaitTime, Debugvar)
''' from VetT2 and overrides the parts that differ for the devices named below.
''' </summary>
Public Class VETHAuto
    Inherits VetT2

#Region "properties"

    ''' <summary>
    ''' One logger for the class, named after the declaring type found by reflection, so its entries
    ''' can be told apart from those of the base class.
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region

    ''' <summary>
    ''' The base constructor runs first, then the parameter and patient structures are defined, so
    ''' the popup and settings code below finds DevicePara filled in.
    ''' </summary>
    Sub New()
        MyBase.new()
        ' The DefStructPara override below runs the base definition before changing PinCode, so
        ' calling it here leaves the full table plus that one change.
        DefStructPara()
        DefStructPatient()

        ' Timing values are set after the structures: WaitTime becomes 0 and WaitTimeBetween 200,
        ' replacing any value the base constructor gave them.
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

#Region "Designview"

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized stays False while controls are rebuilt and is set True only after the Try
        ' block; the early Return below leaves it False because the line after End Try is skipped,
        ' while a caught exception still reaches it.
        Frm.IsInitialized = False
        Try
            MyBase.DesignView(Frm)

            ' Listeners stay detached while the combos are filled; Finally re-attaches them on
            ' every exit path, including the early Return and a caught exception.
            Frm.unregisterCtrlListener()
            Dim modes As IList
            Dim List() As DeviceMode
            ' Without a current device nothing else is bound; only the base design has run.
            If DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Return
            End If
            ' The default list holds all three modes; any device ID not named in the Select Case
            ' keeps it.
            ReDim List(2)
            List(0) = DeviceMode.CPAP
            List(1) = DeviceMode.APAP
            List(2) = DeviceMode.FPAP
            modes = DeviceMode.getParameterEntryList(List)
            ' Narrows the modes by device ID: the first group gets CPAP and APAP, the second only
            ' CPAP. These seven IDs are the same set tested again for the I-FLEX and E-FLEX
            ' resistance rows, so the three lists have to be edited together to stay identical.
            Select Case DeviceModel.getInstance().CurrentDevice.ID
                Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID
                    ReDim List(1)
                    List(0) = DeviceMode.CPAP
                    List(1) = DeviceMode.APAP
                    modes = DeviceMode.getParameterEntryList(List)
                Case AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.ATMOVITALCPAP.ID
                    ReDim List(0)
                    List(0) = DeviceMode.CPAP
                    modes = DeviceMode.getParameterEntryList(List)
            End Select


            ' Every section below compares the stored Mode value with DeviceMode values; a Mode
            ' matching none of them leaves row 1 visible but unbound and hides the other rows,
            ' apart from the flex rows on the seven listed devices.
            ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), modes)
            ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

            ' print pressure
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
            ' Row 1 binds a different parameter per mode: StartPress in APAP, PressCPAP in CPAP
            ' and PressFlex in FPAP, with CPAP and FPAP sharing label text 7.
            If DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(1)
                ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.StartPress), False)
                ViewUtils.colorControl(Frm.CboPress1, ParaNames.StartPress)
            ElseIf DevicePara(ParaNames.Mode).Value = DeviceMode.CPAP.Value Then
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
            ElseIf DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value Then
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressFlex), False)
                ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)
            End If

            ' print ExpPressure
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
            If DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                Frm.LblPress2.Text = PRFrmMain.DeviceLng(2)
                ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.MinPress), False)
                ViewUtils.colorControl(Frm.CboPress2, ParaNames.MinPress)
            ElseIf DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value And ParaNames.IFlex = -1 Then
                Frm.LblPress2.Text = PRFrmMain.DeviceLng(53)
                ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.FlexLevel), False)
                ViewUtils.colorControl(Frm.CboPress2, ParaNames.FlexLevel)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
            End If
            'Print ISlope
            If DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                ' Rows 3 and 4 appear only in APAP, bound to MaxPress and PressStep; every other
                ' mode hides both.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                Frm.LblPress3.Text = PRFrmMain.DeviceLng(3)
                ViewUtils.initParameterControl(Frm.CboPress3, DevicePara(ParaNames.MaxPress), False)
                ViewUtils.colorControl(Frm.CboPress3, ParaNames.MaxPress)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
            End If

            ' print ESlope
            If DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                Frm.LblPress4.Text = PRFrmMain.DeviceLng(4)
                ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.PressStep), False)
                ViewUtils.colorControl(Frm.CboPress4, ParaNames.PressStep)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
            End If

            ' print IFlex
            ' sets are autocpap like device 
            If DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.POINT2AUTOCPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.POINT2CPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.CARAAUTOCPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.CARACPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.PRUEFENPOINT2.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ATMOVITALCPAP.ID Then

                ' For the seven listed device IDs the resistance parameter is shown in every mode,
                ' since this test comes before any mode check; other devices get IFlex only in
                ' APAP or FPAP and only when the ParaNames.IFlex index is not -1.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, True)
                Frm.LblIFlex.Text = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 89, "I-FLEX")
                ViewUtils.initParameterControl(Frm.CboIFLEX, DevicePara(ParaNames.IFlexResistance), False)
                ViewUtils.colorControl(Frm.CboIFLEX, ParaNames.IFlexResistance)
            ElseIf ((DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value Or DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value) And ParaNames.IFlex <> -1) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, True)
                Frm.LblIFlex.Text = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 89, "I-FLEX")
                ViewUtils.initParameterControl(Frm.CboIFLEX, DevicePara(ParaNames.IFlex), False)
                ViewUtils.colorControl(Frm.CboIFLEX, ParaNames.IFlex)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, False)
            End If


            ' print EFlex
            ' sets are autocpap like device 
            If DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.POINT2AUTOCPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.POINT2CPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.CARAAUTOCPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.CARACPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.PRUEFENPOINT2.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
            Or DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ATMOVITALCPAP.ID Then
                ' Same rule as the I-FLEX row, with EFlexResistance for the listed devices and
                ' EFlex otherwise; the ParaNames.EFlex index is tested on its own, so the two flex
                ' rows can differ in visibility.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, True)
                Frm.LblEFlex.Text = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 90, "E-FLEX")
                ViewUtils.initParameterControl(Frm.CboEFLEX, DevicePara(ParaNames.EFlexResistance), False)
                ViewUtils.colorControl(Frm.CboEFLEX, ParaNames.EFlexResistance)

            ElseIf ((DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value Or DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value) And ParaNames.EFlex <> -1) Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, True)
                Frm.LblEFlex.Text = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 90, "E-FLEX")
                ViewUtils.initParameterControl(Frm.CboEFLEX, DevicePara(ParaNames.EFlex), False)
                ViewUtils.colorControl(Frm.CboEFLEX, ParaNames.EFlex)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, False)
            End If
            ' Layout is realigned once, after the visibility of every row has been decided.
            Frm.alignControls()
        Catch ex As Exception
            ' The error is logged and the popup stays as far as it got; Finally still re-attaches
            ' listeners and IsInitialized still becomes True.
            log.ErrorFormat("Error while designing Parapopup." + ex.ToString(), ex.StackTrace)
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    'Überprüft und ändert alle Druckeinheiten in den Auswahlfenstern für alle Geräte bis auf TC
    Public Sub changeAllPressureUnits()
        ' Each list is rebuilt from its parameter's Min, VStep, Max and Convert: item a shows (Min
        ' + a*VStep)/Convert with one decimal and the unit, up to and including Max. With Min 40,
        ' VStep 5, Max 200 and Convert 10 that gives 33 items from 4.0 to 20.0. The selection is
        ' (Value - Min)/VStep, so Value 100 picks item 12, "10.0". VStep must be positive, or the
        ' loop never passes Max.
        Try
            Dim a As Integer
            Dim PressString_Unit As String
            ' The unit text comes from the stored PressureUnit value and is appended to every
            ' pressure item built below.
            PressString_Unit = ViewUtils.getUnitString(CInt(DevicePara(ParaNames.PressureUnit).Value))
            With prFrmSettings
                'Druckeinheiten der GeräteParameter ändern
                With .CboSPress
                    .Items.Clear()
                    a = 0
                    ' The SPress list uses a separate parameter for each numeric Mode value 1, 0
                    ' and 2; any other Mode leaves the list empty with no selection.
                    If DevicePara(ParaNames.Mode).Value = 1 Then  'APAP
                        Do While (a * DevicePara(ParaNames.SoftPressAPAP).VStep + DevicePara(ParaNames.SoftPressAPAP).Min) <= DevicePara(ParaNames.SoftPressAPAP).Max
                            .Items.Add(Format(((a * DevicePara(ParaNames.SoftPressAPAP).VStep) + DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).Convert, "0.0") + " " + PressString_Unit)
                            a = a + 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressAPAP).Value - DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = 0 Then 'CPAP
                        Do While (a * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) <= DevicePara(ParaNames.SoftPressCPAP).Max
                            .Items.Add(Format(((a * DevicePara(ParaNames.SoftPressCPAP).VStep) + DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).Convert, "0.0") + " " + PressString_Unit)
                            a = a + 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressCPAP).Value - DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = 2 Then 'FPAP
                        Do While (a * DevicePara(ParaNames.SoftPressFlex).VStep + DevicePara(ParaNames.SoftPressFlex).Min) <= DevicePara(ParaNames.SoftPressFlex).Max
                            .Items.Add(Format(((a * DevicePara(ParaNames.SoftPressFlex).VStep) + DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).Convert, "0.0") + " " + PressString_Unit)
                            a = a + 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressFlex).Value - DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).VStep
                    End If
                End With
                With .CboPress1
                    .Items.Clear()
                    a = 0
                    ' The item list is built from the range the index below is taken from:
                    ' PressCPAP in CPAP, PressFlex in FPAP and StartPress otherwise.
                    Dim ListPara As Integer = ParaNames.StartPress
                    ' ListPara starts as StartPress, so a Mode other than 0 or 2 fills the list
                    ' from StartPress; only Mode 1 then gets a selection, and other values leave
                    ' none.
                    If DevicePara(ParaNames.Mode).Value = 0 Then ListPara = ParaNames.PressCPAP
                    If DevicePara(ParaNames.Mode).Value = 2 Then ListPara = ParaNames.PressFlex
                    Do While (a * DevicePara(ListPara).VStep + DevicePara(ListPara).Min) <= DevicePara(ListPara).Max
                        .Items.Add(Format(((a * DevicePara(ListPara).VStep) + DevicePara(ListPara).Min) / DevicePara(ListPara).Convert, "0.0") + " " + PressString_Unit)
                        a = a + 1
                    Loop
                    If DevicePara(ParaNames.Mode).Value = 1 Then    ' APAP
                        .SelectedIndex = (DevicePara(ParaNames.StartPress).Value - DevicePara(ParaNames.StartPress).Min) / DevicePara(ParaNames.StartPress).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = 0 Then    ' CPAP
                        .SelectedIndex = (DevicePara(ParaNames.PressCPAP).Value - DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = 2 Then    ' FPAP
                        .SelectedIndex = (DevicePara(ParaNames.PressFlex).Value - DevicePara(ParaNames.PressFlex).Min) / DevicePara(ParaNames.PressFlex).VStep
                    End If
                End With
                With .CboPress2
                    .Items.Clear()
                    a = 0
                    ' Row 2 is filled only for Mode 1 (MinPress) and Mode 2 (FlexLevel); any other
                    ' Mode leaves it cleared.
                    If DevicePara(ParaNames.Mode).Value = 1 Then    ' APAP
                        a = 0
                        Do While (a * DevicePara(ParaNames.MinPress).VStep + DevicePara(ParaNames.MinPress).Min) <= DevicePara(ParaNames.MinPress).Max
                            .Items.Add(Format(((a * DevicePara(ParaNames.MinPress).VStep) + DevicePara(ParaNames.MinPress).Min) / DevicePara(ParaNames.MinPress).Convert, "0.0") + " " + PressString_Unit)
                            a = a + 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.MinPress).Value - DevicePara(ParaNames.MinPress).Min) / DevicePara(ParaNames.MinPress).VStep
                    ElseIf (DevicePara(ParaNames.Mode).Value = 2) Then                 ' FPAP
                        a = 0
                        Do While (a * DevicePara(ParaNames.FlexLevel).VStep + DevicePara(ParaNames.FlexLevel).Min) <= DevicePara(ParaNames.FlexLevel).Max
                            ' FlexLevel items skip the one-decimal format and use the parameter's
                            ' own Unit rather than the pressure unit; a raw value of 3 with
                            ' Convert 1 reads "3" followed by that unit.
                            .Items.Add(((a * DevicePara(ParaNames.FlexLevel).VStep) + DevicePara(ParaNames.FlexLevel).Min) / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit)
                            a = a + 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.FlexLevel).Value - DevicePara(ParaNames.FlexLevel).Min) / DevicePara(ParaNames.FlexLevel).VStep
                    End If
                End With
                With .CboPress3
                    .Items.Clear()
                    a = 0
                    ' MaxPress is listed whatever the mode, although DesignView shows row 3 only
                    ' in APAP.
                    Do While (a * DevicePara(ParaNames.MaxPress).VStep + DevicePara(ParaNames.MaxPress).Min) <= DevicePara(ParaNames.MaxPress).Max
                        .Items.Add(Format(((a * DevicePara(ParaNames.MaxPress).VStep) + DevicePara(ParaNames.MaxPress).Min) / DevicePara(ParaNames.MaxPress).Convert, "0.0") + " " + PressString_Unit)
                        a = a + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.MaxPress).Value - DevicePara(ParaNames.MaxPress).Min) / DevicePara(ParaNames.MaxPress).VStep
                End With
                With .CboThreshold
                    .Items.Clear()
                    a = 0
                    ' Each threshold item pairs half of the converted value with the full value:
                    ' raw 80 with Convert 10 reads "4.0 / 8.0" plus the unit; the selected index
                    ' still comes from the raw value alone.
                    Do While (a * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) <= DevicePara(ParaNames.AutoPress).Max
                        .Items.Add(Format(((a * DevicePara(ParaNames.AutoPress).VStep) + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert / 2, "0.0") _
                                   + " / " + Format(((a * DevicePara(ParaNames.AutoPress).VStep) + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert, "0.0") + " " + PressString_Unit)
                        a = a + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress).Value - DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).VStep
                End With
                With .CboAccuracy
                    .Items.Clear()
                    a = 0
                    ' The accuracy list uses AutoPress2 with its own range and step, independent
                    ' of the threshold list above.
                    Do While (a * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) <= DevicePara(ParaNames.AutoPress2).Max
                        .Items.Add(Format(((a * DevicePara(ParaNames.AutoPress2).VStep) + DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).Convert, "0.0") + " " + PressString_Unit)
                        a = a + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress2).Value - DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).VStep
                End With
                With .CboPressDiff
                    .Items.Clear()
                    a = 0
                    Do While (a * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) <= DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Items carry a "+/- " prefix; the selection follows the same (Value -
                        ' Min)/VStep rule as the other lists.
                        .Items.Add("+/- " + Format(((a * DevicePara(ParaNames.MaskAlarmPress).VStep) + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") + " " + PressString_Unit)
                        a = a + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep
                End With
            End With
        Catch ex As Exception
            ' An exception, for example from an index outside its list, ends the rebuild at that
            ' list: the lists after it keep their old items and the error is only logged.
            log.ErrorFormat("Error in method changeAllPressureUnits " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Create Views"

    ' creates all Views
    Public Overrides Function CreateViews() As Object
        ' Adds nothing to the base implementation of view creation.
        MyBase.CreateViews()
    End Function


#End Region

#Region "DefViewIndex"

    Public Overrides Sub DefViewIndex()
        ' Gives each of the six views a distinct slot from 0 to 5 in this fixed order.
        Try
            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewStatistics = 4
            ViewTimesCounters = 5
        Catch ex As Exception
            ' Errors here are reported only when Debugvar is set and are otherwise dropped without
            ' a trace.
            If Debugvar Then ErrorMessage("DefViewIndex, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

#End Region

#Region "Define Struct Parameter"

    Public Overrides Function DefStructPara() As Object
        ' Base definitions are built first, so the PinCode default set next is applied on top of
        ' the base table instead of being overwritten by it.
        MyBase.DefStructPara()

        DevicePara(ParaNames.PinCode).Def = 0

    End Function

#End Region


#Region "Counters and Times"

    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters) As Object

        ' Without a current device the form is left untouched. SoftwareVersion 2 and above gets
        ' one counters layout; lower versions get the other, and only that branch then writes the
        ' current values into prFrmTimesCounters, not into the Frm passed in.
        If devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2 Then
                designCountersFormOfPritelix()
            Else
                designCountersFormOfQuateno()
                WriteValuesOfView(prFrmTimesCounters)
            End If
        End If
    End Function

#End Region
End Class
