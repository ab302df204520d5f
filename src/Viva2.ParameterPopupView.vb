' Builds the parameter popup for this device, offering only the CPAP and FPAP modes and binding
' the pressure controls to the parameters of the current mode. Control listeners are detached
' while the controls are filled and reattached in a Finally block, and the form is flagged as
' initialized only at the very end.
Imports ObdeRa.gui

#Region "Structure"


Partial Public Class Viva2
    Inherits MonoLevel

#Region "Methods"


    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)

        Frm.IsInitialized = False
        Try ' we have to be sure that the register of Listeners is called
            Try
                MyBase.DesignView(Frm)

                ' Listeners stay off until the outer Finally, which reattaches them even when the
                ' setup above fails.
                Frm.unregisterCtrlListener()

                Dim devicemodes(1) As devicedef.DeviceMode
                devicemodes(0) = devicedef.DeviceMode.CPAP
                devicemodes(1) = devicedef.DeviceMode.FPAP
                Dim ModeList As IList = devicedef.DeviceMode.getParameterEntryList(devicemodes)
                ViewUtils.initParameterControl(Frm.CboMode, Device.DevicePara(ParaNames.Mode), ModeList)
                ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)

                ' In CPAP the first pressure combo is bound to PressCPAP and in FPAP to PressFlex,
                ' with the same label text in both cases; any other mode value leaves it as the
                ' base view set it.
                If Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                    ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressCPAP), False)
                    ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
                ElseIf Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then

                    Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                    ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressFlex), False)
                    ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)
                End If

                ' The ESlope row is shown only in FPAP, where CboPress4 is bound to FlexLevel; in
                ' every other mode that row is hidden.
                If Device.DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)

                    Frm.LblPress4.Text = "VARIO-Level"


                    ViewUtils.initParameterControl(Frm.CboPress4, Device.DevicePara(ParaNames.FlexLevel), False)
                    ViewUtils.colorControl(Frm.CboPress4, ParaNames.FlexLevel)

                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If


                ' Runs after all visibility changes so the layout matches the rows that are now
                ' shown.
                Frm.alignControls()


            Catch ex As Exception
                ' The error is reported only when Debugvar is set; otherwise it is dropped and
                ' execution continues into the Finally.
                If Debugvar Then ErrorMessage("error while design view of FrmParameter " & ex.Message, "MonoLevel")
            End Try
        Finally
            Frm.registerCtrlListener()
        End Try '' to make sure Register is called
        Frm.IsInitialized = True
    End Sub


#End Region
End Class

#End Region
