' Lays out the times-and-counters service form for the current ServiceMode, sizing and placing its
' panels, labels, text boxes, combo boxes and buttons as fractions of the form's own width and
' height. Captions come from PRFrmMain's language tables, and values, lists and selections come
' from DevicePara at call time. A left column stacks five equal counter rows, and a right column
' splits the same height between a date/time panel and an alarm panel. Below them, a band and a
' button strip are built differently for Factory, Service and every other mode. Shared locals are
' reassigned block by block, so later blocks depend on the values earlier ones leave behind.
Imports ObdeRa.common

Partial Public Class Viva2
    Inherits MonoLevel

    ''' <summary>
    ''' Every size is derived from Frm.Width and Frm.Height, so the form must already have its final
    ''' size when this runs. Calling it again rebuilds every combo list and rereads every value,
    ''' which refreshes the view after parameters change. The function never assigns a return value,
    ''' so callers receive Nothing. It sets Frm.IsInitialized only when the whole layout finishes
    ''' without an exception.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters) As Object
        ' The pen and the string format are released in the Finally block, whichever path the Try
        ' takes.
        Dim BorderPen As Pen = New Pen(Color.DarkGoldenrod)
        Dim Sform As StringFormat = New StringFormat
        ' In Service mode this holds the result of the serial-number check near the end of the
        ' method. When it is False, the extra serial-entry panel is built and shown below the
        ' button strip.
        Dim Window As Boolean
        ' This is the step counter for generating combo entries. Each list resets it to zero
        ' before its loop, so no value carries over from one list to the next.
        Dim i As Long
        ' Width and Height are a snapshot of the form size. Each layout fraction below multiplies
        ' one of them, and storing the result in a Long or an Integer property rounds it to the
        ' nearest whole pixel, with ties going to the even number.
        Dim Width As Long
        Dim Height As Long
        ' distanceV is the vertical gap between rows and distanceH is the left inset of rows
        ' inside their parent panel. Both are recomputed for each column, and later in the method
        ' distanceH is also reused as the x position of a second column.
        Dim distanceV As Long
        Dim distanceH As Long
        ' PnlHeight is computed once from the counter panel. The right column, the Service-mode
        ' band and the serial panel reuse it, so every row on the form has the same height.
        ' PnlWidth is recomputed for each container.
        Dim PnlWidth As Long
        Dim PnlHeight As Long
        ' Top is the running y position of the next row inside the current panel. It is reset
        ' whenever a new panel starts, and it is advanced by PnlHeight + distanceV after each row.
        Dim Top As Long
        Dim StrSN As String
        Dim Members As String
        Dim ex As Exception
        Try
            '----- StringFormat für Text
            Sform.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal


            ' Brush is a shared field that outlives this call. Disposing the previous instance
            ' before creating a new one releases its GDI handle right away instead of leaving it
            ' for finalization.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)
            Width = Frm.Width
            Height = Frm.Height
            ' The blower-duty text box is hidden here, and nothing later in this method shows it
            ' again.
            Frm.TxtBlowerD.Visible = False
            '-- Formgröße
            Frm.PnlCounter.BorderStyle = BorderStyle.Fixed3D
            ' The counter panel is 45% of the form width. Manufacturer mode gives it 35% of the
            ' height instead of 40%. Because PnlHeight is derived from this panel's height, that
            ' choice also shrinks every row in both columns and in the lower band.
            Frm.PnlCounter.Width = Width * 0.45
            If ServiceMode = ServiceModes.Manufacturer Then
                Frm.PnlCounter.Height = Height * 0.35
            Else
                Frm.PnlCounter.Height = Height * 0.4
            End If
            Frm.PnlCounter.Top = Height * 0.03
            Frm.PnlCounter.Left = Width * 0.04
            ' Parent is set explicitly so that the Left and Top values just computed are measured
            ' from the form's client area.
            Frm.PnlCounter.Parent = Frm
            '----- Labels zum Formatieren aufsetzen
            '-- Header Counter
            Frm.LblCounter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            ' Section headers take the main form's background colour and the same 0.0282 × Width
            ' and 0.00675 × Height offsets. The DTA, alarm and internal headers below reuse these
            ' offsets, so all headers sit at the same place on their panels.
            Frm.LblCounter.BackColor = PRFrmMain.BackColor
            Frm.LblCounter.AutoSize = True
            Frm.LblCounter.Text = PRFrmMain.ServiceLng(0)
            Frm.LblCounter.Left = 0.0282 * Width
            Frm.LblCounter.Top = 0.00675 * Height
            '-- Panel Ausmasse berechnen
            distanceV = Frm.PnlCounter.Height * 0.015
            distanceH = Frm.PnlCounter.Width * 0.02
            Top = Height * 0.054
            PnlWidth = 0.96 * Frm.PnlCounter.Width
            ' Worked example for a non-Manufacturer form of 1000 × 700. The panel is 280 high,
            ' distanceV is round(4.2) = 4, Top is round(37.8) = 38, and PnlHeight is (280 − 28 −
            ' 38) / 6 ≈ 35.67, which rounds to 36. The five rows then end at 38 + 4 × 40 + 36 =
            ' 234. The divisor of six and the seven gaps leave spare space under the last row.
            PnlHeight = (Frm.PnlCounter.Height - 7 * distanceV - Top) / 6
            '-- Filter Duty (Filter Changing Interval)
            With Frm.PnlFilterD
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblFilterD
                .AutoSize = True
                ' The caption joins two language entries in the form "first (second)".
                .Text = PRFrmMain.ServiceLng(1) + " (" + PRFrmMain.ServiceLng(39) + ")"
                .Left = 0.02 * PnlWidth
                ' Vertical centring reads the label's own Height. That height is only final after
                ' AutoSize and Text are set, which is why those two assignments come first.
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            '-- Filter Duty Übersichtsmenü
            With Frm.CboFilterD
                .ForeColor = Color.Black
                .Items.Clear()
                i = 0
                ' One entry is added per step from Min up to and including Max. VStep must be
                ' positive or this loop cannot end. Entries show the raw value divided by Convert,
                ' followed by " h". Example: Min 100, VStep 100, Max 400 and Convert 1 give the
                ' entries 100 h, 200 h, 300 h and 400 h.
                Do While i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
                    .Items.Add((i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
                    i = i + 1
                Loop
                ' The selected index is the stored value's distance from Min, counted in steps.
                ' With the example list, a Value of 300 selects index 2. A value off the step grid
                ' is rounded to the nearest index. A value outside Min to Max makes the assignment
                ' throw, which jumps to Catch and abandons the rest of the layout.
                .SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
            End With
            ' Factory mode shows the filter duty as read-only text and hides the combo. Every
            ' other mode hides that label and lets the value be chosen from the combo.
            If ServiceMode = ServiceModes.Factory Then
                With Frm.LblFilterDValue
                    .Visible = True
                    .AutoSize = True
                    ' The "0" format rounds the converted value to whole hours before " h" is
                    ' appended.
                    .Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") + " h"
                    ' Subtracting the auto-sized Width right-aligns the value label, so its right
                    ' edge lands at 75% of the row width whatever the text length.
                    .Left = 0.75 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.CboFilterD.Visible = False
            Else
                Frm.LblFilterDValue.Visible = False
                With Frm.CboFilterD
                    .Visible = True
                    ' The combo spans 65% to 95% of the row. The same slot is used for the delete
                    ' buttons in the rows below, so controls line up down the column.
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                End With
            End If

            ' The blower duty panel takes the same position as the filter duty row but is hidden.
            ' Its controls below are still filled, so CboBlowerD's list and selection always match
            ' BlowerCycle.
            Frm.PnlBlowerD.Visible = False
            With Frm.PnlBlowerD
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            '-- Blower Duty Übersichtsmenü
            With Frm.CboBlowerD
                .ForeColor = Color.Black
                .Items.Clear()
                i = 0
                ' The blower duty list is built the same way as the filter duty list, but it uses
                ' the BlowerCycle parameter's Min, Max, VStep and Convert.
                Do While i * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min <= DevicePara(ParaNames.BlowerCycle).Max
                    .Items.Add((i * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert & " h")
                    i = i + 1
                Loop
                .SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
            End With
            ' In Factory mode the blower caption is a single vertically centred line, and the
            ' standby note label is hidden.
            If ServiceMode = ServiceModes.Factory Then
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) + " (" + PRFrmMain.ServiceLng(40) + ")"
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                Frm.LblBlowerDS.Visible = False
                With Frm.LblBlowerDValue
                    .Visible = True
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.BlowerCycle).Value / DevicePara(ParaNames.BlowerCycle).Convert, "0") + " h"
                    .Left = 0.75 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.CboBlowerD.Visible = False
            Else
                ' Outside Factory mode the row holds two lines. The caption is pinned to the top
                ' edge, and the standby-cycle note starts at half the row height.
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) + " (" + PRFrmMain.ServiceLng(40) + ")"
                    .Left = 0.02 * PnlWidth
                    .Top = 0
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblBlowerDS
                    .Visible = True
                    .AutoSize = True
                    ' The & operator turns the divided StandByCycle value into text with its
                    ' default formatting, not a fixed pattern. A converted value of 12 yields
                    ' "(<entry 28> 12 h)", and 12.5 keeps its decimal.
                    .Text = "(" + PRFrmMain.ServiceLng(28) + " " & DevicePara(ParaNames.StandByCycle).Value / DevicePara(ParaNames.StandByCycle).Convert & " h)"
                    .Left = 0.02 * PnlWidth
                    .Top = PnlHeight / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                Frm.LblBlowerDValue.Visible = False
                With Frm.CboBlowerD
                    .Visible = True
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                End With
            End If
            '-- Filter Age
            Top = Top + PnlHeight + distanceV
            With Frm.PnlFilterAge
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblFilterAge
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(3)
                .Left = 0.02 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' Only Manufacturer mode gets an editable filter-age field. It is a borderless text
            ' box holding the number, followed by a separate " h" label and a delete button.
            If ServiceMode = ServiceModes.Manufacturer Then
                With Frm.TxtFilterAge
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    ' LblTest serves as a ruler. With AutoSize on and seven nines as its text, its
                    ' Width is the width of a seven-digit number in that font, and the text box is
                    ' made 10% wider. Every editable hour field below sizes itself the same way.
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    ' The text box holds only the number, with one decimal and no unit, so
                    ' whatever is typed there contains no " h" suffix.
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0")
                    ' The text box's right edge sits at 50% of the row. The " h" label below
                    ' starts exactly there, so the number and the unit read as one value.
                    .Left = (0.5 * PnlWidth) - .Width
                    .Top = (PnlHeight - .Height) / 2
                End With
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True
                    ' The delete button is 80% of the row height and 30% of its width, starting at
                    ' 65%. Every editable or resettable counter row on the form uses this same
                    ' geometry.
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            Else
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") + " h"
                    .Left = 0.45 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            End If

            '-- Standby Time
            Top = Top + PnlHeight + distanceV
            With Frm.PnlStandby
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblStandby
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(4)
                .Left = 0.02 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' The standby row has three layouts. Factory shows a read-only value at 75% and no
            ' button. Service shows a read-only value at 45% with the button. Every other mode
            ' shows an editable box with the button. The blower-run and therapy rows repeat this
            ' three-way split.
            If ServiceMode = ServiceModes.Factory Then
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") + " h"
                    .Left = 0.75 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = False
                End With
            ElseIf ServiceMode = ServiceModes.Service Then
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") + " h"
                    .Left = 0.45 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            Else
                ' In the remaining modes the standby time can be edited. The layout matches the
                ' filter-age text box, measured with LblTest, and the " h" unit label follows
                ' directly after it.
                With Frm.TxtStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0")
                    .Left = (0.5 * PnlWidth) - .Width
                    .Top = (PnlHeight - .Height) / 2
                End With
                With Frm.LblStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            End If
            '-- Blower Run
            Top = Top + PnlHeight + distanceV
            With Frm.PnlBlowerR
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblBlowerR
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(5)
                .Left = 0.02 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' In Factory mode, BtnBlowerRDelete is hidden, so blower run time cannot be reset from
            ' this mode.
            If ServiceMode = ServiceModes.Factory Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue

                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") + " h"
                    .Left = 0.75 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black

                End With
                With Frm.BtnBlowerRDelete
                    .Visible = False
                End With
            ElseIf ServiceMode = ServiceModes.Service Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") + " h"
                    .Left = 0.45 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            Else
                With Frm.TxtBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                    .Left = (0.5 * PnlWidth) - .Width
                    .Top = (PnlHeight - .Height) / 2
                End With
                With Frm.LblBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            End If
            '--  Therapy Time
            Top = Top + PnlHeight + distanceV
            With Frm.PnlTherapy
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblTherapy
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(6)
                .Left = 0.02 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            If ServiceMode = ServiceModes.Factory Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") + " h"
                    .Left = 0.75 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = False
                End With
            ElseIf ServiceMode = ServiceModes.Service Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") + " h"
                    .Left = 0.45 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            Else
                With Frm.TxtTherapy
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                    .Left = (0.5 * PnlWidth) - .Width
                    .Top = (PnlHeight - .Height) / 2

                End With
                With Frm.LblTherapyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With
            End If

            '-- RIGHT Header
            '-- Panel
            With Frm.PnlDTA
                .BorderStyle = BorderStyle.Fixed3D
                .Width = Width * 0.45
                .Height = Frm.PnlCounter.Height - 4 * PnlHeight - 5 * distanceV
                .Top = Height * 0.03
                .Left = Width * 0.52
                .Parent = Frm
            End With
            '-- Header DTA
            With Frm.LblDTA
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(32)
                .Left = 0.0282 * Width
                .Top = 0.00675 * Height
            End With
            '-- Layout
            '-- Panel Ausmasse berechnen
            distanceV = Frm.PnlCounter.Height * 0.015
            distanceH = Frm.PnlDTA.Width * 0.02
            Top = Height * 0.054
            PnlWidth = 0.96 * Frm.PnlDTA.Width
            '-- Date
            With Frm.PnlDate
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .Visible = True
            End With
            With Frm.LblDate
                .AutoSize = True
                .Text = PRFrmMain.NightLng(2)
                .Left = 0.02 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.m_DatePicker
                .Width = 0.2 * PnlWidth
                .Left = 0.25 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
            End With
            With Frm.LblTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = 0.52 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The time picker copies the date picker's width, which was set just above, so both
            ' pickers are the same size.
            With Frm.m_TimePicker
                .Width = Frm.m_DatePicker.Width
                .Left = 0.75 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
            End With
            ''----- RIGHT Buttons
            '-- Time
            Top = Top + PnlHeight + distanceV
            ' The second right-hand row takes the form background colour instead of the panel
            ' colour. It holds only the send-time button, which fills the right half of the row.
            With Frm.PnlTime
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End With

            With Frm.BtnSendPCTime
                .Text = PRFrmMain.ServiceLng(50)  'Send PC Time
                .Height = PnlHeight * 0.8
                .Width = PnlWidth * 0.5
                .Left = PnlWidth * 0.5
                .Top = (PnlHeight - .Height) / 2
                .BackColor = PRFrmMain.BackColor
            End With
            '---------------------------------------------------------------------------
            '--ALarm Clock
            '--Panel
            With Frm.PnlAlarm
                .BorderStyle = BorderStyle.Fixed3D
                .Width = Width * 0.45
                ' The alarm panel's height uses four gaps instead of five, and its Top is set so
                ' that its bottom edge meets the counter panel's bottom. In the example it runs
                ' from 181 to 301, which leaves a 44-pixel space below PnlDTA, which ends at 137.
                .Height = Frm.PnlCounter.Height - 4 * PnlHeight - 4 * distanceV
                .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
                .Left = Width * 0.52
                .Parent = Frm
                .Visible = True
            End With

            With Frm.LblAlarm
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(48)
                .Left = 0.0282 * Width
                .Top = 0.00675 * Height
            End With
            '--Layout
            '-- Panel Ausmasse berechnen
            distanceV = Frm.PnlCounter.Height * 0.015
            distanceH = Frm.PnlDTA.Width * 0.02
            Top = Height * 0.054
            PnlWidth = 0.96 * Frm.PnlDTA.Width
            '--Alarm Clock
            With Frm.PnlActiveAlarm
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.ChkActiveAlarm
                ' Unlike the other captions, this lookup passes an English text alongside index 34
                ' through ResourceTools.
                Members = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
                .Text = Members

                .Left = 0.02 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .Width = 0.8 * PnlWidth
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .ForeColor = Color.Black
                ' The checkbox is checked whenever AlarmClockState is nonzero. Its state then
                ' drives the colours and the Enabled flags of the whole alarm row below.
                If Device.DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With
            '--Alarm
            Top = Top + PnlHeight + distanceV
            ' Colours here are fixed from the checkbox state at layout time. An active alarm row
            ' gets the panel colour, and an inactive one takes the background colour.
            With Frm.PnlAlarmPara
                .Left = distanceH
                .Top = Top
                .Width = PnlWidth
                .Height = PnlHeight
                If Frm.ChkActiveAlarm.Checked = True Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.LblAlarmTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = 0.02 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                If Frm.ChkActiveAlarm.Checked = True Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With

            With Frm.DTPAlarm
                .Width = PnlWidth * 0.2
                .Left = 0.25 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .ForeColor = Color.Black
                Dim MyDate As System.DateTime
                '----- Uhrzeit eintragen
                i = 0
                ' TimeSerial builds a DateTime carrying only the hour and minute. An hour or
                ' minute beyond its usual range rolls over into the next unit. The date part lies
                ' far below DateTimePicker.MinDate, where assigning it would throw, so a fixed
                ' number of years is added to bring it into range while the time stays the same.
                MyDate = TimeSerial(CInt(Device.DevicePara(ParaNames.AlarmClockHour).Value), CInt(Device.DevicePara(ParaNames.AlarmClockMinute).Value), 0)
                MyDate = DateAdd(DateInterval.Year, 1999, MyDate)
                .Value = MyDate
                If Frm.ChkActiveAlarm.Checked = True Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            With Frm.LblSlumber
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(37)
                .Left = 0.52 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                If Frm.ChkActiveAlarm.Checked = True Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With

            With Frm.CboSlumber
                .Width = PnlWidth * 0.2
                .Left = 0.75 * PnlWidth
                .Top = (PnlHeight - .Height) / 2
                .ForeColor = Color.Black
                .Items.Clear()
                i = 0
                ' Slumber entries show the raw step value followed by the parameter's Unit,
                ' without dividing by Convert. A step value of exactly zero shows language entry
                ' 19 instead. Example: Min 0, VStep 5 and Max 15 give that text, then "5", "10"
                ' and "15", each followed by Unit.
                Do While i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
                    If (i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                        .Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        .Items.Add((i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    i = i + 1
                Loop
                ' The index comes from the same steps-from-Min formula as the duty lists, so the
                ' stored slumber value must lie on the step grid within range.
                .SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
                If Frm.ChkActiveAlarm.Checked = True Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With
            ' In Factory mode the internal band is hidden and the button strip sits 3% of the form
            ' height below the counter panel. For the example that is 21 + 21 + 280 = 322.
            If ServiceMode = ServiceModes.Factory Then
                Frm.PnlSCounter.Visible = False
                Frm.PnlInternal.Visible = False
                'Buttons
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = Width * 0.93
                    .Height = Height * 0.1
                    .Top = Height * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                    .Left = Width * 0.04
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False
                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(9)
                    .Text = PRFrmMain.ServiceLng(33)  'Send
                    ' Only Send and Reset are shown, at 20% and 60% of the strip. Each is 20% wide
                    ' and half the strip's height, centred vertically.
                    .Left = 0.2 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(7)  'Reset
                    .Left = 0.6 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

            ElseIf ServiceMode = ServiceModes.Service Then
                ' Service mode shows a short internal band with two read-only counters side by
                ' side: the standby and blower real-time values.
                Frm.PnlSCounter.Visible = False
                Frm.PnlInternal.Visible = True
                'Layout
                '-- Panel Ausmasse berechnen
                distanceV = Frm.PnlCounter.Height * 0.015
                distanceH = Frm.PnlCounter.Width * 0.02
                PnlHeight = Frm.PnlFilterD.Height
                PnlWidth = 0.96 * Frm.PnlCounter.Width

                Top = Height * 0.054
                'Buttons

                Top = Height * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                '-- Panel Ausmasse berechnen
                distanceV = Frm.PnlCounter.Height * 0.015
                distanceH = Frm.PnlCounter.Width * 0.02
                PnlHeight = Frm.PnlFilterD.Height
                PnlWidth = 0.96 * Frm.PnlCounter.Width
                ' Top was just set to 3% of the form height below the counter panel's bottom edge,
                ' so the band starts there. Its height is set only after its rows are placed.
                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = 0.93 * Width
                    .Left = 0.04 * Width
                    .Top = Top
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With

                'internal
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(22)
                    .Left = 0.0282 * Width
                    .Top = 0.00675 * Height
                End With
                Frm.PnlDIntro.Visible = False
                Frm.PnlDSVersion.Visible = False
                Frm.PnlDTherapy.Visible = False
                Frm.PnlMC.Visible = False
                Frm.PnlPCancel.Visible = False
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = False
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True
                ' Top is reset to the header offset, now measured inside PnlInternal instead of
                ' the counter panel.
                Top = Height * 0.054
                'internal Standby Zeit
                With Frm.PnlIStandby
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIStandbyValue
                    .AutoSize = True
                    .Visible = True
                    ' StandByRealTime is shown read-only here. Its text box and button are hidden,
                    ' so this mode offers no way to edit it.
                    .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") + " h"
                    .Left = 0.75 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtIStandby.Visible = False
                Frm.BtnIStandby.Visible = False 'Low/Save


                'internal Blower Run
                With Frm.PnlIBlowerR
                    .Width = PnlWidth
                    .Height = PnlHeight
                    ' This row is right-aligned inside the band. With the example's width of 1000,
                    ' the band is 930 wide and PnlWidth is 432, so Left = 930 − 9 − 432 = 489,
                    ' which puts the two counters in the left and right halves.
                    .Left = Frm.PnlInternal.Width - distanceH - PnlWidth
                    .Top = Top
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") + " h"
                    .Left = 0.75 * PnlWidth - .Width
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtIBlowerR.Visible = False
                Frm.BtnIBlowerR.Visible = False 'Low/Save


                ' The band's height is the row's bottom edge plus two gaps. With the example
                ' numbers that is 38 + 36 + 8 = 82.
                Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * distanceV
                'Buttons
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = Width * 0.93
                    .Height = Height * 0.1

                    ' The button strip goes 3% of the form height below the internal band, not
                    ' below the counter panel as in Factory mode.
                    .Top = Height * 0.03 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                    .Left = Width * 0.04
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False
                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(9)  'Send
                    ' The Service buttons use 10%, 40% and 70% of the strip. BtnADU is laid out
                    ' there although it was hidden just above.
                    .Left = 0.1 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(7)  'Reset
                    .Left = 0.4 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnADU
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(10)  'ADU
                    .Left = 0.7 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            Else
                ' This branch covers Manufacturer mode and any other mode that is neither Factory
                ' nor Service. It builds the full internal band: two columns of four rows with
                ' combos, editable real-time counters and serial-number fields.
                Frm.PnlInternal.Visible = True

                ' This band starts 4% of the form height below the counter panel, compared with 3%
                ' in Service mode.
                Top = Height * 0.04 + Frm.PnlCounter.Top + Frm.PnlCounter.Height

                'Layout


                distanceV = Frm.PnlCounter.Height * 0.015
                distanceH = Frm.PnlCounter.Width * 0.02
                PnlHeight = Frm.PnlFilterD.Height
                PnlWidth = 0.96 * Frm.PnlCounter.Width
                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = 0.93 * Width
                    .Left = 0.04 * Width
                    .Top = Top
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With
                'Buttons '
                'internal
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(21)
                    .Left = 0.0282 * Width
                    .Top = 0.00675 * Height
                End With
                ' Only PnlIStandbyD stays hidden. Every other internal row is shown before it is
                ' positioned.
                Frm.PnlDIntro.Visible = True
                Frm.PnlDSVersion.Visible = True
                Frm.PnlDTherapy.Visible = True
                Frm.PnlMC.Visible = True
                Frm.PnlPCancel.Visible = True
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = True
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True
                Top = Height * 0.054
                'internal Display Intro Design
                With Frm.PnlDIntro
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblDIntro
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(23)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboDIntro
                    .Visible = True
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    i = 0
                    ' Like the slumber list, a zero step shows language entry 19. Unlike slumber,
                    ' the other entries are divided by Convert before the Unit is appended. The
                    ' three lists below follow this same pattern with their own parameters.
                    Do While i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min <= DevicePara(ParaNames.DisplayIntro).Max
                        If (i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).Convert & " " & DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        i = i + 1
                    Loop
                    ' The selection uses the same steps-from-Min formula as every other list. A
                    ' stored value outside the list's range throws here and stops the whole
                    ' layout.
                    .SelectedIndex = (DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep
                End With

                'internal Display SW Version
                Top = Top + (PnlHeight + distanceV)
                With Frm.PnlDSVersion
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblDSVersion
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(24)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboDSVersion
                    .Visible = True
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min <= DevicePara(ParaNames.DisplaySWVersion).Max
                        If (i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep
                End With

                'internal Display Therapy Design
                Top = Top + (PnlHeight + distanceV)
                With Frm.PnlDTherapy
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblDTherapy
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(25)  'Display Therapy
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboDTherapy
                    .Visible = True
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min <= DevicePara(ParaNames.DisplayTherapy).Max
                        If (i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).Convert & " " & DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep
                End With
                'internal Display MC Design.
                Top = Top + (PnlHeight + distanceV)
                With Frm.PnlMC
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblMC
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(26)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboMC
                    .Visible = True
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min <= DevicePara(ParaNames.EEPROMStorage).Max
                        If (i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).Convert & " " & DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep
                End With
                'internal Power Cancel Design
                distanceH = Frm.PnlInternal.Width - distanceH - PnlWidth
                ' Top is reset so the right column's first row lines up with the left column's
                ' first row.
                Top = Height * 0.054
                With Frm.PnlPCancel
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblPCancel
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(27)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboPCancel
                    .Visible = True
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min <= DevicePara(ParaNames.DisplayParameter).Max
                        If (i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).Convert & " " & DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        i = i + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep
                End With
                'internal IStandby
                Top = Top + (PnlHeight + distanceV)

                With Frm.PnlIStandby
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' The internal standby time can be edited in this mode. The text box uses the same
                ' ruler sizing and the same 50% split with its " h" label as the editable counter
                ' rows above.
                With Frm.TxtIStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                    .Left = (0.5 * PnlWidth) - .Width
                    .Top = (PnlHeight - .Height) / 2
                End With
                With Frm.LblIStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnIStandby
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With


                'internal IBlowerRUN
                Top = Top + (PnlHeight + distanceV)
                With Frm.PnlIBlowerR
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .Left = distanceH
                    .Top = Top
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' The blower real-time field follows the same editable pattern as the standby
                ' field above it in this column.
                With Frm.TxtIBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                    .Left = (0.5 * PnlWidth) - .Width
                    .Top = (PnlHeight - .Height) / 2
                End With

                With Frm.LblIBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnIBlowerR
                    .Visible = True
                    .Height = PnlHeight * 0.8
                    .Width = PnlWidth * 0.3
                    .Left = 0.65 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)  'Low
                End With

                'internal SN
                Top = Top + (PnlHeight + distanceV)
                With Frm.PnlSN
                    .Left = distanceH
                    .Top = Top
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblSN
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(29)
                    .Left = 0.02 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.TxtSN
                    .Visible = True
                    .Width = PnlWidth * 0.2
                    ' The text box borrows the combo's height so its top and bottom line up with
                    ' the combos in the rows above.
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.25 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    ' The serial-number box shows the first 16 characters of the stored value,
                    ' trimmed. The controller box below shows the last 16. A 32-character value
                    ' therefore splits cleanly, while a 20-character value shows characters 5 to
                    ' 16 in both boxes.
                    .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    .ForeColor = Color.Black
                End With
                With Frm.LblController
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(46)
                    .Left = 0.52 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.TxtController
                    .Visible = True
                    .Width = PnlWidth * 0.2
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.75 * PnlWidth
                    .Top = (PnlHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Text = Trim(Right(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                End With

                With Frm.PnlInternal
                    ' The band height is taken from PnlMC, the fourth row of the left column. The
                    ' right column also has four rows of the same height, so both columns end at
                    ' the same y position.
                    .Height = Frm.PnlMC.Height + Frm.PnlMC.Top + 2 * distanceV
                End With

                'internal Buttons

                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = Width * 0.93
                    .Height = Height * 0.1
                    ' The button strip follows the internal band with a 4% gap, matching the gap
                    ' above the band in this mode.
                    .Top = Height * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                    .Left = Width * 0.04
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = True
                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(9)  'Send
                    ' Four slots at 4%, 28%, 52% and 76%, each 20% wide, leave 4% gaps at both
                    ' ends and between slots. BtnADU keeps its slot even though it is hidden here.
                    .Left = 0.04 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(7)  'Reset
                    .Left = 0.28 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnADU
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(10)  'ADU
                    .Left = 0.52 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
                With Frm.BtnEndcheck
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = PRFrmMain.ServiceLng(47)  'Endcheck
                    .Left = 0.76 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            End If
            '---------------------------------------------------------------------------------------
            If ServiceMode = ServiceModes.Service Then
                Window = False
                StrSN = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                Window = devicedef.RCIParameterDefinition.isSerialNumberValid(StrSN)

                If Not Window Then
                    With Frm.PnlSNSerivce
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = Width * 0.45
                        .Height = Height * 0.1
                        ' The serial-entry panel sits 3% of the form height below the button strip
                        ' and is 45% wide, which is the width of the left column above it.
                        .Top = Height * 0.03 + Frm.PnlButtons.Top + Frm.PnlButtons.Height
                        .Left = Width * 0.04
                        .Parent = Frm
                    End With
                    With Frm.LblSNService
                        .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                        .BackColor = PRFrmMain.BackColor
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(29)
                        .Left = 0.0282 * Width
                        ' This header uses a smaller vertical offset than the other section
                        ' headers.
                        .Top = 0.0005 * Height
                    End With

                    ' The row metrics come from the right column's PnlDTA width, and Top is reset
                    ' to 4% of the form height inside the new panel. PnlHeight is still the shared
                    ' row height.
                    distanceV = Frm.PnlCounter.Height * 0.015
                    distanceH = Frm.PnlDTA.Width * 0.02
                    Top = Height * 0.04
                    PnlWidth = 0.96 * Frm.PnlDTA.Width
                    'Panel
                    With Frm.PnlServicePnl
                        .Left = distanceH
                        .Top = Top
                        .Width = PnlWidth
                        .Height = PnlHeight
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .Visible = True
                    End With

                    With Frm.LblSNPnl
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(29)
                        .Left = 0.02 * PnlWidth
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.TxtSNPnl
                        .AutoSize = True
                        .Text = ""
                        .Width = PnlWidth * 0.2
                        ' The text box starts just past the label: 2% of the row plus 110% of the
                        ' label's auto-sized width. The label must therefore be sized before this
                        ' line runs.
                        .Left = 0.02 * PnlWidth + 1.1 * Frm.LblSNPnl.Width
                        .Top = (PnlHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    End With

                    With Frm.BtnSNPnl
                        .Text = PRFrmMain.BtnLng(0)  'save
                        .Height = PnlHeight * 0.8
                        .Width = PnlWidth * 0.3
                        .Left = 0.65 * PnlWidth
                        .Top = (PnlHeight - .Height) / 2
                        ' This save button takes the form background colour, unlike the other
                        ' buttons, which take the main form's back colour.
                        .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    End With
                    Frm.PnlSNSerivce.Visible = True
                Else
                    Frm.PnlSNSerivce.Visible = False
                End If
            Else
                Frm.PnlSNSerivce.Visible = False
            End If

            ' The three main containers are made visible only after every child has been placed.
            Frm.PnlCounter.Visible = True
            Frm.PnlDTA.Visible = True
            Frm.PnlButtons.Visible = True
            ' IsInitialized is reached only when no exception occurred. A failed layout leaves it
            ' as it was.
            Frm.IsInitialized = True
        Catch ex
            ' An exception is reported only when Debugvar is set. Otherwise it is swallowed, and
            ' controls placed before the failure keep their new positions while the rest keep
            ' their old ones.
            If Debugvar Then ErrorMessage("DesignView(FrmTimesCounters), " + ex.ToString, "AutoTREND")
        Finally
            ' Disposal in Finally runs on both the success path and the error path.
            BorderPen.Dispose()
            Sform.Dispose()
        End Try
    End Function

End Class
