' Builds the parameter popup for this device: the base layout runs first, then the mode row and
' five parameter rows are shown, labelled from the device language table, filled from DevicePara
' and coloured, and finally aligned. Control listeners stay unregistered and IsInitialized stays
' False while the controls are filled, so setting their values does not act as user input.
Option Strict Off
Option Explicit On

' Zur Überschreibung geerbter Funktionen.

Partial Public Class PRISMA2
	Inherits BiLevel

	Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        Frm.IsInitialized = False
        Try
            ' The base layout is applied first, and the rows below are then set on top of it.
            MyBase.DesignView(Frm)
            ' Listeners are removed only after the base call and are registered again in Finally,
            ' even after an error.
            Frm.unregisterCtrlListener()
            With Frm
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
                Frm.LblMode.Text = PRFrmMain.DeviceLng(9)
                Try
                    With Frm.CboMode
                        .Items.Clear()
                        .Items.Add("Bilevel S")
                        ' With a single item, a Mode value of 3 gives index 0; any other value
                        ' gives an out-of-range index, and the inner Catch ignores that exception,
                        ' which also skips colouring and leaves the combo unselected.
                        .SelectedIndex = DevicePara(ParaNames.Mode).Value - 3
                        ObdeRa.gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
                    End With

                Catch exp As Exception
                    ' OK
                End Try

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
                Frm.LblPress1.Text = PRFrmMain.DeviceLng(41)
                ObdeRa.gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressureInsp), False)
                ObdeRa.gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressureInsp)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
                Frm.LblPress2.Text = PRFrmMain.DeviceLng(42)
                ObdeRa.gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.PressureExsp), False)
                ObdeRa.gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.PressureExsp)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                Frm.LblPress3.Text = PRFrmMain.DeviceLng(43)
                ObdeRa.gui.ViewUtils.initParameterControl(Frm.CboPress3, DevicePara(ParaNames.SlopeInsp), False)
                ObdeRa.gui.ViewUtils.colorControl(Frm.CboPress3, ParaNames.SlopeInsp)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                Frm.LblPress4.Text = PRFrmMain.DeviceLng(44)
                ObdeRa.gui.ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.SlopeExsp), False)
                ObdeRa.gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.SlopeExsp)

                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                Frm.LblPress5.Text = PRFrmMain.DeviceLng(49)
                ObdeRa.gui.ViewUtils.initParameterControl(Frm.CboPress5, DevicePara(ParaNames.Trigger), False)
                ObdeRa.gui.ViewUtils.colorControl(Frm.CboPress5, ParaNames.Trigger)
                Frm.alignControls()
            End With
		Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise they are swallowed.
            If Debugvar Then ErrorMessage("error while design view of FrmParameter " + ex.StackTrace, "Bilevel")
        Finally
            Frm.registerCtrlListener()
        End Try
        ' This is reached after a caught error too, so the form is marked initialized either way.
        Frm.IsInitialized = True
    End Sub
	
End Class
