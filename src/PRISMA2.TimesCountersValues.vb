' Copies the device's parameter values into the controls of a FrmTimesCounters form. When the form
' reports it is not initialized, it first rebuilds each combo box's choice list by stepping from a
' parameter's Min to its Max by VStep. On every call it then selects the combo entry matching each
' current Value and writes the time counters as text. ServiceMode decides, counter by counter,
' whether a read-only label (usually with an " h" suffix) or a text box (a plain number) receives
' the value. The first exception stops the remaining updates and is reported through ErrorMessage.
#Region "Imports"
Imports System.Windows.Forms
Imports AutoTREND.FormatLibrary.Strings
Imports System.IO.Ports
Imports ObdeRa.devicedef
Imports System.Net.Mime.MediaTypeNames
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
#End Region

Partial Public Class PRISMA2
    Inherits BiLevel

#Region "Write values"
    ''' <summary>
    ''' Combo selection below depends on the lists built here. Item k of a list is Min + k*VStep, so
    ''' a stored Value maps back to index (Value - Min) / VStep. The lists are rebuilt whenever
    ''' IsInitialized is False, and this method never sets that flag itself.
    ''' </summary>
    Public Overloads Overridable Function WriteValuesOfView(ByVal Frm As FrmTimesCounters)
        Try
            If Not Frm.IsInitialized Then
                Dim i As Integer
                'FilterValue
                Frm.CboFilterD.Items.Clear()
                ' Entries run from Min upward in steps of VStep and include Max when it lies on
                ' the grid. Each raw value is divided by Convert and given an " h" suffix. For
                ' example, Min 1000, VStep 1000, Max 3000 and Convert 10 give "100 h", "200 h" and
                ' "300 h".
                i = 0
                Do While i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min <= Device.DevicePara(ParaNames.FilterCycle).Max
                    Frm.CboFilterD.Items.Add(((i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min) / _
                                              Device.DevicePara(ParaNames.FilterCycle).Convert) & " h")
                    i += 1
                Loop
                'AlarmClockSlumber
                With Frm.CboSlumber
                    .Items.Clear()
                    i = 0
                    Do While i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min <= Device.DevicePara(ParaNames.AlarmClockSlumber).Max
                        ' A raw value of 0 is listed as the localized text DeviceLng(19) instead
                        ' of a number. Other raw values are shown undivided with the parameter's
                        ' Unit, because this list does not apply Convert.
                        If i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min _
                                       & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'DisplayIntro
                With Frm.CboDIntro
                    .Items.Clear()
                    i = 0
                    ' Same pattern as the slumber list, except that nonzero raw values are divided
                    ' by Convert before the Unit is appended. Item order must match the grid so
                    ' that the later SelectedIndex calculation lands on the right entry.
                    Do While i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min <= Device.DevicePara(ParaNames.DisplayIntro).Max
                        If i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min) _
                                       / Device.DevicePara(ParaNames.DisplayIntro).Convert & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'DisplaySWVersion
                With Frm.CboDSVersion
                    .Items.Clear()
                    i = 0
                    ' Same grid and zero-as-text rule as the intro list, using the
                    ' DisplaySWVersion parameter.
                    Do While i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min <= Device.DevicePara(ParaNames.DisplaySWVersion).Max
                        If i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min) _
                                       / Device.DevicePara(ParaNames.DisplaySWVersion).Convert & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'DisplayTherapy
                With Frm.CboDTherapy
                    .Items.Clear()
                    i = 0
                    ' Same grid and zero-as-text rule, using the DisplayTherapy parameter.
                    Do While i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min <= Device.DevicePara(ParaNames.DisplayTherapy).Max
                        If i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min) _
                                       / Device.DevicePara(ParaNames.DisplayTherapy).Convert & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'EEPROMStorage
                With Frm.CboMC
                    .Items.Clear()
                    i = 0
                    ' Same grid and zero-as-text rule, using the EEPROMStorage parameter for the
                    ' CboMC list.
                    Do While i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min <= Device.DevicePara(ParaNames.EEPROMStorage).Max
                        If i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min) _
                                       / Device.DevicePara(ParaNames.EEPROMStorage).Convert & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        i += 1
                    Loop
                End With

                'Parameterzeiger
                With Frm.CboPCancel
                    .Items.Clear()
                    i = 0
                    ' Same grid and zero-as-text rule, using the DisplayParameter parameter for
                    ' the CboPCancel list.
                    Do While i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min <= Device.DevicePara(ParaNames.DisplayParameter).Max
                        If i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min) _
                                       / Device.DevicePara(ParaNames.DisplayParameter).Convert & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        i += 1
                    Loop
                End With
                'IStandbyTime
                With Frm.CboIStandbyD
                    .Items.Clear()
                    i = 0
                    ' Unlike the lists above, the standby-cycle list has no special text for zero,
                    ' so every entry is numeric with its Unit.
                    Do While i * Device.DevicePara(ParaNames.StandByCycle).VStep + Device.DevicePara(ParaNames.StandByCycle).Min <= Device.DevicePara(ParaNames.StandByCycle).Max
                        .Items.Add((i * Device.DevicePara(ParaNames.StandByCycle).VStep + Device.DevicePara(ParaNames.StandByCycle).Min) _
                                   / Device.DevicePara(ParaNames.StandByCycle).Convert & " " & Device.DevicePara(ParaNames.StandByCycle).Unit)
                        i += 1
                    Loop
                End With
            End If
            'select and write

            'Set FilterD
            Frm.CboFilterD.SelectedIndex = (Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) _
             / Device.DevicePara(ParaNames.FilterCycle).VStep
            ' The index set just above is a Double converted to Integer, so an off-grid Value
            ' rounds to the nearest entry. For example, Value 2400, Min 1000 and VStep 1000 give
            ' 1.4, which selects index 1. An index outside the list makes the assignment throw,
            ' which ends the update in the Catch block.
            Frm.CboFilterD.ForeColor = Color.Black
            'Set FilterT
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                ' The filter cycle label is written only in SM_SAFETY. The "0" format rounds it to
                ' whole hours.
                Frm.LblFilterDValue.Text = Format((Device.DevicePara(ParaNames.FilterCycle).Value / Device.DevicePara(ParaNames.FilterCycle).Convert), "0") & " h"
                Frm.LblFilterDValue.ForeColor = Color.Black
            End If
            'Set FilterAge
            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                ' In SM_DEVELOPER the filter age goes to a text box as a bare number with one
                ' decimal. In every other mode it goes to the label with an " h" suffix.
                Frm.TxtFilterAge.Text = Format((Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert), "0.0")
                Frm.TxtFilterAge.ForeColor = Color.Black
            Else
                Frm.LblFilterAgeValue.Text = Format((Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert), "0.0") & " h"
                Frm.LblFilterAgeValue.ForeColor = Color.Black
            End If
            'Set Standby
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                'Set Confirmation Level 0
                With Frm.LblStandbyValue
                    ' SM_SAFETY and SM_SERVICE write the same standby label. Every other mode,
                    ' SM_DEVELOPER included, writes TxtStandby without a unit.
                    .Text = Format((Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert), "0.0") & " h"
                    .ForeColor = Color.Black
                End With
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then
                'Set Confirmation Level 1
                Frm.LblStandbyValue.Text = Format((Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert), "0.0") & " h"
                Frm.LblStandbyValue.ForeColor = Color.Black
            Else
                'Set Confirmation Level 2
                With Frm.TxtStandby
                    .Text = Format((Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert), "0.0")
                    .ForeColor = Color.Black
                End With
            End If
            'Set BlowerRuntime
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                'Set Confirmation Level 0
                Frm.LblBlowerRValue.Text = Format((Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert), "0.0") & " h"
                ' The blower runtime follows the same three-way split as standby: the label for
                ' safety and service, and TxtBlowerR for all other modes.
                Frm.LblBlowerRValue.ForeColor = Color.Black
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then
                'Set Confirmation Level 1
                Frm.LblBlowerRValue.Text = Format((Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert), "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = Color.Black
            Else
                'Set Confirmation Level 2
                Frm.TxtBlowerR.Text = Format((Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert), "0.0")
                Frm.TxtBlowerR.ForeColor = Color.Black
            End If
            'Set Therapy
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                'Set Confirmation Level 0
                Frm.LblTherapyValue.Text = Format((Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert), "0.0") & " h"
                ' Unlike standby and blower runtime, the last therapy branch tests SM_DEVELOPER
                ' explicitly. Any mode outside the three named ones leaves both therapy controls
                ' untouched.
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then
                'Set Confirmation Level 1
                Frm.LblTherapyValue.Text = Format((Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert), "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = Color.Black
            ElseIf ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                'Set Confirmation Level 2
                Frm.TxtTherapy.Text = Format((Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert), "0.0")
                Frm.TxtTherapy.ForeColor = Color.Black
            End If
            'Set AlarmClock
            Dim tt As Date = TimeSerial(Device.DevicePara(ParaNames.AlarmClockHour).Value, Device.DevicePara(ParaNames.AlarmClockMinute).Value, 0)
            tt = DateAdd(DateInterval.Year, 1999, tt)
            Frm.DTPAlarm.Value = tt

            ' The picker's Enabled state follows the checkbox's current Checked value. This method
            ' does not set that checkbox from device data.
            If Frm.ChkActiveAlarm.Checked Then
                Frm.DTPAlarm.Enabled = True
            Else
                Frm.DTPAlarm.Enabled = False
            End If
            Frm.ChkActiveAlarm.ForeColor = Color.Black
            'Set Slumber
            Frm.CboSlumber.SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) _
                        / Device.DevicePara(ParaNames.AlarmClockSlumber).VStep
            Frm.CboSlumber.ForeColor = Color.Black
            ' The slumber combo is enabled or disabled by the same checkbox state as the alarm
            ' time picker.
            If Frm.ChkActiveAlarm.Checked Then
                Frm.CboSlumber.Enabled = True
            Else
                Frm.CboSlumber.Enabled = False
            End If
            'Set StandbyService
            If ServiceMode = eSERVICEMODE.SM_SERVICE Then
                'Set Confirmation Level 1
                Frm.LblSStandbyValue.Text = Format((Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert), "0.0") & " h"
                Frm.LblSStandbyValue.ForeColor = Color.Black
                Frm.LblSBlowerRValue.Text = Format((Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert), "0.0") & " h"
                Frm.LblSBlowerRValue.ForeColor = Color.Black
                Frm.LblIStandbyValue.Text = Format((Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert), "0.0") & " h"
                Frm.LblIStandbyValue.ForeColor = Color.Black
                Frm.LblIBlowerRValue.Text = Format((Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert), "0.0") & " h"
                Frm.LblIBlowerRValue.ForeColor = Color.Black
            Else
                'Set Confirmation Level 2
                Frm.TxtSStandby.Text = Format((Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert), "0.0")
                Frm.TxtSStandby.ForeColor = Color.Black
                Frm.TxtSBlowerR.Text = Format((Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert), "0.0")
                Frm.TxtSBlowerR.ForeColor = Color.Black

                'Set DisplayIntro
                Frm.CboDIntro.SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) _
                 / Device.DevicePara(ParaNames.DisplayIntro).VStep
                Frm.CboDIntro.ForeColor = Color.Black
                'Set DisplaySWVersion
                Frm.CboDSVersion.SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) _
                 / Device.DevicePara(ParaNames.DisplaySWVersion).VStep

                ' The ForeColor reset matches the pattern used for every control written in this
                ' method.
                Frm.CboDSVersion.ForeColor = Color.Black
                'Set DisplayTherapy
                Frm.CboDTherapy.SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) _
                 / Device.DevicePara(ParaNames.DisplayTherapy).VStep
                Frm.CboDTherapy.ForeColor = Color.Black
                'Set EEPROMStorage
                Frm.CboMC.SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) _
                 / Device.DevicePara(ParaNames.EEPROMStorage).VStep
                Frm.CboMC.ForeColor = Color.Black
                'Set Parameterzeiger
                Frm.CboPCancel.SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) _
                 / Device.DevicePara(ParaNames.DisplayParameter).VStep
                Frm.CboPCancel.ForeColor = Color.Black
                'Set IStandbyTime
                Frm.CboIStandbyD.SelectedIndex = (Device.DevicePara(ParaNames.StandByCycle).Value - Device.DevicePara(ParaNames.StandByCycle).Min) _
                 / Device.DevicePara(ParaNames.StandByCycle).VStep
                ' The standby-cycle combo selection uses the same (Value - Min) / VStep index as
                ' the other combos. The real standby time is written next to it as a text value.
                Frm.CboIStandbyD.ForeColor = Color.Black
                Frm.TxtIStandby.Text = Format((Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert), "0.0")
                Frm.TxtIStandby.ForeColor = Color.Black
                'Set IBlowerRuntime
                Frm.TxtIBlowerR.Text = Format((Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert), "0.0")
                Frm.TxtIBlowerR.ForeColor = Color.Black
                'Identity
                Frm.TxtSN.Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtSN.ForeColor = Color.Black
                Frm.TxtController.Text = Trim(Right(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtController.ForeColor = Color.Black
            End If

            'SNPNL doesn´t exist in PRISMA so it is dvice card
            If ServiceMode = eSERVICEMODE.SM_SERVICE Then
                ' Only the leading 16 characters are checked by
                ' RCIParameterDefinition.isSerialNumberValid. TxtSNPnl is filled only when that
                ' check fails; when the serial is valid, the box keeps whatever it already showed.
                Dim SerialNumberValid As Boolean = False
                Dim SerialNumberText As String = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                SerialNumberValid = RCIParameterDefinition.isSerialNumberValid(SerialNumberText)
                If SerialNumberValid = False Then
                    Frm.TxtSNPnl.Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    Frm.TxtSNPnl.ForeColor = Color.Black
                End If
            End If
        Catch ex As Exception
            ' Any exception above ends the update where it occurred. The full exception text is
            ' shown only when Debugvar is set; otherwise a short message is shown.
            If Debugvar Then
                ' ex.ToString adds the exception type and stack trace to the message, while
                ' ex.Message gives only the message text. Nothing is rethrown, so the caller sees
                ' no failure beyond the message box.
                ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " & ex.ToString, "AutoTREND")
            Else
                ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " & ex.Message, "AutoTREND")
            End If
        End Try

    End Function

#End Region

End Class
