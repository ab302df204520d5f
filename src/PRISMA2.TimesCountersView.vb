' Lays out the PRISMA2 times-and-counters form in proportion to the form's current width and
' height, and fills its fields from the device parameter table. DesignView works down the form in
' one pass: counter rows in a left column, date/time and alarm-clock panels in a right column,
' then an internal panel and a button bar whose contents depend on ServiceMode. Displayed values
' come from Device.DevicePara entries, usually divided by the entry's Convert and followed by "h"
' or the entry's Unit, and combo lists are generated from each entry's Min, Max and VStep. The
' layout variables PosTop, Spacing, Len, InTerval and LineHeight are shared by all sections and
' reset between them, so the sections depend on running in the order shown. The form's
' IsInitialized flag is set only when the whole layout finishes without an exception.
Imports System.Math
Imports ObdeRa.common
Imports ObdeRa.devicedef

'''*****************************************************************************
'''<summary>
'''   PRISMA2 device 
'''</summary>
'''*****************************************************************************
Partial Public Class PRISMA2 : Inherits BiLevel

#Region "Methods for basic TimesCounters Form, Design etc. ******************************"

#Region "Create Formdesign with panels and labels ..."
    ''' <summary>
    ''' Creates the form layout with fixed proportions using the current resolution (height and width)
    ''' => variable design
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters)
        ' The pen and the StringFormat created here are disposed in the Finally block, so their
        ' GDI resources are released even when a layout step throws part way through.
        Dim pen As New Pen(Color.DarkGoldenrod)
        Dim MyStringFormat As New StringFormat
        ' The whole layout runs inside one Try, so the first exception abandons every later step,
        ' and the panels made visible at the end stay as they were.
        Try
            '*******************************************************************************
            ' Definition of formatstring for horizontal positioning of texts
            '*******************************************************************************
            MyStringFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            '*******************************************************************************
            ' Define the Fonts and Brushes that are to be used in the routine.
            '*******************************************************************************
            Fonts = FontNormal
            ' Brush is a class-level field that persists between calls, so the brush from an
            ' earlier call is disposed before a new black one replaces it; without this, each call
            ' to DesignView would leave an undisposed brush behind.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)
            '''*****************************************************************************
            ''' Setup the Design
            ''' complete area:
            '''*****************************************************************************
            Dim FWidth As Long = Frm.Width
            ' All layout variables are Long, so each percentage product assigned to them, or to an
            ' integer control property, is rounded to the nearest whole pixel (ties to even).
            ' Positions can therefore differ from the exact percentage by up to half a pixel.
            Dim FHeight As Long = Frm.Height
            Dim Spacing As Long
            Dim PosTop, InTerval As Long
            Dim Len, LineHeight As Long
            ' TxtBlowerD is hidden here and is not made visible anywhere in this method, whatever
            ' the mode.
            Frm.TxtBlowerD.Visible = False

            ' Counter Panel
            Frm.PnlCounter.BorderStyle = BorderStyle.Fixed3D
            ' The counter panel forms the left column: 45% of the form width, 4% in from the left
            ' and 3% down from the top. For a 1000 x 800 form it is 450 wide at (40, 24), and 280
            ' high in developer mode or 320 high in the other modes.
            Frm.PnlCounter.Width = FWidth * CDbl(45) / 100
            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                Frm.PnlCounter.Height = FHeight * CDbl(35) / 100
            Else
                Frm.PnlCounter.Height = FHeight * CDbl(40) / 100
            End If
            Frm.PnlCounter.Top = FHeight * CDbl(3) / 100
            Frm.PnlCounter.Left = FWidth * CDbl(4) / 100
            Frm.PnlCounter.Parent = Frm

            ' The title label is placed at a fixed fraction of the form size (2.82% across, 0.675%
            ' down), and the same offsets are reused for every panel title below, so all section
            ' titles sit at the same relative position.
            With Frm.LblCounter
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(0)
                .Left = FWidth * 2.82 / 100
                .Top = FHeight * 0.675 / 100
            End With

            ' Spacing is 1.5% of the counter panel height and separates rows. Len is the 2% left
            ' margin of each row, and PosTop starts the first row 5.4% of the form height down,
            ' which leaves room for the title label.
            Spacing = Frm.PnlCounter.Height * 1.5 / 100
            Len = Frm.PnlCounter.Width * CDbl(2) / 100
            ' The row height computed below takes the panel height, subtracts the top offset and
            ' seven gaps, and splits the rest six ways. With a 1000 x 800 form outside developer
            ' mode: panel 320, Spacing 4.8 -> 5, PosTop 43.2 -> 43, LineHeight (320 - 35 - 43) / 6
            ' = 40.33 -> 40, so each row advances PosTop by 45. In developer mode: 280, 4, 43, and
            ' 209 / 6 -> 35.
            PosTop = FHeight * 5.4 / 100
            ' Line width : 96%
            InTerval = Frm.PnlCounter.Width * CDbl(96) / 100
            'pnlFilterD, pnlFilterAge, pnlStandby, pnlBlowerR
            ' pnlTherapy, pnlFilterInProgress


            LineHeight = (Frm.PnlCounter.Height - 7 * Spacing - PosTop) / 6
            '*****************FILTER DURATION PANEL ******************************************************
            With Frm.PnlFilterD
                ' Each counter row is Len from the panel's left edge and InTerval (96% of the
                ' panel width) wide, which leaves a 2% margin on both sides. With a 450-wide panel
                ' that is Left 9, Width 432. The positions of controls inside a row are then
                ' percentages of InTerval.
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' Label for Filter Duration
            With Frm.LblFilterD
                .AutoSize = True
                ' The caption joins two ServiceLng entries, with the second one in parentheses.
                .Text = PRFrmMain.ServiceLng(1) + " (" + PRFrmMain.ServiceLng(39) + ")"
                .Left = InTerval * CDbl(2) / 100
                ' This vertical centring only works because AutoSize and Text are set first, so
                ' Height already reflects the font. For example, a 13-pixel label in a 40-pixel
                ' row gives Top 13.5, which rounds to 14.
                .Top = (LineHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Filter Duration Cbo ***************************
            Frm.CboFilterD.ForeColor = Color.Black
            ' The list is cleared before it is rebuilt, so a repeated call to DesignView does not
            ' append a second copy of the entries.
            Frm.CboFilterD.Items.Clear()

            Dim i As Long

            i = 0
            ' One entry is generated for each step from Min up to Max inclusive, and its text is
            ' the step value divided by Convert, plus " h". For example, Min 100, VStep 100, Max
            ' 500 and Convert 1 give five entries, "100 h" to "500 h". The loop ends on the first
            ' step value greater than Max.
            While i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min <= Device.DevicePara(ParaNames.FilterCycle).Max
                Frm.CboFilterD.Items.Add(((i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).Convert) & " " & "h")
                i = i + 1
            End While

            ' The current device value is mapped to its list position as (Value - Min) / VStep;
            ' with the example list, Value 300 selects index 2. A fractional result is rounded. A
            ' result outside the list makes the SelectedIndex setter throw, which jumps to the
            ' Catch and skips the rest of the layout.
            Frm.CboFilterD.SelectedIndex = (Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) / (Device.DevicePara(ParaNames.FilterCycle).VStep)

            ' In safety mode the filter cycle is shown as a read-only label, and the combo is
            ' hidden, although it has still been filled and selected above.
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then

                With Frm.LblFilterDValue
                    .Visible = True
                    .AutoSize = True


                    ' The value is formatted with no decimals, and its Left is computed from its
                    ' own Width so that its right edge sits at 75% of the row. The Text therefore
                    ' has to be assigned before Left, or the old width would be used.
                    .Text = Format(Device.DevicePara(ParaNames.FilterCycle).Value / Device.DevicePara(ParaNames.FilterCycle).Convert, "0") & " " & "h"
                    .Left = InTerval * CDbl(75) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.CboFilterD.Visible = False
            Else
                Frm.LblFilterDValue.Visible = False
                With Frm.CboFilterD
                    .Visible = True
                    ' In the editable modes the combo spans 65% to 95% of the row width. Its Top
                    ' is centred using its own height, which the combo box determines from its
                    ' font.
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                End With
            End If
            '*****************FILTER Age Panel ******************************************************
            PosTop = PosTop + LineHeight + Spacing
            With Frm.PnlFilterAge
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblFilterAge
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(3)
                .Left = InTerval * CDbl(2) / 100
                .Top = (LineHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The filter-age row has two variants. Developer mode gets an editable text box plus a
            ' separate unit label. Every other mode gets one read-only label with the unit
            ' included. The delete button is shown in both variants with the same geometry.
            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                With Frm.TxtFilterAge
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    ' LblTest serves as a measuring stick: autosized around seven nines, its width
                    ' times 1.1 sizes the text box for a seven-digit number with some slack, and
                    ' its height is copied so that the box matches label text height.
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    ' The text box holds only the number, with one decimal. Its right edge is
                    ' placed at 50% of the row, and the unit label below starts at exactly 50%, so
                    ' the number and "h" read as one value.
                    .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0")
                    .Left = InTerval * CDbl(50) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                End With
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = " " & "h"
                    .Left = InTerval * CDbl(50) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                ' Row buttons are 80% of the row height and span 65% to 95% of the row width; all
                ' of them in this method take their caption from ServiceLng(44).
                With Frm.BtnFADelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2

                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            Else
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True

                    ' Outside developer mode the value label carries its own " h" and is
                    ' right-aligned at 45% of the row, which keeps it left of the delete button
                    ' that starts at 65%.
                    .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(45) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            '*****************StandBy Panel ******************************************************
            PosTop = PosTop + LineHeight + Spacing
            With Frm.PnlStandby
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblStandby
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(4)
                .Left = InTerval * CDbl(2) / 100
                .Top = (LineHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The standby, blower and therapy rows all share the same three-way choice. Safety
            ' mode shows a label right-aligned at 75% and hides the delete button. Service mode
            ' shows a label right-aligned at 45% plus the delete button. Any other mode shows an
            ' editable text box, a unit label and the delete button.
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True

                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(75) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = False
                End With
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then

                Frm.TxtStandby.Visible = False
                ' In service mode the label is made visible explicitly, and its Text is set before
                ' Left so that the right-alignment at 45% uses the current width.
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(45) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2

                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            Else
                ' This branch is reached by every mode other than safety and service, developer
                ' mode included, and it uses the same measured text-box layout as the developer
                ' filter-age row.
                With Frm.TxtStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0")
                    .Left = InTerval * CDbl(50) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                End With
                With Frm.LblStandbyValue
                    .Visible = True
                    .AutoSize = True

                    .Text = " " & "h"
                    .Left = InTerval * CDbl(50) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2

                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            '*****************BlowerRound Panel ******************************************************
            PosTop = PosTop + LineHeight + Spacing
            ' The blower row follows the standby row one LineHeight plus Spacing lower and repeats
            ' its geometry exactly, so the columns of all counter rows line up.
            With Frm.PnlBlowerR
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblBlowerR
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(5)
                .Left = InTerval * CDbl(2) / 100
                .Top = (LineHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' Blower time is read from the BlowerTime parameter, scaled by its Convert and shown
            ' with one decimal in each of the three mode variants.
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True

                    .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(75) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = False
                End With
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(45) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2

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
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0")
                    .Left = InTerval * CDbl(50) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                End With
                With Frm.LblBlowerRValue
                    .Visible = True
                    .AutoSize = True

                    .Text = " " & "h"
                    .Left = InTerval * CDbl(50) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If
            '*****************Therapy Panel ******************************************************
            PosTop = PosTop + LineHeight + Spacing
            ' The therapy row is the fifth and last row placed in the counter panel; LineHeight
            ' was computed for six rows, so some of the panel height stays below it.
            With Frm.PnlTherapy
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblTherapy
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(6)
                .Left = InTerval * CDbl(2) / 100
                .Top = (LineHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Therapy time uses the same three-way mode switch as standby and blower, with its own
            ' text box, label and delete button.
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True

                    .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(75) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = False
                End With
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(45) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2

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
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0")
                    .Left = InTerval * CDbl(50) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                End With
                With Frm.LblTherapyValue
                    .Visible = True
                    .AutoSize = True

                    .Text = " " & "h"
                    .Left = InTerval * CDbl(50) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With
            End If

            '***************************************************************************
            ' DTA Panel 
            With Frm.PnlDTA
                ' The date/time panel forms the right column, starting 52% across, 45% wide and
                ' top-aligned with the counter panel. Its height is the counter height minus four
                ' rows and five gaps: 320 - 160 - 25 = 135 for the example form, which fits the
                ' 43-pixel title offset plus two 40-pixel rows and a 5-pixel gap.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = FWidth * CDbl(45) / 100
                .Height = Frm.PnlCounter.Height - 4 * LineHeight - 5 * Spacing
                .Top = FHeight * CDbl(3) / 100
                .Left = FWidth * CDbl(52) / 100
                .Parent = Frm
            End With
            With Frm.LblDTA
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(32)
                .Left = FWidth * 2.82 / 100
                .Top = FHeight * 0.675 / 100
            End With
            ' The layout variables are reset for the new panel. Spacing still comes from the
            ' counter panel height, so the gaps match. Len and InTerval come from the date/time
            ' panel width, which equals the counter width, and LineHeight is kept, so rows in both
            ' columns have the same height.
            Spacing = Frm.PnlCounter.Height * 1.5 / 100
            Len = Frm.PnlDTA.Width * CDbl(2) / 100
            PosTop = FHeight * 5.4 / 100
            InTerval = Frm.PnlDTA.Width * CDbl(96) / 100
            '*****************Date Panel ******************************************************
            With Frm.PnlDate
                ' The date row uses the panel colour and, like the counter rows, starts at the
                ' shared top offset inside its panel.
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .Visible = True
            End With

            With Frm.LblDate
                .AutoSize = True
                .Text = PRFrmMain.NightLng(2)
                .Left = InTerval * CDbl(2) / 100
                .Top = (LineHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The date picker spans 25% to 45% of the row. The time label starts at 52%, and the
            ' time picker spans 75% to 95% with the date picker's width. Neither picker's value is
            ' set here.
            With Frm.m_DatePicker
                .Width = InTerval * CDbl(20) / 100
                .Left = InTerval * CDbl(25) / 100
                .Top = (LineHeight - .Height) / 2
            End With


            With Frm.LblTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = InTerval * CDbl(52) / 100
                .Top = (LineHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.m_TimePicker
                .Width = Frm.m_DatePicker.Width
                .Left = InTerval * CDbl(75) / 100
                .Top = (LineHeight - .Height) / 2
            End With

            '*****************Time Panel ******************************************************
            PosTop = PosTop + LineHeight + Spacing
            ' The second row uses the background colour rather than the panel colour and holds
            ' only the button that sends the PC time, placed on the right half of the row (50% to
            ' 100%).
            With Frm.PnlTime
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End With
            With Frm.BtnSendPCTime
                .Text = PRFrmMain.ServiceLng(50)
                .Height = LineHeight * CDbl(80) / 100
                .Width = InTerval * CDbl(50) / 100
                .Left = InTerval * CDbl(50) / 100
                .Top = (LineHeight - .Height) / 2
                .BackColor = PRFrmMain.BackColor
            End With

            '*********************Panel Alarm ******************************************
            With Frm.PnlAlarm
                ' The alarm panel is one Spacing taller than the date/time panel, and its Top is
                ' chosen so that its bottom edge is level with the counter panel's bottom. For the
                ' example form: height 320 - 160 - 20 = 140 and Top 24 + 320 - 140 = 204, below
                ' the date/time panel, which ends at 159.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = FWidth * CDbl(45) / 100
                .Height = Frm.PnlCounter.Height - 4 * LineHeight - 4 * Spacing
                .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
                .Left = FWidth * CDbl(52) / 100
                .Parent = Frm
                .Visible = True
            End With
            With Frm.LblAlarm
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(48)
                .Left = FWidth * 2.82 / 100
                .Top = FHeight * 0.675 / 100
            End With
            ' The same layout values as for the date/time panel are recomputed, so the two alarm
            ' rows line up with the date and time rows above.
            Spacing = Frm.PnlCounter.Height * 1.5 / 100
            Len = Frm.PnlDTA.Width * CDbl(2) / 100
            PosTop = FHeight * 5.4 / 100
            InTerval = Frm.PnlDTA.Width * CDbl(96) / 100
            '*****************Date Panel for ActiveAlarm ******************************************************
            With Frm.PnlActiveAlarm
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' The caption comes from getResourceString with an explicit fallback text. The box is
            ' checked for any AlarmClockState value other than 0.
            With Frm.ChkActiveAlarm
                .Text = getResourceString(PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
                .Left = InTerval * CDbl(2) / 100
                .Top = (LineHeight - .Height) / 2
                .Width = InTerval * CDbl(80) / 100
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .ForeColor = Color.Black
                If Device.DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With
            '*****************Time Panel for ActiveAlarm ******************************************************
            PosTop = PosTop + LineHeight + Spacing
            With Frm.PnlAlarmPara
                .Left = Len
                .Top = PosTop
                .Width = InTerval
                .Height = LineHeight
                ' The second row's colour, the colours of its labels and the enabled state of its
                ' inputs all follow the checkbox. They are evaluated once here, so this method
                ' does not update them if the user toggles the checkbox later.
                If (Frm.ChkActiveAlarm.Checked) Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.LblAlarmTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = InTerval * CDbl(2) / 100
                .Top = (LineHeight - .Height) / 2
                If (Frm.ChkActiveAlarm.Checked) Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With
            With Frm.DTPAlarm
                .Width = InTerval * CDbl(20) / 100
                .Left = InTerval * CDbl(25) / 100
                .Top = (LineHeight - .Height) / 2
                .ForeColor = Color.Black
            End With

            i = 0
            Dim hour As Date
            ' TimeSerial builds the alarm time on the base date (1 January of year 1), and DateAdd
            ' moves it 1999 years forward to the year 2000. DateTimePicker rejects values before
            ' its MinDate (1753) by throwing, so the shift lets the picker accept the time. For
            ' example, hour 7 and minute 30 become 07:30 on 1 January 2000.
            hour = TimeSerial(Device.DevicePara(ParaNames.AlarmClockHour).Value, Device.DevicePara(ParaNames.AlarmClockMinute).Value, 0)
            hour = DateAdd(DateInterval.Year, 1999, hour)

            Frm.DTPAlarm.Value = hour

            ' The time picker is editable only when the alarm checkbox is checked.
            If (Frm.ChkActiveAlarm.Checked) Then
                Frm.DTPAlarm.Enabled = True
            Else
                Frm.DTPAlarm.Enabled = False
            End If

            With Frm.LblSlumber
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(37)
                .Left = InTerval * CDbl(52) / 100
                .Top = (LineHeight - .Height) / 2
                If (Frm.ChkActiveAlarm.Checked) Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With

            ' The snooze list is generated like the filter list but shows the raw step value with
            ' the parameter's Unit and no Convert division, and a step value of 0 is shown as
            ' DeviceLng(19). For example, Min 0, VStep 5, Max 15 gives DeviceLng(19), "5 ...", "10
            ' ...", "15 ..." (each with the Unit), and Value 10 selects index 2.
            With Frm.CboSlumber
                .Width = InTerval * CDbl(20) / 100
                .Left = InTerval * CDbl(75) / 100
                .Top = (LineHeight - .Height) / 2
                .ForeColor = Color.Black
                .Items.Clear()

                i = 0
                While i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min <= Device.DevicePara(ParaNames.AlarmClockSlumber).Max
                    If ((i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) = 0) Then
                        .Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        .Items.Add((i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    i = i + 1
                End While
                .SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) / Device.DevicePara(ParaNames.AlarmClockSlumber).VStep
                If (Frm.ChkActiveAlarm.Checked) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            ' The lower part of the form depends on the mode. Safety mode has no internal panel:
            ' the button bar sits directly under the counter panel and shows only Send and Reset.
            If ServiceMode = eSERVICEMODE.SM_SAFETY Then
                Frm.PnlSCounter.Visible = False
                Frm.PnlInternal.Visible = False
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = FWidth * CDbl(93) / 100
                    .Height = FHeight * CDbl(10) / 100
                    ' The bar's Top is a 3% gap below the counter panel's bottom: 24 + 24 + 320 =
                    ' 368 for the example form, with a height of 80.
                    .Top = FHeight * CDbl(3) / 100 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                    .Left = FWidth * CDbl(4) / 100
                    .Parent = Frm
                End With
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False
                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(9)
                    .Text = PRFrmMain.ServiceLng(33)
                    .Left = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(7)
                    .Left = Frm.PnlButtons.Width * CDbl(60) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then

                ' Service mode shows the internal panel under the counter panel with two read-only
                ' real-time rows side by side, then the button bar below it.
                Frm.PnlInternal.Visible = True


                ' The internal panel starts 3% below the counter panel, at 368 on the example
                ' form. LineHeight is copied from the filter row's actual height so that the rows
                ' match. InTerval still comes from the 45% counter width while the internal panel
                ' is 93% wide, which makes room for two columns.
                PosTop = FHeight * CDbl(3) / 100 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                Spacing = Frm.PnlCounter.Height * 1.5 / 100
                Len = Frm.PnlCounter.Width * CDbl(2) / 100
                LineHeight = Frm.PnlFilterD.Height
                InTerval = Frm.PnlCounter.Width * CDbl(96) / 100
                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = FWidth * CDbl(93) / 100
                    .Left = FWidth * CDbl(4) / 100
                    .Top = PosTop
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(22)
                    .Left = FWidth * 2.82 / 100
                    .Top = FHeight * 0.675 / 100
                End With
                ' The developer-only rows are hidden in service mode, and only the two real-time
                ' rows stay visible.
                With Frm.PnlDIntro
                    .Visible = False
                End With
                With Frm.PnlDSVersion
                    .Visible = False
                End With
                With Frm.PnlDTherapy
                    .Visible = False
                End With
                With Frm.PnlMC
                    .Visible = False
                End With
                With Frm.PnlPCancel
                    .Visible = False
                End With
                With Frm.PnlIStandbyD
                    .Visible = False
                End With
                With Frm.PnlSN
                    .Visible = False
                End With

                With Frm.PnlIStandby
                    .Visible = True
                End With
                With Frm.PnlIBlowerR
                    .Visible = True
                End With

                ' PosTop is restarted at the first-row offset because the rows below are
                ' positioned inside the internal panel, not on the form.
                PosTop = FHeight * 5.4 / 100
                '*****************Real time StandBy Panel ******************************************************
                With Frm.PnlIStandby
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With


                ' In service mode the real-time standby value is a label right-aligned at 75% of
                ' its row, and the edit box and button for it are hidden just below.
                With Frm.LblIStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(75) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With


                With Frm.TxtIStandby
                    .Visible = False
                End With
                With Frm.BtnIStandby
                    .Visible = False
                End With
                '*****************Real time BlowerRound Panel ******************************************************
                With Frm.PnlIBlowerR
                    .Width = InTerval
                    .Height = LineHeight
                    ' The blower row mirrors the standby row on the right side of the internal
                    ' panel: Left = panel width - margin - row width, which is 930 - 9 - 432 = 489
                    ' on a 1000-wide form.
                    .Left = Frm.PnlInternal.Width - Len - InTerval
                    .Top = PosTop
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With


                With Frm.LblIBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " " & "h"
                    .Left = InTerval * CDbl(75) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With


                With Frm.TxtIBlowerR
                    .Visible = False
                End With
                With Frm.BtnIBlowerR
                    .Visible = False
                End With
                ' The panel height wraps the single row plus two gaps: 40 + 43 + 10 = 93 on the
                ' example form.
                Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * Spacing

                'Buttons
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = FWidth * CDbl(93) / 100
                    .Height = FHeight * CDbl(10) / 100
                    ' The button bar sits 3% below the internal panel. Send, Reset and ADU are
                    ' laid out at 10%, 40% and 70% of its width, each 20% wide and half its
                    ' height, centred vertically.
                    .Top = FHeight * CDbl(3) / 100 + Frm.PnlInternal.Top + Frm.PnlInternal.Height

                    .Left = FWidth * CDbl(4) / 100
                    .Parent = Frm
                End With
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False
                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(9)
                    .Left = Frm.PnlButtons.Width * CDbl(10) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(7)
                    .Left = Frm.PnlButtons.Width * CDbl(40) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                ' BtnADU gets its size and caption here, but its Visible stays False from above,
                ' so it is not shown in service mode.
                With Frm.BtnADU
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(10)
                    .Left = Frm.PnlButtons.Width * CDbl(70) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With


            Else

                ' Developer mode, and any mode not matched above, fills the internal panel with
                ' two columns of four rows. The gap above the panel is 4% of the form height
                ' instead of 3%: 32 + 24 + 280 = 336 on the example form in developer mode.
                Frm.PnlInternal.Visible = True

                PosTop = FHeight * CDbl(4) / 100 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                Spacing = Frm.PnlCounter.Height * 1.5 / 100
                Len = Frm.PnlCounter.Width * CDbl(2) / 100
                LineHeight = Frm.PnlFilterD.Height
                InTerval = Frm.PnlCounter.Width * CDbl(96) / 100
                With Frm.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = FWidth * CDbl(93) / 100
                    .Left = FWidth * CDbl(4) / 100
                    .Top = PosTop
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(21)
                    .Left = FWidth * 2.82 / 100
                    .Top = FHeight * 0.675 / 100
                End With
                ' Every row of the internal panel is shown here except PnlIStandbyD, which stays
                ' hidden in this branch too.
                With Frm.PnlDIntro
                    .Visible = True
                End With
                With Frm.PnlDSVersion
                    .Visible = True
                End With
                With Frm.PnlDTherapy
                    .Visible = True
                End With
                With Frm.PnlMC
                    .Visible = True
                End With
                With Frm.PnlPCancel
                    .Visible = True
                End With
                With Frm.PnlIStandbyD
                    .Visible = False
                End With
                With Frm.PnlSN
                    .Visible = True
                End With

                With Frm.PnlIStandby
                    .Visible = True
                End With
                With Frm.PnlIBlowerR
                    .Visible = True
                End With
                PosTop = FHeight * 5.4 / 100
                '*****************Intro Panel ******************************************************
                With Frm.PnlDIntro
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblDIntro
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(23)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' The display-intro combo is generated from Min, Max and VStep, with each value
                ' divided by Convert and followed by the Unit, and a step value of 0 is shown as
                ' DeviceLng(19). Its selection uses the same (Value - Min) / VStep mapping as the
                ' other combos.
                With Frm.CboDIntro
                    .Visible = True
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    i = 0
                    While i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min <= Device.DevicePara(ParaNames.DisplayIntro).Max
                        If ((i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min) = 0) Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).Convert) & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        i = i + 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) / (Device.DevicePara(ParaNames.DisplayIntro).VStep)
                End With

                'get Information CBodisplaysoftware_version
                '*****************Software Version Panel ******************************************************
                PosTop = PosTop + (LineHeight + Spacing)
                With Frm.PnlDSVersion
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblDSVersion
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(24)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' The software-version row is the second row of the left column and uses the same
                ' list construction and selection rule as the intro combo.
                With Frm.CboDSVersion
                    .Visible = True
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    i = 0
                    While i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min <= Device.DevicePara(ParaNames.DisplaySWVersion).Max
                        If ((i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min) = 0) Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).Convert) & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        i = i + 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).VStep
                End With

                'get Information CBoTherapy
                '*****************Therapy Panel ******************************************************
                PosTop = PosTop + (LineHeight + Spacing)
                With Frm.PnlDTherapy
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblDTherapy
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(25)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' The therapy display row is the third row of the left column and is built the
                ' same way from the DisplayTherapy parameter.
                With Frm.CboDTherapy
                    .Visible = True
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    i = 0
                    While i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min <= Device.DevicePara(ParaNames.DisplayTherapy).Max
                        If ((i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min) = 0) Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).Convert) & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        i = i + 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).VStep
                End With

                'get Information CBoMC
                '*****************MC Panel ******************************************************
                PosTop = PosTop + (LineHeight + Spacing)
                With Frm.PnlMC
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblMC
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(26)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' The storage row is the fourth and last row of the left column. Its panel later
                ' sets the height of the internal panel.
                With Frm.CboMC
                    .Visible = True
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    i = 0
                    While i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min <= Device.DevicePara(ParaNames.EEPROMStorage).Max
                        If ((i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min) = 0) Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).Convert) & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        i = i + 1
                    End While

                    .SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).VStep

                End With

                '*****************Pause Cancel Panel ******************************************************
                Len = Frm.PnlInternal.Width - Len - InTerval
                ' Len has just become the right column's left edge (panel width - margin - row
                ' width), so the rows that follow form the right column, starting again at the top
                ' offset of 5.4% of the form height.
                PosTop = FHeight * 5.4 / 100
                With Frm.PnlPCancel
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.LblPCancel
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(27)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' The right column's first row is a combo driven by the DisplayParameter entry and
                ' built by the same Min/Max/VStep loop as the left column.
                With Frm.CboPCancel
                    .Visible = True
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    i = 0
                    While i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min <= Device.DevicePara(ParaNames.DisplayParameter).Max
                        If ((i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min) = 0) Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).Convert) & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        i = i + 1
                    End While
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).VStep
                End With

                '*****************Real time StandBy Panel ******************************************************
                PosTop = PosTop + (LineHeight + Spacing)
                With Frm.PnlIStandby
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' In this branch the real-time standby value is editable and uses the measured
                ' text box, the unit label at 50% and a row button, unlike the read-only label
                ' used in service mode.
                With Frm.TxtIStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                    .Left = InTerval * CDbl(50) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                End With
                With Frm.LblIStandbyValue
                    .Visible = True
                    .AutoSize = True

                    .Text = " " & "h"
                    .Left = InTerval * CDbl(50) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnIStandby
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2

                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With

                'get Information CBoBlowerRoundup
                '*****************Real time BlowerRound Panel ******************************************************
                PosTop = PosTop + (LineHeight + Spacing)
                With Frm.PnlIBlowerR
                    .Width = InTerval
                    .Height = LineHeight
                    .Left = Len
                    .Top = PosTop
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' The real-time blower row follows the same editable pattern, one row lower in the
                ' right column.
                With Frm.TxtIBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                    .Left = InTerval * CDbl(50) / 100 - .Width
                    .Top = (LineHeight - .Height) / 2
                End With
                With Frm.LblIBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " " & "h"
                    .Left = InTerval * CDbl(50) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnIBlowerR
                    .Visible = True
                    .Height = LineHeight * CDbl(80) / 100
                    .Width = InTerval * CDbl(30) / 100
                    .Left = InTerval * CDbl(65) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With

                'get Information SN 
                '*****************SN Panel ******************************************************
                PosTop = PosTop + (LineHeight + Spacing)
                With Frm.PnlSN
                    .Left = Len
                    .Top = PosTop
                    .Width = InTerval
                    .Height = LineHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.LblSN
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(29)
                    .Left = InTerval * CDbl(2) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With Frm.TxtSN
                    .Visible = True
                    .Width = InTerval * CDbl(20) / 100
                    ' Both text boxes take their height from CboDIntro, so they match the combo
                    ' boxes in the other rows.
                    .Height = Frm.CboDIntro.Height
                    .Left = InTerval * CDbl(25) / 100
                    .Top = (LineHeight - .Height) / 2
                    ' The first 16 characters of the serial-number parameter, trimmed, go into
                    ' TxtSN, and the last 16 go into TxtController. A 32-character value is
                    ' therefore split into two halves, while a value of 16 characters or fewer
                    ' appears whole in both boxes.
                    .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    .ForeColor = Color.Black
                End With
                With Frm.LblController
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(46)
                    .Left = InTerval * CDbl(52) / 100
                    .Top = (LineHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With Frm.TxtController
                    .Visible = True
                    .Width = InTerval * CDbl(20) / 100
                    .Height = Frm.CboDIntro.Height
                    .Left = InTerval * CDbl(75) / 100
                    .Top = (LineHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Text = Trim(Right(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                End With

                ' The height is based on PnlMC, the fourth row of the left column, which shares
                ' its Top with PnlSN, the fourth row of the right column. In developer mode on the
                ' example form: 35 + 160 + 8 = 203.
                Frm.PnlInternal.Height = Frm.PnlMC.Height + Frm.PnlMC.Top + 2 * Spacing

                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = FWidth * CDbl(93) / 100
                    .Height = FHeight * CDbl(10) / 100
                    ' The button bar sits 4% below the internal panel. Its four slots are at 4%,
                    ' 28%, 52% and 76%, each 20% wide, so there are 4% gaps between them. BtnADU
                    ' stays hidden, and BtnEndcheck is shown only in this branch.
                    .Top = FHeight * CDbl(4) / 100 + Frm.PnlInternal.Top + Frm.PnlInternal.Height

                    .Left = FWidth * CDbl(4) / 100
                    .Parent = Frm
                End With
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = True
                With Frm.BtnSend
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(9)
                    .Left = Frm.PnlButtons.Width * CDbl(4) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(7)
                    .Left = Frm.PnlButtons.Width * CDbl(28) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnADU
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(10)
                    .Left = Frm.PnlButtons.Width * CDbl(52) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnEndcheck
                    .BackColor = PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * CDbl(20) / 100
                    .Text = PRFrmMain.ServiceLng(47)
                    .Left = Frm.PnlButtons.Width * CDbl(76) / 100
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            End If
            ' In service mode the trimmed first 16 characters of the serial number are checked by
            ' RCIParameterDefinition.isSerialNumberValid. When the check fails, an extra panel
            ' with an entry box and a button is shown below the button bar; in every other case
            ' that panel is hidden.
            If ServiceMode = eSERVICEMODE.SM_SERVICE Then
                Dim ItesValid As Boolean = False
                Dim TempSerienNumber As String
                TempSerienNumber = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                ItesValid = RCIParameterDefinition.isSerialNumberValid(TempSerienNumber)
                If Not (ItesValid) Then
                    With Frm.PnlSNSerivce
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = FWidth * CDbl(45) / 100
                        .Height = FHeight * CDbl(10) / 100
                        ' The extra panel sits 3% below the button bar: 24 + 485 + 80 = 589 on the
                        ' example form.
                        .Top = FHeight * CDbl(3) / 100 + Frm.PnlButtons.Top + Frm.PnlButtons.Height
                        .Left = FWidth * CDbl(4) / 100
                        .Parent = Frm
                    End With
                    With Frm.LblSNService
                        .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                        .BackColor = PRFrmMain.BackColor
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(29)
                        .Left = FWidth * 2.82 / 100
                        .Top = FHeight * 0.05 / 100
                    End With

                    ' The layout values are recomputed from the date/time panel width. The first
                    ' row starts at 4% of the form height instead of 5.4%, and LineHeight keeps
                    ' the value copied from the filter row in the service branch.
                    Spacing = Frm.PnlCounter.Height * 1.5 / 100
                    Len = Frm.PnlDTA.Width * CDbl(2) / 100
                    PosTop = FHeight * CDbl(4) / 100
                    InTerval = Frm.PnlDTA.Width * CDbl(96) / 100
                    With Frm.PnlServicePnl
                        .Left = Len
                        .Top = PosTop
                        .Width = InTerval
                        .Height = LineHeight
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        .Visible = True
                    End With

                    With Frm.LblSNPnl
                        .AutoSize = True
                        .Text = PRFrmMain.ServiceLng(29)
                        .Left = InTerval * CDbl(2) / 100
                        .Top = (LineHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.TxtSNPnl
                        .AutoSize = True
                        .Text = ""
                        .Width = InTerval * CDbl(20) / 100
                        ' The entry box starts just right of its caption, at 2% of the row plus
                        ' 110% of the caption's width. The caption's Text therefore has to be set
                        ' before this line, or its old width would be used.
                        .Left = InTerval * CDbl(2) / 100 + 1.1 * Frm.LblSNPnl.Width
                        .Top = (LineHeight - .Height) / 2

                        .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        ' The entry box is prefilled with the same trimmed first 16 characters
                        ' that failed the check, so the user edits the current value rather than
                        ' typing one from nothing.
                        .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    End With

                    With Frm.BtnSNPnl
                        .Text = PRFrmMain.BtnLng(0)
                        .Height = LineHeight * CDbl(80) / 100
                        .Width = InTerval * CDbl(30) / 100
                        .Left = InTerval * CDbl(65) / 100
                        .Top = (LineHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                    End With
                    Frm.PnlSNSerivce.Visible = True
                Else
                    Frm.PnlSNSerivce.Visible = False
                End If
            Else
                Frm.PnlSNSerivce.Visible = False
            End If

            ' The three main panels are made visible only after everything has been laid out, and
            ' IsInitialized is set last, so it becomes True only when no step threw.
            Frm.PnlCounter.Visible = True
            Frm.PnlDTA.Visible = True
            Frm.PnlButtons.Visible = True
            Frm.IsInitialized = True
        Catch ex As Exception
            ' An exception is reported in a message only when Debugvar is set; otherwise nothing
            ' is reported, and the form keeps whatever layout was reached with IsInitialized
            ' unchanged.
            If Debugvar Then
                ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString, "AutoTREND")
            End If
        Finally
            ' Both GDI objects created at the start are disposed here on every path, after success
            ' or an exception.
            pen.Dispose()
            MyStringFormat.Dispose()
        End Try
    End Function
#End Region
#End Region

End Class
