' Sets up the parameter popup for this device. After the base setup, it shows a mode selector that
' offers only CPAP and an inspiratory pressure selector, then colors and aligns them. Control
' listeners are detached during setup and reattached in Finally.
Imports System.Collections.Generic
Imports System.IO.Ports

Imports ObdeRa.devicedef
Imports ObdeRa.serial
Imports ObdeRa.gui

Partial Public Class MonoLevel
    Inherits Device

#Region "FrmParameter" '<-----------------------------==== FrmParameterPopup ====----------------------------->'

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' The form stays marked uninitialized while its controls are filled, and is set true only
        ' after Finally.
        Frm.IsInitialized = False

        Try
            MyBase.DesignView(Frm)
            ' Filling the combo boxes while listeners are detached keeps change handlers from
            ' firing.
            Frm.unregisterCtrlListener()
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)

            Frm.LblMode.Text = PRFrmMain.DeviceLng(9)
            Dim vm() As DeviceMode = {DeviceMode.CPAP}
            Dim vml As IList = DeviceMode.getParameterEntryList(vm)
            ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), vml)
            ViewUtils.colorControl(Frm.CboMode, Deklarationen.ParaNames.Mode)


            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
            Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
            ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressureInsp), False)
            ViewUtils.colorControl(Frm.CboPress1, Deklarationen.ParaNames.PressureInsp)

            ' Alignment runs after both parameter rows are made visible.
            Frm.alignControls()
        Catch ex As Exception

            If Deklarationen.Debugvar Then
                ErrorMessage("error while design view of FrmParameter " + ex.StackTrace, "MonoLevel")
            End If
        Finally
            ' Register Listener Again.....
            Frm.registerCtrlListener()
        End Try

        Frm.IsInitialized = True
    End Sub

#End Region
End Class
