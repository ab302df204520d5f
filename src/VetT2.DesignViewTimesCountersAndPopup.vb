' Builds this device's parameter popup on top of the base layout, offering CPAP as the only mode
' plus one CPAP pressure control; the times-counters form is handed to
' designCountersFormOfPritelix.
Imports ObdeRa.devicedef

Partial Public Class VetT2
    Inherits Device

#Region " Design "
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters) As Object
        designCountersFormOfPritelix()
    End Function
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' Stays False during setup and becomes True at the end even after an error, because the
        ' inner Catch swallows it.
        Frm.IsInitialized = False
        Try
            Try
                MyBase.DesignView(Frm)

                ' Controls are filled without the listener; the Finally block re-registers it on
                ' every path.
                Frm.unregisterCtrlListener()


                'Mode
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
                Frm.LblMode.Text = PRFrmMain.DeviceLng(9)
                ' The mode list holds one entry, CPAP.
                Dim list As System.Collections.IList = devicedef.DeviceMode.getParameterEntryList(New devicedef.DeviceMode() {devicedef.DeviceMode.CPAP})
                gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), list)
                gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)


                Frm.alignControls()
            Catch ex As Exception
                If Debugvar Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "VetT2")
            End Try
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub
#End Region

End Class
