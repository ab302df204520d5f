' Lays out a times-and-counters service screen for a BiLevel device. It sizes and places controls
' that already exist on the passed form, fills their combo boxes from the device parameter table
' and copies the current counter values into labels. Every size and position is a fraction of the
' form's width and height, so one call adapts to any window size. ServiceMode drives most
' branches: 0 gives a read-only view with the editors hidden, and other values show editors,
' delete buttons and an internal-counters panel. The layout runs through four regions in order:
' the left counter column, the right DTA and alarm panels, then a bottom strip, each reusing
' running offsets left by the one before.
Imports log4net
Imports System.Threading
Imports ObdeRa.common
Imports ObdeRa.devicelog
#Const MULTITHREADING = 1
#Const SIMULATION = 0

Partial Public Class BiLevel : Inherits Device

#Region "Screen variables"

#End Region
#Region "Screens"
    ''' <summary>
    ''' Builds the whole screen in one pass and has no Return statement, so the untyped Function
    ''' yields Nothing to its callers. The steps depend on their order. The row height and gaps
    ''' computed for the counter column are reused by every later panel. Each label also gets its
    ''' Text before its Left, so AutoSize has already resized it when its own width is subtracted to
    ''' right-align it. Any exception jumps straight to the Catch block, so everything after the
    ''' failing step is skipped, including the final visibility settings and IsInitialized.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters)
        Dim tmp As String
        Dim tmpDate As Date
        Dim Pen As New Pen(Color.DarkGoldenrod)   '27.10.06
        Dim StrFormat As New StringFormat

        Try
            StrFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal
            ' The previous brush is disposed before it is replaced, so repeated calls do not leave
            ' old GDI brushes waiting for finalization.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)
            ' The form size is read once; every later width, height and offset is a fraction of
            ' these two values. Assigning the Double products to Long variables or Integer control
            ' properties rounds them to whole pixels.
            Dim frmWidth As Long = Frm.Width
            Dim frmHeight As Long = Frm.Height
            With Frm.PnlCounter
                .BorderStyle = BorderStyle.Fixed3D
                .Width = frmWidth * 0.45
                ' Modes 1 and 2 get a taller counter panel, 45% instead of 40% of the form height,
                ' to make room for the extra stand-by cycle row.
                If ServiceMode = 2 Or ServiceMode = 1 Then
                    .Height = frmHeight * 0.45
                Else
                    .Height = frmHeight * 0.4
                End If
                .Top = frmHeight * 0.03
                .Left = frmWidth * 0.04
                .Parent = Frm
            End With
            With Frm.LblCounter
                ' The COLOR_ constants are OLE colour values and are converted with
                ' ColorTranslator.FromOle wherever they are applied.
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(0) 'Bilevel/BiPAP
                .Left = 0.0282 * frmWidth
                .Top = 0.00675 * frmHeight
            End With

            ' Shared metrics for the stacked rows: YOffset is the vertical gap between rows,
            ' XOffset the left margin, TopInit the running top of the next row and LabelWidth the
            ' width of each row inside its framed panel.
            Dim X As Long
            Dim YOffset As Long = 0.015 * Frm.PnlCounter.Height
            Dim XOffset As Long = 0.02 * Frm.PnlCounter.Width
            Dim TopInit As Long = 0.054 * frmHeight
            Dim LabelWidth As Long = 0.96 * Frm.PnlCounter.Width
            Dim PnlHeight As Long
            ' The row height shares out what is left of the panel after the title area (TopInit)
            ' and one gap per row plus one: seven rows in modes 1 and 2, six otherwise. For an
            ' 800-pixel-high form in mode 1, the panel is 360 high, YOffset is 5 and TopInit is
            ' 43. PnlHeight is then (360 - 40 - 43) / 7 ≈ 39.6, stored as 40.
            If (ServiceMode = 1) Or (ServiceMode = 2) Then
                PnlHeight = (Frm.PnlCounter.Height - 8 * YOffset - TopInit) / 7
            Else
                PnlHeight = (Frm.PnlCounter.Height - 7 * YOffset - TopInit) / 6
            End If

            ' Each row is a coloured panel with a caption at 2% of the row width and a value
            ' control further right. Setting Top to (PnlHeight - .Height) / 2 centres a child
            ' vertically in its row; every row below repeats this pattern.
            With Frm.PnlFilterD 'Filterzyklus
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Filterzyklus
            With Frm.LblFilterD
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(1) + " (" + PRFrmMain.ServiceLng(39) + ")"
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.CboFilterD
                .ForeColor = Color.Black
                .Items.Clear()
                X = 0
                ' Lists every value from Min up to Max in steps of VStep, each divided by Convert
                ' for display and given an " h" suffix. For example, Min 0, VStep 50, Max 200 and
                ' Convert 1 give five entries, 0 h to 200 h. If Max is not on the step grid, the
                ' last entry is the largest step below it.
                Do While X * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
                    .Items.Add((X * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
                    X = X + 1
                Loop
                ' Maps the stored value back to its list position as (Value - Min) / VStep; with
                ' the example above, a Value of 150 selects index 3. A quotient that is not whole
                ' is rounded to the nearest index. A value outside the listed range makes this
                ' assignment throw, which ends the layout through the Catch block.
                .SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
            End With
            ' Mode 0 shows the filter cycle as a label rounded to whole hours and hides the combo.
            ' Other modes hide the label and place the combo at 65% of the row width, 30% wide, so
            ' it ends at 95%.
            If ServiceMode = 0 Then
                With Frm.LblFilterDValue
                    .Visible = True
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                    ' Subtracting the label's own width makes its right edge sit at 75% of the
                    ' row. This works only because AutoSize has already resized the label for the
                    ' new Text.
                    .Left = 0.75 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                Frm.CboFilterD.Visible = False
            Else
                Frm.LblFilterDValue.Visible = False
                With Frm.CboFilterD
                    .Visible = True
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .ForeColor = Color.Black
                End With
            End If
            ' Each row moves the running top down by one row height plus one gap.
            TopInit = TopInit + PnlHeight + YOffset
            With Frm.PnlBlowerD 'Gebläsezyklus
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Gebläsezyklus
            Frm.CboBlowerD.ForeColor = Color.Black
            Frm.TxtBlowerD.ForeColor = Color.Black
            ' The blower cycle combo is filled and its index set in every mode, even though both
            ' branches below leave it hidden. An out-of-range value therefore still throws here.
            With Frm.CboBlowerD
                .Items.Clear()
                X = 0
                Do While X * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min <= DevicePara(ParaNames.BlowerCycle).Max
                    .Items.Add((X * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert & " h")
                    X = X + 1
                Loop
                .SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
            End With
            ' The text box gets the raw stored value, without dividing by Convert and without a
            ' unit, unlike the hour labels and the combo entries.
            Frm.TxtBlowerD.Text = CType(DevicePara(ParaNames.BlowerCycle).Value, String)
            ' Mode 0 shows a rounded hour label. Any other mode shows the raw value in the text
            ' box, placed where the combo would sit. LblBlowerDS is hidden in both cases.
            If ServiceMode = 0 Then
                'Sollwerte des Gebläsezyklus
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) & " (" + PRFrmMain.ServiceLng(40) + ")"
                    .Left = 0.02 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                Frm.LblBlowerDS.Visible = False
                With Frm.LblBlowerDValue
                    .Visible = True
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.BlowerCycle).Value / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                    .Left = 0.75 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                Frm.CboBlowerD.Visible = False
                Frm.TxtBlowerD.Visible = False
            Else
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) & " (" + PRFrmMain.ServiceLng(40) + ")"
                    .Left = 0.02 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblBlowerDS
                    .Visible = False
                End With
                Frm.LblBlowerDValue.Visible = False
                With Frm.CboBlowerD
                    .Visible = False
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                End With
                With Frm.TxtBlowerD
                    .Visible = True
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                End With
            End If
            ' The stand-by cycle row exists only in non-zero modes, and TopInit advances only
            ' then. In mode 0 the following rows therefore move up one slot, which matches the
            ' six-row height used for that mode.
            If ServiceMode <> 0 Then
                TopInit = TopInit + PnlHeight + YOffset
                With Frm.PnlStandByD
                    .Left = XOffset
                    .Top = TopInit
                    .Width = LabelWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Visible = True
                End With
                ' Same Min/VStep/Max fill and index mapping as the filter cycle combo, applied to
                ' the StandByCycle parameter.
                With Frm.CboStandByD
                    .ForeColor = Color.Black
                    .Items.Clear()
                    X = 0
                    Do While X * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min <= DevicePara(ParaNames.StandByCycle).Max
                        .Items.Add((X * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).Convert & " h")
                        X = X + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep
                End With
                With Frm.LblStandByD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(28) & " (" + PRFrmMain.ServiceLng(40) + ")"
                    .Left = 0.02 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboStandByD
                    .Visible = True
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                End With
            Else
                Frm.PnlStandByD.Visible = False
            End If

            ' The remaining counter rows (filter age, stand-by time, blower time, therapy time)
            ' all follow one pattern. The read-only layout right-aligns a one-decimal hour value
            ' at 75% of the row. The editable layout moves the value to end at 45% and adds a
            ' delete button spanning 65% to 95% of the row.
            TopInit = TopInit + PnlHeight + YOffset

            With Frm.PnlFilterAge 'Filteralter
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Verwendungsdauer Filter
            With Frm.LblFilterAge
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(3)
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Filter age tests for modes 1 and 2 explicitly, while the three counters after it
            ' test for mode 0.
            If ServiceMode = 1 Or ServiceMode = 2 Then
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    ' The stored counter is divided by Convert and formatted with one decimal
                    ' place and the current culture's decimal separator. For example, a stored
                    ' 1234 with Convert 10 shows "123.4 h".
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .Left = 0.45 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True
                    ' The delete button is 80% of the row height and is centred vertically with
                    ' the same formula as the labels.
                    .Height = PnlHeight * 0.8
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44) '"Löschen"
                End With
            Else
                ' The text boxes for these counters are hidden in both layouts; only labels and
                ' buttons present the values.
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .Left = 0.75 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = False
                End With
            End If

            TopInit = TopInit + PnlHeight + YOffset

            With Frm.PnlStandby
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Laufzeit des StandBy
            With Frm.LblStandby
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(4)
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Stand-by time uses the same label-and-button arrangement as filter age, keyed on
            ' mode 0.
            If ServiceMode = 0 Then
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.75 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = False
                End With
            Else
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.45 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44) '"Löschen"
                End With
            End If

            TopInit = TopInit + PnlHeight + YOffset
            With Frm.PnlBlowerR
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Laufzeit des Gebläses
            With Frm.LblBlowerR
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(5)
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Blower run time follows the same arrangement, read from the BlowerTime parameter.
            If ServiceMode = 0 Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.75 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = False
                End With
            Else
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.45 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44) '"Löschen"
                End With
            End If

            TopInit = TopInit + PnlHeight + YOffset

            With Frm.PnlTherapy
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Therapiestunden Gesamt
            With Frm.LblTherapy
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(6)
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Therapy hours follow the same arrangement, read from the TherapyTime parameter.
            If ServiceMode = 0 Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.75 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = False
                End With
            Else
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.45 * LabelWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = LabelWidth * 0.3
                    .Left = 0.65 * LabelWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44) '"Löschen"
                End With
            End If

            'DTA
            With Frm.PnlDTA
                .BorderStyle = BorderStyle.Fixed3D
                .Width = frmWidth * 0.45
                ' The DTA panel in the right column is shortened so that the alarm panel,
                ' bottom-aligned below it, fits with a gap. With PnlCounter 360 high, PnlHeight 40
                ' and YOffset 5 in a non-zero mode, the DTA panel is 360 - 200 - 30 = 130 high and
                ' the alarm panel is 360 - 160 - 20 = 180 high. The alarm panel then starts 180
                ' pixels below the DTA top, leaving 50 pixels between the two.
                If ServiceMode = 0 Then
                    .Height = Frm.PnlCounter.Height - 4 * PnlHeight - 5 * YOffset
                Else
                    .Height = Frm.PnlCounter.Height - 5 * PnlHeight - 6 * YOffset
                End If

                ' The top lines up with the counter panel at 3% of the form height. The left edge
                ' at 52% of the width leaves a 3% gutter after the counter column, which spans 4%
                ' to 49%.
                .Top = frmHeight * 0.03
                .Left = frmWidth * 0.52
                .Parent = Frm
            End With

            With Frm.LblDTA
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(32) 'DTA Settings"
                .Left = 0.0282 * frmWidth
                .Top = 0.00675 * frmHeight
            End With

            ' The metrics restart for the DTA panel's own row stack. YOffset stays tied to the
            ' counter panel's height, while the margin and row width now follow PnlDTA. PnlHeight
            ' is not recomputed, so rows in both columns share one height.
            YOffset = 0.015 * Frm.PnlCounter.Height
            XOffset = 0.02 * Frm.PnlDTA.Width
            TopInit = 0.054 * frmHeight
            LabelWidth = 0.96 * Frm.PnlDTA.Width
            With Frm.PnlDate
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Datum
            With Frm.LblDate
                .AutoSize = True
                .Text = PRFrmMain.NightLng(2) 'Date
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Datapicker setzen
            '------------------------------------------------------
            With Frm.m_DatePicker
                ' The date picker takes 20% of the row, starting at 25%. The time picker later
                ' copies this width, so the date picker must be sized first.
                .Width = 0.2 * LabelWidth
                .Left = 0.25 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
            End With

            'NewTime
            With Frm.LblTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49) 'Time
                .Left = 0.52 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The time picker mirrors the date picker's width and sits at 75% of the row, after
            ' the time caption placed at 52%.
            With Frm.m_TimePicker
                .Width = Frm.m_DatePicker.Width
                .Left = 0.75 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
            End With

            TopInit = TopInit + PnlHeight + YOffset
            With Frm.PnlTime
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                ' This row uses the background colour instead of the panel colour, so no row tint
                ' shows behind the button on its right half.
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End With
            'Send PC Time
            With Frm.BtnSendPCTime
                .Height = PnlHeight * 0.8
                .Width = LabelWidth * 0.5
                .Left = LabelWidth * 0.5
                .Top = (PnlHeight - .Height) / 2
                .BackColor = PRFrmMain.BackColor
                .Text = PRFrmMain.ServiceLng(50) ' "Send PC Time"
            End With

            'Weck-Daten
            With Frm.PnlAlarm
                .BorderStyle = BorderStyle.Fixed3D
                .Width = frmWidth * 0.45
                .Height = Frm.PnlCounter.Height - 4 * PnlHeight - 4 * YOffset
                ' Top is chosen so that the alarm panel's bottom edge meets the counter panel's
                ' bottom edge.
                .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
                .Left = frmWidth * 0.52
                .Parent = Frm
            End With

            With Frm.LblAlarm
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(48) 'Alarm Settings"
                .Left = 0.0282 * frmWidth
                .Top = 0.00675 * frmHeight
            End With

            ' These give the same values as for the DTA panel, because both right-hand panels are
            ' 45% of the form width. Recomputing them mainly restarts TopInit for the alarm
            ' panel's rows.
            YOffset = 0.015 * Frm.PnlCounter.Height
            XOffset = 0.02 * Frm.PnlDTA.Width
            TopInit = 0.054 * frmHeight
            LabelWidth = 0.96 * Frm.PnlDTA.Width
            With Frm.PnlActiveAlarm
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Weckfunktionen ein/ausschalten
            With Frm.ChkActiveAlarm
                ' The caption comes from entry 34 of the service language table through
                ' ResourceTools, with the English text passed along as a default.
                tmp = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
                .Text = tmp
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .Width = 0.8 * LabelWidth
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .ForeColor = Color.Black
                ' Any non-zero AlarmClockState checks the box. The row colours and the enabled
                ' state of the alarm time and slumber controls below all read Checked as set here,
                ' so this step must stay before them.
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With

            TopInit = TopInit + PnlHeight + YOffset
            With Frm.PnlAlarmPara
                .Left = XOffset
                .Top = TopInit
                .Width = LabelWidth
                .Height = PnlHeight
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            'Zeitpunkt
            With Frm.LblAlarmTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49) 'Time
                .Left = 0.02 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.DTPAlarm
                .Width = LabelWidth * 0.2
                .Left = 0.25 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .ForeColor = Color.Black

                X = 0
                ' TimeSerial builds the alarm time on day one of year 1. Adding 1999 years moves
                ' it to 1 January 2000, because a DateTimePicker rejects values before its MinDate
                ' in 1753. Hour and minute values outside their usual ranges roll over as
                ' TimeSerial normalizes them; for example, minute 75 becomes one hour fifteen.
                tmpDate = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0)
                tmpDate = DateAdd(DateInterval.Year, 1999, tmpDate)
                .Value = tmpDate
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With
            'Einschlafzeit
            With Frm.LblSlumber
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(37)
                .Left = 0.52 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.CboSlumber
                .Width = LabelWidth * 0.2
                .Left = 0.75 * LabelWidth
                .Top = (PnlHeight - .Height) / 2
                .ForeColor = Color.Black
                .Items.Clear()
                X = 0
                ' Slumber entries are shown in the parameter's own Unit and are not divided by
                ' Convert. An entry that computes to exactly 0 is shown as the localized text from
                ' DeviceLng(19) instead of a number.
                Do While X * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
                    If X * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
                        .Items.Add(PRFrmMain.DeviceLng(19)) 'Unlimited
                    Else
                        .Items.Add(X * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    X = X + 1
                Loop
                ' Same (Value - Min) / VStep index mapping as the counter combos, so a value off
                ' the list throws here as well.
                .SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            ' In mode 0 the bottom strip has only two buttons. The internal, serial-service and
            ' menu panels are hidden, and the button panel sits 3% of the form height below the
            ' counter column. The two 20%-wide buttons at 20% and 60% leave equal 20% gaps on both
            ' sides and between them.
            If ServiceMode = 0 Then
                Frm.PnlSCounter.Visible = False
                Frm.PnlInternal.Visible = False
                Frm.PnlSNSerivce.Visible = False
                Frm.PnlMenu.Visible = False
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = frmWidth * 0.93
                    .Height = frmHeight * 0.1
                    .Top = frmHeight * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                    .Left = frmWidth * 0.04
                    .Parent = Frm
                End With
                Frm.BtnSend.Visible = True ' Send Button
                Frm.BtnReset.Visible = True 'Reset Button
                Frm.BtnADU.Visible = False 'Only visible in monitor mode
                Frm.BtnEndcheck.Visible = False
                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(9) '"Senden"
                    .Left = 0.2 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(7) '"Reset"
                    .Left = 0.6 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

            Else
                Frm.PnlInternal.Visible = True
                ' Non-zero modes place an internal-counters panel 3% of the form height below the
                ' counter column, which also clears the alarm panel because its bottom matches.
                ' PnlHeight is re-read from the first counter row, which still holds the row
                ' height set above.
                TopInit = frmHeight * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                YOffset = 0.015 * Frm.PnlCounter.Height
                XOffset = 0.02 * Frm.PnlCounter.Width
                PnlHeight = Frm.PnlFilterD.Height
                LabelWidth = 0.96 * Frm.PnlCounter.Width

                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = 0.93 * frmWidth
                    .Left = 0.04 * frmWidth
                    .Top = TopInit
                    .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
                    .Parent = Frm
                End With

                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(22)
                    .Left = 0.0282 * frmWidth
                    .Top = 0.00675 * frmHeight
                End With
                '===================================================================
                ' Standby and back plate are joined together
                ' S-DIntro, S-DSVersion, S-DTherapy, S-MC, S-Pcancel and S-N are invisible
                '===================================================================
                Frm.PnlDIntro.Visible = False
                Frm.PnlDSVersion.Visible = False
                Frm.PnlDTherapy.Visible = False
                Frm.PnlMC.Visible = False
                Frm.PnlPCancel.Visible = False
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = False
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True

                If ServiceMode = 1 Then 'Note: Permanent filter is not used in Australian service menu.
                    ' TopInit restarts inside PnlInternal, leaving the same title space as the
                    ' other framed panels.
                    TopInit = 0.054 * frmHeight
                    ' Mode 1 shows the stand-by and blower real-time counters as two full-width
                    ' rows side by side, read-only and with no delete button. For a
                    ' 1000-pixel-wide form: PnlCounter is 450 wide, XOffset 9, LabelWidth 432 and
                    ' PnlInternal 930. The blower row then starts at 930 - 9 - 432 = 489,
                    ' mirroring the stand-by row's 9-pixel margin on the right.
                    With Frm.PnlIStandby
                        .Left = XOffset
                        .Top = TopInit
                        .Width = LabelWidth
                        .Height = PnlHeight
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With
                    With Frm.LblIStandby
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(4)
                        .Left = 0.02 * LabelWidth
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandbyValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                        .Left = 0.75 * LabelWidth - .Width
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    Frm.TxtIStandby.Visible = False
                    Frm.BtnIStandby.Visible = False

                    With Frm.PnlIBlowerR
                        .Width = LabelWidth
                        .Height = PnlHeight
                        .Left = Frm.PnlInternal.Width - XOffset - LabelWidth
                        .Top = TopInit
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With
                    With Frm.LblIBlowerR
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(5)
                        .Left = 0.02 * LabelWidth
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerRValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                        .Left = 0.75 * LabelWidth - .Width
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    Frm.TxtIBlowerR.Visible = False
                    Frm.BtnIBlowerR.Visible = False
                    Frm.BtnSCDelete.Visible = False
                    ' The internal panel's height ends two gaps below the row pair. The later
                    ' button strip is positioned from this height plus the panel's Top.
                    Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * YOffset


                Else 'Engineer Menu
                    TopInit = 0.054 * frmHeight
                    ' Any other non-zero mode narrows both rows to 70% of LabelWidth and adds one
                    ' delete button after them. In the 1000-pixel example the rows are 302 wide
                    ' and the blower row runs from about 403 to 705. The delete button starts
                    ' about 86 pixels later, at 791, and stops 30 pixels short of the panel's
                    ' right edge, making it roughly 109 wide.
                    With Frm.PnlIStandby
                        .Left = XOffset
                        .Top = TopInit
                        .Width = LabelWidth * 0.7
                        .Height = PnlHeight
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With
                    With Frm.LblIStandby
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(4)
                        .Left = 0.02 * LabelWidth
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandbyValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                        ' Values end at 55% of LabelWidth, inside the 70%-wide row.
                        .Left = 0.55 * LabelWidth - .Width
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    Frm.TxtIStandby.Visible = False
                    Frm.BtnIStandby.Visible = False

                    With Frm.PnlIBlowerR
                        .Width = LabelWidth * 0.7
                        .Height = PnlHeight
                        .Left = Frm.PnlInternal.Width - XOffset - 1.2 * LabelWidth
                        .Top = TopInit
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With
                    With Frm.LblIBlowerR
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(5)
                        .Left = 0.02 * LabelWidth
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerRValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                        .Left = 0.55 * LabelWidth - .Width
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    Frm.TxtIBlowerR.Visible = False
                    Frm.BtnIBlowerR.Visible = False
                    Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * YOffset

                    With Frm.BtnSCDelete
                        .Text = PRFrmMain.ServiceLng(44) '"Löschen"
                        .Height = PnlHeight * 0.8
                        .Left = Frm.PnlIBlowerR.Left + Frm.PnlIBlowerR.Width + 0.2 * LabelWidth
                        .Width = Frm.PnlInternal.Width - .Left - 0.07 * LabelWidth
                        ' This button is not inside a row panel, so its Top adds TopInit to the
                        ' centring offset.
                        .Top = TopInit + (PnlHeight - .Height) / 2
                        .BackColor = PRFrmMain.BackColor
                        .Visible = True
                        ' Setting Parent makes the Left and Top computed in PnlInternal
                        ' coordinates apply inside that panel.
                        .Parent = Frm.PnlInternal
                    End With
                End If


                ' Mode 1 then lays out the menu and serial-number panels through the form's own
                ' helpers, starting 3% of the form height below the internal panel. The button
                ' strip is then positioned from PnlMenu's bottom edge, so these helper calls must
                ' come first.
                If (ServiceMode = 1) Then
                    TopInit = Frm.PnlInternal.Height + Frm.PnlInternal.Top + 0.03 * frmHeight
                    Frm.layoutMenuActive(frmWidth, frmHeight, TopInit, LabelWidth, PnlHeight)
                    Frm.layoutSerialPanel(frmWidth, frmHeight, TopInit, LabelWidth, PnlHeight)
                    TopInit = Frm.PnlMenu.Height + Frm.PnlMenu.Top + 0.03 * frmHeight
                    With Frm.PnlButtons
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = frmWidth * 0.93
                        .Height = frmHeight * 0.1
                        .Top = TopInit
                        .Left = frmWidth * 0.04
                        .Parent = Frm
                    End With
                    Frm.BtnSend.Visible = True ' Send Button
                    Frm.BtnReset.Visible = True 'Reset Button
                    Frm.BtnADU.Visible = False 'Only visible in monitor mode
                    Frm.BtnEndcheck.Visible = False

                    ' Send at 10%, Reset at 40% and ADU at 70% give three 20%-wide slots with 10%
                    ' gaps between them. ADU keeps its slot and size even though it is hidden
                    ' above.
                    With Frm.BtnSend
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(9) '"Senden"
                        .Left = 0.1 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnReset
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(7) '"Reset"
                        .Left = 0.4 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnADU
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(10) '"ADU Adjustment"
                        .Left = 0.7 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With

                Else
                    ' In this other non-zero branch the menu and serial-service panels are hidden
                    ' and the strip sits 4% of the form height below the internal panel. Four
                    ' 20%-wide buttons start at 4%, 28%, 52% and 76%, leaving 4% gaps on every
                    ' side. This is the only branch that makes Endcheck visible.
                    Frm.PnlSNSerivce.Visible = False
                    Frm.PnlMenu.Visible = False
                    With Frm.PnlButtons
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = frmWidth * 0.93
                        .Height = frmHeight * 0.1
                        .Top = frmHeight * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                        .Left = frmWidth * 0.04
                        .Parent = Frm
                    End With
                    Frm.BtnSend.Visible = True ' Send Button
                    Frm.BtnReset.Visible = True 'Reset Button
                    Frm.BtnADU.Visible = False 'Only visible in monitor mode
                    Frm.BtnEndcheck.Visible = True
                    With Frm.BtnSend
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(9) '"Senden"
                        .Left = 0.04 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnReset
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(7) '"Reset"
                        .Left = 0.28 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnADU
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(10) '"ADU Adjustment"
                        .Left = 0.52 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnEndcheck
                        .BackColor = PRFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = PRFrmMain.ServiceLng(47) '"Endcheck"
                        .Left = 0.76 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                End If
            End If

            ' The four main panels are made visible only after all positioning is done.
            ' IsInitialized is set only when no step above threw.
            Frm.PnlCounter.Visible = True
            Frm.PnlDTA.Visible = True
            Frm.PnlAlarm.Visible = True
            Frm.PnlButtons.Visible = True
            Frm.IsInitialized = True

            ' For a current device using the CI protocol, both serial-number text boxes are
            ' limited to 8 characters; otherwise their limit is left as it was.
            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                If DeviceModel.getInstance.CurrentDevice.IsCIProtocoll Then
                    Frm.TxtSN.MaxLength = 8
                    Frm.TxtSNPnl.MaxLength = 8
                End If
            End If

        Catch ex As Exception
            ' The error is written to the log4net logger and not rethrown, so a failed layout
            ' shows only as a log entry and a partly arranged form.
            log.ErrorFormat("error in DesignView(FrmTimesCounters) in Class Bilevel, " + ex.ToString(), ex.StackTrace)
        End Try

    End Function


#End Region

End Class 'BiLevel
