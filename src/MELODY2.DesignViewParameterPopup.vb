' Fills the parameter popup for this device's bilevel modes. The base DesignView runs first, then
' control listeners are detached while the mode list is rebuilt and the pressure, frequency,
' inspiration, delay and trigger controls are loaded from Device.DevicePara. The controls that the
' current mode does not use are then hidden, and the layout is realigned. IsInitialized stays
' False during the rebuild, and listeners are re-registered in Finally even when an error is
' caught.
Imports System.Windows.Forms
Imports ObdeRa.gui

Partial Public Class MELODY2
    Inherits BiLevel

#Region "Design View"
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' Cleared here and set back to True only after the Try block has finished.
        Frm.IsInitialized = False
        Try
            'DiverseVariable
            Dim k As Integer

            'MeasureValue
            Dim CBoitems As ComboBox

            MyBase.DesignView(Frm)
            ' The combo boxes below are changed while no control listener is registered; Finally
            ' puts the listeners back.
            Frm.unregisterCtrlListener()

            '----------Mode------------
            CBoitems = Frm.CboMode
            CBoitems.Items.Clear()
            CBoitems.Items.Add("Bilevel S")
            CBoitems.Items.Add("Bilevel ST")
            CBoitems.Items.Add("Bilevel T")
            CBoitems.Items.Add("PCV")
            ' The stored mode is offset by 3, so a value of 3 selects "Bilevel S" (index 0) and 6
            ' selects "PCV" (index 3). A value outside 3 to 6 makes SelectedIndex throw, and the
            ' Catch then skips every remaining step.
            CBoitems.SelectedIndex = Device.DevicePara(ParaNames.Mode).Value - 3
            ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

            CBoitems = Nothing

            '----------Druck oberes Druckniveau PEEP-----------
            ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressureInsp), True)
            ViewUtils.initParameterControl(Frm.CboPress2, Device.DevicePara(ParaNames.PressureExsp), True)

            '------------------------- Respiratory Rate -------------------------
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, True)
            Frm.LblRsp1.Text = PRFrmMain.DeviceLng(46)
            ViewUtils.initParameterControl(Frm.CboRsp1, Device.DevicePara(ParaNames.Frequency))
            ViewUtils.colorControl(Frm.CboRsp1, ParaNames.Frequency)

            '------------------------- inspiration1 time -------------------------
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
            Frm.LblRsp2.Text = PRFrmMain.DeviceLng(47)
            ViewUtils.initParameterControl(Frm.CboRsp2, Device.DevicePara(ParaNames.InspirationPerCent))
            ViewUtils.colorControl(Frm.CboRsp2, ParaNames.InspirationPerCent)

            '-------------------------Delay Time-------------------------
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, True)
            Frm.LblRsp3.Text = PRFrmMain.DeviceLng(48)
            ViewUtils.initParameterControl(Frm.CboRsp3, Device.DevicePara(ParaNames.DelayTime))
            ViewUtils.colorControl(Frm.CboRsp3, ParaNames.DelayTime)

            '-------------------------Trigger-------------------------
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
            Frm.LblPress5.Text = PRFrmMain.DeviceLng(49)
            ViewUtils.initParameterControl(Frm.CboPress5, Device.DevicePara(ParaNames.Trigger))
            ViewUtils.colorControl(Frm.CboPress5, ParaNames.Trigger)

            ' Uses the same offset as the mode combo, so k matches its selected index.
            k = Device.DevicePara(ParaNames.Mode).Value - 3

            Select Case k
                ' Spontaneous mode hides frequency, inspiration and delay but keeps the trigger.
                Case 0              'Bilevel S
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, False)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, False)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)
                Case 1              'Bilevel ST
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, True)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, True)
                Case 2              'Bilevel T
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, True)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)
                ' Covers PCV (k = 3) and any other value. This is the only branch that hides the
                ' trigger.
                Case Else
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, True)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
            End Select
            ' Runs after the visibility choices so the layout reflects only the rows still shown.
            Frm.alignControls()
        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise they are swallowed.
            If Debugvar Then Deklarationen.ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "BiLevelST")
        Finally
            Frm.registerCtrlListener()
        End Try
        ' Set to True even after a caught error, when the controls may be only partly filled.
        Frm.IsInitialized = True
    End Sub
#End Region

End Class
