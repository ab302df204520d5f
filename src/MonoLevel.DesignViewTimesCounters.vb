' Lays out the times-and-counters service form for this device and fills it with the device's
' current parameter values. The framed panels are built in a fixed order: the counters panel on
' the left, then the date/time panel and the alarm panel stacked in the right column, then a
' button bar. In ServiceMode 0 only the button bar follows. In other modes an internal-counters
' panel comes first, and mode 1 also adds the menu and serial panels. The counters panel's height
' and the row height PH2 worked out there are reused by every later panel, so that section must
' run first. ServiceMode 0 shows read-only values, while other modes expose edit controls and
' delete buttons.
Option Strict Off
Option Explicit On

Imports ObdeRa.common

Partial Public Class MonoLevel
    Inherits Device


    ''' <summary>
    ''' Every size is taken from Frm.Width and Frm.Height at call time, and the combo boxes are
    ''' cleared before they are refilled, so a second call lays the form out again from scratch. No
    ''' return value is assigned, so callers get Nothing; success is signalled by Frm.IsInitialized
    ''' being set at the very end.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters)

        Dim Pen1 As Pen
        ' These and the spacing variables below are Long, so with Option Strict Off each
        ' fractional product is rounded when stored, halves going to the even number: rp = 0.054 *
        ' 600 = 32.4 is stored as 32, and 0.015 * 240 = 3.6 as 4.
        Dim i, rp, PW, PH As Long
        Dim FormatX As StringFormat
        Dim VSpace As Long
        Dim HSpace As Long
        Dim PW2 As Long
        Dim PH2 As Long
        ' Holds the alarm time built from the device's hour and minute parameters before it is
        ' handed to DTPAlarm.
        Dim BasevalueAlarmHour As Date

        ' Pen1 and FormatX are created before the Try so the Finally block always has both objects
        ' to dispose, even when the layout fails early.
        Pen1 = New Pen(Color.DarkGoldenrod)

        FormatX = New StringFormat

        Try

            FormatX.FormatFlags = StringFormatFlags.DisplayFormatControl

            ' Fonts and Brush are class-level fields, not locals; the previous brush is disposed
            ' before a new one is assigned so repeated calls do not pile up undisposed GDI
            ' brushes.
            Fonts = FontNormal
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' All offsets below are fractions of these two form dimensions or of the counters
            ' panel derived from them, so the whole layout scales with the form size.
            PW = Frm.Width
            PH = Frm.Height

            ' -----------------------------------------------------
            ' Counters
            ' -----------------------------------------------------

            'add counters
            With Frm.PnlCounter
                ' The counters panel takes 0.45 of the form width, 0.04 in from the left. Modes 1
                ' and 2 have seven rows and get 0.45 of the height; the six rows of mode 0 fit in
                ' 0.4. With PH = 600 that is 270 or 240.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = PW * 0.45
                If ServiceMode = 2 Or ServiceMode = 1 Then
                    .Height = PH * 0.45
                Else
                    .Height = PH * 0.4
                End If
                .Top = PH * 0.03
                .Left = PW * 0.04
                .Parent = Frm
            End With

            With Frm.LblCounter
                ' ColorTranslator.FromOle turns the OLE colour constants used throughout into .NET
                ' Color values; the caption uses the main form's background so it blends with the
                ' frame.
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(0)
                .Left = 0.0282 * PW
                .Top = 0.00675 * PH
            End With

            ' Row geometry for the counters panel: VSpace is the gap between rows, HSpace the left
            ' inset, rp the running Top of the next row (starting below the caption) and PW2 the
            ' row width. With PH 600 in mode 0, the panel is 240 high, VSpace is 4 and rp starts
            ' at 32.
            VSpace = 0.015 * Frm.PnlCounter.Height
            HSpace = 0.02 * Frm.PnlCounter.Width
            rp = 0.054 * PH
            PW2 = 0.96 * Frm.PnlCounter.Width

            ' PH2 shares out what is left after the caption offset and the gaps. In mode 0 there
            ' are six rows and seven gaps, so with the numbers above PH2 = (240 - 28 - 32) / 6 =
            ' 30; only five gaps fall between rows, so two remain as a bottom margin. Modes 1 and
            ' 2 add the standby-cycle row, hence 7 rows and 8 gaps.
            If ServiceMode = 1 Or ServiceMode = 2 Then
                PH2 = (Frm.PnlCounter.Height - 8 * VSpace - rp) / 7
            Else
                PH2 = (Frm.PnlCounter.Height - 7 * VSpace - rp) / 6
            End If

            ' Each counter row is a coloured strip placed at the running rp; its caption, value
            ' and input controls are centred vertically in the PH2-high strip by (PH2 - .Height) /
            ' 2.
            With Frm.PnlFilterD
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblFilterD
                .AutoSize = True
                ' AutoSize and Text are set before Top because Top reads .Height, which only fits
                ' the caption once AutoSize is on and the text is in place.
                .Text = PRFrmMain.ServiceLng(1) & " (" & PRFrmMain.ServiceLng(39) & ")"
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Filter
            With Frm.CboFilterD
                .ForeColor = Color.Black
                .Items.Clear()
                i = 0
                ' One item is added per step from Min to Max inclusive, each shown as (Min + i *
                ' VStep) / Convert followed by " h". With Min 0, VStep 10, Max 50 and Convert 1
                ' this gives "0 h" to "50 h", six items. The loop only ends if VStep is positive.
                Do While (i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) <= DevicePara(ParaNames.FilterCycle).Max
                    .Items.Add(((i * DevicePara(ParaNames.FilterCycle).VStep) + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
                    i = i + 1
                Loop
                ' The stored Value is mapped back to its item index, so Value 30 with Min 0 and
                ' VStep 10 selects index 3. A Value off the step grid gives a fraction that is
                ' rounded to the nearest index. A Value outside Min..Max makes SelectedIndex
                ' throw, which jumps to the Catch and skips the rest of the layout.
                .SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
            End With

            ' Mode 0 shows the filter cycle only as a read-only label; other modes hide that label
            ' and show the combo box instead. The combo is filled and given a selection in every
            ' mode.
            If ServiceMode = 0 Then
                With Frm.LblFilterDValue
                    .Visible = True
                    .AutoSize = True
                    ' Format with "0" rounds the converted value to whole hours. Text is set
                    ' before Left because the label is right-aligned on 0.75 of the row width:
                    ' Left is that point minus the label's own auto-sized Width.
                    .Text = Format((DevicePara(ParaNames.FilterCycle).Value) / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                    .Left = 0.75 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                Frm.CboFilterD.Visible = False

            Else
                Frm.LblFilterDValue.Visible = False

                With Frm.CboFilterD
                    .Visible = True
                    ' The combo box spans 0.65 to 0.95 of the row width, the same slot the delete
                    ' buttons use in the other rows.
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                    .ForeColor = Color.Black
                End With
            End If

            'Betriebsstunden Venitlator
            rp = rp + PH2 + VSpace

            ' rp has just moved down by one row height plus one gap. Every row that is shown must
            ' advance it this way, and a row that is skipped must not, as the standby-cycle block
            ' below shows.
            With Frm.PnlBlowerD
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.CboBlowerD
                .ForeColor = Color.Black
            End With
            With Frm.TxtBlowerD
                .ForeColor = Color.Black
            End With

            With Frm.CboBlowerD
                'Fan operating hours
                .Items.Clear()
                i = 0
                Do While (i * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) <= DevicePara(ParaNames.BlowerCycle).Max
                    .Items.Add(((i * DevicePara(ParaNames.BlowerCycle).VStep) + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert & " h")
                    i = i + 1
                Loop
                .SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
            End With

            ' The text box receives the parameter Value as stored, without the division by Convert
            ' that the label and the combo items apply.
            Frm.TxtBlowerD.Text = DevicePara(ParaNames.BlowerCycle).Value

            ' In mode 0 the blower cycle is a read-only label and both input controls are hidden.
            ' In other modes the text box becomes the visible input, while the combo box is still
            ' sized and placed but left hidden.
            If ServiceMode = 0 Then
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) & " (" & PRFrmMain.ServiceLng(40) & ")"
                    .Left = 0.02 * PW2
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                Frm.LblBlowerDS.Visible = False
                With Frm.LblBlowerDValue
                    .Visible = True
                    .AutoSize = True
                    .Text = Format((DevicePara(ParaNames.BlowerCycle).Value) / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                    .Left = 0.75 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                Frm.TxtBlowerD.Visible = False
                Frm.CboBlowerD.Visible = False

            Else
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) & " (" & PRFrmMain.ServiceLng(40) & ")"
                    .Left = 0.02 * PW2
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblBlowerDS
                    .Visible = False
                End With

                Frm.LblBlowerDValue.Visible = False

                ' The combo is positioned although hidden, so it lines up with the text box in the
                ' same 0.65 to 0.95 slot if it is shown elsewhere.
                With Frm.CboBlowerD
                    .Visible = False
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                End With

                With Frm.TxtBlowerD
                    .Visible = True
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                End With
            End If

            'Standby time
            If ServiceMode <> 0 Then
                ' The standby-cycle row exists only outside mode 0, and rp advances only inside
                ' this branch. In mode 0 the next rows therefore move up by one step, matching the
                ' six-row split used for PH2.
                rp = rp + PH2 + VSpace

                With Frm.PnlStandByD
                    .Left = HSpace
                    .Top = rp
                    .Width = PW2
                    .Height = PH2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)

                    .Visible = True
                End With

                With Frm.CboStandByD
                    .ForeColor = Color.Black
                    'StandBy
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) <= DevicePara(ParaNames.StandByCycle).Max
                        .Items.Add(((i * DevicePara(ParaNames.StandByCycle).VStep) + DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).Convert & " h")
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep
                End With

                With Frm.LblStandByD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(28) & " (" & PRFrmMain.ServiceLng(40) & ")"
                    .Left = 0.02 * PW2
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With


                With Frm.CboStandByD
                    .Visible = True
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                End With

            Else
                ' In mode 0 only the row panel is hidden here; its combo box and label are neither
                ' filled nor positioned in that case.
                Frm.PnlStandByD.Visible = False
            End If

            rp = rp + PH2 + VSpace
            With Frm.PnlFilterAge
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' The filter-age row always shows its elapsed time as a label; TxtFilterAge is hidden
            ' in both branches below.
            With Frm.LblFilterAge
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(3)
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' In modes 1 and 2 the value label moves left to end at 0.45 of the row, freeing 0.65
            ' to 0.95 for the delete button. The button's height is 80% of the row and it is
            ' centred the same way as the labels. Format "0.0" keeps one decimal place of hours.
            If ServiceMode = 1 Or ServiceMode = 2 Then
                With Frm.TxtFilterAge
                    .Visible = False
                End With
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = Format((DevicePara(ParaNames.FilterTime).Value) / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .Left = 0.45 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True
                    .Height = PH2 * 0.8
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With

            Else
                With Frm.TxtFilterAge
                    .Visible = False
                End With
                ' In any other mode the value sits at the 0.75 right edge used by the read-only
                ' rows, and the delete button is hidden.
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = Format((DevicePara(ParaNames.FilterTime).Value) / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .Left = 0.75 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = False
                End With
            End If


            'Standby

            rp = rp + PH2 + VSpace
            ' The standby-time row follows the same pattern, but here the test is ServiceMode = 0,
            ' so every nonzero mode gets the delete button and the shifted value label.
            With Frm.PnlStandby
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblStandby
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(4)
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            If ServiceMode = 0 Then
                With Frm.TxtStandby
                    .Visible = False
                End With
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Text = Format((DevicePara(ParaNames.StandByTime).Value) / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.75 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = False
                End With
            Else
                With Frm.TxtStandby
                    .Visible = False
                End With
                ' Visible is set explicitly here because this label may have been hidden by other
                ' code; the mode 0 branch leaves its visibility as it is.
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format((DevicePara(ParaNames.StandByTime).Value) / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.45 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = PH2 * 0.8
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            'Ventilator
            rp = rp + PH2 + VSpace
            ' The blower-runtime row repeats the standby-time layout: read-only at 0.75 in mode 0,
            ' and value at 0.45 with a delete button at 0.65 otherwise.
            With Frm.PnlBlowerR
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblBlowerR
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(5)
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            If ServiceMode = 0 Then
                With Frm.TxtBlowerR
                    .Visible = False
                End With
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Text = Format((DevicePara(ParaNames.BlowerTime).Value) / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.75 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = False
                End With
            Else
                With Frm.TxtBlowerR
                    .Visible = False
                End With
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format((DevicePara(ParaNames.BlowerTime).Value) / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.45 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = PH2 * 0.8
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            'Therapy
            rp = rp + PH2 + VSpace
            ' Therapy time is the last row of the counters panel. Its bottom edge leaves the two
            ' spare VSpace gaps from the PH2 calculation as margin.
            With Frm.PnlTherapy
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblTherapy
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(6)
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            If ServiceMode = 0 Then
                With Frm.TxtTherapy
                    .Visible = False
                End With
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Text = Format((DevicePara(ParaNames.TherapyTime).Value) / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.75 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = False
                End With
            Else
                With Frm.TxtTherapy
                    .Visible = False
                End With
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format((DevicePara(ParaNames.TherapyTime).Value) / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.45 * PW2 - .Width
                    .Top = (PH2 - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = PH2 * 0.8
                    .Width = PW2 * 0.3
                    .Left = 0.65 * PW2
                    .Top = (PH2 - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            ' -----------------------------------------------------
            ' DTA
            ' -----------------------------------------------------
            'add dta
            With Frm.PnlDTA
                ' The DTA panel sits in the right column at 0.52 of the width, level with the
                ' counters panel top. Its height is the counters height minus four rows and five
                ' gaps in mode 0 (240 - 120 - 20 = 100), or minus five rows and six gaps
                ' otherwise, which leaves room for its two rows.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = PW * 0.45
                If ServiceMode = 0 Then
                    .Height = Frm.PnlCounter.Height - 4 * PH2 - 5 * VSpace
                Else
                    .Height = Frm.PnlCounter.Height - 5 * PH2 - 6 * VSpace
                End If
                .Top = PH * 0.03
                .Left = PW * 0.52
                .Parent = Frm
            End With

            With Frm.LblDTA
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(32)
                .Left = 0.0282 * PW
                .Top = 0.00675 * PH
            End With

            ' The spacing variables are recomputed for this panel. VSpace still comes from the
            ' counters panel and PH2 is not recomputed, so these rows match the counter rows in
            ' height and gap. HSpace and PW2 follow the DTA width, which equals the counters width
            ' because both are 0.45 of PW.
            VSpace = 0.015 * Frm.PnlCounter.Height
            HSpace = 0.02 * Frm.PnlDTA.Width
            rp = 0.054 * PH
            PW2 = 0.96 * Frm.PnlDTA.Width

            'Date
            With Frm.PnlDate
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblDate
                .AutoSize = True
                .Text = PRFrmMain.NightLng(2)
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The date picker spans 0.25 to 0.45 of the row. The time caption starts at 0.52 and
            ' the time picker, given the same width, starts at 0.75.
            With Frm.m_DatePicker
                .Width = 0.2 * PW2
                .Left = 0.25 * PW2
                .Top = (PH2 - .Height) / 2
            End With

            With Frm.LblTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = 0.52 * PW2
                .Top = (PH2 - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.m_TimePicker
                .Width = Frm.m_DatePicker.Width
                .Left = 0.75 * PW2
                .Top = (PH2 - .Height) / 2
            End With

            rp = rp + PH2 + VSpace
            ' The second row uses the background colour rather than the panel colour, so it reads
            ' as a plain strip holding only the button that sends the PC time, which fills its
            ' right half.
            With Frm.PnlTime
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End With

            With Frm.BtnSendPCTime
                .Height = PH2 * 0.8
                .Width = PW2 * 0.5
                .Left = PW2 * 0.5
                .Top = (PH2 - .Height) / 2
                .BackColor = PRFrmMain.BackColor
                .Text = PRFrmMain.ServiceLng(50)
            End With


            ' -----------------------------------------------------
            ' Alarm
            ' -----------------------------------------------------
            With Frm.PnlAlarm
                .BorderStyle = BorderStyle.Fixed3D
                .Width = PW * 0.45

                ' The alarm panel is the counters height minus four rows and four gaps: 240 - 120
                ' - 16 = 104 in the mode 0 example. Its Top puts its bottom edge level with the
                ' counters panel bottom, 18 + 240 - 104 = 154, so .Height must be set before .Top
                ' is computed.
                .Height = Frm.PnlCounter.Height - 4 * PH2 - 4 * VSpace
                .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
                .Left = PW * 0.52
                .Parent = Frm
            End With

            With Frm.LblAlarm
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(48)
                .Left = 0.0282 * PW
                .Top = 0.00675 * PH
            End With

            ' Same spacing as the DTA panel, so the alarm rows line up in size with the rows above
            ' them.
            VSpace = 0.015 * Frm.PnlCounter.Height
            HSpace = 0.02 * Frm.PnlDTA.Width
            rp = 0.054 * PH
            PW2 = 0.96 * Frm.PnlDTA.Width

            With Frm.PnlActiveAlarm
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.ChkActiveAlarm
                Dim lblVar As String
                ' Unlike the other captions, this one is fetched through
                ' ResourceTools.getResourceString, with index 34 and an English text passed
                ' alongside.
                lblVar = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
                .Text = lblVar
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2
                .Width = 0.8 * PW2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .ForeColor = Color.Black
                ' Any nonzero AlarmClockState counts as active. Checked is set here, before the
                ' following controls read it to pick their colour and Enabled state, so this block
                ' must stay ahead of them.
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With

            rp = rp + PH2 + VSpace
            With Frm.PnlAlarmPara
                .Left = HSpace
                .Top = rp
                .Width = PW2
                .Height = PH2
                ' When the alarm is off, the parameter row and its captions take the background
                ' colour, while the pickers below are disabled, so the whole row reads as
                ' inactive.
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With

            With Frm.LblAlarmTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = 0.02 * PW2
                .Top = (PH2 - .Height) / 2

                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With

            With Frm.DTPAlarm
                .Width = PW2 * 0.2
                .Left = 0.25 * PW2
                .Top = (PH2 - .Height) / 2
                .ForeColor = Color.Black
                i = 0
                'hoffentlich mit 12 Stunden Format (nicht eindeutig)
                BasevalueAlarmHour = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0)

                'das Jahr bereinigen
                BasevalueAlarmHour = DateAdd(DateInterval.Year, 1999, BasevalueAlarmHour)
                ' TimeSerial yields the hour and minute on 1 January of year 1. Adding 1999 years
                ' moves that to 1 January 2000 with the same time, which lies inside the range a
                ' DateTimePicker accepts (its MinDate is in 1753), so assigning Value does not
                ' throw. Only the time part is meaningful.
                .Value = BasevalueAlarmHour

                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            With Frm.LblSlumber
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(37)
                .Left = 0.52 * PW2
                .Top = (PH2 - .Height) / 2

                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With

            With Frm.CboSlumber
                .Width = PW2 * 0.2
                .Left = 0.75 * PW2
                .Top = (PH2 - .Height) / 2
                .ForeColor = Color.Black
                .Items.Clear()
                i = 0
                ' Snooze items show the raw step value and the parameter's Unit, with no Convert
                ' scaling, and a step value of 0 is shown as the text DeviceLng(19) instead of a
                ' number. With Min 0, VStep 5 and Max 15 the items are DeviceLng(19), then "5 ",
                ' "10 " and "15 ", each followed by Unit.
                Do While (i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) <= DevicePara(ParaNames.AlarmClockSlumber).Max
                    'DevicePara(ParaNames.AlarmClockSlumber).Convert kommt nicht vor
                    If (i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                        .Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        .Items.Add((i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    i = i + 1
                Loop
                ' Same index mapping as the counter combos; when Min is 0, a stored 0 selects the
                ' DeviceLng(19) entry at index 0.
                .SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep


                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With


            'Layout Parameter
            If ServiceMode = 0 Then
                'change Layout Counters...............................
                Frm.PnlSCounter.Visible = False
                'internal
                Frm.PnlInternal.Visible = False
                ' The mode 0 layout hides the internal, serial-number and menu panels and places
                ' the button bar 0.03 PH below the counters panel bottom, spanning 0.93 of the
                ' width and 0.1 of the height.
                Frm.PnlSNSerivce.Visible = False
                Frm.PnlMenu.Visible = False
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = PW * 0.93
                    .Height = PH * 0.1
                    .Top = PH * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                    .Left = PW * 0.04
                    .Parent = Frm
                End With

                ' Only Send and Reset are shown. At 0.2 wide each, placed at 0.2 and 0.6 of the
                ' bar, they sit symmetrically with 0.2 margins on both sides.
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False

                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(33)
                    .Left = 0.2 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(7)
                    .Left = 0.6 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            Else
                'change Layout Counters...............................
                'Internal
                Frm.PnlInternal.Visible = True
                ' Outside mode 0 the internal panel starts 0.03 PH below the counters panel. PH2
                ' is read back from PnlFilterD, and PW2, HSpace and VSpace come from the counters
                ' panel again, so the internal rows match the counter rows.
                rp = PH * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                VSpace = 0.015 * Frm.PnlCounter.Height
                HSpace = 0.02 * Frm.PnlCounter.Width
                PH2 = Frm.PnlFilterD.Height
                PW2 = 0.96 * Frm.PnlCounter.Width
                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = 0.93 * PW
                    .Left = 0.04 * PW
                    .Top = rp
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(22)
                    .Left = 0.0282 * PW
                    .Top = 0.00675 * PH
                End With

                ' The internal panel's other sub-panels are hidden; only the standby and blower
                ' real-time rows are shown, side by side on a single line.
                Frm.PnlDIntro.Visible = False
                Frm.PnlDSVersion.Visible = False
                Frm.PnlDTherapy.Visible = False
                Frm.PnlMC.Visible = False
                Frm.PnlPCancel.Visible = False
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = False

                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True


                If ServiceMode = 1 Then
                    ' rp restarts at 0.054 * PH, now as an offset inside the internal panel
                    ' instead of the form.
                    rp = 0.054 * PH
                    With Frm.PnlIStandby
                        .Left = HSpace
                        .Top = rp
                        .Width = PW2
                        .Height = PH2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandby
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(4)
                        .Left = 0.02 * PW2
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandbyValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format((DevicePara(ParaNames.StandByRealTime).Value) / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                        .Left = 0.75 * PW2 - .Width
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    With Frm.TxtIStandby
                        .Visible = False
                    End With

                    With Frm.BtnIStandby
                        .Visible = False
                    End With

                    With Frm.PnlIBlowerR
                        .Width = PW2
                        .Height = PH2


                        ' In mode 1 both rows are a full PW2 wide, and the blower row is aligned
                        ' to the internal panel's right edge with the same inset. With PW 800 the
                        ' panel is 744 wide, PW2 is 346 and HSpace is 7, so Left = 744 - 7 - 346 =
                        ' 391.
                        .Left = Frm.PnlInternal.Width - HSpace - PW2
                        .Top = rp
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerR
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(5)
                        .Left = 0.02 * PW2
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerRValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format((DevicePara(ParaNames.BlowerRealTime).Value) / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                        .Left = 0.75 * PW2 - .Width
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    With Frm.TxtIBlowerR
                        .Visible = False
                    End With

                    With Frm.BtnIBlowerR
                        .Visible = False
                    End With
                    Frm.BtnSCDelete.Visible = False

                    ' The internal panel's height is the bottom of the blower row plus two gaps,
                    ' so it can only be set after that row has been placed.
                    Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * VSpace
                Else
                    rp = 0.054 * PH
                    With Frm.PnlIStandby
                        .Left = HSpace
                        .Top = rp
                        ' In mode 2 both rows shrink to 0.7 of PW2 so that a delete button fits on
                        ' the same line, and the value labels move to 0.55 to suit the narrower
                        ' rows.
                        .Width = PW2 * 0.7
                        .Height = PH2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandby
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(4)
                        .Left = 0.02 * PW2
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandbyValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format((DevicePara(ParaNames.StandByRealTime).Value) / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                        .Left = 0.55 * PW2 - .Width
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    With Frm.TxtIStandby
                        .Visible = False
                    End With

                    With Frm.BtnIStandby
                        .Visible = False
                    End With

                    With Frm.PnlIBlowerR
                        .Width = PW2 * 0.7
                        .Height = PH2
                        ' Left leaves 0.5 * PW2 to the right of the row: 0.2 * PW2 as a gap and
                        ' the rest for the delete button. With the PW 800 numbers, Left = 744 - 7
                        ' - 415.2, stored as 322, and the row ends at 322 + 242 = 564.
                        .Left = Frm.PnlInternal.Width - HSpace - 1.2 * PW2
                        .Top = rp
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerR
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(5)
                        .Left = 0.02 * PW2
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerRValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format((DevicePara(ParaNames.BlowerRealTime).Value) / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                        .Left = 0.55 * PW2 - .Width
                        .Top = (PH2 - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    With Frm.TxtIBlowerR
                        .Visible = False
                    End With

                    With Frm.BtnIBlowerR
                        .Visible = False
                    End With

                    Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * VSpace

                    'delete Button
                    With Frm.BtnSCDelete
                        .Text = PRFrmMain.ServiceLng(44)
                        .Height = PH2 * 0.8
                        ' The button starts 0.2 * PW2 past the blower row and stretches to 0.07 *
                        ' PW2 short of the panel edge: Left = 564 + 69.2, stored as 633, and Width
                        ' = 744 - 633 - 24.2, stored as 87. Adding rp to its Top centres it on the
                        ' rows, in coordinates of PnlInternal, which becomes its parent below.
                        .Left = Frm.PnlIBlowerR.Left + Frm.PnlIBlowerR.Width + 0.2 * PW2
                        .Width = Frm.PnlInternal.Width - .Left - 0.07 * PW2
                        .Top = rp + ((PH2 - .Height) / 2)

                        .BackColor = PRFrmMain.BackColor
                        .Visible = True
                        .Parent = Frm.PnlInternal
                    End With
                End If


                If ServiceMode = 1 Then
                    ' Mode 1 passes the current form size, the next free Top below the internal
                    ' panel and the row sizes to the form's menu and serial-panel layout helpers.
                    ' The button bar is then placed 0.03 PH below PnlMenu, using PnlMenu's bounds
                    ' as they stand after those two calls.
                    rp = Frm.PnlInternal.Height + Frm.PnlInternal.Top + 0.03 * PH
                    Call Frm.layoutMenuActive(PW, PH, rp, PW2, PH2)
                    Call Frm.layoutSerialPanel(PW, PH, rp, PW2, PH2)

                    rp = Frm.PnlMenu.Height + Frm.PnlMenu.Top + 0.03 * PH
                    With Frm.PnlButtons
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = PW * 0.93
                        .Height = PH * 0.1
                        .Top = rp
                        .Left = PW * 0.04
                        .Parent = Frm
                    End With

                    ' Send and Reset are placed at 0.1 and 0.4 of the bar. BtnADU is hidden here,
                    ' yet its size, caption and position at 0.7 are still set below.
                    Frm.BtnSend.Visible = True
                    Frm.BtnReset.Visible = True
                    Frm.BtnADU.Visible = False
                    Frm.BtnEndcheck.Visible = False

                    With Frm.BtnSend
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(33)
                        .Left = 0.1 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnReset
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(7)
                        .Left = 0.4 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnADU
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(10)
                        .Left = 0.7 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                Else
                    ' Mode 2 hides the menu and serial-number panels and puts the button bar 0.04
                    ' PH below the internal panel.
                    Frm.PnlSNSerivce.Visible = False
                    Frm.PnlMenu.Visible = False
                    With Frm.PnlButtons
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = PW * 0.93
                        .Height = PH * 0.1
                        .Top = PH * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                        .Left = PW * 0.04
                        .Parent = Frm
                    End With

                    ' All four buttons are shown, 0.2 wide each at 0.04, 0.28, 0.52 and 0.76 of
                    ' the bar, which leaves equal 0.04 gaps and ends at 0.96.
                    Frm.BtnSend.Visible = True
                    Frm.BtnReset.Visible = True
                    Frm.BtnADU.Visible = False
                    Frm.BtnEndcheck.Visible = True

                    With Frm.BtnSend
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(33)
                        .Left = 0.04 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnReset
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(7)
                        .Left = 0.28 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnADU
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(10)
                        .Left = 0.52 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnEndcheck
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(47)
                        .Left = 0.76 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                End If
            End If

            ' The main panels are made visible, and IsInitialized is set, only after every step
            ' above has succeeded; an exception skips these lines, so the form does not report
            ' itself initialized from this run.
            Frm.PnlCounter.Visible = True
            Frm.PnlDTA.Visible = True
            Frm.PnlAlarm.Visible = True
            Frm.PnlButtons.Visible = True
            Frm.IsInitialized = True

        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise the exception is swallowed
            ' and the form keeps whatever partial layout was reached.
            If Debugvar Then
                ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString(), "AutoTREND")
            End If
        Finally
            ' Runs on both paths and disposes the two locals created before the Try; the
            ' class-level Brush is kept for later use.
            Pen1.Dispose()
            FormatX.Dispose()
        End Try

    End Function
End Class
