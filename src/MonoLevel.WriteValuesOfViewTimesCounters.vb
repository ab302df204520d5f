' Fills a FrmTimesCounters window from the device parameter table DevicePara, turning stored raw
' values into hour texts, combo selections and alarm settings. On a form not yet initialized it
' first builds each cycle and slumber combo list from its parameter's Min, Max and VStep. The
' later SelectedIndex writes rely on those lists having been built from the same parameters.
' ServiceMode then decides which controls are written: cycle labels only in mode 0, the standby
' cycle combo only outside mode 0, real-time counters in modes 1 and 2, and the serial number in
' mode 1.
Option Strict Off
Option Explicit On

Imports ObdeRa.devicedef
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Text
Imports ObdeRa.basedef.Logs
Imports ObdeRa.basedef
Imports System.Runtime.InteropServices

Partial Public Class MonoLevel
    Inherits Device

    ''' <summary>
    ''' There is no As clause, so with Option Strict Off the result is Object; it returns i, which
    ''' nothing here assigns, so callers receive Nothing.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters)
        Dim i As Object = Nothing
        Dim uTime As Date
        Dim oFormat As System.Drawing.StringFormat
        Dim OK As Boolean

        Dim gPen As New System.Drawing.Pen(System.Drawing.Color.DarkGoldenrod)
        Dim gr As Graphics
        Dim x, y, xb, yb, xc As Long
        oFormat = New StringFormat

        Dim Ti As Integer
        Dim Ze As Integer
        Dim nPoint As Point
        Dim wx As Long
        Dim w As Long
        Dim pSize As Size
        Dim lPos As Integer
        Dim s As String
        Dim Wert As Long
        Dim LastX As Integer

        Try
            ' The combo lists are rebuilt only while the form reports it is not initialized; this
            ' method never sets that flag itself.
            If Not Frm.IsInitialized Then
                Frm.CboFilterD.Items.Clear()
                y = 0
                ' Entries run from Min upward in VStep steps, including Max when it is reached
                ' exactly, and each is divided by Convert for display; with Min 0, VStep 60, Max
                ' 180 and Convert 60 the list is "0 h", "1 h", "2 h", "3 h".
                Do While y * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
                    Frm.CboFilterD.Items.Add(((y * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert) & " h")
                    y = y + 1
                Loop
                Frm.CboBlowerD.Items.Clear()
                y = 0
                Do While y * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min <= DevicePara(ParaNames.BlowerCycle).Max
                    Frm.CboBlowerD.Items.Add(((y * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert) & " h")
                    y = y + 1
                Loop
                Frm.CboStandByD.Items.Clear()
                y = 0
                Do While y * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min <= DevicePara(ParaNames.StandByCycle).Max
                    Frm.CboStandByD.Items.Add(((y * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).Convert) & " h")
                    y = y + 1
                Loop
                With Frm.CboSlumber
                    .Items.Clear()
                    y = 0
                    Do While y * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
                        ' A slumber of exactly zero shows the language text DeviceLng(19) instead
                        ' of a number; other entries show the raw value with the parameter's Unit,
                        ' not divided by Convert.
                        If (y * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((y * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                        End If
                        y = y + 1
                    Loop
                End With
            End If

            Frm.CboFilterD.ForeColor = Drawing.Color.Black
            ' The index is the step count from Min, matching the order the list was built in; with
            ' Min 0, VStep 60 and Value 120 it is 2, which is "2 h". The division yields a Double
            ' that Option Strict Off converts to Integer by banker's rounding, so an off-grid
            ' value of 90 gives 1.5 and selects index 2.
            Frm.CboFilterD.SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
            ' The "0" format rounds the cycle length to whole hours; this label is written only in
            ' ServiceMode 0.
            If ServiceMode = 0 Then
                With Frm.LblFilterDValue
                    .Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                End With
            End If

            Frm.CboBlowerD.ForeColor = Drawing.Color.Black
            Frm.TxtBlowerD.ForeColor = Drawing.Color.Black
            Frm.CboBlowerD.SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
            ' The text box receives the raw stored value, not divided by Convert, unlike the
            ' entries in the combo list.
            Frm.TxtBlowerD.Text = DevicePara(ParaNames.BlowerCycle).Value
            If ServiceMode = 0 Then
                With Frm.LblBlowerDValue
                    .Text = Format(DevicePara(ParaNames.BlowerCycle).Value / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                End With
            End If

            ' Outside ServiceMode 0 the standby cycle appears only as a combo selection, with no
            ' hour label.
            If Not ServiceMode = 0 Then
                Frm.CboStandByD.ForeColor = Drawing.Color.Black
                Frm.CboStandByD.SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep
            End If

            ' Elapsed counters use one decimal, so a FilterTime of 450 with Convert 60 shows "7.5
            ' h".
            If ServiceMode = 1 Or ServiceMode = 2 Then
                With Frm.LblFilterAgeValue
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            Else
                With Frm.LblFilterAgeValue
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            End If

            If ServiceMode = 0 Then
                With Frm.LblStandbyValue
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            Else
                With Frm.LblStandbyValue
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            End If

            If ServiceMode = 0 Then
                With Frm.LblBlowerRValue
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            Else
                With Frm.LblBlowerRValue
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            End If

            If ServiceMode = 0 Then
                With Frm.LblTherapyValue
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            Else
                With Frm.LblTherapyValue
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            End If

            With Frm.ChkActiveAlarm
                .ForeColor = Drawing.Color.Black
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With
            With Frm.DTPAlarm
                .ForeColor = Drawing.Color.Black
                ' TimeSerial yields a Date in year 1, and adding 1999 years moves it to the year
                ' 2000, because the DateTimePicker rejects values before its MinDate in 1753; only
                ' the time of day carries meaning.
                uTime = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, _
                                    DevicePara(ParaNames.AlarmClockMinute).Value, 0)
                uTime = DateAdd(Microsoft.VisualBasic.DateInterval.Year, 1999, uTime)
                .Value = uTime
                ' The picker and the slumber combo are enabled only while the alarm check box is
                ' ticked, so a disabled alarm still shows its stored time.
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            With Frm.CboSlumber
                .ForeColor = Drawing.Color.Black
                .SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            ' The real-time standby and blower counters are written only in ServiceMode 1 or 2, in
            ' the same one-decimal hour format.
            If ServiceMode = 1 Or ServiceMode = 2 Then
                With Frm.LblIStandbyValue
                    .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
                With Frm.LblIBlowerRValue
                    .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                    .ForeColor = Drawing.Color.Black
                End With
            End If

            If ServiceMode = 1 Then
                OK = False
                ' Only the first 16 characters, trimmed, are checked; the text box is filled only
                ' when isSerialNumberValid returns False, so a valid number leaves TxtSNPnl as it
                ' was.
                s = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                OK = RCIParameterDefinition.isSerialNumberValid(s)
                If Not OK Then
                    Frm.TxtSNPnl.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                End If
            End If

            ' With Option Strict Off the numeric value converts to Boolean, so any nonzero value
            ' ticks the box and zero clears it.
            Frm.ChkMenuActive.Checked = DevicePara(ParaNames.MenuTypeChangeBlocked).Value
            Frm.ChkMenuActive.ForeColor = Drawing.Color.Black

        Catch ex As Exception
            ' A failure stops the filling at the step that threw, and a message is shown.
            ErrorMessage("WriteValuesOfView(FrmTimesCounters), " & ex.ToString, "AutoTREND")
        End Try

        ' Disposal follows the Try block, so the pen is also released after an exception has been
        ' caught and reported.
        gPen.Dispose()
        Return i
    End Function

End Class
