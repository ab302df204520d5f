' Writes the PC's current date and time into the device's parameters and builds the parameter
' popup for this device. The popup offers only CPAP and FPAP modes. The pressure field is bound to
' a different parameter depending on the current mode, and a flex-level field is shown only in
' FPAP.
Option Strict Off
Option Explicit On

Imports ObdeRa.Utils.Net
Imports ObdeRa.Utils.Log

Partial Public Class FlexTREND1700
    Inherits Device

    Public Function WriteDateTimeNow()
        ' Reading Now once keeps every field from the same instant, so the values cannot straddle
        ' a minute or day rollover.
        Dim dtNow As Date = Now
        prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Month(dtNow)))
        ' Only two year digits are stored, e.g. 2031 becomes 31.
        prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(dtNow) Mod 100))
        prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Weekday(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(Second(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(dtNow)))
    End Function

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized stays False while controls are filled, and listeners are detached until
        ' the Finally block reattaches them, even after an error.
        Frm.IsInitialized = False
        Try
            Try
                MyBase.DesignView(Frm)
                Frm.unregisterCtrlListener()
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
                Frm.LblMode.Text = PRFrmMain.DeviceLng(9)
                ' The mode list is limited to CPAP and FPAP.
                Dim l As IList = devicedef.DeviceMode.getParameterEntryList(New devicedef.DeviceMode() {devicedef.DeviceMode.CPAP, devicedef.DeviceMode.FPAP})
                gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(ParaNames.Mode), l)
                gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)
                ' CboPress1 is bound to PressCPAP or PressFlex by mode; any other mode leaves it
                ' unbound here.
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressCPAP), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
                ElseIf DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then
                    gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressFlex)
                End If
                ' The ESlope slot is reused for FlexLevel, and only in FPAP.
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                    Frm.LblPress4.Text = PRFrmMain.DeviceLng(53)
                    gui.ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.FlexLevel), False)
                    gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.FlexLevel)
                Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
                End If
                ' Alignment runs after all visibility changes, so hidden rows are accounted for.
                Frm.alignControls()

            Catch ex As Exception
                ' Exceptions are swallowed and reported only when Debugvar is True.
                If Debugvar = True Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "FlexTrend")
            End Try
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

End Class
