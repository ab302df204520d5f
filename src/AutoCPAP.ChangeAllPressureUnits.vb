' Rebuilds the pressure drop-downs on the settings form so their entries and selections use the
' pressure unit currently stored in the device parameters. For each combo box it takes one
' parameter's Min, Max, VStep and Convert and adds one text entry per step from Min up to Max. It
' then selects the entry that matches the parameter's current Value. The operating mode decides
' which parameter feeds the soft-pressure, first and second boxes. An exception is caught and
' logged, so a failure stops the rebuild at that box and leaves the later boxes as they were.
Imports ObdeRa.com
Imports System.Text
Imports ObdeRa.gui
Imports Tools


Partial Public Class AutoCPAP
    Inherits Device
#Region "  - Fields -  "
#End Region

    ''' <summary>
    ''' Each box follows the same pattern: clear it, generate entries, then set SelectedIndex. Every
    ''' entry except the flex-level ones ends with the same unit label.
    ''' </summary>
    Public Sub changeAllPressureUnits()
        Try



            ' The label is looked up once from the PressureUnit parameter and reused for every
            ' box, so all lists change unit together.
            Dim unit As String = getUnitString(CInt(DevicePara(ParaNames.PressureUnit).Value))
            With Deklarationen.prFrmSettings

                With .CboSPress
                    ' Clearing first keeps repeated calls from piling up duplicate entries, and it
                    ' drops the old selection until SelectedIndex is set again.
                    .Items.Clear()
                    Dim i As Integer = 0
                    ' If the mode is not APAP, CPAP or Flex, this box stays empty and no selection
                    ' is made.
                    If DevicePara(ParaNames.Mode).Value = AutoCPAPModes.APAP Then
                        ' The step count i runs while Min + i*VStep stays within Max, and the raw
                        ' value is divided by Convert for display. For example, Min 40, VStep 5,
                        ' Max 200 and Convert 10 give 33 entries, from "4.0" to "20.0". VStep must
                        ' be positive or the loop never ends.
                        While (i * DevicePara(ParaNames.SoftPressAPAP).VStep) + DevicePara(ParaNames.SoftPressAPAP).Min <= DevicePara(ParaNames.SoftPressAPAP).Max
                            .Items.Add((Format(((i * DevicePara(ParaNames.SoftPressAPAP).VStep) + DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).Convert, "0.0") & " " & unit))
                            i += 1
                        End While
                        ' The index is the number of steps from Min to Value, rounded to an
                        ' integer. With the numbers above, Value 85 gives (85-40)/5 = 9, which is
                        ' "8.5". An index beyond the list raises an exception that the Catch below
                        ' handles.
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressAPAP).Value - DevicePara(ParaNames.SoftPressAPAP).Min) / DevicePara(ParaNames.SoftPressAPAP).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = AutoCPAPModes.CPAP Then
                        While (i * DevicePara(ParaNames.SoftPressCPAP).VStep) + DevicePara(ParaNames.SoftPressCPAP).Min <= DevicePara(ParaNames.SoftPressCPAP).Max
                            .Items.Add((Format(((i * DevicePara(ParaNames.SoftPressCPAP).VStep) + DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).Convert, "0.0") & " " & unit))
                            i += 1
                        End While
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressCPAP).Value - DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = AutoCPAPModes.Flex Then
                        While (i * DevicePara(ParaNames.SoftPressFlex).VStep) + DevicePara(ParaNames.SoftPressFlex).Min <= DevicePara(ParaNames.SoftPressFlex).Max
                            .Items.Add((Format(((i * DevicePara(ParaNames.SoftPressFlex).VStep) + DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).Convert, "0.0") & " " & unit))
                            i += 1
                        End While
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressFlex).Value - DevicePara(ParaNames.SoftPressFlex).Min) / DevicePara(ParaNames.SoftPressFlex).VStep
                    End If
                End With

                ' The entries always come from the StartPress range, but the selection uses a
                ' different parameter in each mode. PressCPAP and PressFlex must therefore share
                ' StartPress's Min and VStep grid, or the highlighted entry will not match their
                ' value.
                With .CboPress1
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.StartPress).VStep) + DevicePara(ParaNames.StartPress).Min <= DevicePara(ParaNames.StartPress).Max
                        .Items.Add((Format(((i * DevicePara(ParaNames.StartPress).VStep) + DevicePara(ParaNames.StartPress).Min) / DevicePara(ParaNames.StartPress).Convert, "0.0") & " " & unit))
                        i += 1
                    Loop
                    If DevicePara(ParaNames.Mode).Value = AutoCPAPModes.APAP Then
                        .SelectedIndex = (DevicePara(ParaNames.StartPress).Value - DevicePara(ParaNames.StartPress).Min) / DevicePara(ParaNames.StartPress).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = AutoCPAPModes.CPAP Then
                        .SelectedIndex = (DevicePara(ParaNames.PressCPAP).Value - DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = AutoCPAPModes.Flex Then
                        .SelectedIndex = (DevicePara(ParaNames.PressFlex).Value - DevicePara(ParaNames.PressFlex).Min) / DevicePara(ParaNames.PressFlex).VStep
                    End If
                End With

                ' In APAP this box holds minimum pressures, and in Flex it holds flex levels. In
                ' CPAP it is left empty.
                With .CboPress2
                    .Items.Clear()
                    Dim i As Integer = 0
                    If DevicePara(ParaNames.Mode).Value = AutoCPAPModes.APAP Then
                        i = 0
                        While (i * DevicePara(ParaNames.MinPress).VStep) + DevicePara(ParaNames.MinPress).Min <= DevicePara(ParaNames.MinPress).Max
                            .Items.Add((Format(((i * DevicePara(ParaNames.MinPress).VStep) + DevicePara(ParaNames.MinPress).Min) / DevicePara(ParaNames.MinPress).Convert, "0.0") & " " & unit))
                            i += 1
                        End While
                        .SelectedIndex = (DevicePara(ParaNames.MinPress).Value - DevicePara(ParaNames.MinPress).Min) / DevicePara(ParaNames.MinPress).VStep
                    ElseIf DevicePara(ParaNames.Mode).Value = AutoCPAPModes.Flex Then
                        i = 0
                        While (i * DevicePara(ParaNames.FlexLevel).VStep) + DevicePara(ParaNames.FlexLevel).Min <= DevicePara(ParaNames.FlexLevel).Max
                            ' Flex levels are shown unformatted with the parameter's own Unit
                            ' instead of the pressure label. For example, Min 0, VStep 1 and
                            ' Convert 1 give "0", "1" and so on.
                            .Items.Add((((i * DevicePara(ParaNames.FlexLevel).VStep) + DevicePara(ParaNames.FlexLevel).Min) / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit))
                            i += 1
                        End While
                        .SelectedIndex = (DevicePara(ParaNames.FlexLevel).Value - DevicePara(ParaNames.FlexLevel).Min) / DevicePara(ParaNames.FlexLevel).VStep
                    End If
                End With
                ' The maximum-pressure list is built and selected the same way in every mode.
                With .CboPress3
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.MaxPress).VStep) + DevicePara(ParaNames.MaxPress).Min <= DevicePara(ParaNames.MaxPress).Max
                        .Items.Add((Format(((i * DevicePara(ParaNames.MaxPress).VStep) + DevicePara(ParaNames.MaxPress).Min) / DevicePara(ParaNames.MaxPress).Convert, "0.0") & " " & unit))
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.MaxPress).Value - DevicePara(ParaNames.MaxPress).Min) / DevicePara(ParaNames.MaxPress).VStep
                End With

                With .CboThreshold
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.AutoPress).VStep) + DevicePara(ParaNames.AutoPress).Min <= DevicePara(ParaNames.AutoPress).Max
                        ' Each threshold entry shows half the converted value, then the full
                        ' value. A raw 60 with Convert 10 becomes "3.0 / 6.0" followed by the
                        ' unit.
                        .Items.Add(Format(((i * DevicePara(ParaNames.AutoPress).VStep) + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert / 2, "0.0") & " / " & Format(((i * DevicePara(ParaNames.AutoPress).VStep) + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert, "0.0") & " " & unit)
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress).Value - DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).VStep
                End With

                ' The AutoPress2 range is listed and selected in the shared unit, with no mode
                ' branch.
                With .CboAccuracy
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.AutoPress2).VStep) + DevicePara(ParaNames.AutoPress2).Min <= DevicePara(ParaNames.AutoPress2).Max
                        .Items.Add((Format(((i * DevicePara(ParaNames.AutoPress2).VStep) + DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).Convert, "0.0") & " " & unit))
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress2).Value - DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).VStep
                End With
                With .CboPressDiff
                    .Items.Clear()
                    Dim i As Integer = 0
                    Do While (i * DevicePara(ParaNames.MaskAlarmPress).VStep) + DevicePara(ParaNames.MaskAlarmPress).Min <= DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Entries are prefixed "+/- " because the value is shown as a band on both
                        ' sides of the pressure. For example, raw 20 with Convert 10 reads "+/-
                        ' 2.0".
                        .Items.Add(("+/- " & Format(((i * DevicePara(ParaNames.MaskAlarmPress).VStep) + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") & " " & unit))
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep
                End With

            End With


        Catch ex As Exception
            ' The error is logged and not rethrown, so the form keeps whatever state the boxes
            ' reached before the failure.
            log.ErrorFormat("Error in method changeAllPressureUnits " & ex.ToString, ex.StackTrace)
        End Try
    End Sub



End Class
