' Fills a FrmTimesCounters form with the device's time counters, cycle lengths, alarm-clock
' settings, display options and serial number, all read from the DevicePara table. On the form's
' first fill, each option combo box gets a list of values built from the parameter's Min, VStep
' and Max. Every fill then selects the entry for the current Value and writes the counters as
' hours. ServiceMode decides whether a value goes into a read-only label, usually with an " h"
' suffix, or into an editable text box without one. Each combo list is built from the same Min and
' VStep that the later SelectedIndex arithmetic uses, so the two must stay in step. Any exception
' stops the fill at that point and is reported through ErrorMessage.
Imports System.Text
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports ObdeRa.devicedef

Partial Public Class Viva2
    Inherits MonoLevel

#Region "Filling of values in forms"

    ''' <summary>
    ''' Reads only DevicePara and ServiceMode and writes only to controls of Frm. No Return
    ''' statement appears, so callers get no value back from it.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters) As Object
        ' One Try covers the whole fill, so an out-of-range index or a missing parameter leaves
        ' every control after the failing one unchanged.
        Try


            ' Lists are built only while the form reports itself as not yet initialized. Each list
            ' is cleared before it is filled, so a second build replaces the entries instead of
            ' appending duplicates.
            If Frm.IsInitialized = False Then

                ' zw counts steps, so entry number zw stands for the raw value Min + zw * VStep.
                Dim zw As Integer
                Frm.CboFilterD.Items.Clear()
                zw = 0
                ' Steps from Min up to and including Max, and VStep must be positive for the loop
                ' to end. For example, Min 100, VStep 100 and Max 500 give five entries, and entry
                ' k stands for raw value 100 + 100k.
                While (zw * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) <= DevicePara(ParaNames.FilterCycle).Max
                    ' The raw value is divided by Convert with floating division before " h" is
                    ' appended, so a Convert that does not divide it evenly shows a fraction, such
                    ' as 90 / 60 giving "1.5 h".
                    Frm.CboFilterD.Items.Add(((zw * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert) & " h")
                    zw = zw + 1
                End While


                ' The blower cycle list is built the same way as the filter cycle list, also in
                ' hours.
                Frm.CboBlowerD.Items.Clear()
                zw = 0
                While (zw * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) <= DevicePara(ParaNames.BlowerCycle).Max
                    Frm.CboBlowerD.Items.Add(((zw * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert) & " h")
                    zw = zw + 1
                End While


                'Form 4, SleepingDelay

                With Frm.CboSlumber
                    .Items.Clear()
                    zw = 0
                    While (zw * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) <= DevicePara(ParaNames.AlarmClockSlumber).Max
                        ' A step whose raw value is exactly 0 gets the text at index 19 of
                        ' PRFrmMain.DeviceLng instead of a number. Each entry keeps its position,
                        ' so the list still maps one to one onto the steps.
                        If (zw * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            ' The slumber value is shown raw, with no division by Convert,
                            ' followed by the parameter's own Unit text.
                            .Items.Add((zw * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & _
                            DevicePara(ParaNames.AlarmClockSlumber).Unit)
                        End If
                        zw = zw + 1
                    End While
                End With
                'Form 4, DisplayIntro

                With Frm.CboDIntro
                    .Items.Clear()
                    zw = 0
                    ' Unlike the slumber list, the display-intro values are divided by Convert
                    ' before the Unit text is appended, and the zero step gets the same
                    ' DeviceLng(19) text.
                    While (zw * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) <= DevicePara(ParaNames.DisplayIntro).Max
                        If (zw * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((zw * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).Convert) & " " & _
                            DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        zw = zw + 1
                    End While
                End With

                'From 4, Anzeige Softwareversion

                With Frm.CboDSVersion
                    .Items.Clear()
                    zw = 0
                    ' Same pattern for the software-version display option: zero gets the
                    ' DeviceLng(19) text, and other steps get the converted value and Unit.
                    While (zw * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) <= DevicePara(ParaNames.DisplaySWVersion).Max
                        If (zw * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((zw * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).Convert) & " " & _
                            DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        zw = zw + 1
                    End While
                End With

                'From 4, Anzeige Therapiedauer

                With Frm.CboDTherapy
                    .Items.Clear()
                    zw = 0
                    ' Same pattern for the therapy-duration display option.
                    While (zw * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) <= DevicePara(ParaNames.DisplayTherapy).Max
                        If (zw * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((zw * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).Convert) & " " & _
                            DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        zw = zw + 1
                    End While
                End With

                'From 4, Messcheck

                With Frm.CboMC
                    .Items.Clear()
                    zw = 0
                    ' The CboMC list is built from the EEPROMStorage parameter, with the same zero
                    ' handling.
                    While (zw * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) <= DevicePara(ParaNames.EEPROMStorage).Max
                        If (zw * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((zw * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).Convert) & " " & _
                            DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        zw = zw + 1
                    End While
                End With

                'From 4, Parameterabbruch


                With Frm.CboPCancel
                    .Items.Clear()
                    zw = 0
                    ' The CboPCancel list is built from the DisplayParameter parameter, with the
                    ' same zero handling.
                    While (zw * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) <= DevicePara(ParaNames.DisplayParameter).Max
                        If (zw * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((zw * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).Convert) & " " & _
                            DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        zw = zw + 1
                    End While
                End With

                'From 5, Stand. Mode, Standby cycle

                With Frm.CboIStandbyD
                    .Items.Clear()
                    zw = 0
                    ' The standby-cycle list has no zero case, so a zero step appears as "0"
                    ' followed by the Unit.
                    While (zw * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) <= DevicePara(ParaNames.StandByCycle).Max
                        .Items.Add(((zw * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).Convert) & " " & _
                            DevicePara(ParaNames.StandByCycle).Unit)
                        zw = zw + 1
                    End While
                End With


            End If

            ' Maps Value back to its list position. The Double result is implicitly converted to
            ' Integer, and VB rounds half to even. With Value 300, Min 100 and VStep 100 the index
            ' is 2, which selects the third entry. A Value outside Min..Max gives an index that
            ' SelectedIndex rejects with an exception, which ends the fill.
            Frm.CboFilterD.SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
            ' Each control this method writes is set to black text, replacing whatever colour it
            ' had before.
            Frm.CboFilterD.ForeColor = Color.Black
            If ServiceMode = ServiceModes.Factory Then
                ' Factory mode also shows the cycle as a label, formatted "0" and so rounded to
                ' whole hours.
                Frm.LblFilterDValue.Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                Frm.LblFilterDValue.ForeColor = COLOR.Black
            End If

            Frm.CboBlowerD.SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
            Frm.CboBlowerD.ForeColor = Color.Black
            If ServiceMode = ServiceModes.Factory Then
                Frm.LblBlowerDValue.Text = Format(DevicePara(ParaNames.BlowerCycle).Value / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                Frm.LblBlowerDValue.ForeColor = COLOR.Black
            End If

            ' Only Manufacturer mode can edit the filter age. Every other mode sees it in a label
            ' with one decimal and " h".
            If ServiceMode = ServiceModes.Manufacturer Then
                Frm.TxtFilterAge.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0")
                Frm.TxtFilterAge.ForeColor = COLOR.Black
            Else
                Frm.LblFilterAgeValue.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                Frm.LblFilterAgeValue.ForeColor = COLOR.Black
            End If

            ' Standby time is a label in Factory and Service modes. Any other mode, Manufacturer
            ' included, gets the editable text box.
            If ServiceMode = ServiceModes.Factory Then
                With Frm.LblStandbyValue
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = COLOR.Black
                End With
            Else
                If ServiceMode = ServiceModes.Service Then
                    Frm.LblStandbyValue.Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    Frm.LblStandbyValue.ForeColor = COLOR.Black
                Else
                    With Frm.TxtStandby
                        .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0")
                        .ForeColor = COLOR.Black
                    End With
                End If
            End If

            ' Blower run time follows the same rule: a label in Factory and Service modes, and a
            ' text box otherwise.
            If ServiceMode = ServiceModes.Factory Then
                Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                Frm.LblBlowerRValue.ForeColor = COLOR.Black
            Else
                If ServiceMode = ServiceModes.Service Then
                    Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    Frm.LblBlowerRValue.ForeColor = COLOR.Black
                Else
                    Frm.TxtBlowerR.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                    Frm.TxtBlowerR.ForeColor = COLOR.Black
                End If
            End If

            ' Therapy time is written only in Factory, Service and Manufacturer modes. In any
            ' other mode the control keeps its previous content.
            If ServiceMode = ServiceModes.Factory Then
                Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                Frm.LblTherapyValue.ForeColor = COLOR.Black
            Else
                If ServiceMode = ServiceModes.Service Then
                    Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    Frm.LblTherapyValue.ForeColor = COLOR.Black
                Else
                    If ServiceMode = ServiceModes.Manufacturer Then
                        Frm.TxtTherapy.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                        Frm.TxtTherapy.ForeColor = COLOR.Black
                    End If
                End If
            End If


            'Form 4, Alarm clock status

            With Frm.ChkActiveAlarm
                ' Any nonzero state counts as active.
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
                .ForeColor = Color.Black
            End With

            Dim DT As System.DateTime



            'Form 4, Beginn, Stunde und Minute werden ausgewertet
            DT = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0)
            ' TimeSerial gives only a time of day on the earliest date DateTime allows, which is
            ' below the DateTimePicker's minimum date. Shifting the date part forward by 1999
            ' years keeps the hour and minute and lets DTPAlarm accept the value.
            DT = DateAdd(DateInterval.Year, 1999, DT)

            Frm.DTPAlarm.Value = DT

            ' The alarm time can be changed only while the alarm checkbox is ticked. The slumber
            ' combo below follows the same checkbox.
            If Frm.ChkActiveAlarm.Checked = True Then
                Frm.DTPAlarm.Enabled = True
            Else
                Frm.DTPAlarm.Enabled = False
            End If
            Frm.ChkActiveAlarm.ForeColor = Color.Black


            'Form 4, SleepingDelay

            Frm.CboSlumber.SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / _
            DevicePara(ParaNames.AlarmClockSlumber).VStep
            ' The slumber index uses the same (Value - Min) / VStep mapping as the cycle lists
            ' above.
            Frm.CboSlumber.ForeColor = Color.Black
            If Frm.ChkActiveAlarm.Checked = True Then
                Frm.CboSlumber.Enabled = True
            Else
                Frm.CboSlumber.Enabled = False
            End If


            ' Service mode shows the service and real-time counters as read-only labels. All other
            ' modes get editable text boxes, and only they have the display-option combos
            ' selected, even though those lists are built in every mode.
            If ServiceMode = ServiceModes.Service Then
                Frm.LblSStandbyValue.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
                Frm.LblSStandbyValue.ForeColor = COLOR.Black
                Frm.LblSBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
                Frm.LblSBlowerRValue.ForeColor = COLOR.Black
                Frm.LblIStandbyValue.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                Frm.LblIStandbyValue.ForeColor = COLOR.Black
                Frm.LblIBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                Frm.LblIBlowerRValue.ForeColor = COLOR.Black
            Else
                ' Service-time counters are written without the " h" suffix because they sit in
                ' editable text boxes.
                Frm.TxtSStandby.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
                Frm.TxtSStandby.ForeColor = COLOR.Black
                Frm.TxtSBlowerR.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
                Frm.TxtSBlowerR.ForeColor = COLOR.Black

                'Form 4, Anzeige Einschaltmeldungen
                Frm.CboDIntro.SelectedIndex = (DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / _
                DevicePara(ParaNames.DisplayIntro).VStep
                Frm.CboDIntro.ForeColor = Color.Black

                'Form 4, Anzeige Softwareversion
                Frm.CboDSVersion.SelectedIndex = (DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / _
                DevicePara(ParaNames.DisplaySWVersion).VStep
                Frm.CboDSVersion.ForeColor = Color.Black

                'Form 4, Anzeige Therapiedauer
                Frm.CboDTherapy.SelectedIndex = (DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / _
                DevicePara(ParaNames.DisplayTherapy).VStep
                Frm.CboDTherapy.ForeColor = Color.Black

                'Form 4, Messchekstorage
                Frm.CboMC.SelectedIndex = (DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / _
                DevicePara(ParaNames.EEPROMStorage).VStep
                Frm.CboMC.ForeColor = Color.Black

                'Form 4, Parameter cancel
                Frm.CboPCancel.SelectedIndex = (DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / _
                DevicePara(ParaNames.DisplayParameter).VStep
                Frm.CboPCancel.ForeColor = Color.Black

                ' The standby-cycle index is set only outside Service mode, using the same mapping
                ' as the other combos.
                Frm.CboIStandbyD.SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / _
                DevicePara(ParaNames.StandByCycle).VStep
                Frm.CboIStandbyD.ForeColor = Color.Black

                ' Real-time counters use one decimal place, like the other hour counters.
                Frm.TxtIStandby.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                Frm.TxtIStandby.ForeColor = Color.Black
                Frm.TxtIBlowerR.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                Frm.TxtIBlowerR.ForeColor = Color.Black
                ' SerialNumber holds two 16-character fields: the first 16 characters give TxtSN
                ' and the last 16 give TxtController. A 32-character value splits in half. A
                ' 20-character value gives characters 1–16 and 5–20, so the two overlap. Anything
                ' up to 16 characters appears whole in both.
                Frm.TxtSN.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtSN.ForeColor = Color.Black
                Frm.TxtController.Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))
                Frm.TxtController.ForeColor = Color.Black

            End If
            ' Definieren der Serialnummer anhand des Serialnumberstausdruchs
            If (ServiceMode = ServiceModes.Service) Then
                ' In Service mode the first 16 characters, trimmed, are checked by
                ' RCIParameterDefinition.isSerialNumberValid.
                Dim isSerialOK As Boolean = False
                Dim SerialNumberText As String = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                isSerialOK = RCIParameterDefinition.isSerialNumberValid(SerialNumberText)
                ' TxtSNPnl is written only when that check fails. When it passes, the panel keeps
                ' whatever text it already had.
                If (isSerialOK = False) Then
                    Frm.TxtSNPnl.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                    Frm.TxtSNPnl.ForeColor = Color.Black
                End If
            End If

        Catch ex As Exception
            ' Any failure stops the filling at the step that threw, and a message is shown.
            ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " & ex.ToString, "AutoTREND")
        End Try
    End Function
#End Region

End Class
