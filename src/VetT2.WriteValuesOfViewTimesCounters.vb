' Copies the device's parameter table into the times-and-counters form. On a form that is not yet
' initialized, each combo box is first filled with values that step from a parameter's Min by
' VStep up to Max. Because of this, an item's position equals (Value − Min) / VStep, and the later
' selection code relies on that. Every field is then written. ServiceMode, and for ServiceMode 1
' also the current device's ID, decides whether a counter shows in a read-only label with an " h"
' suffix or in an editable text box with the bare number. The alarm clock, serial number and menu
' parameters then drive check boxes, enabled states and panel colours, and any exception is logged
' rather than passed to the caller.
Imports log4net
Imports ObdeRa.devicelog
Imports System.globalization
Imports System.text
Imports ObdeRa.Tools
Partial Public Class VetT2 : Inherits Device

#Region "frmTimesCounters"
    ''' <summary>
    ''' Declared without a return type and never assigns a result, so callers always get Nothing;
    ''' the form is only changed through side effects. DevicePara must already hold current Value,
    ''' Min, Max, VStep, Convert and Unit entries before this is called.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters)
        Try
            ' Shared loop counter reused by every list-building loop below; each loop resets it,
            ' except the filter loop, which may start it at 1.
            Dim i As Integer
            'die Values in die Felder der Form (Frm...) eintragen

            If Frm.IsInitialized = False Then
                ' The lists are built only while the form reports itself uninitialized, and this
                ' method never sets that flag. If the flag is never set, the lists are cleared and
                ' rebuilt on every call, and the selections below are reapplied against the fresh
                ' lists.
                Frm.CboFilterD.Items.Clear()
                ' When the FilterCycle minimum equals 3000, the localized entry DeviceLng(19)
                ' takes position 0 and numbering starts at i = 1. This keeps positions aligned
                ' with (Value − Min) / VStep, because Value = Min then selects position 0, which
                ' holds that text, the same case handled for the label below.
                If DevicePara(ParaNames.FilterCycle).Min = 3000 Then
                    Frm.CboFilterD.Items.Add(PRFrmMain.DeviceLng(19))
                    i = 1
                Else
                    i = 0
                End If

                ' Each loop relies on a positive VStep to reach Max. With Min 100, VStep 100, Max
                ' 300 and i starting at 0, it adds three entries (100, 200, 300), and 400 > Max
                ' stops the loop.
                Do While (i * DevicePara(ParaNames.FilterCycle).VStep) + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
                    ' The raw step value is divided by Convert before display, so with Convert 10
                    ' the raw values 100, 200 and 300 appear as "10 h", "20 h" and "30 h". No
                    ' value is treated specially here.
                    Frm.CboFilterD.Items.Add(((i * DevicePara(ParaNames.FilterCycle).VStep) + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
                    i += 1
                Loop

                ' The blower list has no special entry for zero and always starts counting at i =
                ' 0.
                Frm.CboBlowerD.Items.Clear()
                i = 0
                Do While (i * DevicePara(ParaNames.BlowerCycle).VStep) + DevicePara(ParaNames.BlowerCycle).Min <= DevicePara(ParaNames.BlowerCycle).Max
                    Frm.CboBlowerD.Items.Add(((i * DevicePara(ParaNames.BlowerCycle).VStep) + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert & " h")
                    i += 1
                Loop

                With Frm.CboSlumber
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.AlarmClockSlumber).VStep) + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
                        ' A computed raw value of exactly 0 is shown as the localized entry
                        ' DeviceLng(19) instead of a number. The item still takes its position, so
                        ' indexing is unchanged.
                        If (i * DevicePara(ParaNames.AlarmClockSlumber).VStep) + DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            ' Unlike the other lists, the slumber values are not divided by
                            ' Convert; the raw step value is shown with the parameter's Unit.
                            .Items.Add(((i * DevicePara(ParaNames.AlarmClockSlumber).VStep) + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                        End If
                        i += 1
                    Loop
                End With
                With Frm.CboDIntro
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.DisplayIntro).VStep) + DevicePara(ParaNames.DisplayIntro).Min <= DevicePara(ParaNames.DisplayIntro).Max
                        ' Same pattern as the slumber list, but the numeric entries are divided by
                        ' Convert. For example, Min 0, VStep 5, Max 15 and Convert 1 gives
                        ' DeviceLng(19), "5", "10" and "15", each followed by the Unit.
                        If (i * DevicePara(ParaNames.DisplayIntro).VStep) + DevicePara(ParaNames.DisplayIntro).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * DevicePara(ParaNames.DisplayIntro).VStep) + DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).Convert & " " & DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'Beschränkung der Einblendzeit der Nebendiagnose auf 0, 5 Min, 10 Min, 15 Min
                If ParaNames.IntroDeviceNameTimeout <> -1 Then
                    ' Filled only when the IntroDeviceNameTimeout index is not -1. Otherwise this
                    ' combo stays as it was, and the matching selection further down is skipped by
                    ' the same test.
                    With Frm.CboInternDauerDeviceName
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.IntroDeviceNameTimeout).VStep) + DevicePara(ParaNames.IntroDeviceNameTimeout).Min <= DevicePara(ParaNames.IntroDeviceNameTimeout).Max
                            If (i * DevicePara(ParaNames.IntroDeviceNameTimeout).VStep) + DevicePara(ParaNames.IntroDeviceNameTimeout).Min = 0 Then
                                .Items.Add(PRFrmMain.DeviceLng(19))
                            Else
                                .Items.Add(((i * DevicePara(ParaNames.IntroDeviceNameTimeout).VStep) + DevicePara(ParaNames.IntroDeviceNameTimeout).Min) / DevicePara(ParaNames.IntroDeviceNameTimeout).Convert & " " & DevicePara(ParaNames.IntroDeviceNameTimeout).Unit)
                            End If
                            i += 1
                        Loop
                    End With
                End If
                With Frm.CboDSVersion
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.DisplaySWVersion).VStep) + DevicePara(ParaNames.DisplaySWVersion).Min <= DevicePara(ParaNames.DisplaySWVersion).Max
                        If (i * DevicePara(ParaNames.DisplaySWVersion).VStep) + DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * DevicePara(ParaNames.DisplaySWVersion).VStep) + DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        i += 1
                    Loop
                End With
                With Frm.CboDTherapy
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.DisplayTherapy).VStep) + DevicePara(ParaNames.DisplayTherapy).Min <= DevicePara(ParaNames.DisplayTherapy).Max
                        If (i * DevicePara(ParaNames.DisplayTherapy).VStep) + DevicePara(ParaNames.DisplayTherapy).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * DevicePara(ParaNames.DisplayTherapy).VStep) + DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).Convert & " " & DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        i += 1
                    Loop
                End With
                With Frm.CboMC
                    .Items.Clear()
                    i = 0
                    ' The stored-entries list follows the same zero-as-DeviceLng(19) pattern as
                    ' the display lists.
                    Do While (i * DevicePara(ParaNames.EEPROMStorage).VStep) + DevicePara(ParaNames.EEPROMStorage).Min <= DevicePara(ParaNames.EEPROMStorage).Max
                        If (i * DevicePara(ParaNames.EEPROMStorage).VStep) + DevicePara(ParaNames.EEPROMStorage).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * DevicePara(ParaNames.EEPROMStorage).VStep) + DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).Convert & " " & DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        i += 1
                    Loop
                End With
                With Frm.CboPCancel
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.DisplayParameter).VStep) + DevicePara(ParaNames.DisplayParameter).Min <= DevicePara(ParaNames.DisplayParameter).Max
                        If (i * DevicePara(ParaNames.DisplayParameter).VStep) + DevicePara(ParaNames.DisplayParameter).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            ' The extra parentheses only group the division before the string
                            ' concatenation; the result matches the neighbouring lists.
                            .Items.Add((((i * DevicePara(ParaNames.DisplayParameter).VStep) + DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).Convert) & " " & DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        i += 1
                    Loop
                End With
                With Frm.CboIStandbyD
                    .Items.Clear()
                    i = 0
                    ' The standby cycle list has no zero special case, so a raw 0 would show as a
                    ' number with its Unit.
                    Do While (i * DevicePara(ParaNames.StandByCycle).VStep) + DevicePara(ParaNames.StandByCycle).Min <= DevicePara(ParaNames.StandByCycle).Max
                        .Items.Add(((i * DevicePara(ParaNames.StandByCycle).VStep) + DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).Convert & " " & DevicePara(ParaNames.StandByCycle).Unit)
                        i += 1
                    Loop
                End With
            End If

            If Frm.CboFilterD.Items.Count > 0 Then
                ' Maps the current value back to a list position. The result of "/" is a Double,
                ' and the implicit conversion to Integer rounds it. A value outside the list
                ' raises an exception, which ends the whole method in the Catch below.
                Frm.CboFilterD.SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
            End If
            Frm.CboFilterD.ForeColor = Color.Black
            ' Read-only labels are only written in ServiceMode 0; other modes rely on the combo
            ' box alone.
            If ServiceMode = 0 Then
                If DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Min Then
                    ' Value equal to Min is shown as the same localized text used for the first
                    ' filter list entry when Min is 3000.
                    Frm.LblFilterDValue.Text = PRFrmMain.DeviceLng(19)
                Else
                    ' Format "0" rounds to whole hours here, while the counters below use "0.0"
                    ' and keep one decimal.
                    Frm.LblFilterDValue.Text = Format((DevicePara(ParaNames.FilterCycle).Value) / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                End If
                Frm.LblFilterDValue.ForeColor = Color.Black
            End If

            If Frm.CboBlowerD.Items.Count > 0 Then
                Frm.CboBlowerD.SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
            End If
            Frm.CboBlowerD.ForeColor = Color.Black
            If ServiceMode = 0 Then
                Frm.LblBlowerDValue.Text = Format((DevicePara(ParaNames.BlowerCycle).Value) / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                Frm.LblBlowerDValue.ForeColor = Color.Black
            End If

            ' The filter age becomes editable in ServiceMode 2, or in ServiceMode 1 for the five
            ' device IDs listed. Every other case, including ServiceMode 0, shows the value
            ' read-only with " h".
            If ServiceMode = 2 Or (ServiceMode = 1 And (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Then
                ' The text box gets the bare number without a unit, unlike the label in the Else
                ' branch.
                Frm.TxtFilterAge.Text = Format((DevicePara(ParaNames.FilterTime).Value) / DevicePara(ParaNames.FilterTime).Convert, "0.0")
                Frm.TxtFilterAge.ForeColor = Color.Black
                Frm.LblFilterAgeValue.ForeColor = Color.Black
            Else
                Frm.LblFilterAgeValue.Text = Format((DevicePara(ParaNames.FilterTime).Value) / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                Frm.LblFilterAgeValue.ForeColor = Color.Black
            End If
            ' ServiceMode 0 and 1 show the standby counter read-only, and ServiceMode 2 makes it
            ' editable; any other mode writes neither.
            If ServiceMode = 0 Or ServiceMode = 1 Then
                Frm.LblStandbyValue.Text = Format((DevicePara(ParaNames.StandByTime).Value) / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                Frm.LblStandbyValue.ForeColor = Color.Black
            ElseIf ServiceMode = 2 Then
                Frm.TxtStandby.Text = Format((DevicePara(ParaNames.StandByTime).Value) / DevicePara(ParaNames.StandByTime).Convert, "0.0")
                Frm.TxtStandby.ForeColor = Color.Black
                Frm.LblStandbyValue.ForeColor = Color.Black
            End If

            ' This is the inverse of the device test above. Blower running time is read-only in
            ' ServiceMode 0, and in ServiceMode 1 for devices outside the five-ID list; every
            ' other case, including unknown modes, gets the editable text box.
            If ServiceMode = 0 Or (ServiceMode = 1 And Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Then
                Frm.LblBlowerRValue.Text = Format((DevicePara(ParaNames.BlowerTime).Value) / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            Else
                Frm.TxtBlowerR.Text = Format((DevicePara(ParaNames.BlowerTime).Value) / DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                Frm.TxtBlowerR.ForeColor = Color.Black
                Frm.LblBlowerRValue.ForeColor = Color.Black
            End If

            ' Uses the same split as the blower counter, except that the ElseIf covers only
            ' ServiceMode 1 with a listed device or ServiceMode 2. Any other ServiceMode leaves
            ' the therapy fields untouched.
            If ServiceMode = 0 Or (ServiceMode = 1 And Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Then
                Frm.LblTherapyValue.Text = Format((DevicePara(ParaNames.TherapyTime).Value) / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf (ServiceMode = 1 And (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Or ServiceMode = 2 Then
                Frm.TxtTherapy.Text = Format((DevicePara(ParaNames.TherapyTime).Value) / DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                Frm.TxtTherapy.ForeColor = Color.Black
                Frm.LblTherapyValue.ForeColor = Color.Black
            End If

            With Frm.ChkActiveAlarm
                ' The logic is inverted: an AlarmClock value of 0 checks the box, and any other
                ' value clears it.
                If DevicePara(ParaNames.AlarmClock).Value = 0 Then
                    .Checked = True 'true
                Else
                    .Checked = False
                End If
                .ForeColor = Color.Black
            End With
            Dim datetime As DateTime
            ' TimeSerial yields a time on the first day of year 1, which lies below the
            ' DateTimePicker's minimum date. Adding 1999 years moves it into year 2000 so the
            ' picker accepts it, and only hours and minutes matter.
            datetime = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0)
            datetime = DateAdd(DateInterval.Year, 1999, datetime)
            Frm.DTPAlarm.Value = datetime

            ' BtnSlumber keeps the state set here, but the picker and slumber combo are set again
            ' at the AlarmClockState test below, and those later values win.
            If Frm.ChkActiveAlarm.Checked Then
                Frm.DTPAlarm.Enabled = True
                Frm.BtnSlumber.Enabled = True
                Frm.CboSlumber.Enabled = True
            Else
                Frm.DTPAlarm.Enabled = False
                Frm.BtnSlumber.Enabled = False
                Frm.CboSlumber.Enabled = False
            End If

            ' Repeats the check box state from the same parameter and also colours the slumber
            ' panel and its labels with the panel or background OLE colour.
            If DevicePara(ParaNames.AlarmClock).Value = 0 Then
                Frm.ChkActiveAlarm.Checked = True 'true
                Frm.PnlSlumber.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblSlumberOnOff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblSlumberOn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Else
                Frm.ChkActiveAlarm.Checked = False
                Frm.PnlSlumber.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.LblSlumberOnOff.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.LblSlumberOn.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End If
            ' AlarmClockState swaps the two localized entries DeviceLng(18) and DeviceLng(19)
            ' between the button text and the status label, so the two always show opposite texts.
            If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                Frm.BtnSlumber.Text = PRFrmMain.DeviceLng(18)
                Frm.LblSlumberOnOff.Text = PRFrmMain.DeviceLng(19)
            Else
                Frm.BtnSlumber.Text = PRFrmMain.DeviceLng(19)
                Frm.LblSlumberOnOff.Text = PRFrmMain.DeviceLng(18)
            End If

            ' Greys the alarm parameter panel and disables the picker and slumber combo when
            ' AlarmClockState is 0 or AlarmClock is exactly 1. With AlarmClock 2 and a nonzero
            ' state, the box is unchecked but the picker stays enabled.
            If DevicePara(ParaNames.AlarmClockState).Value = 0 Or DevicePara(ParaNames.AlarmClock).Value = 1 Then
                Frm.PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.DTPAlarm.Enabled = False
                Frm.CboSlumber.Enabled = False
            Else
                Frm.PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.DTPAlarm.Enabled = True
                Frm.CboSlumber.Enabled = True
            End If
            ' Selected after the enabled state is set, with the same position formula as the
            ' filter combo. Raw values are not divided here, matching how this list was built.
            If Frm.CboSlumber.Items.Count > 0 Then
                Frm.CboSlumber.SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
            End If
            Frm.CboSlumber.ForeColor = Color.Black
            Frm.BtnSlumber.ForeColor = Color.Black
            Frm.LblSlumberOnOff.ForeColor = Color.Black
            ' ServiceMode 1 shows the service and real-time counters read-only. All other modes,
            ' including 0, fill editable text boxes and apply the combo selections in the Else
            ' branch.
            If ServiceMode = 1 Then
                Frm.LblSStandbyValue.Text = Format((DevicePara(ParaNames.StandByServiceTime).Value) / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
                Frm.LblSStandbyValue.ForeColor = Color.Black
                Frm.LblSBlowerRValue.Text = Format((DevicePara(ParaNames.BlowerServiceTime).Value) / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
                Frm.LblSBlowerRValue.ForeColor = Color.Black

                Frm.LblIStandbyValue.Text = Format((DevicePara(ParaNames.StandByRealTime).Value) / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                Frm.LblIStandbyValue.ForeColor = Color.Black
                Frm.LblIBlowerRValue.Text = Format((DevicePara(ParaNames.BlowerRealTime).Value) / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                Frm.LblIBlowerRValue.ForeColor = Color.Black

            Else
                ' Text boxes carry bare numbers with one decimal, with no " h" suffix.
                Frm.TxtSStandby.Text = Format((DevicePara(ParaNames.StandByServiceTime).Value) / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
                Frm.TxtSStandby.ForeColor = Color.Black
                Frm.LblSStandbyValue.ForeColor = Color.Black
                Frm.TxtSBlowerR.Text = Format((DevicePara(ParaNames.BlowerServiceTime).Value) / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
                Frm.TxtSBlowerR.ForeColor = Color.Black
                Frm.LblSBlowerRValue.ForeColor = Color.Black

                ' These selections only happen outside ServiceMode 1, so in ServiceMode 1 the
                ' display and storage combos keep whatever selection they already had.
                If Frm.CboDIntro.Items.Count > 0 Then
                    Frm.CboDIntro.SelectedIndex = (DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep
                End If
                Frm.CboDIntro.ForeColor = Color.Black

                'Beschränkung der Einblendzeit der Nebendiagnose auf 0, 5 Min, 10 Min, 15 Min
                If ParaNames.IntroDeviceNameTimeout <> -1 Then
                    If Frm.CboInternDauerDeviceName.Items.Count > 0 Then
                        ' Guarded by the same -1 test as the list building, so a missing parameter
                        ' never selects into an empty or stale list.
                        Frm.CboInternDauerDeviceName.SelectedIndex = (DevicePara(ParaNames.IntroDeviceNameTimeout).Value - DevicePara(ParaNames.IntroDeviceNameTimeout).Min) / DevicePara(ParaNames.IntroDeviceNameTimeout).VStep
                    End If
                    Frm.CboInternDauerDeviceName.ForeColor = Color.Black
                End If

                If Frm.CboDSVersion.Items.Count > 0 Then
                    Frm.CboDSVersion.SelectedIndex = (DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep
                End If
                Frm.CboDSVersion.ForeColor = Color.Black

                If Frm.CboDTherapy.Items.Count > 0 Then
                    Frm.CboDTherapy.SelectedIndex = (DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep
                End If
                Frm.CboDTherapy.ForeColor = Color.Black

                If Frm.CboMC.Items.Count > 0 Then
                    Frm.CboMC.SelectedIndex = (DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep
                End If
                Frm.CboMC.ForeColor = Color.Black

                If Frm.CboPCancel.Items.Count > 0 Then
                    Frm.CboPCancel.SelectedIndex = (DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep
                End If
                Frm.CboPCancel.ForeColor = Color.Black

                If Frm.CboIStandbyD.Items.Count > 0 Then
                    Frm.CboIStandbyD.SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep
                End If
                Frm.CboIStandbyD.ForeColor = Color.Black

                Frm.TxtIStandby.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                Frm.TxtIStandby.ForeColor = Color.Black
                Frm.LblIStandbyValue.ForeColor = Color.Black

                Frm.TxtIBlowerR.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                Frm.TxtIBlowerR.ForeColor = Color.Black
                Frm.LblIBlowerRValue.ForeColor = Color.Black

                ' The serial number parameter holds two parts. The first 16 characters fill the
                ' serial number box and the last 16 fill the controller box. If the value is 16
                ' characters or shorter, Left and Right return the whole string, so both boxes
                ' show the same text.
                Frm.TxtSN.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtSN.ForeColor = Color.Black

                Frm.TxtController.Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtController.ForeColor = Color.Black
            End If

            ' The serial number panel can appear only in ServiceMode 1 when the data source group
            ' is not SD_INIT. In every other case it is hidden.
            If ServiceMode = 1 And devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.SD_INIT Then
                ' Validity is judged on the Saved copy of the parameter, while the panel shows the
                ' current Value. This lets the panel appear whenever the stored serial is invalid,
                ' even if a new value has been entered.
                Dim snr As String = Trim(Left(DevicePara(ParaNames.SerialNumber).Saved, 16))
                If devicedef.RCIParameterDefinition.isSerialNumberValid(snr) = False Then
                    Frm.TxtSNPnl.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                    Frm.TxtSNPnl.ForeColor = Color.Black
                    Frm.PnlSNSerivce.Visible = True
                Else
                    Frm.PnlSNSerivce.Visible = False
                End If
            Else
                Frm.PnlSNSerivce.Visible = False
            End If

            'einblenden und Checkmark für NW-Art je nach Wert in einem RCI-Bit
            Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                ' Only the device IDs listed in this Case get their menu and oscillation check
                ' boxes written; any other device leaves those boxes unchanged.
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID, _
                    devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID, _
                    devicedef.AcceptedDevices.PRUEFENPOINT2.ID, _
                    devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID, _
                    devicedef.AcceptedDevices.POINT2ST20.ID, _
                    devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                    devicedef.AcceptedDevices.ATMOVITALS20.ID, _
                    devicedef.AcceptedDevices.ATMOVITALST25.ID, _
                    devicedef.AcceptedDevices.POINT2S20.ID, _
                    devicedef.AcceptedDevices.POINT2ST25.ID
                    ' CBool makes any nonzero MenuTypeChangeBlocked value check the box, and the
                    ' same value also presets the internal menu check box below.
                    Frm.ChkMenuActive.Checked = CBool(DevicePara(ParaNames.MenuTypeChangeBlocked).Value)
                    Frm.ChkMenuActive.ForeColor = Color.Black
                    'MB 127076: kein Service-Modus -> hier auch die Vorkonfiguration der "internen Menuumschaltung" übernehmen
                    Frm.ChkInternMenuActive.Checked = CBool(DevicePara(ParaNames.MenuTypeChangeBlocked).Value)
                    Frm.ChkInternMenuActive.ForeColor = Color.Black
                    ' The logic is inverted: the box is checked when the ResistanceOscillation
                    ' value converts to False, for example 0.
                    Frm.ChkResistanceOscillation.Checked = Not Convert.ToBoolean(DevicePara(ParaNames.ResistanceOscillation).Value)
                    Frm.ChkResistanceOscillation.ForeColor = Color.Black

            End Select

        Catch ex As Exception
            ' Any exception ends the update where it happened. Controls written before it keep
            ' their new values, later ones keep their old values, and nothing is passed back to
            ' the caller.
            log.ErrorFormat("Error in method WriteValuesOfView " & ex.ToString, ex.StackTrace)
        End Try

    End Function
#End Region


End Class
