' Lays out the times-and-counters form for the current service mode, sizing and placing every
' panel, label, text box, combo box and button from the form's width and height, and filling them
' with values read from DevicePara. The top left frame holds the counter rows. On its right, a
' date and time frame sits above an alarm clock frame whose bottom lines up with the counter
' frame. Below them each mode builds its own lower section: in point mode a two-button bar; in
' service mode a hidden service counter strip, an internal frame with two rows, two layouts handed
' to the form and a three-button bar; in install mode a hidden strip, a two-column settings frame
' and a four-button bar. Row height, gap, margin and row width are worked out once from the
' counter frame, and NextTop advances by one row height plus one gap per row. The form is marked
' initialized only after every step has run.
Imports ObdeRa.common
Imports System.Windows.Forms

Partial Public Class PointS20
    Inherits MonoLevel


    ''' <summary>
    ''' The layout is applied to Frm as a side effect. No value is ever assigned to the function
    ''' result, so callers always receive Nothing. Every size is a fraction of Frm.Width and
    ''' Frm.Height as they are when the method starts, so a later resize is reflected only if the
    ''' method runs again. Each parameter that fills a combo box needs a positive VStep, because its
    ''' fill loop only ends once the stepped value passes Max. Each displayed value is divided by
    ''' that parameter's Convert.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters) As Object
        Dim i As Long
        Dim j As Long
        Dim count As Long
        Dim Pen1 As New Pen(Color.DarkGoldenrod)
        Dim structDate As Date
        Dim ex As Exception
        Dim drawFormat As New StringFormat()
        Try
            drawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            ' Any earlier Brush is disposed before a new black one replaces it, so calling the
            ' method repeatedly does not pile up undisposed brushes on the shared member.
            Fonts = FontNormal
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            'Main frame
            i = Frm.Width
            ' i and j are the form width and height in pixels. The worked numbers in these
            ' comments assume a form 800 wide and 600 high, outside install mode unless stated
            ' otherwise.
            j = Frm.Height
            Frm.TxtBlowerD.Visible = False
            Frm.PnlCounter.BorderStyle = BorderStyle.Fixed3D
            ' The counter frame is 0.45 of the form width, which is 360 pixels. In install mode it
            ' gets 0.35 of the height (210 pixels) instead of 0.4 (240 pixels). Because hgtPnl is
            ' derived from this height, that one choice scales every row on the form, including
            ' the rows in the right-hand frames and in the lower section.
            Frm.PnlCounter.Width = CInt(i * 0.45)
            If ServiceMode = eops20ServiceMode.ModeInstall Then
                Frm.PnlCounter.Height = CInt(j * 0.35)
            Else
                Frm.PnlCounter.Height = CInt(j * 0.4)
            End If


            Frm.PnlCounter.Top = CInt(j * 0.03)
            Frm.PnlCounter.Left = CInt(i * 0.04)
            ' Attaching the frame to Frm makes its Top and Left relative to the form's client
            ' area. For 800 by 600 it starts at 32, 18.
            Frm.PnlCounter.Parent = Frm
            Frm.LblCounter.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCounter.BackColor = PRFrmMain.BackColor
            Frm.LblCounter.AutoSize = True
            Frm.LblCounter.Text = PRFrmMain.ServiceLng(0)
            ' The frame caption sits at 23, 4 for 800 by 600 (0.0282 × 800 = 22.56 and 0.00675 ×
            ' 600 = 4.05, both rounded by CInt). This places it above the first row, which starts
            ' at 32. The DTA, alarm, service counter and internal frames place their captions with
            ' the same fractions.
            Frm.LblCounter.Left = CInt(0.0282 * i)
            Frm.LblCounter.Top = CInt(0.00675 * j)

            ' The gap between rows is 1.5 % of the counter frame height: CInt(3.6) = 4 for a
            ' 240-pixel frame and CInt(3.15) = 3 for the 210-pixel install frame. The left margin
            ' of each row is 2 % of the frame width, CInt(7.2) = 7.
            Dim pnlSpace As Long = CInt(0.015 * Frm.PnlCounter.Height)
            Dim lftLbl As Long = CInt(0.02 * Frm.PnlCounter.Width)
            Dim NextTop As Long
            Dim wdth As Long
            Dim hgtPnl As Long

            'Filter cycle
            NextTop = CInt(0.054 * j)
            ' The rows are 0.96 of the frame width: CInt(345.6) = 346 in a 360-pixel frame.
            ' Together with the 7-pixel left margin, this leaves 7 pixels on the right as well.
            wdth = CInt(0.96 * Frm.PnlCounter.Width)
            ' Height of one counter row. The panel holds the caption offset, six row heights and
            ' seven gaps. For a 600-pixel form outside install mode, PnlCounter.Height is 240,
            ' pnlSpace is CInt(3.6) = 4 and NextTop is 32. That gives (240 - 28 - 32) / 6 = 30.
            ' Every later row reuses this height, in the right-hand panels and in the panels
            ' below.
            hgtPnl = (Frm.PnlCounter.Height - 7 * pnlSpace - NextTop) / 6
            With Frm.PnlFilterD
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblFilterD
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(1) & " (" & PRFrmMain.ServiceLng(39) & ")"
                .Left = CInt(0.02 * wdth)
                ' The label's Text and AutoSize are set before .Height is read, so the label
                ' already has its final height when it is centred in the row. For a label 13
                ' pixels high in a 30-pixel row, Top is CInt(8.5), which banker's rounding turns
                ' into 8.
                .Top = CInt((hgtPnl - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.CboFilterD
                .ForeColor = Color.Black
                .Items.Clear()
                count = 0
                ' Lists every value from Min to Max in steps of VStep. Each entry is divided by
                ' Convert and given an hour suffix. For Min 10, VStep 5, Max 30 and Convert 5, the
                ' loop adds "2 h" to "6 h", which is five entries, and stops when count reaches 5
                ' because 35 exceeds Max. If Min is greater than Max, the list stays empty.
                Do While count * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
                    Frm.CboFilterD.Items.Add((((count * DevicePara(ParaNames.FilterCycle).VStep) + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert) & " h")
                    count = count + 1
                Loop
                ' Turns the stored value into a list position using the same step. With Min 10 and
                ' VStep 5, a Value of 20 selects index 2. A Value below Min or beyond the listed
                ' range gives an index outside the list. The combo box then throws, and the Catch
                ' block ends the whole layout at this point.
                Frm.CboFilterD.SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
            End With

            'Fitler cycle value
            If ServiceMode = eops20ServiceMode.ModePoint Then
                ' In point mode the filter cycle is shown read-only as a label, and the combo box
                ' is filled but hidden. In the other modes the combo box is shown for editing and
                ' the label is hidden.
                With Frm.LblFilterDValue
                    .Visible = True
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
                    ' The label's Text is set before .Width is read, so subtracting the width puts
                    ' the label's right edge at 0.75 of the row width, which is 259.5 for a
                    ' 346-pixel row. The Double result is converted to the integer Left when it is
                    ' assigned.
                    .Left = 0.75 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.CboFilterD.Visible = False
            Else
                Frm.LblFilterDValue.Visible = False
                With Frm.CboFilterD
                    .Visible = True
                    ' The combo box spans 0.65 to 0.95 of the row: 104 pixels wide, starting at
                    ' 225 in a 346-pixel row. The delete buttons in the rows below use the same
                    ' slot, so the editable controls line up in one column.
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                End With
            End If

            'Blower cycle
            With Frm.PnlBlowerD
                ' The blower cycle panel takes the same position as the filter cycle panel, which
                ' is why NextTop is not advanced here. This method never makes it visible.
                .Visible = False
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.CboBlowerD
                .ForeColor = Color.Black
                .Items.Clear()
                count = 0
                ' Fills the blower cycle list in the same way as the filter cycle list, using the
                ' BlowerCycle parameter's Min, Max, VStep and Convert. The same positive-VStep and
                ' in-range-Value rules apply to the SelectedIndex that follows.
                Do While count * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min <= DevicePara(ParaNames.BlowerCycle).Max
                    .Items.Add((((count * DevicePara(ParaNames.BlowerCycle).VStep) + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert) & " h")
                    count = count + 1
                Loop
                .SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
            End With

            If ServiceMode = eops20ServiceMode.ModePoint Then
                ' In point mode the blower cycle caption is centred vertically like the other
                ' captions, and the standby sub-caption is hidden.
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) & " (" & PRFrmMain.ServiceLng(40) & ")"
                    .Left = CInt(0.02 * wdth)
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                Frm.LblBlowerDS.Visible = False
                With Frm.LblBlowerDValue
                    .Visible = True
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.BlowerCycle).Value / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
                    .Left = 0.75 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.CboBlowerD.Visible = False
            Else
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(2) & " (" & PRFrmMain.ServiceLng(40) & ")"
                    .Left = CInt(0.02 * wdth)
                    ' Outside point mode the caption is pinned to the top of the row, and
                    ' LblBlowerDS fills the lower half starting at hgtPnl / 2, giving a two-line
                    ' caption. With a 30-pixel row the second line starts at 15, so the two labels
                    ' fit only while each is about half a row high.
                    .Top = 0
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblBlowerDS
                    .Visible = True
                    .AutoSize = True
                    ' The second caption line shows the StandByCycle value divided by its Convert,
                    ' without a number format. A non-whole result therefore appears with all of
                    ' its decimals.
                    .Text = "(" & PRFrmMain.ServiceLng(28) & " " & DevicePara(ParaNames.StandByCycle).Value / DevicePara(ParaNames.StandByCycle).Convert & " h)"
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt(hgtPnl / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                Frm.LblBlowerDValue.Visible = False
                With Frm.CboBlowerD
                    .Visible = True
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                End With
            End If


            'Filter age
            NextTop = NextTop + hgtPnl + pnlSpace
            ' Each following row starts one row height plus one gap lower. In the 800 by 600
            ' example the filter age row starts at 32 + 30 + 4 = 66, then standby at 100, blower
            ' runtime at 134 and therapy at 168, so the last row ends at 198 inside the 240-pixel
            ' frame.
            With Frm.PnlFilterAge
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblFilterAge
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(3)
                .Left = CInt(0.02 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With


            ' The filter age row has only two layouts, install and the rest. That is why its
            ' delete button is shown in point mode as well, unlike the standby, blower runtime and
            ' therapy rows, which hide their delete button in point mode.
            If ServiceMode = eops20ServiceMode.ModeInstall Then
                With Frm.TxtFilterAge
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    ' LblTest is used as a ruler: with AutoSize on and a seven-digit text, its
                    ' width and height measure seven digits in the label font. The text box is
                    ' made 10 % wider than that, and exactly that high, so it can show a
                    ' seven-digit value without a border.
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0")
                    ' The text box ends at the middle of the row (173 pixels for a 346-pixel row).
                    ' The " h" unit label is placed to start at the same point, so the editable
                    ' number and its unit read as one value. The text box holds only the number
                    ' formatted with one decimal, without the unit.
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With

                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnFADelete
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            Else
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    ' Outside install mode the value with its unit is a single label whose right
                    ' edge is at 0.45 of the row width. This leaves the space from 0.65 onward for
                    ' the delete button.
                    .Left = CInt(0.45 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            'Standby
            NextTop = NextTop + hgtPnl + pnlSpace
            With Frm.PnlStandby
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblStandby
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(4)
                .Left = CInt(0.02 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The standby row, and the blower runtime and therapy rows after it, each have three
            ' layouts. Point mode shows a read-only value ending at 0.75 of the row and hides the
            ' text box and delete button. Service mode shows a read-only value ending at 0.45 and
            ' a delete button. Install mode, the final Else, shows the editable text box with its
            ' unit label and a delete button. Every branch sets Visible on each control it uses,
            ' because an earlier call in another mode may have left it hidden or shown.
            If ServiceMode = eops20ServiceMode.ModePoint Then
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.75 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.BtnSBDelete.Visible = False
            ElseIf ServiceMode = eops20ServiceMode.ModeService Then
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.45 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    ' The delete button is 0.8 of the row height, 24 pixels in a 30-pixel row, and
                    ' is centred vertically at (30 − 24) / 2 = 3.
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            Else
                With Frm.TxtStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0")
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With

                With Frm.LblStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            'Blower cycle runtime
            NextTop = NextTop + hgtPnl + pnlSpace
            With Frm.PnlBlowerR
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblBlowerR
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(5)
                .Left = CInt(0.02 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Same three-way layout as the standby row, reading the BlowerTime parameter instead.
            If ServiceMode = eops20ServiceMode.ModePoint Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.75 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.BtnBlowerRDelete.Visible = False
            ElseIf ServiceMode = eops20ServiceMode.ModeService Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.45 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            Else
                With Frm.TxtBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With

                With Frm.LblBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            'Therapy
            NextTop = NextTop + hgtPnl + pnlSpace
            With Frm.PnlTherapy
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblTherapy
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(6)
                .Left = CInt(0.02 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Same three-way layout again, for the TherapyTime parameter.
            If ServiceMode = eops20ServiceMode.ModePoint Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.75 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.BtnTherapyDelete.Visible = False
            ElseIf ServiceMode = eops20ServiceMode.ModeService Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.45 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            Else
                With Frm.TxtTherapy
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With

                With Frm.LblTherapyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            'Alarmclock and DTA
            With Frm.PnlDTA
                ' The date and time frame is the same width as the counter frame and starts at the
                ' same Top.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(i * 0.45)
                ' The DTA frame's height is what is left of the counter frame height after four
                ' rows and five gaps. For the 240-pixel frame this is 240 − 120 − 20 = 100 pixels,
                ' and for the 210-pixel install frame it is 210 − 104 − 15 = 91. That leaves room
                ' for the caption and two rows.
                .Height = CInt(Frm.PnlCounter.Height - 4 * hgtPnl - 5 * pnlSpace)
                .Top = CInt(j * 0.03)
                ' Starting at 0.52 of the form width (416) leaves a gap after the counter frame,
                ' which ends at 0.49 (392). With its 360-pixel width the frame ends at 776.
                .Left = CInt(i * 0.52)
                .Parent = Frm
            End With
            With Frm.LblDTA
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(32)
                .Left = CInt(0.0282 * i)
                .Top = CInt(0.00675 * j)
            End With

            ' The row measures are recomputed for the right-hand column. pnlSpace is still taken
            ' from the counter frame height and hgtPnl is kept as it is, so the rows here are the
            ' same height and spacing as the counter rows. Only the margin and row width come from
            ' PnlDTA, and they match because both frames are 360 wide.
            pnlSpace = CInt(0.015 * Frm.PnlCounter.Height)
            lftLbl = CInt(0.02 * Frm.PnlDTA.Width)
            NextTop = CInt(0.054 * j)
            wdth = CInt(0.96 * Frm.PnlDTA.Width)
            'Date
            With Frm.PnlDate
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .Visible = True
            End With
            With Frm.LblDate
                .AutoSize = True
                .Text = PRFrmMain.NightLng(2)
                .Left = CInt(0.02 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.m_DatePicker
                ' The date row holds two caption and picker pairs: captions at 0.02 and 0.52 of
                ' the row, pickers at 0.25 and 0.75, each picker 0.2 of the row wide. The time
                ' picker copies the date picker's width so both pickers match. The alarm row and
                ' the serial number row further down use the same four positions.
                .Width = 0.2 * wdth
                .Left = 0.25 * wdth
                .Top = (hgtPnl - .Height) / 2
            End With
            'time
            With Frm.LblTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = CInt(0.52 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.m_TimePicker
                .Width = Frm.m_DatePicker.Width
                .Left = 0.75 * wdth
                .Top = (hgtPnl - .Height) / 2
            End With

            NextTop = NextTop + hgtPnl + pnlSpace
            With Frm.PnlTime
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                ' This row uses the background colour rather than the panel colour, so only its
                ' button stands out. The button takes the right half of the row, from 0.5 to 1.0
                ' of wdth.
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End With
            With Frm.BtnSendPCTime
                .Height = hgtPnl * 0.8
                .Width = wdth * 0.5
                .Left = wdth * 0.5
                .Top = (hgtPnl - .Height) / 2
                .BackColor = PRFrmMain.BackColor
                .Text = PRFrmMain.ServiceLng(50)
            End With

            'Alarm clock
            With Frm.PnlAlarm
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(i * 0.45)
                ' The alarm frame's height leaves out only four gaps, one fewer than the DTA
                ' frame: 240 − 120 − 16 = 104. Its Top puts its bottom edge level with the counter
                ' frame's bottom: 18 + 240 − 104 = 154, so it ends at 258. Since the DTA frame
                ' ends at 118, the two right-hand frames are separated by 36 pixels.
                .Height = CInt(Frm.PnlCounter.Height - 4 * hgtPnl - 4 * pnlSpace)
                .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
                .Left = CInt(i * 0.52)
                .Parent = Frm
                .Visible = True
            End With
            With Frm.LblAlarm
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(48)
                .Left = CInt(0.0282 * i)
                .Top = CInt(0.00675 * j)
            End With

            pnlSpace = CInt(0.015 * Frm.PnlCounter.Height)
            ' PnlAlarm has the same width as PnlDTA, both 0.45 of the form width, so widths taken
            ' from PnlDTA fit the alarm rows as well. NextTop restarts at the caption offset inside
            ' the alarm panel.
            lftLbl = CInt(0.02 * Frm.PnlDTA.Width)
            NextTop = CInt(0.054 * j)
            wdth = CInt(0.96 * Frm.PnlDTA.Width)

            With Frm.PnlActiveAlarm
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            Dim s As String
            ' The checkbox caption comes from getResourceString, which is given the language list,
            ' index 34 and an English text. The other captions in this method read the list
            ' directly.
            s = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
            With Frm.ChkActiveAlarm
                .Text = s
                .Left = CInt(0.02 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .Width = CInt(0.8 * wdth)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .ForeColor = Color.Black
                ' Any nonzero alarm clock state counts as active.
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With

            NextTop = NextTop + hgtPnl + pnlSpace
            With Frm.PnlAlarmPara
                .Left = lftLbl
                .Top = NextTop
                .Width = wdth
                .Height = hgtPnl
                ' The colour of the alarm parameter row, and the Enabled state of its pickers,
                ' follow the checkbox only as it stands during this layout. This method does not
                ' handle later changes to the checkbox.
                If Frm.ChkActiveAlarm.Checked = True Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.LblAlarmTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = CInt(0.02 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                If Frm.ChkActiveAlarm.Checked = True Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.DTPAlarm
                .Width = CInt(wdth * 0.2)
                .Left = CInt(0.25 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .ForeColor = Color.Black
                count = 0
                ' TimeSerial builds a time from the stored hour and minute, with zero seconds, on
                ' the first day of year 1. Adding 1999 years moves it into the date range a
                ' DateTimePicker accepts, while keeping the hour and minute unchanged.
                structDate = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0)
                structDate = DateAdd(DateInterval.Year, 1999, structDate)
                .Value = structDate
                If Frm.ChkActiveAlarm.Checked = True Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With
            With Frm.LblSlumber
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(37)
                .Left = CInt(0.52 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                If Frm.ChkActiveAlarm.Checked = True Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.CboSlumber
                .Width = CInt(wdth * 0.2)
                .Left = CInt(0.75 * wdth)
                .Top = CInt((hgtPnl - .Height) / 2)
                .ForeColor = Color.Black
                .Items.Clear()
                count = 0
                ' Lists snooze values from Min to Max in steps of VStep. A value of exactly 0 is
                ' shown with the text from DeviceLng(19) instead of a number. Unlike the cycle
                ' lists, these values are not divided by Convert; they are shown as stored,
                ' followed by the parameter's Unit. For Min 0, VStep 5 and Max 15 the entries are
                ' that text, then 5, 10 and 15.
                Do While count * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
                    If (count * DevicePara(ParaNames.AlarmClockSlumber).VStep) + DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
                        .Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        .Items.Add(((count * DevicePara(ParaNames.AlarmClockSlumber).VStep) + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    count = count + 1
                Loop
                ' Maps the stored snooze value to its list position in the same way as the cycle
                ' lists. A value outside the listed range ends the layout through the Catch block.
                .SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
                If Frm.ChkActiveAlarm.Checked = True Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With


            ' From here the lower part of the form depends on the mode. Each branch hides the
            ' frames it does not use, because they may still be visible from an earlier call in
            ' another mode.
            If ServiceMode = eops20ServiceMode.ModePoint Then
                'POINT
                Frm.PnlSCounter.Visible = False
                Frm.PnlInternal.Visible = False
                Frm.PnlSNSerivce.Visible = False
                Frm.PnlMenu.Visible = False

                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(i * 0.93)
                    .Height = CInt(j * 0.1)
                    ' In point mode the button bar sits right under the counter frame, with a gap
                    ' of 3 % of the form height: CInt(18 + 18 + 240) = 276. It is 744 wide and 60
                    ' high for an 800 by 600 form.
                    .Top = CInt(j * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height)
                    .Left = CInt(i * 0.04)
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False

                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(9)
                    .Text = PRFrmMain.ServiceLng(33)
                    ' The two visible point-mode buttons take the slots starting at 0.2 and 0.6 of
                    ' the bar, each 0.2 wide. Each is half the bar's height and centred
                    ' vertically: 30 high at Top 15 in a 60-pixel bar.
                    .Left = CInt(0.2 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(7)
                    .Left = CInt(0.6 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

            ElseIf ServiceMode = eops20ServiceMode.ModeService Then
                'SERVICE
                Frm.PnlSCounter.Visible = False
                ' The service counter strip is hidden here and never shown by this method. It is
                ' still laid out because the internal frame takes its Top from the strip further
                ' down, so the strip fixes where the internal frame appears.
                Frm.PnlInternal.Visible = True
                pnlSpace = CInt(0.015 * Frm.PnlCounter.Height)
                lftLbl = CInt(0.02 * Frm.PnlCounter.Width)
                ' The row height is read back from PnlFilterD, the first counter row, so the rows
                ' in this section match the counter rows exactly. This also applies after the DTA
                ' and alarm sections changed the margin and row width.
                hgtPnl = Frm.PnlFilterD.Height
                wdth = CInt(0.96 * Frm.PnlCounter.Width)
                NextTop = CInt(0.054 * j)

                With Frm.PnlSCounter
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(i * 0.93)
                    ' A first height for the strip: one caption offset, one row and one gap (32 +
                    ' 30 + 4 = 66). It is replaced further down once the rows are placed.
                    .Height = NextTop + hgtPnl + pnlSpace
                    .Top = CInt(j * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height)
                    .Left = CInt(i * 0.04)
                    .Parent = Frm
                End With
                With Frm.LblSCounter
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(45)
                    .Left = CInt(0.0282 * i)
                    .Top = CInt(0.00675 * j)
                End With
                'Standby
                With Frm.PnlSStandby
                    .Left = lftLbl
                    .Top = NextTop
                    .Height = hgtPnl
                    ' The strip has two side-by-side panels, each 0.3 of the strip width
                    ' (CInt(223.2) = 223 for a 744-pixel strip). The second panel starts 0.4 of
                    ' the strip width further right than the first.
                    .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
                    ' Positions inside the strip panels are fractions of wdth, the 346-pixel
                    ' counter row width, not of the 223-pixel strip panel. The value's right edge
                    ' at 0.45 × 346 ≈ 156 still falls inside the panel.
                    .Left = 0.45 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtSStandby.Visible = False

                'Runtime servicefan
                With Frm.PnlSBlowerR
                    .Left = lftLbl + Frm.PnlSCounter.Width * 0.4
                    .Top = NextTop
                    .Height = hgtPnl
                    .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
                    .Left = 0.45 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtSBlowerR.Visible = False

                With Frm.BtnSCDelete
                    .Text = PRFrmMain.ServiceLng(44)
                    .Height = CInt(hgtPnl * 0.8)
                    .Width = CInt(Frm.PnlSCounter.Width * 0.15)
                    ' The delete button starts 0.1 of the strip width past the second panel: 305 +
                    ' 223 + 74.4, rounded to 602. Its width is CInt(111.6) = 112, so it ends at
                    ' 714, inside the 744-pixel strip.
                    .Left = CInt(Frm.PnlSBlowerR.Left + Frm.PnlSBlowerR.Width + Frm.PnlSCounter.Width * 0.1)
                    ' Adding NextTop puts the button in the same coordinates as the row panels,
                    ' centred on their height.
                    .Top = NextTop + (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                End With

                ' The strip's final height is the first row's bottom plus two gaps: 8 + 32 + 30 =
                ' 70.
                Frm.PnlSCounter.Height = pnlSpace * 2 + Frm.PnlSStandby.Top + Frm.PnlSStandby.Height
                ' NextTop now holds the strip's Top (276 in the example), so the internal frame is
                ' placed exactly where the hidden strip is.
                NextTop = Frm.PnlSCounter.Top
                pnlSpace = CInt(0.015 * Frm.PnlCounter.Height)
                lftLbl = CInt(0.02 * Frm.PnlCounter.Width)
                hgtPnl = Frm.PnlFilterD.Height
                wdth = CInt(0.96 * Frm.PnlCounter.Width)

                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    ' The internal frame is as wide as the button bar, 0.93 of the form width,
                    ' starting at the same 4 % margin.
                    .Width = CInt(0.93 * i)
                    .Left = CInt(0.04 * i)
                    .Top = NextTop
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With

                'Intern
                With Frm.LblInternal
                    .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(22)
                    .Left = CInt(0.0282 * i)
                    .Top = CInt(0.00675 * j)
                End With

                ' These rows are used only in install mode and are hidden here, so that an earlier
                ' install-mode layout does not leave them showing.
                Frm.PnlDIntro.Visible = False
                Frm.PnlDSVersion.Visible = False
                Frm.PnlDTherapy.Visible = False
                Frm.PnlMC.Visible = False
                Frm.PnlPCancel.Visible = False
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = False

                'Standby runtime
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True
                ' Rows inside the internal frame start again at the caption offset, because their
                ' positions are relative to the frame.
                NextTop = CInt(0.054 * j)
                With Frm.PnlIStandby
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                    ' In service mode both internal rows are read-only: the value's right edge is
                    ' at 0.75 of the row, and the text box and delete button are hidden.
                    .Left = 0.75 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtIStandby.Visible = False
                Frm.BtnIStandby.Visible = False

                With Frm.PnlIBlowerR
                    .Width = wdth
                    .Height = hgtPnl
                    ' The second row is placed on the same line as the first, mirrored to the
                    ' right edge of the internal frame: 744 − 7 − 346 = 391. This leaves a 7-pixel
                    ' margin on that side too.
                    .Left = Frm.PnlInternal.Width - lftLbl - wdth
                    .Top = NextTop
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                    .Left = 0.75 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtIBlowerR.Visible = False
                Frm.BtnIBlowerR.Visible = False

                ' The internal panel ends two gaps below its lowest row. Both rows share NextTop, so
                ' PnlIBlowerR stands for both.
                Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + pnlSpace * 2
                ' The next section starts 3 % of the form height below the internal frame. In the
                ' example that frame is 30 + 32 + 8 = 70 high at Top 276, so NextTop becomes 276 +
                ' 70 + 18 = 364, a Double that NextTop stores as a whole number.
                NextTop = Frm.PnlInternal.Height + Frm.PnlInternal.Top + 0.03 * j

                ' The menu frame and the serial frame are laid out by the form itself, using the
                ' form size, this starting position and the shared row width and height.
                Frm.layoutMenuActive(i, j, NextTop, wdth, hgtPnl)
                Frm.layoutSerialPanel(i, j, NextTop, wdth, hgtPnl)

                'BUTTONS
                NextTop = Frm.PnlMenu.Height + Frm.PnlMenu.Top + 0.03 * j
                ' The button bar's Top is read from PnlMenu's Top and Height after the two form
                ' calls above, so in service mode its position depends on where those calls left
                ' the menu frame.
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(i * 0.93)
                    .Height = CInt(j * 0.1)
                    .Top = NextTop
                    .Left = CInt(i * 0.04)
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False

                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(9)
                    ' Three visible buttons, each 0.2 of the bar wide, start at 0.1, 0.4 and 0.7
                    ' of the bar, with 0.1 between neighbours.
                    .Left = CInt(0.1 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(7)
                    .Left = CInt(0.4 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

                With Frm.BtnADU
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(10)
                    .Left = CInt(0.7 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

            Else
                'INSTALL
                Frm.PnlSCounter.Visible = False
                ' In install mode the service counter strip is again laid out but kept hidden, and
                ' the internal frame takes its place. The menu frame and the service serial frame
                ' are hidden.
                Frm.PnlInternal.Visible = True
                Frm.PnlMenu.Visible = False
                Frm.PnlSNSerivce.Visible = False

                pnlSpace = CInt(0.015 * Frm.PnlCounter.Height)
                lftLbl = CInt(0.02 * Frm.PnlCounter.Width)
                hgtPnl = Frm.PnlFilterD.Height
                wdth = CInt(0.96 * Frm.PnlCounter.Width)
                NextTop = CInt(0.054 * j)

                With Frm.PnlSCounter
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(i * 0.93)
                    .Height = NextTop + hgtPnl + pnlSpace
                    ' The strip sits 4 % of the form height below the counter frame rather than 3
                    ' %. With the 210-pixel install frame that is CInt(24 + 18 + 210) = 252.
                    .Top = CInt(j * 0.04 + Frm.PnlCounter.Top + Frm.PnlCounter.Height)
                    .Left = CInt(i * 0.04)
                    .Parent = Frm
                End With
                With Frm.LblSCounter
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(45)
                    .Left = CInt(0.0282 * i)
                    .Top = CInt(0.00675 * j)
                End With

                'Standby
                With Frm.PnlSStandby
                    .Left = lftLbl
                    .Top = NextTop
                    .Height = hgtPnl
                    .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = " h"
                    ' The unit label is right-aligned at 0.55 of wdth, just past the text box,
                    ' which ends at 0.5 of wdth (173). Both positions stay inside the 223-pixel
                    ' strip panel because they are fractions of the counter row width.
                    .Left = 0.55 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.TxtSStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    ' Sized from the LblTest ruler so that seven digits fit, in the same way as
                    ' the counter text boxes.
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With

                'Runtime servicefan
                With Frm.PnlSBlowerR
                    .Left = lftLbl + Frm.PnlSCounter.Width * 0.4
                    .Top = NextTop
                    .Height = hgtPnl
                    .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = " h"
                    .Left = 0.55 * wdth - .Width
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.TxtSBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With

                With Frm.BtnSCDelete
                    .Text = PRFrmMain.ServiceLng(44)
                    .Height = CInt(hgtPnl * 0.8)
                    .Width = CInt(Frm.PnlSCounter.Width * 0.15)
                    .Left = CInt(Frm.PnlSBlowerR.Left + Frm.PnlSBlowerR.Width + Frm.PnlSCounter.Width * 0.1)
                    .Top = NextTop + (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                End With

                ' The strip's final height follows from its first row. For install sizes this is 6
                ' + 32 + 26 = 64; the row height is 26 here because (210 − 21 − 32) / 6 is
                ' truncated when stored as a whole number.
                Frm.PnlSCounter.Height = pnlSpace * 2 + Frm.PnlSStandby.Top + Frm.PnlSStandby.Height
                NextTop = Frm.PnlSCounter.Top
                pnlSpace = CInt(0.015 * Frm.PnlCounter.Height)
                lftLbl = CInt(0.02 * Frm.PnlCounter.Width)
                hgtPnl = Frm.PnlFilterD.Height
                wdth = CInt(0.96 * Frm.PnlCounter.Width)

                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = CInt(0.93 * i)
                    .Left = CInt(0.04 * i)
                    .Top = NextTop
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With

                'Introduction
                With Frm.LblInternal
                    .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(21)
                    .Left = CInt(0.0282 * i)
                    .Top = CInt(0.00675 * j)
                End With
                ' Install mode shows every internal row except PnlIStandbyD, which this method
                ' keeps hidden in both service and install modes.
                Frm.PnlDIntro.Visible = True
                Frm.PnlDSVersion.Visible = True
                Frm.PnlDTherapy.Visible = True
                Frm.PnlMC.Visible = True
                Frm.PnlPCancel.Visible = True
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = True
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True


                'choose introducing
                NextTop = CInt(0.054 * j)
                ' The left column holds four display settings, each a caption with a combo box in
                ' the 0.65 to 0.95 slot. In install sizes the rows start at 32, 61, 90 and 119.
                With Frm.PnlDIntro
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblDIntro
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(23)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboDIntro
                    .Visible = True
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    count = 0
                    Do While count * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min <= DevicePara(ParaNames.DisplayIntro).Max
                        If (count * DevicePara(ParaNames.DisplayIntro).VStep) + DevicePara(ParaNames.DisplayIntro).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            ' Unlike the snooze list, these entries are divided by the parameter's
                            ' Convert before the Unit is added. A stepped value of exactly 0 still
                            ' shows the DeviceLng(19) text instead of a number.
                            .Items.Add(((count * DevicePara(ParaNames.DisplayIntro).VStep) + DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).Convert & " " & DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        count = count + 1
                    Loop
                    ' The same index mapping as the other lists. A stored value outside Min to
                    ' Max, or off the step, gives a position the list does not have, or a rounded
                    ' one.
                    .SelectedIndex = (DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep
                End With

                'software version
                NextTop = NextTop + (hgtPnl + pnlSpace)
                With Frm.PnlDSVersion
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblDSVersion
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(24)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboDSVersion
                    .Visible = True
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    count = 0
                    Do While count * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min <= DevicePara(ParaNames.DisplaySWVersion).Max
                        If (count * DevicePara(ParaNames.DisplaySWVersion).VStep) + DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((count * DevicePara(ParaNames.DisplaySWVersion).VStep) + DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        count = count + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep
                End With

                'Therapy
                NextTop = NextTop + (hgtPnl + pnlSpace)
                With Frm.PnlDTherapy
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                Frm.LblDTherapy.AutoSize = True
                With Frm.LblDTherapy
                    .Text = PRFrmMain.ServiceLng(25)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboDTherapy
                    .Visible = True
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    count = 0
                    Do While count * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min <= DevicePara(ParaNames.DisplayTherapy).Max
                        If (count * DevicePara(ParaNames.DisplayTherapy).VStep) + DevicePara(ParaNames.DisplayTherapy).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((count * DevicePara(ParaNames.DisplayTherapy).VStep) + DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).Convert & " " & DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        count = count + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep
                End With

                'Monitor configuration
                NextTop = NextTop + (hgtPnl + pnlSpace)
                With Frm.PnlMC
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblMC
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(26)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboMC
                    .Visible = True
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    count = 0
                    Do While count * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min <= DevicePara(ParaNames.EEPROMStorage).Max
                        If (count * DevicePara(ParaNames.EEPROMStorage).VStep) + DevicePara(ParaNames.EEPROMStorage).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((count * DevicePara(ParaNames.EEPROMStorage).VStep) + DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).Convert & " " & DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        count = count + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep
                End With

                'Parameter canceled
                lftLbl = Frm.PnlInternal.Width - lftLbl - wdth
                ' From here lftLbl holds the left edge of the right-hand column, the internal
                ' frame width minus margin and row width (744 − 7 − 346 = 391), and NextTop starts
                ' again at the top row. The four right-hand rows therefore sit beside the four
                ' left-hand rows.
                NextTop = CInt(0.054 * j)
                With Frm.PnlPCancel
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblPCancel
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(27)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.CboPCancel
                    .Visible = True
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    count = 0
                    Do While count * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min <= DevicePara(ParaNames.DisplayParameter).Max
                        If (count * DevicePara(ParaNames.DisplayParameter).VStep) + DevicePara(ParaNames.DisplayParameter).Min = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((count * DevicePara(ParaNames.DisplayParameter).VStep) + DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).Convert & " " & DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        count = count + 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep
                End With

                ' Standby cycle runtime
                NextTop = NextTop + (hgtPnl + pnlSpace)
                ' The standby and blower runtime rows move into the right-hand column here. In
                ' service mode they are side by side in the top row instead.
                With Frm.PnlIStandby
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.TxtIStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With
                With Frm.LblIStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnIStandby
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With

                'Runtime servicefan
                NextTop = NextTop + (hgtPnl + pnlSpace)
                With Frm.PnlIBlowerR
                    .Width = wdth
                    .Height = hgtPnl
                    .Left = lftLbl
                    .Top = NextTop
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.TxtIBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = CInt(Frm.LblTest.Width * 1.1)
                    .Height = Frm.LblTest.Height
                    .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                    .Left = CInt(0.5 * wdth - .Width)
                    .Top = (hgtPnl - .Height) / 2
                End With
                With Frm.LblIBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnIBlowerR
                    .Visible = True
                    .Height = hgtPnl * 0.8
                    .Width = wdth * 0.3
                    .Left = 0.65 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
                'Serial number
                NextTop = NextTop + (hgtPnl + pnlSpace)
                With Frm.PnlSN
                    .Left = lftLbl
                    .Top = NextTop
                    .Width = wdth
                    .Height = hgtPnl
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblSN
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(29)
                    .Left = CInt(0.02 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.TxtSN
                    .Visible = True
                    .Width = CInt(0.2 * wdth)
                    ' The serial number boxes copy the height of the display combo box, so they
                    ' match the combo boxes in the other rows.
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.25 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    ' The leftmost 16 characters of the stored serial number, trimmed, go into the
                    ' first box. For a value of 16 characters or fewer, the whole value appears in
                    ' both boxes.
                    .Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                    .ForeColor = Color.Black
                End With
                With Frm.LblController
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(46)
                    .Left = CInt(0.52 * wdth)
                    .Top = CInt((hgtPnl - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.TxtController
                    .Visible = True
                    .Width = CInt(0.2 * wdth)
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.75 * wdth
                    .Top = (hgtPnl - .Height) / 2
                    .ForeColor = Color.Black
                    ' The rightmost 16 characters go into the controller box. For a value shorter
                    ' than 32 characters the two boxes show overlapping parts of it: with 20
                    ' characters they share 12.
                    .Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))
                End With

                ' The internal panel height follows PnlMC, the fourth row of the left column. The
                ' right column also has four rows (PCancel, IStandby, IBlowerR, SN) starting at
                ' the same NextTop, so both columns end at the same height.
                Frm.PnlInternal.Height = Frm.PnlMC.Height + Frm.PnlMC.Top + pnlSpace * 2

                'BUTTONS
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(i * 0.93)
                    .Height = CInt(j * 0.1)
                    ' The button bar sits 4 % of the form height below the internal frame. With
                    ' install sizes the frame starts at 252 and is 26 + 119 + 6 = 151 high, so the
                    ' bar's Top is CInt(24 + 252 + 151) = 427 and it ends at 487 on a 600-pixel
                    ' form.
                    .Top = CInt(j * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height)
                    .Left = CInt(i * 0.04)
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = True

                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(9)
                    ' The four button slots are 0.2 of the bar wide and start 0.24 apart (0.04,
                    ' 0.28, 0.52, 0.76). This leaves 0.04 of the bar at the left edge and between
                    ' neighbours.
                    .Left = CInt(0.04 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(7)
                    .Left = CInt(0.28 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

                With Frm.BtnADU
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(10)
                    .Left = CInt(0.52 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With

                With Frm.BtnEndcheck
                    .BackColor = PRFrmMain.BackColor
                    .Height = CInt(Frm.PnlButtons.Height / 2)
                    .Width = CInt(Frm.PnlButtons.Width * 0.2)
                    .Text = PRFrmMain.ServiceLng(47)
                    .Left = CInt(0.76 * Frm.PnlButtons.Width)
                    .Top = CInt((Frm.PnlButtons.Height - .Height) / 2)
                End With
            End If

            ' The three main frames are shown only after everything inside them has been sized and
            ' placed.
            Frm.PnlCounter.Visible = True
            Frm.PnlDTA.Visible = True
            Frm.PnlButtons.Visible = True

            ' Set only when every step above has finished. An exception anywhere earlier leaves
            ' the flag as it was and the layout partly applied.
            Frm.IsInitialized = True

        Catch ex
            ' Exceptions are reported only when Debugvar is set. Otherwise they are swallowed, and
            ' the method still returns Nothing.
            If Debugvar Then ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString, "POINT")
        Finally
            ' Both GDI objects created at the top are disposed here, whether the layout finished
            ' or stopped early.
            Pen1.Dispose()
            drawFormat.Dispose()
        End Try
    End Function


End Class
