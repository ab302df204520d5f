' Builds the CPAP pressure controls of two forms from the device's parameter table. DesignView
' sets up the parameter popup with one inspiratory-pressure dropdown. It runs with the form's
' control listeners off and its IsInitialized flag false. changeAllPressureUnits refills five
' settings dropdowns on prFrmSettings, each from one parameter's Min, Max, VStep and Convert,
' labels each entry with the current pressure unit, and reselects the entry matching the stored
' value. Both read Device.DevicePara, which must already hold these parameters.
Imports ObdeRa.gui
Imports Tools.LogicTools
Imports System.Xml.XPath
Imports FormatLibrary.Converter
Imports Tools.XMLTools
Imports Tools.MessageCollector
Imports Tools.Declarations.Units
Imports log4net
Imports System.Windows.Forms

Partial Public Class PointCPAP
    Inherits MonoLevel


#Region "gui"

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' Stays false while the controls are rebuilt; since the Catch below takes every exception,
        ' the flag is still set to true at the end even when building failed.
        Frm.IsInitialized = False
        Try
            MyBase.DesignView(Frm)
            ' Listeners are off so that filling and coloring the dropdown does not fire change
            ' handlers; the Finally block turns them back on on every path.
            Frm.unregisterCtrlListener()

            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)

            Frm.LblPress1.Text = PRFrmMain.DeviceLng(7)

            Call ViewUtils.initParameterControl(Frm.CboPress1, Device.DevicePara(ParaNames.PressCPAP), False)
            Call ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)

            Frm.alignControls()
        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise they are dropped and the
            ' popup is shown as far as it was built.
            If Debugvar Then ErrorMessage("error while design view of FrmParameter " & ex.Message, "MonoLevel")
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Change pressure units for pressure number controls and
    ''' also dropdown controls
    ''' </summary>
    Public Sub changeAllPressureUnits()
        Try

            ' Worked out once and appended to every entry of all five dropdowns.
            Dim UnitString As String = ViewUtils.getUnitString(Device.DevicePara(ParaNames.PressureUnit).Value)

            With prFrmSettings

                With .CboSPress
                    ' Clearing first lets repeated unit changes rebuild the list instead of adding
                    ' to it.
                    .Items.Clear()
                    Dim i As Integer = 0

                    ' Entry i stands for the raw value Min + i*VStep and is shown divided by
                    ' Convert. For example, Min 40, VStep 5, Max 60 and Convert 10 give 4.0, 4.5,
                    ' 5.0, 5.5 and 6.0, so five entries. VStep must be positive for the loop to
                    ' reach Max.
                    While (i * Device.DevicePara(ParaNames.SoftPressCPAP).VStep) + _
                          Device.DevicePara(ParaNames.SoftPressCPAP).Min <= Device.DevicePara(ParaNames.SoftPressCPAP).Max

                        .Items.Add(Format((i * Device.DevicePara(ParaNames.SoftPressCPAP).VStep _
                                               + Device.DevicePara(ParaNames.SoftPressCPAP).Min) _
                                               / Device.DevicePara(ParaNames.SoftPressCPAP).Convert, "0.0") + _
                                               " " + UnitString)

                        i += 1
                    End While

                    ' The stored value maps back to its entry by the inverse step: with the
                    ' numbers above, Value 50 gives (50-40)/5 = index 2.
                    .SelectedIndex = (Device.DevicePara(ParaNames.SoftPressCPAP).Value - Device.DevicePara(ParaNames.SoftPressCPAP).Min) / _
                                                Device.DevicePara(ParaNames.SoftPressCPAP).VStep

                End With


                With .CboPress1
                    .Items.Clear()
                    Dim i As Integer = 0

                    While (i * Device.DevicePara(ParaNames.PressFlex).VStep) + _
                          Device.DevicePara(ParaNames.PressFlex).Min <= Device.DevicePara(ParaNames.PressFlex).Max
                        .Items.Add(Format((i * Device.DevicePara(ParaNames.PressFlex).VStep + _
                            Device.DevicePara(ParaNames.PressFlex).Min) / _
                            Device.DevicePara(ParaNames.PressFlex).Convert, "0.0") + " " + _
                            UnitString)
                        i += 1
                    End While

                    ' In mode 2 the selection comes from PressFlex; in any other mode it comes
                    ' from PressCPAP's value, Min and VStep, while the list is still built from
                    ' PressFlex's range.
                    If Device.DevicePara(ParaNames.Mode).Value = 2 Then
                        .SelectedIndex = (Device.DevicePara(ParaNames.PressFlex).Value - _
                                         Device.DevicePara(ParaNames.PressFlex).Min) / Device.DevicePara(ParaNames.PressFlex).VStep
                    Else
                        .SelectedIndex = (Device.DevicePara(ParaNames.PressCPAP).Value - _
                                          Device.DevicePara(ParaNames.PressCPAP).Min) / Device.DevicePara(ParaNames.PressCPAP).VStep
                    End If

                End With

                With .CboThreshold
                    .Items.Clear()
                    Dim i As Integer = 0

                    While (i * Device.DevicePara(ParaNames.AutoPress).VStep) + _
                          Device.DevicePara(ParaNames.AutoPress).Min <= Device.DevicePara(ParaNames.AutoPress).Max
                        ' Each entry shows half the pressure, then the full pressure, split by " /
                        ' ". A raw 80 with Convert 10 reads "4.0 / 8.0" plus the unit.
                        .Items.Add(Format(((i * Device.DevicePara(ParaNames.AutoPress).VStep) + _
                            Device.DevicePara(ParaNames.AutoPress).Min) / Device.DevicePara(ParaNames.AutoPress).Convert / 2, "0.0") + " / " + Format((i * Device.DevicePara(ParaNames.AutoPress).VStep + _
                            Device.DevicePara(ParaNames.AutoPress).Min) / Device.DevicePara(ParaNames.AutoPress).Convert, "0.0") + " " + UnitString)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.AutoPress).Value - _
                                        Device.DevicePara(ParaNames.AutoPress).Min) / Device.DevicePara(ParaNames.AutoPress).VStep
                End With

                With .CboAccuracy
                    .Items.Clear()
                    Dim i As Integer = 0

                    While (i * Device.DevicePara(ParaNames.AutoPress2).VStep) + _
                          Device.DevicePara(ParaNames.AutoPress2).Min <= Device.DevicePara(ParaNames.AutoPress2).Max
                        .Items.Add(Format((i * Device.DevicePara(ParaNames.AutoPress2).VStep + _
                            Device.DevicePara(ParaNames.AutoPress2).Min) / Device.DevicePara(ParaNames.AutoPress2).Convert, "0.0") + " " + UnitString)
                        i += 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.AutoPress2).Value - _
                                        Device.DevicePara(ParaNames.AutoPress2).Min) / Device.DevicePara(ParaNames.AutoPress2).VStep
                End With

                With .CboPressDiff
                    .Items.Clear()
                    Dim i As Integer = 0

                    While (i * Device.DevicePara(ParaNames.MaskAlarmPress).VStep) + _
                          Device.DevicePara(ParaNames.MaskAlarmPress).Min <= Device.DevicePara(ParaNames.MaskAlarmPress).Max
                        ' The "+/- " prefix marks each entry as a tolerance either side of the set
                        ' pressure, not an absolute pressure.
                        .Items.Add("+/- " + Format((i * Device.DevicePara(ParaNames.MaskAlarmPress).VStep + _
                            Device.DevicePara(ParaNames.MaskAlarmPress).Min) / Device.DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") + " " + UnitString)
                        i += 1
                    End While

                    .SelectedIndex = (Device.DevicePara(ParaNames.MaskAlarmPress).Value - _
                                      Device.DevicePara(ParaNames.MaskAlarmPress).Min) / _
                                      Device.DevicePara(ParaNames.MaskAlarmPress).VStep
                End With

            End With

        Catch ex As Exception
            ' The error is logged, not passed on. Dropdowns filled before the failure keep their
            ' new items, and later ones may be left empty.
            log.ErrorFormat("Error in method changeAllPressureUnits " + ex.ToString, ex.StackTrace)
        End Try

    End Sub

#End Region

End Class
