' Fills a times-and-counters form from the device parameter table Devicepara, where each entry
' carries Value, Min, Max, VStep, Convert and Unit. On a call where the form is not yet
' initialized, it first builds the combo box option lists by stepping each parameter from Min to
' Max by VStep. On every call it selects list entries with the index (Value - Min) / VStep, which
' only matches because the lists were built on the same grid. ServiceMode decides whether counters
' go to read-only labels with an " h" suffix or to editable text boxes without a unit. Any
' exception is caught and passed to ErrorMessage.
Imports ObdeRa.devicedef

Partial Public Class PointCPAP
    Inherits MonoLevel

#Region "public functions"
    Public Overrides Function WriteValuesOfView(ByVal Frm As FrmTimesCounters) As Object
        Try
            ' The lists are rebuilt only while IsInitialized is False. Later calls keep the
            ' existing items and only move the selections, so the items must still match the
            ' current Min, VStep and Max.
            If Frm.IsInitialized = False Then
                Dim i As Integer
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox Filter Datum טטטטטטטטטטטטטטטטטטטטטטטטטטט
                Frm.CboFilterD.Items.Clear()
                ' Sleep Table contains Values from 0 to ...
                i = 0
                ' Each pass adds one item for Min + i*VStep until that passes Max. For example,
                ' Min 0, VStep 100, Max 500 and Convert 10 gives six items, "0 h" through "50 h".
                ' VStep must be positive: with zero and Min <= Max the condition never becomes
                ' false.
                Do While (((i * Devicepara(ParaNames.FilterCycle).VStep) + Devicepara(ParaNames.FilterCycle).Min) <= Devicepara(ParaNames.FilterCycle).Max)
                    Frm.CboFilterD.Items.Add((((i * Devicepara(ParaNames.FilterCycle).VStep) +
                        Devicepara(ParaNames.FilterCycle).Min) / Devicepara(ParaNames.FilterCycle).Convert) & " h")
                    ' The counter i becomes the combo index of the next item, which is the index
                    ' the selection code computes later.
                    i = i + 1
                Loop
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox Blower Datum טטטטטטטטטטטטטטטטטטטטטטטטט
                Frm.CboBlowerD.Items.Clear()
                ' Sleep Table contains Values from 0 to ...
                i = 0
                ' Same stepping as the filter list, but driven by the BlowerCycle limits. Item k
                ' shows (Min + k*VStep) / Convert hours.
                Do While (((i * Devicepara(ParaNames.BlowerCycle).VStep) + Devicepara(ParaNames.BlowerCycle).Min) <= Devicepara(ParaNames.BlowerCycle).Max)
                    Frm.CboBlowerD.Items.Add((((i * Devicepara(ParaNames.BlowerCycle).VStep) + Devicepara(ParaNames.BlowerCycle).Min) / Devicepara(ParaNames.BlowerCycle).Convert) & " h")
                    i = i + 1
                Loop
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox Slumber Timer טטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                With Frm.CboSlumber
                    .Items.Clear()
                    ' Sleep Table contains Values from 0 to ...
                    i = 0
                    ' Slumber items show the raw stepped value with Unit appended. Unlike the
                    ' other lists here, it is not divided by Convert.
                    Do While (((i * Devicepara(ParaNames.AlarmClockSlumber).VStep) + Devicepara(ParaNames.AlarmClockSlumber).Min) <= Devicepara(ParaNames.AlarmClockSlumber).Max)
                        ' A stepped value of exactly 0 is shown as the localized text
                        ' DeviceLng(19) instead of a number. Only the item text differs; the item
                        ' still takes its place in the index sequence.
                        If ((i * Devicepara(ParaNames.AlarmClockSlumber).VStep) + Devicepara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Devicepara(ParaNames.AlarmClockSlumber).VStep) + Devicepara(ParaNames.AlarmClockSlumber).Min) & " " & Devicepara(ParaNames.AlarmClockSlumber).Unit)
                        End If
                        i = i + 1
                    Loop
                End With
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox DIntro טטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                With Frm.CboDIntro
                    .Items.Clear()
                    ' Sleep Table contains Values from 0 to ...
                    i = 0
                    ' DIntro items are divided by Convert and suffixed with Unit. A zero value
                    ' again becomes DeviceLng(19).
                    Do While (((i * Devicepara(ParaNames.DisplayIntro).VStep) + Devicepara(ParaNames.DisplayIntro).Min) <= Devicepara(ParaNames.DisplayIntro).Max)
                        If ((i * Devicepara(ParaNames.DisplayIntro).VStep) + Devicepara(ParaNames.DisplayIntro).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Devicepara(ParaNames.DisplayIntro).VStep) + Devicepara(ParaNames.DisplayIntro).Min) / Devicepara(ParaNames.DisplayIntro).Convert & " " & Devicepara(ParaNames.DisplayIntro).Unit)
                        End If
                        i = i + 1
                    Loop
                End With
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox DSVersion טטטטטטטטטטטטטטטטטטטטטטטטטטט
                With Frm.CboDSVersion
                    .Items.Clear()
                    ' Sleep Table contains Values from 0 to ...
                    i = 0
                    ' Same pattern for the DisplaySWVersion parameter. Its selected index is set
                    ' further down, only outside ServiceMode 1.
                    Do While (((i * Devicepara(ParaNames.DisplaySWVersion).VStep) + Devicepara(ParaNames.DisplaySWVersion).Min) <= Devicepara(ParaNames.DisplaySWVersion).Max)
                        If ((i * Devicepara(ParaNames.DisplaySWVersion).VStep) + Devicepara(ParaNames.DisplaySWVersion).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Devicepara(ParaNames.DisplaySWVersion).VStep) + Devicepara(ParaNames.DisplaySWVersion).Min) / Devicepara(ParaNames.DisplaySWVersion).Convert & " " & Devicepara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        i = i + 1
                    Loop
                End With
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox DTherapy טטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                With Frm.CboDTherapy
                    .Items.Clear()
                    ' Sleep Table contains Values from 0 to ...
                    i = 0
                    ' Same pattern for DisplayTherapy, used by CboDTherapy.
                    Do While (((i * Devicepara(ParaNames.DisplayTherapy).VStep) + Devicepara(ParaNames.DisplayTherapy).Min) <= Devicepara(ParaNames.DisplayTherapy).Max)
                        If ((i * Devicepara(ParaNames.DisplayTherapy).VStep) + Devicepara(ParaNames.DisplayTherapy).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Devicepara(ParaNames.DisplayTherapy).VStep) + Devicepara(ParaNames.DisplayTherapy).Min) / Devicepara(ParaNames.DisplayTherapy).Convert & " " & Devicepara(ParaNames.DisplayTherapy).Unit)
                        End If
                        i = i + 1
                    Loop
                End With
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox MasterClear טטטטטטטטטטטטטטטטטטטטטטטטטטט
                With Frm.CboMC
                    .Items.Clear()
                    ' Sleep Table contains Values from 0 to ...
                    i = 0
                    ' CboMC is built from the EEPROMStorage parameter. The selection at the
                    ' informator block must use the same parameter, or the index will point at the
                    ' wrong grid.
                    Do While (((i * Devicepara(ParaNames.EEPROMStorage).VStep) + Devicepara(ParaNames.EEPROMStorage).Min) <= Devicepara(ParaNames.EEPROMStorage).Max)
                        If ((i * Devicepara(ParaNames.EEPROMStorage).VStep) + Devicepara(ParaNames.EEPROMStorage).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Devicepara(ParaNames.EEPROMStorage).VStep) + Devicepara(ParaNames.EEPROMStorage).Min) / Devicepara(ParaNames.EEPROMStorage).Convert & " " & Devicepara(ParaNames.EEPROMStorage).Unit)
                        End If
                        i = i + 1
                    Loop
                End With
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox PCancel טטטטטטטטטטטטטטטטטטטטטטטטטטט
                With Frm.CboPCancel
                    .Items.Clear()
                    ' Sleep Table contains Values from 0 to ...
                    i = 0
                    ' CboPCancel is backed by DisplayParameter, not by a parameter of a similar
                    ' name. The selection code must keep this pairing.
                    Do While (((i * Devicepara(ParaNames.DisplayParameter).VStep) + Devicepara(ParaNames.DisplayParameter).Min) <= Devicepara(ParaNames.DisplayParameter).Max)
                        If ((i * Devicepara(ParaNames.DisplayParameter).VStep) + Devicepara(ParaNames.DisplayParameter).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Devicepara(ParaNames.DisplayParameter).VStep) + Devicepara(ParaNames.DisplayParameter).Min) / Devicepara(ParaNames.DisplayParameter).Convert & " " & Devicepara(ParaNames.DisplayParameter).Unit)
                        End If
                        i = i + 1
                    Loop
                End With
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Combobox ISTandby טטטטטטטטטטטטטטטטטטטטטטטטטטטט
                With Frm.CboIStandbyD
                    .Items.Clear()
                    ' Sleep Table contains Values from 0 to ...
                    i = 0
                    ' The standby cycle list has no zero special case: every step, including 0, is
                    ' shown as a number with Unit.
                    Do While (((i * Devicepara(ParaNames.StandByCycle).VStep) + Devicepara(ParaNames.StandByCycle).Min) <= Devicepara(ParaNames.StandByCycle).Max)
                        .Items.Add((((i * Devicepara(ParaNames.StandByCycle).VStep) + Devicepara(ParaNames.StandByCycle).Min) / Devicepara(ParaNames.StandByCycle).Convert) & " " & Devicepara(ParaNames.StandByCycle).Unit)
                        i = i + 1
                    Loop
                End With
                'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            End If
            ' STANDARD
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Text Box Filter Datum טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            Frm.CboFilterD.SelectedIndex = ((Devicepara(ParaNames.FilterCycle).Value - Devicepara(ParaNames.FilterCycle).Min) / Devicepara(ParaNames.FilterCycle).VStep)
            Frm.CboFilterD.ForeColor = Color.Black
            If ServiceMode = 0 Then
                ' Format "0" shows whole hours. For example, Value 12346 with Convert 10 is
                ' 1234.6, displayed as "1235 h". This label is written only in ServiceMode 0.
                Frm.LblFilterDValue.Text = Format((Devicepara(ParaNames.FilterCycle).Value / Devicepara(ParaNames.FilterCycle).Convert), "0") & " h"
                Frm.LblFilterDValue.ForeColor = Color.Black
            End If
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Text Box Blower Datum טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            Frm.CboBlowerD.SelectedIndex = ((Devicepara(ParaNames.BlowerCycle).Value - Devicepara(ParaNames.BlowerCycle).Min) / Devicepara(ParaNames.BlowerCycle).VStep)
            Frm.CboBlowerD.ForeColor = Color.Black
            If ServiceMode = 0 Then
                Frm.LblBlowerDValue.Text = Format((Devicepara(ParaNames.BlowerCycle).Value / Devicepara(ParaNames.BlowerCycle).Convert), "0") & " h"
                Frm.LblBlowerDValue.ForeColor = Color.Black
            End If
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Text Box Filter Age טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            If ServiceMode = 2 Then
                ' In ServiceMode 2 the filter age goes to an editable text box as a bare number
                ' with one decimal. Every other mode writes the label with " h" instead.
                Frm.TxtFilterAge.Text = Format((Devicepara(ParaNames.FilterTime).Value / Devicepara(ParaNames.FilterTime).Convert), "0.0")
                Frm.TxtFilterAge.ForeColor = Color.Black
            Else
                Frm.LblFilterAgeValue.Text = Format((Devicepara(ParaNames.FilterTime).Value / Devicepara(ParaNames.FilterTime).Convert), "0.0") & " h"
                Frm.LblFilterAgeValue.ForeColor = Color.Black
            End If
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Text Box Standby טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            If ServiceMode = 0 Then
                ' Modes 0 and 1 write the same read-only label. Any other mode value falls through
                ' to the editable text box.
                With Frm.LblStandbyValue
                    .Text = Format((Devicepara(ParaNames.StandByTime).Value / Devicepara(ParaNames.StandByTime).Convert), "0.0") & " h"
                    .ForeColor = Color.Black
                End With
            ElseIf ServiceMode = 1 Then
                Frm.LblStandbyValue.Text = Format((Devicepara(ParaNames.StandByTime).Value / Devicepara(ParaNames.StandByTime).Convert), "0.0") & " h"
                Frm.LblStandbyValue.ForeColor = Color.Black
            Else
                With Frm.TxtStandby
                    .Text = Format((Devicepara(ParaNames.StandByTime).Value / Devicepara(ParaNames.StandByTime).Convert), "0.0")
                    .ForeColor = Color.Black
                End With
            End If
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Text Box BlowerR טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            If ServiceMode = 0 Then
                ' Blower run time follows the same three-way split as standby. Every mode value
                ' reaches one of the branches.
                Frm.LblBlowerRValue.Text = Format((Devicepara(ParaNames.BlowerTime).Value / Devicepara(ParaNames.BlowerTime).Convert), "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            ElseIf ServiceMode = 1 Then
                Frm.LblBlowerRValue.Text = Format((Devicepara(ParaNames.BlowerTime).Value / Devicepara(ParaNames.BlowerTime).Convert), "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            Else
                Frm.TxtBlowerR.Text = Format((Devicepara(ParaNames.BlowerTime).Value / Devicepara(ParaNames.BlowerTime).Convert), "0.0")
                Frm.TxtBlowerR.ForeColor = Color.Black
            End If
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Text Box Therapy טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            If ServiceMode = 0 Then
                ' Unlike standby and blower, therapy time is written only for modes 0, 1 and 2.
                ' Any other mode value leaves both controls unchanged.
                Frm.LblTherapyValue.Text = Format((Devicepara(ParaNames.TherapyTime).Value / Devicepara(ParaNames.TherapyTime).Convert), "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = 1 Then
                Frm.LblTherapyValue.Text = Format((Devicepara(ParaNames.TherapyTime).Value / Devicepara(ParaNames.TherapyTime).Convert), "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = 2 Then
                Frm.TxtTherapy.Text = Format((Devicepara(ParaNames.TherapyTime).Value / Devicepara(ParaNames.TherapyTime).Convert), "0.0")
                Frm.TxtTherapy.ForeColor = Color.Black
            End If
        Dim Zeitausgabe As Date
        ' TimeSerial puts the hour and minute on the base date 1 January of year 1. CInt rounds
        ' the parameter values to whole numbers first.
        Zeitausgabe = TimeSerial(CInt(Devicepara(ParaNames.AlarmClockHour).Value), CInt(Devicepara(ParaNames.AlarmClockMinute).Value), 0)
        ' Adding 1999 years moves the date to 1 January 2000. A year-1 date lies below the
        ' DateTimePicker's minimum date and would be rejected with an exception, so this shift
        ' must come before the assignment.
        Zeitausgabe = DateAdd(DateInterval.Year, 1999, Zeitausgabe)
            Frm.DTPAlarm.Value = Zeitausgabe

            ' The enabled state follows AlarmClockState. The checkbox is set from AlarmClockState
            ' only further down.
            If Devicepara(ParaNames.AlarmClockState).Value = 1 Then
                Frm.DTPAlarm.Enabled = True
            Else
                Frm.DTPAlarm.Enabled = False
            End If
            ' Only the checkbox colour is reset here. Its Checked state is set a few lines below.
            Frm.ChkActiveAlarm.ForeColor = Color.Black

            ' Same (Value - Min) / VStep mapping as the other combos. Because the slumber list
            ' shows the raw value, Convert plays no part in either the items or this index.
            Frm.CboSlumber.SelectedIndex = ((Devicepara(ParaNames.AlarmClockSlumber).Value - Devicepara(ParaNames.AlarmClockSlumber).Min) / Devicepara(ParaNames.AlarmClockSlumber).VStep)
            Frm.CboSlumber.ForeColor = Color.Black
            ' The slumber combo is enabled under the same condition as the alarm time picker. Any
            ' AlarmClockState other than 1 disables both.
            If Devicepara(ParaNames.AlarmClockState).Value = 1 Then
                Frm.CboSlumber.Enabled = True
            Else
                Frm.CboSlumber.Enabled = False
            End If
            ' The active alarm ticks the checkbox and paints the slumber panel and its labels in
            ' COLOR_PANEL. Otherwise all three take COLOR_BACKGROUND, so the inactive group blends
            ' into the form.
            If Devicepara(ParaNames.AlarmClockState).Value = 1 Then
                Frm.ChkActiveAlarm.Checked = True
                Frm.PnlSlumber.BackColor = System.Drawing.ColorTranslator.FromOle((COLOR_PANEL))
                Frm.LblSlumberOnOff.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblSlumberOn.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            Else
                Frm.ChkActiveAlarm.Checked = False
                Frm.PnlSlumber.BackColor = System.Drawing.ColorTranslator.FromOle((COLOR_BACKGROUND))
                Frm.LblSlumberOnOff.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.LblSlumberOn.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
            End If

            'INFORMATOR
            'טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט Standby טטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטטט
            If ServiceMode = 1 Then
                ' ServiceMode 1 shows the service and real-time counters as read-only labels with
                ' " h". Every other mode, including 0, takes the editable branch below.
                Frm.LblSStandbyValue.Text = Format((Devicepara(ParaNames.StandByServiceTime).Value / Devicepara(ParaNames.StandByServiceTime).Convert), "0.0") & " h"
                Frm.LblSStandbyValue.ForeColor = Color.Black
                Frm.LblSBlowerRValue.Text = Format((Devicepara(ParaNames.BlowerServiceTime).Value / Devicepara(ParaNames.BlowerServiceTime).Convert), "0.0") & " h"
                Frm.LblSBlowerRValue.ForeColor = Color.Black
                Frm.LblIStandbyValue.Text = Format((Devicepara(ParaNames.StandByRealTime).Value / Devicepara(ParaNames.StandByRealTime).Convert), "0.0") & " h"
                Frm.LblIStandbyValue.ForeColor = Color.Black
                Frm.LblIBlowerRValue.Text = Format((Devicepara(ParaNames.BlowerRealTime).Value / Devicepara(ParaNames.BlowerRealTime).Convert), "0.0") & " h"
                Frm.LblIBlowerRValue.ForeColor = Color.Black
            Else
                ' Outside ServiceMode 1 the same four counters go to text boxes without a unit.
                ' The six informator combos also get their selections here. These combos were
                ' filled only on the uninitialized call, so selecting in them depends on that
                ' first pass.
                Frm.TxtSStandby.Text = Format((Devicepara(ParaNames.StandByServiceTime).Value / Devicepara(ParaNames.StandByServiceTime).Convert), "0.0")
                Frm.TxtSStandby.ForeColor = Color.Black
                Frm.TxtSBlowerR.Text = Format((Devicepara(ParaNames.BlowerServiceTime).Value / Devicepara(ParaNames.BlowerServiceTime).Convert), "0.0")
                Frm.TxtSBlowerR.ForeColor = Color.Black
                ' The DIntro index uses the same Min and VStep as its list loop. A value of 0
                ' lands on the DeviceLng(19) item.
                Frm.CboDIntro.SelectedIndex = ((Devicepara(ParaNames.DisplayIntro).Value - Devicepara(ParaNames.DisplayIntro).Min) / Devicepara(ParaNames.DisplayIntro).VStep)
                Frm.CboDIntro.ForeColor = Color.Black
                Frm.CboDSVersion.SelectedIndex = ((Devicepara(ParaNames.DisplaySWVersion).Value - Devicepara(ParaNames.DisplaySWVersion).Min) / Devicepara(ParaNames.DisplaySWVersion).VStep)
                Frm.CboDSVersion.ForeColor = Color.Black
                Frm.CboDTherapy.SelectedIndex = ((Devicepara(ParaNames.DisplayTherapy).Value - Devicepara(ParaNames.DisplayTherapy).Min) / Devicepara(ParaNames.DisplayTherapy).VStep)
                Frm.CboDTherapy.ForeColor = Color.Black
                ' The CboMC selection comes from EEPROMStorage, matching its list loop.
                Frm.CboMC.SelectedIndex = ((Devicepara(ParaNames.EEPROMStorage).Value - Devicepara(ParaNames.EEPROMStorage).Min) / Devicepara(ParaNames.EEPROMStorage).VStep)
                Frm.CboMC.ForeColor = Color.Black
                ' The CboPCancel selection comes from DisplayParameter, matching its list loop.
                Frm.CboPCancel.SelectedIndex = ((Devicepara(ParaNames.DisplayParameter).Value - Devicepara(ParaNames.DisplayParameter).Min) / Devicepara(ParaNames.DisplayParameter).VStep)
                Frm.CboPCancel.ForeColor = Color.Black
                Frm.CboIStandbyD.SelectedIndex = ((Devicepara(ParaNames.StandByCycle).Value - Devicepara(ParaNames.StandByCycle).Min) / Devicepara(ParaNames.StandByCycle).VStep)
                Frm.CboIStandbyD.ForeColor = Color.Black
                Frm.TxtIStandby.Text = Format((Devicepara(ParaNames.StandByRealTime).Value / Devicepara(ParaNames.StandByRealTime).Convert), "0.0")
                Frm.TxtIStandby.ForeColor = Color.Black
                Frm.TxtIBlowerR.Text = Format((Devicepara(ParaNames.BlowerRealTime).Value / Devicepara(ParaNames.BlowerRealTime).Convert), "0.0")
                Frm.TxtIBlowerR.ForeColor = Color.Black
                ' The serial number parameter is read as a string: its first 16 characters,
                ' trimmed, are the serial number. Strings.Left returns the whole string when it is
                ' shorter than 16 characters.
                Frm.TxtSN.Text = Trim(Strings.Left(Devicepara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtSN.ForeColor = Color.Black
                ' The controller text is the last 16 characters, trimmed. With fewer than 32
                ' characters the two parts overlap: for 20 characters, the serial takes characters
                ' 1–16 and the controller takes 5–20.
                Frm.TxtController.Text = Trim(Strings.Right(Devicepara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtController.ForeColor = Color.Black
            End If
            ' In ServiceMode 1 the serial number is checked with isSerialNumberValid. Only an
            ' invalid one is copied into TxtSNPnl; a valid serial leaves that box unchanged.
            If Deklarationen.ServiceMode = 1 Then
                Dim SerialValid As Boolean = False
                Dim SNvar As String
                SNvar = Trim(Strings.Left(Devicepara(ParaNames.SerialNumber).Value, 16))
                SerialValid = RCIParameterDefinition.isSerialNumberValid(SNvar)
                If SerialValid = False Then
                    Frm.TxtSNPnl.Text = Trim(Strings.Left(Devicepara(ParaNames.SerialNumber).Value, 16))
                    Frm.TxtSNPnl.ForeColor = Color.Black
                End If
            End If
            ' Checked is assigned the parameter value through implicit conversion to Boolean, so 0
            ' clears the box and any other number ticks it.
            Frm.ChkMenuActive.Checked = Devicepara(ParaNames.MenuTypeChangeBlocked).Value
            Frm.ChkMenuActive.ForeColor = Color.Black

        Catch ex As System.Exception
            ' The first failing statement, such as an out-of-range SelectedIndex, stops the rest.
            ' Controls already written keep their new values and later ones keep their old ones.
            ' The message labels the method WriteValuesOfForm with source "POINT".
            ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " & ex.ToString, "POINT")
        End Try
    End Function
#End Region

End Class
