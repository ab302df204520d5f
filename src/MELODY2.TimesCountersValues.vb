' Fills the times-and-counters form from the DevicePara entries. The first call on a form that is
' not yet initialized builds each combo's item list from the parameter's Min, VStep and Max. Every
' call then selects the item matching the current Value and writes the counters as text with a
' "0.0" format. ServiceMode decides which controls get the values: read-only labels in Factory and
' Service mode, editable text boxes in other modes. Any exception is reported through
' ErrorMessage, and the function returns Nothing.
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class MELODY2
    Inherits BiLevel

    ''' <summary>
    ''' Frm must not be Nothing: a null form raises inside the Try, is reported, and nothing is
    ''' written.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters) As Object
        Try
            Dim AlarmTime As DateTime
            Dim SNValid As Boolean
            Dim i As Integer

            ' The item lists are rebuilt only while the form reports itself uninitialized. Item
            ' index i always stands for Min + i * VStep, which lets the SelectedIndex formulas
            ' further down reverse the mapping.
            If Not Frm.IsInitialized Then
                'Filter
                Frm.CboFilterD.Items.Clear()
                i = 0
                ' The loop adds one item per step from Min up to and including Max, so there are
                ' (Max - Min) / VStep + 1 items. For example, Min=0, VStep=100, Max=500 gives 6
                ' items; with Convert=100 they read "0 h" through "5 h".
                Do While i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
                    Frm.CboFilterD.Items.Add((i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / _
                                              DevicePara(ParaNames.FilterCycle).Convert & " h")
                    i = i + 1
                Loop
                'Slumber
                Frm.CboSlumber.Items.Clear()
                i = 0
                Do While i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
                    ' A zero step is shown as the localized text DeviceLng(19) instead of a
                    ' number. It still takes its own slot, so item indices stay aligned with the
                    ' step count.
                    If i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then '0 Anzeigen, unabhängig von Step min max
                        Frm.CboSlumber.Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        ' Unlike the other lists, slumber values are not divided by Convert, so
                        ' the raw step value is shown with the parameter's Unit.
                        Frm.CboSlumber.Items.Add(i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min & _
                                                 " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    i = i + 1
                Loop
                'Intro
                Frm.CboDIntro.Items.Clear()
                i = 0
                Do While i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min <= DevicePara(ParaNames.DisplayIntro).Max
                    If i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min = 0 Then '0 Anzeigen, unabhängig von Step min max
                        Frm.CboDIntro.Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        Frm.CboDIntro.Items.Add((i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) / _
                                    DevicePara(ParaNames.DisplayIntro).Convert & " " & DevicePara(ParaNames.DisplayIntro).Unit)
                    End If
                    i = i + 1
                Loop
                'SW-Version
                Frm.CboDSVersion.Items.Clear()
                i = 0
                Do While i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min <= DevicePara(ParaNames.DisplaySWVersion).Max
                    If i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then '0 Anzeigen, unabhängig von Step min max
                        Frm.CboDSVersion.Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        Frm.CboDSVersion.Items.Add((i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) / _
                                    DevicePara(ParaNames.DisplaySWVersion).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
                    End If
                    i = i + 1
                Loop
                'Therapiezeit
                Frm.CboDTherapy.Items.Clear()
                i = 0
                Do While i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min <= DevicePara(ParaNames.DisplayTherapy).Max
                    If i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min = 0 Then '0 Anzeigen, unabhängig von Step min max
                        Frm.CboDTherapy.Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        Frm.CboDTherapy.Items.Add((i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) / _
                                    DevicePara(ParaNames.DisplayTherapy).Convert & " " & DevicePara(ParaNames.DisplayTherapy).Unit)
                    End If
                    i = i + 1
                Loop
                'Speicher
                Frm.CboMC.Items.Clear()
                i = 0
                Do While i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min <= DevicePara(ParaNames.EEPROMStorage).Max
                    If i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min = 0 Then '0 Anzeigen, unabhängig von Step min max
                        Frm.CboMC.Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        Frm.CboMC.Items.Add((i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) / _
                                    DevicePara(ParaNames.EEPROMStorage).Convert & " " & DevicePara(ParaNames.EEPROMStorage).Unit)
                    End If
                    i = i + 1
                Loop
                'Parametrieren von
                Frm.CboPCancel.Items.Clear()
                i = 0
                Do While i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min <= DevicePara(ParaNames.DisplayParameter).Max
                    If i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min = 0 Then '0 Anzeigen, unabhängig von Step min max
                        Frm.CboPCancel.Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        Frm.CboPCancel.Items.Add((i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) / _
                                    DevicePara(ParaNames.DisplayParameter).Convert & " " & DevicePara(ParaNames.DisplayParameter).Unit)
                    End If
                    i = i + 1
                Loop
                'Einschaltstandby
                Frm.CboIStandbyD.Items.Clear()
                i = 0
                ' Standby-cycle items have no zero special case, so a zero step is shown as a
                ' number with its unit.
                Do While i * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min <= DevicePara(ParaNames.StandByCycle).Max
                    Frm.CboIStandbyD.Items.Add((i * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) / _
                                               DevicePara(ParaNames.StandByCycle).Convert & " " & DevicePara(ParaNames.StandByCycle).Unit)
                    i = i + 1
                Loop
            End If

            ' The index is (Value - Min) / VStep rounded by CInt. For example, Value=300, Min=0,
            ' VStep=100 selects item 3. A Value outside Min..Max gives an index the combo rejects.
            ' The resulting exception jumps to the Catch, so none of the later controls are
            ' written.
            Frm.CboFilterD.SelectedIndex = CInt((DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep)
            Frm.CboFilterD.ForeColor = Color.Black
            ' Only Factory mode also shows the filter cycle as a whole-hour label next to the
            ' combo.
            If ServiceMode = ServiceModes.Factory Then
                Frm.LblFilterDValue.Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                Frm.LblFilterDValue.ForeColor = Color.Black
            End If

            ' Manufacturer mode gets an editable box holding the bare number. Every other mode
            ' gets a label with the " h" suffix appended.
            If ServiceMode = ServiceModes.Manufacturer Then
                Frm.TxtFilterAge.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0")
                Frm.TxtFilterAge.ForeColor = Color.Black
            Else
                Frm.LblFilterAgeValue.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                Frm.LblFilterAgeValue.ForeColor = Color.Black
            End If

            ' Standby and blower times follow the same pattern. Factory and Service both show a
            ' read-only label with " h", and any other mode gets an editable box without the unit.
            If ServiceMode = ServiceModes.Factory Then
                With Frm.LblStandbyValue
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With
            Else
                If ServiceMode = ServiceModes.Service Then
                    Frm.LblStandbyValue.Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h" '(Integer) nur lesen
                    Frm.LblStandbyValue.ForeColor = Color.Black
                Else
                    With Frm.TxtStandby
                        .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") '(Integer) lesen und schreiben
                        .ForeColor = Color.Black
                    End With
                End If
            End If

            ' The blower time uses the same three-way split as the standby time above.
            If ServiceMode = ServiceModes.Factory Then
                Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            Else
                If ServiceMode = ServiceModes.Service Then

                    Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    Frm.LblBlowerRValue.ForeColor = Color.Black
                Else
                    Frm.TxtBlowerR.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                    Frm.TxtBlowerR.ForeColor = Color.Black
                End If
            End If

            ' Therapy time is written only in Factory, Service or Manufacturer mode. Any other
            ' mode leaves both the label and the text box untouched.
            If ServiceMode = ServiceModes.Factory Then
                Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            Else
                If ServiceMode = ServiceModes.Service Then
                    Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    Frm.LblTherapyValue.ForeColor = Color.Black
                Else
                    If ServiceMode = ServiceModes.Manufacturer Then
                        Frm.TxtTherapy.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                        Frm.TxtTherapy.ForeColor = Color.Black
                    End If
                End If
            End If

            'mixtime
            With Frm.ChkActiveAlarm
                .ForeColor = Color.Black
                ' Only an exact 0 counts as off; any other value checks the box.
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then 'AlarmStatus='Off'
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With

            ' TimeSerial yields the alarm hour and minute on the first day of year 1. That is
            ' earlier than the DateTimePicker's MinDate, so assigning it directly would throw.
            ' Adding 1999 years lifts the value into the accepted range while keeping the time of
            ' day.
            AlarmTime = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0) 'Alarm-Time Initialisieren
            AlarmTime = DateAdd(DateInterval.Year, 1999, AlarmTime)
            Frm.DTPAlarm.Value() = AlarmTime
            ' The picker is enabled only when the alarm is active, so the alarm time can be edited
            ' only while the checkbox is set.
            If Frm.ChkActiveAlarm.Checked Then
                Frm.DTPAlarm.Enabled = True 'Clock can be writen
            Else
                Frm.DTPAlarm.Enabled = False 'Clock can NOT be writen
            End If

            Frm.ChkActiveAlarm.ForeColor = Color.Black

            Frm.CboSlumber.SelectedIndex = CInt((DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep)
            Frm.CboSlumber.ForeColor = Color.Black
            ' Slumber follows the alarm checkbox the same way the time picker does.
            If Frm.ChkActiveAlarm.Checked Then
                Frm.CboSlumber.Enabled = True
            Else
                Frm.CboSlumber.Enabled = False 'Clock Slumber can NOT be writen
            End If

            ' Service mode shows the service and real counters as read-only labels. All other
            ' modes get editable boxes instead, and only they also select the display, storage,
            ' parameter and standby-cycle combos. In Service mode those combos keep their lists
            ' but get no selection from this call.
            If ServiceMode = ServiceModes.Service Then
                'Status-Anzeige
                Frm.LblSStandbyValue.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
                Frm.LblSStandbyValue.ForeColor = System.Drawing.Color.Black
                Frm.LblSBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
                Frm.LblSBlowerRValue.ForeColor = Color.Black
                Frm.LblIStandbyValue.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                Frm.LblIStandbyValue.ForeColor = Color.Black
                Frm.LblIBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                Frm.LblIBlowerRValue.ForeColor = System.Drawing.Color.Black
            Else
                'Status-Konfiguration
                Frm.TxtSStandby.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
                Frm.TxtSStandby.ForeColor = Color.Black
                Frm.TxtSBlowerR.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
                Frm.TxtSBlowerR.ForeColor = Color.Black
                Frm.CboDIntro.SelectedIndex = CInt((DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep)
                Frm.CboDIntro.ForeColor = Color.Black
                Frm.CboDSVersion.SelectedIndex = CInt((DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep)
                Frm.CboDSVersion.ForeColor = Color.Black
                Frm.CboDTherapy.SelectedIndex = CInt((DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep)
                Frm.CboDTherapy.ForeColor = Color.Black
                Frm.CboMC.SelectedIndex = CInt((DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep)
                Frm.CboMC.ForeColor = Color.Black
                Frm.CboPCancel.SelectedIndex = CInt((DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep)
                Frm.CboPCancel.ForeColor = Color.Black
                Frm.CboIStandbyD.SelectedIndex = CInt((DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep)
                Frm.CboIStandbyD.ForeColor = Color.Black
                Frm.TxtIStandby.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                Frm.TxtIStandby.ForeColor = Color.Black
                Frm.TxtIBlowerR.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                Frm.TxtIBlowerR.ForeColor = Color.Black
                ' The serial-number value holds two fields: its first 16 characters go to TxtSN
                ' and its last 16 to TxtController. If the value is 16 characters or shorter, both
                ' boxes receive the same trimmed text.
                Frm.TxtSN.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtSN.ForeColor = Color.Black
                Frm.TxtController.Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtController.ForeColor = Color.Black
            End If
            ' In Service mode the first 16 characters of the serial number are checked. TxtSNPnl
            ' is filled only when the check fails; a valid serial leaves that box as it was.
            If ServiceMode = ServiceModes.Service Then
                SNValid = False

                SNValid = ObdeRa.devicedef.RCIParameterDefinition.isSerialNumberValid(Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16)))
                If Not SNValid Then
                    Frm.TxtSNPnl.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                    Frm.TxtSNPnl.ForeColor = Color.Black
                End If
            End If

        Catch ex As Exception
            ' An exception is always reported. The function has no Return, so it always returns
            ' Nothing.
            ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " & ex.ToString, "AutoTREND")
        End Try
    End Function


End Class
