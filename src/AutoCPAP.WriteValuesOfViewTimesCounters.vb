' Fills the times and counters form from the device's parameter table. If the form is not yet
' initialized, each choice list is built first by stepping a parameter from its minimum to its
' maximum, so that list position i stands for the raw value Min + i*VStep. The current values are
' then selected by reversing that mapping. Counter hours are written into labels or text boxes
' depending on ServiceMode, and the alarm controls are set from the hour, minute and state
' parameters. Any exception stops the writing and is reported through ErrorMessage, so controls
' after the failing step keep what they showed before.
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.io
Imports System.Text
Imports System.Drawing

Partial Public Class AutoCPAP
    Inherits Device
#Region "Derivated Methods"
    ''' <summary>
    ''' Only reads DevicePara and writes to Frm. The device parameters themselves are not changed
    ''' here. The list building has to come before the selections further down, because each
    ''' SelectedIndex is a position in a list built here. This method does not set IsInitialized
    ''' itself, so the lists are rebuilt on every call until other code sets that flag.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters)
        Try
            'definiting combo boxes - if necessary (type change from another device)
            If Not Frm.IsInitialized Then
                ' One counter serves all eight lists and is set back to 0 before each loop.
                Dim i As Integer
                'therapy counter cycle
                Frm.CboFilterD.Items.Clear()
                i = 0
                ' Item i stands for the raw value Min + i*VStep, and the loop stops at the first
                ' step past Max. With Min 100, VStep 50 and Max 300 it adds five items, for 100,
                ' 150, 200, 250 and 300. A Max that no step reaches exactly is not added.
                Do While (i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) <= DevicePara(ParaNames.FilterCycle).Max
                    ' Only the text is divided by Convert, so with Convert 10 the items above read
                    ' 10 h to 30 h. The position in the list still matches the raw value.
                    Frm.CboFilterD.Items.Add((i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
                    i += 1
                Loop
                'blower counter cycle
                Frm.CboBlowerD.Items.Clear()
                i = 0
                Do While (i * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) <= DevicePara(ParaNames.BlowerCycle).Max
                    Frm.CboBlowerD.Items.Add((i * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert & " h")
                    i += 1
                Loop
                'Wake-up time
                With Frm.CboSlumber
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) <= DevicePara(ParaNames.AlarmClockSlumber).Max
                        ' When a step's raw value is 0, the item gets the localized text
                        ' DeviceLng(19) instead of a number. It still takes one position, so the
                        ' index mapping is unchanged. This can only happen when Min is 0 or
                        ' negative.
                        If (i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19)) 'no wake-up time
                        Else
                            ' Unlike the other lists, this text shows the raw value with its Unit
                            ' and is not divided by Convert.
                            .Items.Add((i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'Display Intro
                With Frm.CboDIntro
                    .Items.Clear()
                    i = 0
                    ' The intro, software version, therapy display, memory depth and start abort
                    ' lists below follow the same pattern as the wake-up list, with the zero text
                    ' in place of 0, but they divide by Convert before appending the Unit.
                    Do While (i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) <= DevicePara(ParaNames.DisplayIntro).Max
                        If (i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19)) 'deactivate with 0
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).Convert & " " & DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'Display Software Version
                With Frm.CboDSVersion
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) <= DevicePara(ParaNames.DisplaySWVersion).Max
                        If (i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19)) 'deactivate with 0
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'Display "Therapy"
                With Frm.CboDTherapy
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) <= DevicePara(ParaNames.DisplayTherapy).Max
                        If (i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19)) 'deactivate with 0
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).Convert & " " & DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'Memory Depth
                With Frm.CboMC
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) <= DevicePara(ParaNames.EEPROMStorage).Max
                        If (i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19)) 'deactivate with 0
                        Else
                            .Items.Add((i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).Convert & " " & DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'Start Abort B / Start Abort P
                With Frm.CboPCancel
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) <= DevicePara(ParaNames.DisplayParameter).Max
                        If (i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19)) 'deactivate with 0
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).Convert & " " & DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'Standby display cycle
                With Frm.CboIStandbyD
                    .Items.Clear()
                    i = 0
                    ' This list has no zero text, so a raw value of 0 is shown as a number with
                    ' its Unit.
                    Do While (i * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) <= DevicePara(ParaNames.StandByCycle).Max
                        .Items.Add((i * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).Convert & " " & DevicePara(ParaNames.StandByCycle).Unit)
                        i += 1
                    Loop
                End With
            End If
            'writing filter cycle
            Frm.CboFilterD.SelectedIndex = CInt((DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep)
            Frm.CboFilterD.ForeColor = Color.Black
            If ServiceMode = ServiceModes.NONE Then
                Frm.LblFilterDValue.Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                Frm.LblFilterDValue.ForeColor = Color.Black
            End If
            'writing blower cycle
            Frm.CboBlowerD.SelectedIndex = CInt((DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep)
            ' Each written control is set to black after its value is written, whatever color it
            ' had before.
            Frm.CboBlowerD.ForeColor = Color.Black
            ' The cycle labels are written only when no service mode is active. In every other
            ' mode they keep their previous text.
            If ServiceMode = ServiceModes.NONE Then
                ' Cycles are shown in whole hours with the format "0", while the time counters
                ' below keep one decimal.
                Frm.LblBlowerDValue.Text = Format(DevicePara(ParaNames.BlowerCycle).Value / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                Frm.LblBlowerDValue.ForeColor = Color.Black
            End If
            'write "Filter Age"
            If ServiceMode = ServiceModes.PHTController Then
                ' In PHTController mode the filter age goes into a text box without the " h"
                ' suffix. Every other mode, CONTROLLER included, writes the label with the suffix.
                Frm.TxtFilterAge.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0")
                Frm.TxtFilterAge.ForeColor = Color.Black
            Else
                Frm.LblFilterAgeValue.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                Frm.LblFilterAgeValue.ForeColor = Color.Black
            End If
            'write "Uptime"
            If ServiceMode = ServiceModes.NONE Then
                ' The standby, blower and therapy counters share one layout: labels with " h" for
                ' NONE and CONTROLLER, written the same way in both, and bare one-decimal text
                ' boxes for PHTController. A ServiceMode other than these three leaves all of them
                ' untouched.
                With Frm.LblStandbyValue
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With
            ElseIf ServiceMode = ServiceModes.CONTROLLER Then
                Frm.LblStandbyValue.Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                Frm.LblStandbyValue.ForeColor = Color.Black
            ElseIf ServiceMode = ServiceModes.PHTController Then
                With Frm.TxtStandby
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0")
                    .ForeColor = Color.Black
                End With
            End If
            'write "Therapy Time"
            If ServiceMode = ServiceModes.NONE Then
                Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            ElseIf ServiceMode = ServiceModes.CONTROLLER Then
                Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            ElseIf ServiceMode = ServiceModes.PHTController Then
                Frm.TxtBlowerR.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                Frm.TxtBlowerR.ForeColor = Color.Black
            End If
            'write "Treatment Time"
            If ServiceMode = ServiceModes.NONE Then
                Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = ServiceModes.CONTROLLER Then
                Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = ServiceModes.PHTController Then
                Frm.TxtTherapy.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                Frm.TxtTherapy.ForeColor = Color.Black
            End If
            'write "wake-up time"
            Dim WakeupTime As Date = TimeSerial(CInt(DevicePara(ParaNames.AlarmClockHour).Value), CInt(DevicePara(ParaNames.AlarmClockMinute).Value), 0)
            ' TimeSerial gives the hour and minute on the first day of year 1. Adding 1999 years
            ' moves this to 1 January 2000 and keeps the time of day, which is the only part
            ' DTPAlarm carries. For example, hour 7 and minute 30 become 07:30 on that day.
            WakeupTime = DateAdd(DateInterval.Year, 1999, WakeupTime)
            With Frm.ChkActiveAlarm
                ' Any AlarmClockState other than 0 counts as an active alarm.
                If (DevicePara(ParaNames.AlarmClockState).Value = 0) Then .Checked = False Else .Checked = True
                .ForeColor = Color.Black
            End With
            Frm.DTPAlarm.Value = WakeupTime
            ' DTPAlarm receives the stored time even when it is then disabled, so the time is
            ' still visible while the alarm is off.
            If Frm.ChkActiveAlarm.Checked Then Frm.DTPAlarm.Enabled = True Else Frm.DTPAlarm.Enabled = False
            'write "slumber" parameter
            Frm.CboSlumber.SelectedIndex = CInt((DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep)
            ' The slumber selection uses the same index mapping as the cycle lists, which holds
            ' even though its item texts are not divided by Convert.
            Frm.CboSlumber.ForeColor = Color.Black
            ' The slumber list is enabled by the same check box as the alarm time, and it reads
            ' the state set just above.
            If Frm.ChkActiveAlarm.Checked Then Frm.CboSlumber.Enabled = True Else Frm.CboSlumber.Enabled = False
            'write data for Expert
            If ServiceMode = ServiceModes.CONTROLLER Then
                ' In CONTROLLER mode the service and real-time counters are written as labels with
                ' " h". The else branch covers NONE and PHTController. It writes the same counters
                ' as bare text boxes and is the only place that selects the intro, software
                ' version, therapy, memory depth, start abort and standby cycle lists, so those
                ' lists keep their previous selection in CONTROLLER mode.
                Frm.LblSStandbyValue.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
                Frm.LblSStandbyValue.ForeColor = Color.Black
                Frm.LblSBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
                Frm.LblSBlowerRValue.ForeColor = Color.Black
                Frm.LblIStandbyValue.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                Frm.LblIStandbyValue.ForeColor = Color.Black
                Frm.LblIBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                Frm.LblIBlowerRValue.ForeColor = Color.Black

            Else
                ' Service standby and blower times are shown with one decimal and no unit,
                ' matching the other text box fields.
                Frm.TxtSStandby.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
                Frm.TxtSStandby.ForeColor = Color.Black
                Frm.TxtSBlowerR.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
                Frm.TxtSBlowerR.ForeColor = Color.Black
                'Display Intro
                Frm.CboDIntro.SelectedIndex = CInt((DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep)
                ' Each of these selections throws if its Value lies off the list built earlier,
                ' and the remaining fields in this branch are then left unwritten.
                Frm.CboDIntro.ForeColor = Color.Black
                'Display Software Version
                Frm.CboDSVersion.SelectedIndex = CInt((DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep)
                Frm.CboDSVersion.ForeColor = Color.Black
                'Display "Therapy"
                Frm.CboDTherapy.SelectedIndex = CInt((DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep)
                Frm.CboDTherapy.ForeColor = Color.Black
                'Memory Depth
                Frm.CboMC.SelectedIndex = CInt((DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep)
                Frm.CboMC.ForeColor = Color.Black
                'Start Abort B / Start Abort P
                Frm.CboPCancel.SelectedIndex = CInt((DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep)
                Frm.CboPCancel.ForeColor = Color.Black
                'Standby display cycle
                Frm.CboIStandbyD.SelectedIndex = CInt((DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep)
                Frm.CboIStandbyD.ForeColor = Color.Black
                'Standby instant value
                Frm.TxtIStandby.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                Frm.TxtIStandby.ForeColor = Color.Black
                'blower instant value
                Frm.TxtIBlowerR.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                Frm.TxtIBlowerR.ForeColor = Color.Black
                'write serial numbers - not expert
                Frm.TxtSN.Text = Trim(Left(CType(DevicePara(ParaNames.SerialNumber).Value, String), 16))
                Frm.TxtSN.ForeColor = Color.Black
                ' The serial number string is split in two: TxtSN above gets the trimmed first 16
                ' characters, and TxtController gets the trimmed last 16. Left and Right return
                ' the whole string when it is shorter than 16 characters, so a short value appears
                ' in both boxes. A value between 16 and 32 characters long shows its middle part
                ' in both.
                Frm.TxtController.Text = Trim(Right(CType(DevicePara(ParaNames.SerialNumber).Value, String), 16))
                Frm.TxtController.ForeColor = Color.Black
            End If
            'write serial numbers - expert
            If ServiceMode = ServiceModes.CONTROLLER Then
                'serialnumber
                Dim myString As String
                ' Only CONTROLLER mode writes the serial number panel and the menu check box. The
                ' check box is set by converting MenuTypeChangeBlocked with CType to Boolean, so a
                ' numeric value other than 0 checks it.
                Dim isvalid As Boolean = False
                ' The check uses only the first 16 characters, which is the same part the other
                ' modes show in TxtSN.
                myString = Trim(Left(CType(DevicePara(ParaNames.SerialNumber).Value, String), 16))
                isvalid = devicedef.RCIParameterDefinition.isSerialNumberValid(myString)
                If Not (isvalid) Then
                    Frm.TxtSNPnl.Text = Trim(Left(CType(DevicePara(ParaNames.SerialNumber).Value, String), 16))
                    Frm.TxtSNPnl.ForeColor = Color.Black
                End If
                'write activ menu type change for expert/factory/service mode
                Frm.ChkMenuActive.Checked = CType(DevicePara(ParaNames.MenuTypeChangeBlocked).Value, Boolean)
                ' The check box is recolored like every other written control, which keeps the
                ' whole form consistent after a complete pass.
                Frm.ChkMenuActive.ForeColor = Color.Black
            End If
        Catch ex As Exception
            ' The message is always shown, so a partly filled form is not taken for a complete one.
            ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " & ex.ToString, "AutoTREND")
        End Try
    End Function
#End Region
End Class
