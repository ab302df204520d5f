''' <summary>
''' Adapts a VetT2 device definition for a device whose mode list offers only CPAP and FPAP, and
''' fills the forms that display its parameters. The constructor builds the parameter and patient
''' structures and sets shared wait timings. DesignView runs the base layout first, then shows,
''' hides and fills the pressure and flex rows of the parameter popup according to the current Mode
''' value. While it does this, the form's control listener is detached and IsInitialized is False.
''' changeAllPressureUnits rebuilds the pressure dropdowns of the settings form in the current
''' pressure unit from each parameter's Min, Max, VStep and Convert, and selects the entry that
''' matches the stored Value.
''' </summary>
Public Class VETFLEX
    Inherits VetT2

    Public Sub New()

        ' DefStructPara is the override below, so the Mode default of 2 is already in place before
        ' the patient structure is built.
        DefStructPara()
        DefStructPatient()

        ' These are shared Deklarationen fields, not instance state, so any code that reads them
        ' after this constructor sees 0 and 200.
        Deklarationen.WaitTime = 0
        Deklarationen.WaitTimeBetween = 200

    End Sub

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)

        ' IsInitialized stays False until the end of the method, and is set back only after the
        ' listener has been re-registered in Finally.
        Frm.IsInitialized = False

        Try

            Dim dataList As IList

            Try


                ' The base class lays out the general form first; the code below only overrides
                ' the mode, pressure and flex rows.
                MyBase.DesignView(Frm)

                ' The listener is detached so that filling the combo boxes programmatically does
                ' not run change handlers; the Finally block reattaches it even if setup fails.
                Frm.unregisterCtrlListener()

                ' The bound 1 makes an array of two elements, so the Mode combo offers exactly
                ' CPAP and FPAP.
                Dim visibleModes As devicedef.DeviceMode() = New devicedef.DeviceMode(1) {}
                visibleModes(0) = devicedef.DeviceMode.CPAP
                visibleModes(1) = devicedef.DeviceMode.FPAP
                dataList = devicedef.DeviceMode.getParameterEntryList(visibleModes)
                gui.ViewUtils.initParameterControl(Frm.CboMode, Device.DevicePara(Deklarationen.ParaNames.Mode), dataList)
                gui.ViewUtils.colorControl(Frm.CboMode, Deklarationen.ParaNames.Mode)

                ' The inspiratory pressure row is always shown, but its label and combo are only
                ' refilled when Mode is CPAP or FPAP; for any other value they keep what the base
                ' layout set.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)

                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then

                    Frm.LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(7)

                    gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(Deklarationen.ParaNames.PressCPAP), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, Deklarationen.ParaNames.PressCPAP)


                ElseIf Device.DevicePara(Deklarationen.ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value Then

                    Frm.LblPress1.Text = Deklarationen.PRFrmMain.DeviceLng(7)

                    gui.ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(Deklarationen.ParaNames.PressFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboPress1, Deklarationen.ParaNames.PressFlex)

                End If

                ' The test on ParaNames.IFlex equal to -1 here and not equal to -1 below makes the
                ' two branches exclusive: in FPAP mode exactly one of the ESlope row (bound to
                ' FlexLevel) and the IFlex row is visible.
                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value And Deklarationen.ParaNames.IFlex = -1 Then

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)

                    Frm.LblPress4.Text = Deklarationen.PRFrmMain.DeviceLng(53)

                    gui.ViewUtils.initParameterControl(Frm.CboPress4, Device.DevicePara(Deklarationen.ParaNames.FlexLevel), False)
                    gui.ViewUtils.colorControl(Frm.CboPress4, Deklarationen.ParaNames.FlexLevel)

                Else

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)

                End If

                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value And Deklarationen.ParaNames.IFlex <> -1 Then

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, True)

                    ' The label is taken from DeviceLng entry 89, with "I-FLEX" passed as the
                    ' default text.
                    Frm.LblIFlex.Text = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.DeviceLng, 89, "I-FLEX")

                    gui.ViewUtils.initParameterControl(Frm.CboIFLEX, Device.DevicePara(Deklarationen.ParaNames.IFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboIFLEX, Deklarationen.ParaNames.IFlex)

                Else

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, False)

                End If

                ' The EFlex row is decided independently of IFlex, so in FPAP mode it can appear
                ' together with either the ESlope or the IFlex row.
                If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = devicedef.DeviceMode.FPAP.Value And Deklarationen.ParaNames.EFlex <> -1 Then

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, True)

                    Frm.LblEFlex.Text = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.DeviceLng, 90, "E-FLEX")

                    gui.ViewUtils.initParameterControl(Frm.CboEFLEX, Device.DevicePara(Deklarationen.ParaNames.EFlex), False)
                    gui.ViewUtils.colorControl(Frm.CboEFLEX, Deklarationen.ParaNames.EFlex)


                Else

                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, False)

                End If

                ' This runs only after every row has its final visibility for the current mode.
                Frm.alignControls()

            Catch ex As Exception

                ' Setup errors are swallowed and reported only when Debugvar is set; the outer
                ' Finally still restores the listener.
                If Deklarationen.Debugvar Then
                    Deklarationen.ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "VetFlex")
                End If

            End Try

        Finally

            Frm.registerCtrlListener()

        End Try

        Frm.IsInitialized = True

    End Sub

    ''' <summary>
    ''' Each dropdown lists the raw values Min, Min+VStep, … up to Max, each divided by Convert, so
    ''' list index i stands for raw value Min + i*VStep. For example, Min 40, VStep 5, Max 60 and
    ''' Convert 10 give 4.0, 4.5, 5.0, 5.5 and 6.0, and a stored Value of 50 selects index (50-40)/5
    ''' = 2.
    ''' </summary>
    Public Sub changeAllPressureUnits()

        Try
            Dim unittext As String

            ' Every list below uses this single unit suffix, taken from the PressureUnit
            ' parameter.
            unittext = gui.ViewUtils.getUnitString(CInt(Device.DevicePara(Deklarationen.ParaNames.PressureUnit).Value))

            With Deklarationen.prFrmSettings

                With .CboSPress
                    Dim ii As Integer

                    .Items.Clear()

                    ii = 0

                    ' The soft pressure list uses SoftPressCPAP when Mode is 0, SoftPressAPAP when
                    ' it is 1, and SoftPressFlex for any other value.
                    If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then

                        Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) <= Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Max

                            .Items.Add(Format(((ii * Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Convert, "0.0") & " " & unittext)

                            ii += 1

                        Loop

                        ' The division yields a Double that is converted to Integer on assignment,
                        ' so a Value off the step grid is rounded to the nearest index. An index
                        ' outside the list throws, and the outer Catch then skips all the
                        ' remaining dropdowns.
                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value - Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressCPAP).VStep)


                    ElseIf Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 1 Then

                        Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Min) <= Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Max

                            .Items.Add(Format(((ii * Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Convert, "0.0") & " " & unittext)
                            ii += 1

                        Loop

                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Value - Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressAPAP).VStep)

                    Else
                        Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Min) <= Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Max

                            .Items.Add(Format(((ii * Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).VStep) + Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Convert, "0.0") & " " & unittext)
                            ii += 1

                        Loop

                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Value - Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).Min) / Device.DevicePara(Deklarationen.ParaNames.SoftPressFlex).VStep)

                    End If

                End With

                With .CboPress1
                    Dim ii As Integer

                    .Items.Clear()

                    ii = 0

                    ' Mode 0 builds the list from the PressCPAP range, any other mode from the
                    ' PressFlex range.
                    If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                        Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) <= Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Max

                            .Items.Add(Format(((ii * Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert, "0.0") & " " & unittext)
                            ii += 1

                        Loop

                        ' The selected index follows the same Min/VStep mapping as the items built
                        ' above.
                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Value - Device.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) / Device.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep)
                    Else
                        Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.PressFlex).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressFlex).Min) <= Device.DevicePara(Deklarationen.ParaNames.PressFlex).Max

                            .Items.Add(Format(((ii * Device.DevicePara(Deklarationen.ParaNames.PressFlex).VStep) + Device.DevicePara(Deklarationen.ParaNames.PressFlex).Min) / Device.DevicePara(Deklarationen.ParaNames.PressFlex).Convert, "0.0") & " " & unittext)
                            ii += 1

                        Loop

                        .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.PressFlex).Value - Device.DevicePara(Deklarationen.ParaNames.PressFlex).Min) / Device.DevicePara(Deklarationen.ParaNames.PressFlex).VStep)

                    End If
                End With

                With .CboThreshold
                    Dim ii As Integer

                    .Items.Clear()

                    ii = 0

                    ' A step of the AutoPress parameter is counted only while Min + ii*VStep is
                    ' still at most Max, so Max is included only when it lies on the step grid.
                    Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) <= Device.DevicePara(Deklarationen.ParaNames.AutoPress).Max

                        ' Each threshold entry shows two numbers: half the converted value and the
                        ' converted value itself. For example, raw 80 with Convert 10 gives "4.0 /
                        ' 8.0" followed by the unit.
                        .Items.Add(Format(((ii * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).Convert / 2, "0.0") & " / " & Format(((ii * Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).Convert, "0.0") & " " & unittext)
                        ii += 1

                    Loop

                    .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.AutoPress).Value - Device.DevicePara(Deklarationen.ParaNames.AutoPress).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress).VStep)

                End With

                With .CboAccuracy
                    Dim ii As Integer

                    .Items.Clear()

                    ii = 0

                    Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) <= Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Max

                        .Items.Add(Format(((ii * Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep) + Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Convert, "0.0") & " " & unittext)
                        ii += 1

                    Loop

                    .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Value - Device.DevicePara(Deklarationen.ParaNames.AutoPress2).Min) / Device.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep)

                End With

                With .CboPressDiff
                    Dim ii As Integer

                    .Items.Clear()

                    ii = 0

                    Do While ((ii * Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) <= Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Max

                        ' The mask alarm entries carry a "+/- " prefix because each value is shown
                        ' as a symmetric band.
                        .Items.Add("+/- " & Format(((ii * Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep) + Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) / Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Convert, "0.0") & " " & unittext)
                        ii += 1

                    Loop

                    .SelectedIndex = ((Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value - Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Min) / Device.DevicePara(Deklarationen.ParaNames.MaskAlarmPress).VStep)

                End With

            End With

        Catch ex As Exception
            ' Any failure ends the rebuild at that point; lists filled earlier keep their new
            ' items, and later ones keep their old items.
            log.ErrorFormat("Error in method changeAllPressureUnits " + ex.ToString(), ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' The base call runs first so that the Mode parameter exists before its default is overwritten
    ''' with 2. Its return value is discarded, and this function returns Nothing.
    ''' </summary>
    Public Overrides Function DefStructPara() As Object

        MyBase.DefStructPara()

        Device.DevicePara(Deklarationen.ParaNames.Mode).Def = 2

    End Function

End Class
