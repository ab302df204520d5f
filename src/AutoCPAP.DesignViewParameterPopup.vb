' Sets up the parameter popup for this device on top of the base layout. It decides which modes
' the mode combo offers from the firmware version. It then uses the current Mode value to set the
' label, bound parameter and visibility of four pressure rows. Control listeners stay off and
' IsInitialized stays False until every row is configured.
Imports System.Collections.Generic
Imports ObdeRa.devicedef
Imports ObdeRa.gui

Partial Public Class AutoCPAP
    Inherits Device

#Region "Interface"
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' Stays False through the whole setup and is only set True at the end, after the listeners
        ' are back on.
        Frm.IsInitialized = False
        Try
            Try

                'Parameterliste erstellen für Maske und Geraet
                MyBase.DesignView(Frm)

                ' The outer Finally re-registers the listeners, so events are restored even if the
                ' setup below throws.
                Frm.unregisterCtrlListener() ' we do not want to get events while initializing

                'Mode
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
                Frm.LblMode.Text = Deklarationen.PRFrmMain.DeviceLng(9)
                ' 1. create the list of device modes up to what the firmware supports
                If PrSWVersion >= 1.7F Then
                    ' An upper bound of 2 gives three elements; the older-firmware branch below
                    ' uses an upper bound of 1, giving two.
                    Dim lValues(2) As DeviceMode
                    lValues(0) = DeviceMode.CPAP
                    lValues(1) = DeviceMode.APAP
                    lValues(2) = DeviceMode.FPAP
                    ' The combo entries come from this mode array, so the array's order is the
                    ' order shown in the combo.
                    Dim lList = DeviceMode.getParameterEntryList(lValues)
                    gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), lList)
                    gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
                Else
                    Dim lValues(1) As DeviceMode
                    lValues(0) = DeviceMode.CPAP
                    lValues(1) = DeviceMode.APAP
                    Dim lList = DeviceMode.getParameterEntryList(lValues)
                    gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), lList)
                    gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
                End If

                ' PressureInsp
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                ' The first row is bound to a different parameter per mode: StartPress for APAP,
                ' PressCPAP for CPAP and PressFlex for FPAP; CPAP and FPAP share label text 7.
                If DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                    Frm.LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(1)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.StartPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.StartPress)
                ElseIf DevicePara(ParaNames.Mode).Value = DeviceMode.CPAP.Value Then
                    Frm.LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(7)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
                ElseIf DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value Then
                    Frm.LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(7)
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)
                End If

                'PressExp
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                ' The second row shows MinPress in APAP and FlexLevel in FPAP, and is hidden in
                ' any other mode, such as CPAP.
                If DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                    Frm.LblPress2.Text = Deklarationen.PRFrmMain.DeviceLng(2)
                    gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.MinPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.MinPress)
                ElseIf DevicePara(ParaNames.Mode).Value = DeviceMode.FPAP.Value Then
                    Frm.LblPress2.Text = Deklarationen.PRFrmMain.DeviceLng(53) '"Flexstärke"
                    gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.FlexLevel), False)
                    gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.FlexLevel)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
                End If

                'I-Slope
                If (DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value) Then
                    ' In APAP the ISlope row is reused to edit MaxPress, so the row name does not
                    ' match the parameter it holds.
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                    Frm.LblPress3.Text = Deklarationen.PRFrmMain.DeviceLng(3)
                    gui.ViewUtils.initParameterControl(Frm.CboPress3, DevicePara(ParaNames.MaxPress), False)
                    gui.ViewUtils.colorControl(Frm.CboPress3, ParaNames.MaxPress)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
                End If

                'E-Slope
                If DevicePara(ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                    ' In APAP the ESlope row likewise holds PressStep; every other mode hides it.
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                    Frm.LblPress4.Text = Deklarationen.PRFrmMain.DeviceLng(4)
                    gui.ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.PressStep), False)
                    gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.PressStep)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If

                ' Runs after all visibility changes, so the layout is based on the final set of
                ' shown rows.
                Frm.alignControls()

            Catch e As Exception
                ' Errors are only reported when Debugvar is set; otherwise they are swallowed and
                ' the popup keeps whatever rows were already configured.
                If Deklarationen.Debugvar Then Deklarationen.ErrorMessage("error while design view of FrmParameter " + e.StackTrace, "AutoTREND")
            End Try
        Finally
            ' Runs on both success and error paths, so the form never stays without its control
            ' listeners.
            Frm.registerCtrlListener()
        End Try
        ' Reached whether or not the setup failed, because the inner Catch handles every
        ' Exception.
        Frm.IsInitialized = True
    End Sub
#End Region

End Class
