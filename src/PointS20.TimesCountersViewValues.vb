' Fills a times-and-counters form from the device's parameter table, where each entry supplies
' Min, Max, VStep, Convert, Unit and the current Value. On the form's first load it builds each
' combo box list by stepping from Min to Max in VStep steps. On every call it selects the combo
' entries that match the current values, writes the hour counters as Value divided by Convert, and
' sets the alarm-clock controls and the serial-number fields. ServiceMode decides whether a
' counter goes to a read-only label or an editable text box, and which controls are touched at
' all. The lists must exist before any SelectedIndex is set, and any exception is reported through
' ErrorMessage, leaving the form partly written.
Option Strict Off
Option Explicit On

Partial Public Class PointS20
    Inherits MonoLevel

#Region "Methods"

#Region "IPoint Implementation"

    ''' <summary>
    ''' Reads Device.DevicePara and ServiceMode and writes straight into the controls of Frm;
    ''' nothing is assigned to the function result.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters) As Object
        ' i is the position of the list entry being built, so entry i always holds Min + i * VStep
        ' and the index arithmetic further down maps a value back to that same position.
        Dim i As Integer
        Dim Value As Date
        ' Datapart and bret are used only by the manufacturer-mode serial-number check near the
        ' end.
        Dim Datapart As String

        Dim bret As Boolean
        Try
            'Nur beim ersten Laden die Combobox-Werte zuweisen
            If Frm.IsInitialized = False Then
                With Frm

                    Frm.CboFilterD.Items.Clear()
                    i = 0
                    ' Adds entries while Min + i * VStep stays at or below Max, giving floor((Max
                    ' - Min) / VStep) + 1 entries; VStep must be positive or the condition never
                    ' turns false. Example: Min 0, VStep 50, Max 200 gives five entries.
                    Do While i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min <= Device.DevicePara(ParaNames.FilterCycle).Max
                        ' The raw step value is divided by Convert before " h" is appended. With
                        ' Convert 10, the five entries above read 0 h, 5 h, 10 h, 15 h and 20 h.
                        Frm.CboFilterD.Items.Add(((i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).Convert) & " h")
                        i = i + 1
                    Loop

                    Frm.CboBlowerD.Items.Clear()
                    i = 0
                    Do While i * Device.DevicePara(ParaNames.BlowerCycle).VStep + Device.DevicePara(ParaNames.BlowerCycle).Min <= Device.DevicePara(ParaNames.BlowerCycle).Max
                        Frm.CboBlowerD.Items.Add(((i * Device.DevicePara(ParaNames.BlowerCycle).VStep + Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).Convert) & " h")
                        i = i + 1
                    Loop

                    With Frm.CboSlumber
                        .Items.Clear()
                        i = 0
                        Do While i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min <= Device.DevicePara(ParaNames.AlarmClockSlumber).Max
                            ' A step value of exactly zero is shown as the language text at
                            ' DeviceLng(19) rather than as a number, so the list keeps one entry
                            ' per step.
                            If i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
                                .Items.Add(PRFrmMain.DeviceLng(19))  'OFF
                            Else
                                ' Slumber entries show the raw step value with the parameter's
                                ' Unit and are not divided by Convert, unlike the other lists.
                                .Items.Add((i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit)
                            End If
                            i = i + 1
                        Loop
                    End With

                    With Frm.CboDIntro
                        .Items.Clear()
                        i = 0
                        ' Same pattern as the slumber list: a zero step becomes the DeviceLng(19)
                        ' text, and other steps are divided by Convert and followed by the Unit.
                        Do While i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min <= Device.DevicePara(ParaNames.DisplayIntro).Max
                            If i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min = 0 Then
                                .Items.Add(PRFrmMain.DeviceLng(19)) ' OFF
                            Else
                                .Items.Add(((i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).Convert) & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
                            End If
                            i = i + 1
                        Loop
                    End With

                    With Frm.CboDSVersion
                        .Items.Clear()
                        i = 0
                        ' Built like the intro list, from the DisplaySWVersion parameter.
                        Do While i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min <= Device.DevicePara(ParaNames.DisplaySWVersion).Max
                            If i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then
                                .Items.Add(PRFrmMain.DeviceLng(19))   'OFF
                            Else
                                .Items.Add(((i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).Convert) & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
                            End If
                            i = i + 1
                        Loop
                    End With

                    With Frm.CboDTherapy
                        .Items.Clear()
                        i = 0
                        ' Built like the intro list, from the DisplayTherapy parameter.
                        Do While i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min <= Device.DevicePara(ParaNames.DisplayTherapy).Max
                            If i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min = 0 Then
                                .Items.Add(PRFrmMain.DeviceLng(19))  'Off
                            Else
                                .Items.Add(((i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).Convert) & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
                            End If
                            i = i + 1
                        Loop
                    End With

                    With Frm.CboMC
                        .Items.Clear()
                        i = 0
                        ' Built like the intro list, from the EEPROMStorage parameter.
                        Do While i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min <= Device.DevicePara(ParaNames.EEPROMStorage).Max
                            If i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min = 0 Then
                                .Items.Add(PRFrmMain.DeviceLng(19))  'Off
                            Else
                                .Items.Add(((i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).Convert) & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
                            End If
                            i = i + 1
                        Loop
                    End With

                    With Frm.CboPCancel
                        .Items.Clear()
                        i = 0
                        ' Built like the intro list, from the DisplayParameter parameter.
                        Do While i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min <= Device.DevicePara(ParaNames.DisplayParameter).Max
                            If i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min = 0 Then
                                .Items.Add(PRFrmMain.DeviceLng(19))  'OFF
                            Else
                                .Items.Add(((i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).Convert) & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
                            End If
                            i = i + 1
                        Loop
                    End With

                    With Frm.CboIStandbyD
                        .Items.Clear()
                        i = 0
                        ' This list has no zero special case, so a zero step is shown as a number;
                        ' entries use the parameter's Unit instead of a fixed " h".
                        Do While i * Device.DevicePara(ParaNames.StandByCycle).VStep + Device.DevicePara(ParaNames.StandByCycle).Min <= Device.DevicePara(ParaNames.StandByCycle).Max
                            .Items.Add(((i * Device.DevicePara(ParaNames.StandByCycle).VStep + Device.DevicePara(ParaNames.StandByCycle).Min) / Device.DevicePara(ParaNames.StandByCycle).Convert) & " " & Device.DevicePara(ParaNames.StandByCycle).Unit)
                            i = i + 1
                        Loop
                    End With

                End With
            End If
            'In der ComboBox die eingestellten Wert anzeigen
            Frm.CboFilterD.SelectedIndex = (Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).VStep
            ' Example: Value 150, Min 0, VStep 50 selects index 3, the 15 h entry built above.
            ' With Option Strict Off the Double quotient is converted implicitly to the index,
            ' rounding to the nearest even number when the value is off the step grid. A result
            ' outside the list throws, and the Catch below handles it.
            Frm.CboFilterD.ForeColor = Color.Black

            If ServiceMode = Configurations.EndUserOptions Then
                ' The "0" format rounds the hours to a whole number for the end-user label.
                Frm.LblFilterDValue.Text = Format(Device.DevicePara(ParaNames.FilterCycle).Value / Device.DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                Frm.LblFilterDValue.ForeColor = Color.Black
            End If

            'In der ComboBox die eingestellten Wert anzeigen
            Frm.CboBlowerD.SelectedIndex = (Device.DevicePara(ParaNames.BlowerCycle).Value - Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).VStep
            Frm.CboBlowerD.ForeColor = Color.Black

            If ServiceMode = Configurations.EndUserOptions Then
                Frm.LblBlowerDValue.Text = Format(Device.DevicePara(ParaNames.BlowerCycle).Value / Device.DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                Frm.LblBlowerDValue.ForeColor = Color.Black
            End If

            ' The repair centre gets an editable text box holding the bare number, without the "
            ' h" suffix. All other modes get the label with the suffix.
            If ServiceMode = Configurations.Repaircenter Then
                ' The "0.0" format keeps one decimal place. Example: Value 1234 with Convert 10
                ' shows 123.4.
                Frm.TxtFilterAge.Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0")
                Frm.TxtFilterAge.ForeColor = Color.Black
            Else
                Frm.LblFilterAgeValue.Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                Frm.LblFilterAgeValue.ForeColor = Color.Black
            End If

            ' The end-user and manufacturer modes both show standby time in the same read-only
            ' label; any other mode gets the editable text box.
            If ServiceMode = Configurations.EndUserOptions Then
                With Frm.LblStandbyValue
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With
            ElseIf ServiceMode = Configurations.Manufacturer Then
                Frm.LblStandbyValue.Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                Frm.LblStandbyValue.ForeColor = Color.Black
            Else
                With Frm.TxtStandby
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0")
                    .ForeColor = Color.Black
                End With
            End If

            ' Blower run time follows the same three-way split as standby time.
            If ServiceMode = Configurations.EndUserOptions Then
                Frm.LblBlowerRValue.Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            ElseIf ServiceMode = Configurations.Manufacturer Then
                Frm.LblBlowerRValue.Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            Else
                Frm.TxtBlowerR.Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                Frm.TxtBlowerR.ForeColor = Color.Black
            End If

            ' Therapy time is written only in the three named modes; in any other mode its
            ' controls are left untouched.
            If ServiceMode = Configurations.EndUserOptions Then
                Frm.LblTherapyValue.Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = Configurations.Manufacturer Then
                Frm.LblTherapyValue.Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = Configurations.Repaircenter Then
                Frm.TxtTherapy.Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                Frm.TxtTherapy.ForeColor = Color.Black
            End If

            ' TimeSerial builds a time of day from the stored hour and minute, rounded to Integer
            ' by CInt, on the first day of year 1.
            Value = TimeSerial(CInt(Device.DevicePara(ParaNames.AlarmClockHour).Value), CInt(Device.DevicePara(ParaNames.AlarmClockMinute).Value), 0)
            ' Adding 1999 years moves that date into a range the DateTimePicker accepts; its
            ' MinDate rejects year 1. Only the hour and minute carry meaning.
            Value = DateAdd(DateInterval.Year, 1999, Value)
            Frm.DTPAlarm.Value = Value
            ' The picker and the slumber list follow AlarmClockState, the same value that sets
            ' the checkbox further down.
            If Device.DevicePara(ParaNames.AlarmClockState).Value = 1 Then
                Frm.DTPAlarm.Enabled = True
            Else
                Frm.DTPAlarm.Enabled = False
            End If

            ' ChkActiveAlarm's checked state is set further down from the same AlarmClockState
            ' value.
            Frm.ChkActiveAlarm.ForeColor = Color.Black

            'In der ComboBox die eingestellten Wert anzeigen
            Frm.CboSlumber.SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) / Device.DevicePara(ParaNames.AlarmClockSlumber).VStep
            Frm.CboSlumber.ForeColor = Color.Black
            ' The slumber list can be edited only while the alarm is on, matching the picker
            ' above.
            If Device.DevicePara(ParaNames.AlarmClockState).Value = 1 Then
                Frm.CboSlumber.Enabled = True
            Else
                Frm.CboSlumber.Enabled = False
            End If

            ' Only the value 1 counts as active; any other value clears the box and paints the
            ' slumber panel and its labels with the background colour. ColorTranslator.FromOle
            ' turns the stored OLE colour numbers into Color values.
            If Device.DevicePara(ParaNames.AlarmClockState).Value = 1 Then
                Frm.ChkActiveAlarm.Checked = True
                Frm.PnlSlumber.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblSlumberOnOff.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblSlumberOn.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            Else
                Frm.ChkActiveAlarm.Checked = False
                Frm.PnlSlumber.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.LblSlumberOnOff.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.LblSlumberOn.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
            End If

            ' Manufacturer mode shows service and real-time counters as read-only labels. Every
            ' other mode gets editable text boxes and, only in this branch, the selection of the
            ' intro, version, therapy, storage, parameter and standby-cycle lists.
            If ServiceMode = Configurations.Manufacturer Then
                Frm.LblSStandbyValue.Text = Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
                Frm.LblSStandbyValue.ForeColor = Color.Black

                Frm.LblSBlowerRValue.Text = Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
                Frm.LblSBlowerRValue.ForeColor = Color.Black

                Frm.LblIStandbyValue.Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                Frm.LblIStandbyValue.ForeColor = Color.Black

                Frm.LblIBlowerRValue.Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                Frm.LblIBlowerRValue.ForeColor = Color.Black
            Else
                ' Service counters in text boxes carry no " h" suffix, as in the other editable
                ' fields.
                With Frm.TxtSStandby
                    .Text = Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
                    .ForeColor = Color.Black
                End With

                With Frm.TxtSBlowerR
                    .Text = Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
                    .ForeColor = Color.Black
                End With

                With Frm.CboDIntro
                    ' These selections rely on the lists built on first load; they use the same
                    ' (Value - Min) / VStep mapping, and an out-of-range result throws into the
                    ' Catch.
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).VStep
                    .ForeColor = Color.Black
                End With

                With Frm.CboDSVersion
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).VStep
                    .ForeColor = Color.Black
                End With

                With Frm.CboDTherapy
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).VStep
                    .ForeColor = Color.Black
                End With

                With Frm.CboMC
                    .SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).VStep
                    .ForeColor = Color.Black
                End With

                With Frm.CboPCancel
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).VStep
                    .ForeColor = Color.Black
                End With

                With Frm.CboIStandbyD
                    ' Standby-cycle entries were divided by Convert, but the index is still taken
                    ' from raw values, which matches how those entries were laid out.
                    .SelectedIndex = (Device.DevicePara(ParaNames.StandByCycle).Value - Device.DevicePara(ParaNames.StandByCycle).Min) / Device.DevicePara(ParaNames.StandByCycle).VStep
                    .ForeColor = Color.Black
                End With

                With Frm.TxtIStandby
                    ' Real standby and blower times in text boxes use the same "0.0" format as the
                    ' labels in manufacturer mode.
                    .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                    .ForeColor = Color.Black
                End With

                With Frm.TxtIBlowerR
                    .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                    .ForeColor = Color.Black
                End With

                With Frm.TxtSN
                    ' The serial-number parameter is read as a string. The first 16 characters go
                    ' to TxtSN and the last 16 to TxtController, each trimmed. A string of 16
                    ' characters or fewer is returned whole by both Left and Right, so both boxes
                    ' then show the same text.
                    .Text = Trim(Microsoft.VisualBasic.Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                    .ForeColor = Color.Black
                End With

                With Frm.TxtController
                    .Text = Trim(Microsoft.VisualBasic.Right(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                    .ForeColor = Color.Black
                End With


            End If

            ' In manufacturer mode the first 16 characters are passed to isSerialNumberValid.
            ' TxtSNPnl is filled only when that check returns False; otherwise its existing text
            ' stays.
            If ServiceMode = Configurations.Manufacturer Then
                bret = False
                Datapart = Trim(Microsoft.VisualBasic.Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                bret = devicedef.RCIParameterDefinition.isSerialNumberValid(Datapart)
                If bret = False Then
                    Frm.TxtSNPnl.Text = Trim(Microsoft.VisualBasic.Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                    Frm.TxtSNPnl.ForeColor = Color.Black
                End If
            End If

            ' Option Strict Off lets the parameter value convert implicitly to Boolean, so any
            ' nonzero value checks the box and zero clears it.
            Frm.ChkMenuActive.Checked = Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Value
            Frm.ChkMenuActive.ForeColor = Color.Black

        Catch ex As Exception
            ' A failure leaves the form partly filled, and a message is shown.
            ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " + ex.ToString, "POINT")
        End Try
    End Function

#End Region

#End Region

End Class
