' Fills the parameter popup with the Bilevel device's settings. It marks the form uninitialized,
' runs the base setup, then detaches control listeners while it shows, labels, fills and colours
' the mode, pressure, slope and trigger controls from DevicePara. Listeners are reattached in
' Finally, and the form is marked initialized last.
Imports System.Timers
Imports ObdeRa.gui
Partial Public Class BiLevel
    Inherits Device

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized is set True only after the Finally block, so it ends True even when an
        ' exception was caught below.
        Frm.IsInitialized = False
        Try
            MyBase.DesignView(Frm)

            ' Listeners stay detached while the combos are filled and are reattached in Finally on
            ' both the success and the error path.
            Frm.unregisterCtrlListener()

            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Mode, True)
            Frm.LblMode.Text = PRFrmMain.DeviceLng(9)
            ' A failure filling the mode combo is swallowed here, so the pressure and slope
            ' controls are still set up.
            Try
                With Frm.CboMode
                    .Items.Clear()
                    .Items.Add("Bilevel S")
                    ' The list holds one entry, so index 0 always selects it.
                    .SelectedIndex = 0
                End With
                ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
            Catch ex As Exception

            End Try

            ' Insp
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)
            Frm.LblPress1.Text = PRFrmMain.DeviceLng(41) 'Insp
            ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressureInsp), False)
            ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressureInsp)

            ' Exsp
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)
            Frm.LblPress2.Text = PRFrmMain.DeviceLng(42)
            ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.PressureExsp), False)
            ViewUtils.colorControl(Frm.CboPress2, ParaNames.PressureExsp)

            ' InspSlope
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
            Frm.LblPress3.Text = PRFrmMain.DeviceLng(43)
            ViewUtils.initParameterControl(Frm.CboPress3, DevicePara(ParaNames.SlopeInsp), False)
            ViewUtils.colorControl(Frm.CboPress3, ParaNames.SlopeInsp)

            ' ExspSlope
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
            Frm.LblPress4.Text = PRFrmMain.DeviceLng(44)
            ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(ParaNames.SlopeExsp), False)
            ViewUtils.colorControl(Frm.CboPress4, ParaNames.SlopeExsp)

            ' Trigger visible 4.7 to 4.9 only
            If 4.7F <= PrSWVersion And PrSWVersion <= 4.9F Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                Frm.LblPress5.Text = PRFrmMain.DeviceLng(49)
                ViewUtils.initParameterControl(Frm.CboPress5, DevicePara(ParaNames.Trigger), False)
                ViewUtils.colorControl(Frm.CboPress5, ParaNames.Trigger)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
            End If

            Frm.alignControls()

        Catch ex As Exception
            ' Errors are reported only when Debugvar is True and are otherwise ignored.
            If Debugvar = True Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "Bilevel")
        Finally
            Frm.registerCtrlListener()
        End Try
        ' set initialised to true
        Frm.IsInitialized = True
    End Sub

End Class
