' Lays out every control of the form held in prFrmTimesCounters from that form's current Width and
' Height, and fills its drop-down lists from the DevicePara range table. The single method runs
' top to bottom: the six-row counter panel on the left, the date/time and alarm panels on the
' right, then a block below whose contents depend on ServiceMode being 0, 1 or any other value. A
' few running variables (Top, PnlHeigth, PnlWidth, LeftBorder, lOffset) carry positions and sizes
' from one block to the next, so each block relies on what the block before it left or reset.
' Option Strict Off lets fractional Double sizes flow into Long variables and Integer control
' properties, which rounds them to whole pixels. The form is flagged as initialized only when the
' whole layout finishes without an exception.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports ObdeRa.common
Imports ObdeRa.devicedef

Partial Public Class VetT2
    Inherits Device


#Region "Design"
  ''' <summary>
  ''' Every size is a fraction of the form's current client size, so running this again after a
  ''' resize lays the form out again. Lists are cleared before they are refilled, so repeated calls
  ''' do not pile up duplicate items. It reads prFrmMain for colours and resource texts and
  ''' DevicePara for list ranges and current values, so both must be populated before it is called.
  ''' </summary>
  Protected Sub designCountersFormOfQuateno()
    Dim DefFonts As Drawing.StringFormat
    Dim Graph As System.Drawing.Graphics
    ' The layout numbers are Long, but they are assigned Double products such as 0.015 * 270 =
    ' 4.05. With Option Strict Off these are rounded to the nearest whole number, with halves
    ' going to the even neighbour: 4.05 becomes 4 and 86.5 becomes 86.
    Dim PnlWidth As Long
    Dim PnlHeigth As Long
    Dim LeftBorder As Long
    ' lOffset is the vertical gap between stacked rows. LeftBorder is the inset of each row from
    ' its frame. Both are recomputed from the current frame before each frame's rows are placed.
    Dim lOffset As Long
    Dim i As Long
    Dim PenCircleDTA As Drawing.Pen = New Drawing.Pen(Drawing.Color.DarkGoldenrod)
    DefFonts = New Drawing.StringFormat()

    Dim sSerialNumber As String    'Serialnumber
    ' Col is 2% of the form height. It is the top margin of the two upper frames and the vertical
    ' gap between every frame stacked below them.
    Dim Col As Integer
    Dim FormHeight As Long
    Dim FormWidth As Long
    ' Top is the y-coordinate of the next row inside the current frame. Each row placed adds
    ' PnlHeigth + lOffset to it, and each new frame resets it to 0.054 × FormHeight.
    Dim Top As Long
    ' ServiceSign holds the result of the serial-number check near the end. That check runs only
    ' when ServiceMode is 1.
    Dim ServiceSign As Boolean

    Try
      With prFrmTimesCounters

        'Font and FontColor
        DefFonts.FormatFlags = Drawing.StringFormatFlags.DisplayFormatControl
        ' The class-level font and brush are set here for later drawing. The old brush is disposed
        ' before it is replaced, so calling this layout repeatedly does not leave earlier GDI
        ' brushes allocated.
        fonts = Deklarationen.FontNormal
        If Brush IsNot Nothing Then Brush.Dispose()
        Brush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        'Panel Device Counters (left side)

        FormWidth = .Width
        ' Both form dimensions are captured once. Every later fraction refers to these two
        ' numbers, even after panels are resized.
        FormHeight = .Height
        .PnlCounter.BorderStyle = BorderStyle.Fixed3D
        ' The counter frame takes 45% of the width and, by default, 45% of the height. On an 800 ×
        ' 600 form that is 360 × 270, or 360 × 240 when ServiceMode is 2.
        .PnlCounter.Width = FormWidth * 0.45

        ' The smaller height in mode 2 shrinks every row height derived from it below. It also
        ' moves up every frame stacked under the counter frame.
        If ServiceMode = 2 Then
          .PnlCounter.Height = FormHeight * 0.4
        Else
          .PnlCounter.Height = FormHeight * 0.45
        End If

        ' On an 800 × 600 form Col is 12. The counter frame therefore sits at y = 12 and x = 0.04
        ' × 800 = 32.
        Col = FormHeight * 0.02
        .PnlCounter.Top = Col
        .PnlCounter.Left = FormWidth * 0.04
        ' Setting Parent makes the frame a direct child of the form, so its Top and Left are in
        ' form coordinates.
        .PnlCounter.Parent = prFrmTimesCounters

        'Lable Device Counter

        .LblCounter.ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
        ' Every frame heading later uses the same 0.0282 / 0.00675 fractions of the form size.
        ' Every heading therefore gets the same offset, for example (23, 4) on an 800 × 600 form.
        .LblCounter.BackColor = prFrmMain.BackColor
        .LblCounter.AutoSize = True
        .LblCounter.Text = prFrmMain.ServiceLng(0)
        .LblCounter.Left = 0.0282 * FormWidth
        .LblCounter.Top = 0.00675 * FormHeight

        'Panel Filter Age

        lOffset = 0.015 * .PnlCounter.Height
        LeftBorder = 0.02 * .PnlCounter.Width
        Top = 0.054 * FormHeight
        PnlWidth = 0.96 * .PnlCounter.Width
        ' Six rows share what is left after the header band (Top) and seven gaps. With 270, 4 and
        ' 32 this is (270 − 28 − 32) / 6 = 35, so the rows start at y = 32, 71, 110, 149, 188 and
        ' 227, and the last one ends at 262. In mode 2 the height of 240 gives rows of 30.
        PnlHeigth = (.PnlCounter.Height - 7 * lOffset - Top) / 6


        'Panel Filter D

        With .PnlFilterD
          ' All six left rows share LeftBorder, PnlWidth and PnlHeigth. Only Top advances between
          ' them.
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .PnlFilterD

        'Label Filter D

        With .LblFilterD
          .AutoSize = True
          ' The row caption joins two resource strings with the second in parentheses.
          .Text = prFrmMain.ServiceLng(1) & " (" & prFrmMain.ServiceLng(39) & ")"
          .Left = 0.02 * PnlWidth
          ' AutoSize is switched on before Height is read, so this vertical centring uses the
          ' label's text-fitted height. The same order (AutoSize, then Text, then position) recurs
          ' for every label below.
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .LblFilter

        'ComboBox Filter D

        .CboFilterD.ForeColor = System.Drawing.Color.Black
        ' The list is cleared before it is refilled, so a repeated layout call does not duplicate
        ' entries.
        .CboFilterD.Items.Clear()
        i = 0
        ' One item is added for each value Min, Min + VStep, Min + 2·VStep, and so on, as long as
        ' the value does not exceed Max. Each item is shown in hours as value / Convert. For
        ' example, Min = 100, VStep = 100, Max = 500 and Convert = 10 give the five items "10 h"
        ' to "50 h". VStep must be positive for the loop to pass Max.
        Do While i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
          .CboFilterD.Items.Add((i * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
          i = i + 1
        Loop
        ' The current value is mapped back to its list position. With the numbers above, Value =
        ' 300 gives (300 − 100) / 100 = 2, which is "30 h". A Value outside Min..Max gives an
        ' index the ComboBox rejects with an exception, which ends the layout in the Catch below.
        .CboFilterD.SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep

        ' This text box is hidden in every mode. The row shows either a value label or the combo
        ' box.
        .TxtBlowerD.Visible = False

        ' Label and Textfield Filter Age

        If ServiceMode = 0 Then
          ' In mode 0 the row is read-only and shows a label. In every other mode the combo box
          ' takes its place.
          With .LblFilterDValue
            .Visible = True
            .AutoSize = True
            ' Subtracting the label's own width right-aligns its current text at 75% of the row,
            ' about x = 260 for a 346-wide row. The text is not set here, so the alignment holds
            ' for whatever the label shows at this moment.
            .Left = 0.75 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblFilterD
          .CboFilterD.Visible = False
        Else
          .LblFilterDValue.Visible = False
          With .CboFilterD
            .Visible = True
            ' The combo box occupies 30% of the row starting at 65%, so its right edge ends five
            ' percent short of the row edge.
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
          End With 'With .CboBlower
        End If

        'Panel 2: Blower D (Hour)

        Top = Top + PnlHeigth + lOffset

        ' This second row sits one row height plus one gap below the first: 32 + 35 + 4 = 71 on an
        ' 800 × 600 form.
        With .PnlBlowerD
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .PnlBlowerD

        'ComboBox Blower D (hour)

        .CboBlowerD.ForeColor = System.Drawing.Color.Black
        .CboBlowerD.Items.Clear()
        i = 0
        Do While i * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min <= DevicePara(ParaNames.BlowerCycle).Max
          .CboBlowerD.Items.Add((i * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert & " h")
          i = i + 1
        Loop
        ' The blower list is built and selected by the same Min/VStep/Max/Convert rule as the
        ' filter list above.
        .CboBlowerD.SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep

        ' In mode 0 the caption is vertically centred and the second caption line is hidden. The
        ' other modes split the caption over two lines.
        If ServiceMode = 0 Then
          With .LblBlowerD
            .Visible = True
            .AutoSize = True
            .Text = prFrmMain.ServiceLng(2) & " (" & prFrmMain.ServiceLng(40) & ")"
            .Left = 0.02 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          End With ' .LblBlowerD
          .LblBlowerDS.Visible = False
          With .LblBlowerDValue
            .Visible = True
            .AutoSize = True
            .Left = 0.75 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblBlowerDValue
          .CboBlowerD.Visible = False
        Else
          With .LblBlowerD
            .Visible = True
            .AutoSize = True
            .Text = prFrmMain.ServiceLng(2) & " (" & prFrmMain.ServiceLng(40) & ")"
            .Left = 0.02 * PnlWidth
            ' Outside mode 0 the caption moves to the top of the row, and LblBlowerDS fills the
            ' lower half starting at PnlHeigth / 2.
            .Top = 0
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          End With
          With .LblBlowerDS
            .Visible = True
            .AutoSize = True
            ' The second line shows the StandByCycle value converted to hours, for example Value
            ' 600 with Convert 10 shows 60 h.
            .Text = "(" & prFrmMain.ServiceLng(28) & " " & DevicePara(ParaNames.StandByCycle).Value / DevicePara(ParaNames.StandByCycle).Convert & " h)"
            .Left = 0.02 * PnlWidth
            .Top = PnlHeigth / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          End With
          .LblBlowerDValue.Visible = False
          With .CboBlowerD
            .Visible = True
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
          End With 'With .CboBlower
        End If

        ' Panel Filter Age

        Top = Top + PnlHeigth + lOffset
        ' This is row three, at y = 110 for an 800 × 600 form in modes 0 and 1.
        With .PnlFilterAge
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' PnlFilterAge

        ' Label Filter Age
        With .LblFilterAge
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(3)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .LblFilterAge

        ' Label and textfield Filter Age

        If ServiceMode = 2 Then
          ' In mode 2 the filter age can be edited in a borderless text box that blends into the
          ' panel colour. The other modes show it as a label.
          With .TxtFilterAge
            .Visible = True
            .BorderStyle = BorderStyle.None
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
            ' LblTest is used only as a ruler. Its auto-sized width for "9999999" is the space
            ' seven digits need, and the text box takes 110% of it so the digits fit without
            ' clipping.
            prFrmTimesCounters.LblTest.AutoSize = True
            prFrmTimesCounters.LblTest.Text = "9999999"
            .Width = prFrmTimesCounters.LblTest.Width * 1.1
            .Height = prFrmTimesCounters.LblTest.Height
            ' The text box's right edge sits at 50% of the row.
            .Left = 0.5 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
          End With 'TxtFilterAge
          With .LblFilterAgeValue
            .AutoSize = True
            .Text = " h"
            ' The " h" unit label starts exactly at the 50% mark, directly after the text box, so
            ' number and unit read as one.
            .Left = 0.5 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With 'LblFilterAgeValue
          ' Delete Button Filter Age
          With .BtnFADelete
            ' Unlike the Standby, Blower R and Therapy rows below, this delete button is shown in
            ' both branches.
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnFADelete
        Else
          .TxtFilterAge.Visible = False
          With .LblFilterAgeValue
            .AutoSize = True
            ' Outside mode 2 the value label is right-aligned at 45% of the row, leaving room for
            ' the delete button at 65%.
            .Left = 0.45 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With 'LblFilterAgeValue
          ' Delete Button Filter Age
          With .BtnFADelete
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnFADelete
        End If

        'Panel 3 Standby (Hour)

        Top = Top + PnlHeigth + lOffset
        ' This is row four, at y = 149 in modes 0 and 1.
        With .PnlStandby
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .PnlStandby

        ' Label and Textfield Standby 
        With .LblStandby
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(4)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .LblStandby

        ' This row has three layouts. Mode 0 shows only the value at 75% with no delete button.
        ' Mode 1 shows the value at 45% and a delete button. Any other mode shows an editable text
        ' box with a unit label and a delete button.
        If ServiceMode = 0 Then
          .TxtStandby.Visible = False
          ' Label
          With .LblStandbyValue
            .AutoSize = True
            .Left = (0.75 * PnlWidth) - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblStandbyValue
          .BtnSBDelete.Visible = False
        ElseIf ServiceMode = 1 Then
          .TxtStandby.Visible = False
          ' Label
          With .LblStandbyValue
            .AutoSize = True
            .Visible = True
            ' The value moves left to 45% here so that it does not collide with the delete button
            ' that starts at 65%.
            .Left = (0.45 * PnlWidth) - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblStandbyValue
          ' Delete Button Standby
          With .BtnSBDelete
            ' The delete button is 80% of the row high, 30% of it wide and vertically centred. On
            ' a 35 × 346 row that is 28 × 104 at x = 225, y = 4.
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnSBDelete
        Else
          ' Textfield
          With .TxtStandby
            ' The editable variant repeats the filter-age text-box pattern, including the LblTest
            ' measurement.
            .Visible = True
            .BorderStyle = BorderStyle.None
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
            prFrmTimesCounters.LblTest.AutoSize = True
            prFrmTimesCounters.LblTest.Text = "9999999"
            .Width = prFrmTimesCounters.LblTest.Width * 1.1
            .Height = prFrmTimesCounters.LblTest.Height
            .Left = (0.5 * PnlWidth) - .Width
            .Top = (PnlHeigth - .Height) / 2
          End With 'TxtStandby
          ' Label
          With .LblStandbyValue
            .Visible = True
            .AutoSize = True
            .Text = " h"
            .Left = (0.5 * PnlWidth)
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblStandbyValue
          ' Delete Button Standby
          With .BtnSBDelete
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnSBDelete
        End If

        'Panel Blower R

        Top = Top + PnlHeigth + lOffset

        ' This is row five, at y = 188 in modes 0 and 1. Its three-way layout matches the Standby
        ' row.
        With .PnlBlowerR
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .PnlBlowerR

        'Label Blower R

        With .LblBlowerR
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(5)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .LblBlowerR
        ' Label and Testfield Blower R
        If ServiceMode = 0 Then
          ' In mode 0 the row is read-only: the text box and delete button are hidden and the
          ' value is right-aligned at 75%.
          .TxtBlowerR.Visible = False
          With .LblBlowerRValue
            .AutoSize = True
            .Left = 0.75 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblBlowerRValue
          .BtnBlowerRDelete.Visible = False
        ElseIf ServiceMode = 1 Then
          .TxtBlowerR.Visible = False
          With .LblBlowerRValue
            .AutoSize = True
            .Visible = True
            ' In mode 1 the value moves to 45% to make room for the delete button.
            .Left = 0.45 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblBlowerRValue
          With .BtnBlowerRDelete
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnBlowerRDelete
        Else
          ' In any other mode the row becomes editable, with the same measured text box, unit
          ' label and delete button as the Standby row.
          With .TxtBlowerR
            .Visible = True
            .BorderStyle = BorderStyle.None
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
            prFrmTimesCounters.LblTest.AutoSize = True
            prFrmTimesCounters.LblTest.Text = "9999999"
            .Width = prFrmTimesCounters.LblTest.Width * 1.1
            .Height = prFrmTimesCounters.LblTest.Height
            .Left = (0.5 * PnlWidth) - .Width
            .Top = (PnlHeigth - .Height) / 2
          End With 'TxtBlowerR
          With .LblBlowerRValue
            .Visible = True
            .AutoSize = True
            .Text = " h"
            .Left = 0.5 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .LblBlowerRValue
          With .BtnBlowerRDelete
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnBlowerRDelete
        End If

        'Panel Therapy

        Top = Top + PnlHeigth + lOffset

        ' This is the sixth and last left row, at y = 227, ending at 262 inside the 270-high frame
        ' in modes 0 and 1.
        With .PnlTherapy
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With '.PnlTherapy

        'Label Therapy 

        With .LblTherapy
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(6)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With ' .LblTherapy
        ' Label and textfield Therapy
        If ServiceMode = 0 Then
          ' Mode 0 hides both the text box and the delete button.
          .TxtTherapy.Visible = False
          ' Label
          With .LblTherapyValue
            .AutoSize = True
            .Left = 0.75 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .lblTherapyValue
          ' Delete Button Therapy
          .BtnTherapyDelete.Visible = False
        ElseIf ServiceMode = 1 Then
          .TxtTherapy.Visible = False
          ' Label
          With .LblTherapyValue
            .AutoSize = True
            .Visible = True
            ' In mode 1 the value sits at 45%, left of the delete button.
            .Left = 0.45 * PnlWidth - .Width
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .lblTherapyValue
          ' Delete Button Therapy
          With .BtnTherapyDelete
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnTherapyDelete
        Else
          ' Textfield
          With .TxtTherapy
            ' Other modes make the therapy value editable, with the same measured text box and
            ' unit label.
            .Visible = True
            .BorderStyle = BorderStyle.None
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
            prFrmTimesCounters.LblTest.AutoSize = True
            prFrmTimesCounters.LblTest.Text = "9999999"
            .Width = prFrmTimesCounters.LblTest.Width * 1.1
            .Height = prFrmTimesCounters.LblTest.Height
            .Left = (0.5 * PnlWidth) - .Width
            .Top = (PnlHeigth - .Height) / 2
          End With ' .TxtTherapy
          ' Label
          With .LblTherapyValue
            .Visible = True
            .AutoSize = True
            .Text = " h"
            .Left = 0.5 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .ForeColor = System.Drawing.Color.Black
          End With ' .lblTherapyValue
          ' Delete Button Therapy
          With .BtnTherapyDelete
            .Visible = True
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = prFrmMain.BackColor
            .Text = prFrmMain.ServiceLng(44)
          End With 'BtnTherapyDelete
        End If

      End With 'prFrmTimesCounters

      'Panel DTA (right side)

      With prFrmTimesCounters.PnlDTA

        ' The right-hand date/time frame mirrors the counter frame's width and top but starts at
        ' 52% of the form width. On an 800 × 600 form that is x = 416, beside the counter frame
        ' that ends at 392.
        .BorderStyle = BorderStyle.Fixed3D
        .Width = FormWidth * 0.45
        ' The frame is as tall as the counter frame minus four rows and five gaps, enough for its
        ' two rows plus header. In modes 0 and 1 on 800 × 600 this is 270 − 140 − 20 = 110.
        .Height = (prFrmTimesCounters.PnlCounter.Height - 4 * PnlHeigth - 5 * lOffset)
        .Top = Col
        .Left = FormWidth * 0.52
        .Parent = prFrmTimesCounters

      End With 'prFrmTimesCounters.FrameDTA

      'Label DTA

      With prFrmTimesCounters.LblDTA
        .ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
        .BackColor = prFrmMain.BackColor
        .AutoSize = True
        .Text = prFrmMain.ServiceLng(32)
        .Left = 0.0282 * FormWidth
        .Top = 0.00675 * FormHeight
      End With 'prFrmTimesCounters.lblDTA

      ' The metrics are recomputed from the right frame's width. That width equals the counter
      ' frame's, so the values match the left ones (7 and 346).
      lOffset = 0.015 * prFrmTimesCounters.PnlCounter.Height
      LeftBorder = 0.02 * prFrmTimesCounters.PnlDTA.Width
      Top = 0.054 * FormHeight
      PnlWidth = 0.96 * prFrmTimesCounters.PnlDTA.Width

      'Panel Date

      With prFrmTimesCounters.PnlDate
        .Left = LeftBorder
        .Top = Top
        .Width = PnlWidth
        ' PnlHeigth is deliberately not recomputed, so the right-hand rows have the same height as
        ' the left counter rows.
        .Height = PnlHeigth
        .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        .Visible = 1
      End With 'prFrmTimesCounters.PnlDate

      'Label Date

      With prFrmTimesCounters.LblDate
        .AutoSize = True
        .Text = prFrmMain.NightLng(2)
        .Left = 0.02 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With ' .LblDate

      With prFrmTimesCounters.m_DatePicker
        ' The picker occupies 20% of the row from 25%. The explicit CInt rounding gives 69 and 86
        ' for a 346-wide row.
        .Width = CInt(0.2 * PnlWidth)
        .Left = CInt(0.25 * PnlWidth)
        .Top = CInt((PnlHeigth - .Height) / 2)

      End With 'prFrmTimesCounters.m_DatePicker

      'Label Time

      With prFrmTimesCounters.LblTime
        .AutoSize = True
        .Text = prFrmMain.ServiceLng(49)
        ' The time caption starts at 52% of the row, just after the date picker ends at 45%.
        .Left = CInt(0.52 * PnlWidth)
        .Top = (PnlHeigth - .Height) / 2
        .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With ' .LblTime

      With prFrmTimesCounters.m_TimePicker
        ' The time picker copies the date picker's width, so it must be sized after the date
        ' picker.
        .Width = prFrmTimesCounters.m_DatePicker.Width
        .Left = 0.75 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2

      End With 'prFrmTimesCounters.m_TimePicker

      Top = Top + PnlHeigth + lOffset

      'Panel Time

      With prFrmTimesCounters.PnlTime
        ' The second row sits at 32 + 35 + 4 = 71 and ends at 106, inside the 110-high frame.
        .Left = LeftBorder
        .Top = Top
        .Width = PnlWidth
        .Height = PnlHeigth
        ' Unlike the other rows, this one uses the background colour, so only the button stands
        ' out.
        .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
      End With 'prFrmTimesCounters.PnlTime

      'Button Send PC-Time

      With prFrmTimesCounters.BtnSendPCTime
        ' The button fills the right half of the row, 173 wide from x = 173 on a 346 row, ending
        ' flush with the row edge.
        .Height = PnlHeigth * 0.8
        .Width = PnlWidth * 0.5
        .Left = PnlWidth * 0.5
        .Top = (PnlHeigth - .Height) / 2
        .BackColor = prFrmMain.BackColor
        .Text = prFrmMain.ServiceLng(50)
      End With 'prFrmTimesCounters.BtnSendPCTime

      'Panel Alarm

      With prFrmTimesCounters.PnlAlarm
        .BorderStyle = BorderStyle.Fixed3D
        .Width = FormWidth * 0.45
        ' The alarm frame holds three rows. Its height is the counter frame's height minus three
        ' rows and three gaps: 270 − 105 − 12 = 153 in modes 0 and 1 on 800 × 600.
        .Height = (prFrmTimesCounters.PnlCounter.Height - 3 * PnlHeigth - 3 * lOffset)
        ' The frame is bottom-aligned with the counter frame: 12 + 270 − 153 = 129. This leaves a
        ' small gap below the date/time frame, which ends at 122.
        .Top = prFrmTimesCounters.PnlCounter.Top + prFrmTimesCounters.PnlCounter.Height - .Height
        .Left = FormWidth * 0.52
        .Parent = prFrmTimesCounters
        .Visible = True
      End With 'prFrmTimesCounters.PnlAlarm

      'Label Alarm

      With prFrmTimesCounters.LblAlarm
        .ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
        .BackColor = prFrmMain.BackColor
        .AutoSize = True
        .Text = prFrmMain.ServiceLng(48)
        .Left = 0.0282 * FormWidth
        .Top = 0.00675 * FormHeight
      End With 'prFrmTimesCounters.LblAlarm

      ' The alarm frame's width equals the date/time frame's width, so measuring PnlDTA gives the
      ' right metrics here too.
      lOffset = 0.015 * prFrmTimesCounters.PnlCounter.Height
      LeftBorder = 0.02 * prFrmTimesCounters.PnlDTA.Width
      Top = 0.054 * FormHeight
      PnlWidth = 0.96 * prFrmTimesCounters.PnlDTA.Width

      'Panel Active-Alarm

      With prFrmTimesCounters.PnlActiveAlarm
        .Left = LeftBorder
        .Top = Top
        .Width = PnlWidth
        .Height = PnlHeigth
        .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With 'prFrmTimesCounters.PnlActiveAlarm

      ' The checkbox caption joins two resource strings with a space.
      With prFrmTimesCounters.ChkActiveAlarm
        Dim Actionstr As String
        Dim Durationstr As String
        Actionstr = ResourceTools.getResourceString(prFrmMain.ServiceLng, 55, "Alarm Clock function")
        Durationstr = ResourceTools.getResourceString(prFrmMain.ServiceLng, 53, "adjustable")

        .Text = (Actionstr & " " & Durationstr)
        .Left = 0.02 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        .Width = 0.8 * PnlWidth
        .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        .ForeColor = System.Drawing.Color.Black
        ' The checkbox is ticked when the AlarmClock parameter is 0, and cleared for any other
        ' value.
        If DevicePara(ParaNames.AlarmClock).Value = 0 Then
          .Checked = True
        Else
          .Checked = False
        End If

      End With

      'Panel Slumber

      Top = Top + PnlHeigth + lOffset

      ' The checkbox state set just above drives every colour and enabled state in the two rows
      ' below. It must therefore be assigned before these lines read it.
      With prFrmTimesCounters.PnlSlumber
        .Visible = True
        .Left = LeftBorder
        .Top = Top
        .Width = PnlWidth
        .Height = PnlHeigth
        ' With the alarm ticked, the row uses the panel colour. Without it, the row blends into
        ' the background, which greys out the group visually.
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
      End With 'prFrmTimesCounters.PnlSlumber

      'Label Slumber on 

      With prFrmTimesCounters.LblSlumberOn
        .AutoSize = True
        .Text = prFrmMain.ServiceLng(48)
        .Left = 0.02 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
      End With 'prFrmTimesCounters.LblSlumberOnOff

      'Label Slumber on/off

      With prFrmTimesCounters.LblSlumberOnOff
        .AutoSize = True
        .Width = PnlWidth * 0.2
        .Left = 0.52 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        .ForeColor = System.Drawing.Color.Black
        i = 0 'Must be here for VB.net
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
        ' The status label shows DeviceLng(19) when AlarmClockState is 0 and DeviceLng(18)
        ' otherwise.
        If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
          .Text = prFrmMain.DeviceLng(19)
        Else
          .Text = prFrmMain.DeviceLng(18)
        End If
      End With 'prFrmTimesCounters.LblSlumberOnOff

      'Button Start Slumber

      With prFrmTimesCounters.BtnSlumber
        .Height = PnlHeigth * 0.8
        .Width = PnlWidth * 0.2
        .Left = 0.75 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        .ForeColor = System.Drawing.Color.Black
        i = 0 'Must be here for VB.net
        .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        ' The button uses the opposite pair: DeviceLng(18) when the state is 0. It therefore
        ' always shows the other text than the status label.
        If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
          .Text = prFrmMain.DeviceLng(18)
        Else
          .Text = prFrmMain.DeviceLng(19)
        End If
      End With 'prFrmTimesCounters.BtnSlumber

      Top = Top + PnlHeigth + lOffset

      'Panel Alarm Parameter

      With prFrmTimesCounters.PnlAlarmPara
        .Left = LeftBorder
        .Top = Top
        .Width = PnlWidth
        .Height = PnlHeigth
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
      End With 'prFrmTimesCounters.PnlAlarmPara

      'Label Alarm Time

      With prFrmTimesCounters.LblAlarmTime
        .AutoSize = True
        .Text = prFrmMain.ServiceLng(49)
        .Left = 0.02 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
      End With 'prFrmTimesCounters.LblAlarmTime

      'DateTime Picker Alarm Time

      With prFrmTimesCounters.DTPAlarm
        ' The alarm-time picker can be used only while the alarm checkbox is ticked.
        .Width = PnlWidth * 0.2
        .Left = 0.25 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        .ForeColor = System.Drawing.Color.Black
        i = 0 'Must be here for VB.net
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .Enabled = True
        Else
          .Enabled = False
        End If
      End With 'prFrmTimesCounters.DTPAlarm

      'Label Slumber

      With prFrmTimesCounters.LblSlumber
        .AutoSize = True
        .Text = prFrmMain.ServiceLng(37)
        .Left = 0.52 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
      End With 'prFrmTimesCounters.LblSlumber

      'ComboBox Slumber

      With prFrmTimesCounters.CboSlumber
        .Width = PnlWidth * 0.2
        .Left = 0.75 * PnlWidth
        .Top = (PnlHeigth - .Height) / 2
        .ForeColor = System.Drawing.Color.Black
        .Items.Clear()
        i = 0 'Must be here for VB.net
        ' Slumber items are listed from Min to Max in VStep steps. Unlike the hour lists, they use
        ' the raw value followed by Unit, without dividing by Convert.
        Do While i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
          ' A value of exactly 0 is shown as the DeviceLng(19) text instead of a number. For
          ' example, Min 0, VStep 5 and Max 15 give four items: that text, then 5, 10 and 15, each
          ' followed by Unit.
          If i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
            .Items.Add(prFrmMain.DeviceLng(19))
          Else
            .Items.Add(i * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
          End If
          i = i + 1
        Loop
        ' Selection uses the same (Value − Min) / VStep mapping, so a Value of 10 in the example
        ' above selects index 2.
        .SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
        If prFrmTimesCounters.ChkActiveAlarm.Checked = True Then
          .Enabled = True
        Else
          .Enabled = False
        End If
      End With 'prFrmTimesCounters.DTPAlarm

      ' The bottom area depends on the mode. Mode 0 has only the button bar. Mode 1 has a
      ' service-counter frame, a two-row internal frame and buttons. Any other mode has service
      ' counters with editable fields, eight internal rows and four buttons.
      If ServiceMode = 0 Then

        ' Mode 0 hides both middle frames, so the button bar moves straight up under the counter
        ' frame.
        prFrmTimesCounters.PnlSCounter.Visible = False
        prFrmTimesCounters.PnlInternal.Visible = False

        'Panel Buttons

        With prFrmTimesCounters.PnlButtons
          .BorderStyle = BorderStyle.Fixed3D
          .Width = FormWidth * 0.93
          .Height = FormHeight * 0.1
          ' The button bar sits one Col below the counter frame: 12 + 12 + 270 = 294 on an 800 ×
          ' 600 form.
          .Top = Col + prFrmTimesCounters.PnlCounter.Top + prFrmTimesCounters.PnlCounter.Height
          .Left = FormWidth * 0.04
          .Parent = prFrmTimesCounters
        End With 'prFrmTimesCounters.PnlButtons

        prFrmTimesCounters.BtnSend.Visible = True
        prFrmTimesCounters.BtnReset.Visible = True
        prFrmTimesCounters.btnAdu.Visible = False
        prFrmTimesCounters.BtnEndcheck.Visible = False

        'Button Send
        With prFrmTimesCounters.BtnSend
          .BackColor = prFrmMain.BackColor
          ' Each button is half the bar's height and a fifth of its width, vertically centred. On
          ' a 744 × 60 bar the buttons are 149 × 30 at y = 15, at x = 149 and x = 446.
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(9)
          .Text = prFrmMain.ServiceLng(33)
          .Left = 0.2 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.BtnSend

        'Button Reset
        With prFrmTimesCounters.BtnReset
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(7)
          .Left = 0.6 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.BtnReset

      ElseIf ServiceMode = 1 Then

        ' Both middle frames become visible. The block below places the service counters, then the
        ' internal frame, then the button bar, each under the one before.
        prFrmTimesCounters.PnlSCounter.Visible = True
        prFrmTimesCounters.PnlInternal.Visible = True

        'First the Command buttons "Reset", "Send" and ADU are placed, then the internparameters, and at last the Servicecounters panel
        lOffset = 0.015 * prFrmTimesCounters.PnlCounter.Height 'Here also,otherwise the offset changes
        ' The metrics are reset from the counter frame because the right-hand blocks above
        ' overwrote them.
        LeftBorder = 0.02 * prFrmTimesCounters.PnlCounter.Width
        ' The row height is read back from an existing row rather than recomputed, so these rows
        ' exactly match the left counter rows.
        PnlHeigth = prFrmTimesCounters.PnlFilterD.Height
        PnlWidth = 0.96 * prFrmTimesCounters.PnlCounter.Width
        Top = 0.054 * FormHeight

        ' Frame SCounter
        With prFrmTimesCounters.PnlSCounter
          .BorderStyle = BorderStyle.Fixed3D
          .Width = FormWidth * 0.93
          ' This height is only provisional. It is replaced further down once the inner panel's
          ' position is known.
          .Height = Top + PnlHeigth + lOffset
          .Top = Col + prFrmTimesCounters.PnlCounter.Top + prFrmTimesCounters.PnlCounter.Height
          .Left = FormWidth * 0.04
          .Parent = prFrmTimesCounters
        End With 'prFrmTimesCounters.PnlSCounter

        ' Label SCounter
        With prFrmTimesCounters.LblSCounter
          .ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = prFrmMain.BackColor
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(45)
          .Left = 0.0282 * FormWidth
          .Top = 0.00675 * FormHeight
        End With 'prFrmTimesCounters.LblSCounter

        ' Panel SStandby
        With prFrmTimesCounters.PnlSStandby
          .Left = LeftBorder
          .Top = Top
          .Height = PnlHeigth
          ' Two panels share one row, each 30% of the frame width: 223 px on a 744 frame, the
          ' second starting at 7 + 298 = 305.
          .Width = prFrmTimesCounters.PnlSCounter.Width * 0.3
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label SStandby
        With prFrmTimesCounters.LblSStandby
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(4)
          ' Inner positions use fractions of PnlWidth (346), not of this 223-wide panel. 0.45 ×
          ' 346 ≈ 156 still falls inside it.
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With prFrmTimesCounters.LblSStandbyValue
          .AutoSize = True
          .Visible = True
          .Left = 0.45 * PnlWidth - .Width
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
        End With

        prFrmTimesCounters.TxtSStandby.Visible = (False)

        ' Panel SBlowerR
        With prFrmTimesCounters.PnlSBlowerR
          ' Offsetting by 40% of the frame width leaves a 10% gap after the first panel, which
          ' ends at 30% of the frame.
          .Left = LeftBorder + (prFrmTimesCounters.PnlSCounter.Width * 0.4)
          .Top = Top
          .Height = PnlHeigth
          .Width = prFrmTimesCounters.PnlSCounter.Width * 0.3
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label SBlowerR
        With prFrmTimesCounters.LblSBlowerR
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(5)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label SBlowerRValue
        With prFrmTimesCounters.LblSBlowerRValue
          .AutoSize = True
          .Visible = True
          .Left = 0.45 * PnlWidth - .Width
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
        End With

        prFrmTimesCounters.TxtSBlowerR.Visible = (False)

        ' Delete Button of SCounter
        With prFrmTimesCounters.BtnSCDelete
          .Text = prFrmMain.ServiceLng(44)
          .Height = PnlHeigth * 0.8
          .Width = prFrmTimesCounters.PnlSCounter.Width * 0.15
          ' The delete button follows the second panel after another 10% gap. On a 744 frame it
          ' starts at 305 + 223 + 74 = 602 and is 112 wide.
          .Left = prFrmTimesCounters.PnlSBlowerR.Left + prFrmTimesCounters.PnlSBlowerR.Width + (0.1 * prFrmTimesCounters.PnlSCounter.Width)
          ' Its Top adds the row's Top, unlike the row-relative labels, so its centre lines up
          ' with the two panels' centres at Top + PnlHeigth / 2.
          .Top = Top + (PnlHeigth - .Height) / 2
          .BackColor = prFrmMain.BackColor
        End With

        ' The final frame height is two gaps below the row: 8 + 32 + 35 = 75 on an 800 × 600 form.
        prFrmTimesCounters.PnlSCounter.Height = (lOffset * 2) + prFrmTimesCounters.PnlSStandby.Top + prFrmTimesCounters.PnlSStandby.Height
        ' The next frame starts one Col below this one: 75 + 294 + 12 = 381.
        Top = prFrmTimesCounters.PnlSCounter.Height + prFrmTimesCounters.PnlSCounter.Top + Col

        'second the Internparameter

        ' Panel Internal Parameters
        lOffset = 0.015 * prFrmTimesCounters.PnlCounter.Height 'Here also,otherwise the offset changes
        LeftBorder = 0.02 * prFrmTimesCounters.PnlCounter.Width
        PnlHeigth = prFrmTimesCounters.PnlFilterD.Height
        PnlWidth = 0.96 * prFrmTimesCounters.PnlCounter.Width

        With prFrmTimesCounters.PnlInternal
          ' The internal frame spans the full 93% width like the service-counter frame. Its height
          ' is set only after its last row is placed.
          .BackColor = prFrmMain.BackColor
          .Width = 0.93 * FormWidth
          .Left = 0.04 * FormWidth
          .Top = Top
          .BorderStyle = BorderStyle.Fixed3D
          .Parent = prFrmTimesCounters
        End With 'prFrmTimesCounters.PnlInternal

        ' Label Internal Parameters
        With prFrmTimesCounters.LblInternal
          .ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = prFrmMain.BackColor
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(22)
          .Left = 0.0282 * FormWidth
          .Top = 0.00675 * FormHeight
        End With 'prFrmTimesCounters.LblInternal

        ' Panel DIntro
        prFrmTimesCounters.PnlDIntro.Visible = False
        ' Mode 1 hides the rows that only the other service mode edits, leaving the two counter
        ' rows.
        prFrmTimesCounters.PnlDSVersion.Visible = False
        prFrmTimesCounters.PnlDTherapy.Visible = False
        prFrmTimesCounters.PnlMC.Visible = False
        prFrmTimesCounters.PnlPCancel.Visible = False
        prFrmTimesCounters.PnlIStandbyD.Visible = False
        prFrmTimesCounters.PnlSN.Visible = False

        ' These two panels are also used by the other branch, where they are moved into its right
        ' column.
        prFrmTimesCounters.PnlIStandby.Visible = True
        prFrmTimesCounters.PnlIBlowerR.Visible = True

        Top = 0.054 * FormHeight   'Starting point is always the same

        ' Panel Standby(hour)
        'Importantly the Panel must be linked to the service counter
        With prFrmTimesCounters.PnlIStandby
          ' The first row sits at the left border. Its partner is mirrored to the right edge on
          ' the same line.
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With 'prFrmTimesCounters.PnlIStandby

        ' Label Standby (hour)
        With prFrmTimesCounters.LblIStandby
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(4)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With 'prFrmTimesCounters.LblIStandby

        With prFrmTimesCounters.LblIStandbyValue
          .AutoSize = True
          .Visible = True
          .Left = 0.75 * PnlWidth - .Width
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
        End With 'prFrmTimesCounters.LblIStandbyValue

        ' In mode 1 both internal counters are read-only, so their text boxes and delete buttons
        ' stay hidden.
        prFrmTimesCounters.TxtIStandby.Visible = (False)
        prFrmTimesCounters.BtnIStandby.Visible = False

        ' Panel IBlowerR
        With prFrmTimesCounters.PnlIBlowerR
          .Width = PnlWidth
          .Height = PnlHeigth
          ' Mirroring from the frame's right edge gives 744 − 7 − 346 = 391, so the two rows sit
          ' side by side.
          .Left = prFrmTimesCounters.PnlInternal.Width - LeftBorder - PnlWidth
          .Top = Top
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label IBlowerR
        With prFrmTimesCounters.LblIBlowerR
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(5)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label IBlowerRValue
        With prFrmTimesCounters.LblIBlowerRValue
          .AutoSize = True
          .Visible = True
          .Left = 0.75 * PnlWidth - .Width
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
        End With

        prFrmTimesCounters.TxtIBlowerR.Visible = (False)
        prFrmTimesCounters.BtnIBlowerR.Visible = False

        ' Set Internal Parameter Panel on the right hight
        prFrmTimesCounters.PnlInternal.Height = prFrmTimesCounters.PnlIBlowerR.Height + prFrmTimesCounters.PnlIBlowerR.Top + (2 * lOffset)

        'Third Buttons, because the control of the fields "right" or "wrong" programmed in the focus event
        With prFrmTimesCounters.PnlButtons
          ' The bar goes one Col below the internal frame. On 800 × 600 that frame starts at 381
          ' and is 35 + 32 + 8 = 75 high, so the bar's Top is 12 + 381 + 75 = 468.
          .BorderStyle = BorderStyle.Fixed3D
          .Width = FormWidth * 0.93
          .Height = FormHeight * 0.1
          .Top = Col + prFrmTimesCounters.PnlInternal.Top + prFrmTimesCounters.PnlInternal.Height
          .Left = FormWidth * 0.04
          .Parent = prFrmTimesCounters
        End With 'prFrmTimesCounters.PnlButtons

        prFrmTimesCounters.BtnSend.Visible = True
        prFrmTimesCounters.BtnReset.Visible = True
        ' btnAdu is still sized and placed below, but it stays hidden because of this line.
        prFrmTimesCounters.btnAdu.Visible = False
        prFrmTimesCounters.BtnEndcheck.Visible = False

        'Button Send
        With prFrmTimesCounters.BtnSend
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(9)
          ' Buttons sit at 10%, 40% and 70% of the bar width, each 20% wide.
          .Left = 0.1 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.BtnSend

        'Button Reset
        With prFrmTimesCounters.BtnReset
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(7)
          .Left = 0.4 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.BtnReset
        'Button ADU
        With prFrmTimesCounters.btnAdu
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(10)
          .Left = 0.7 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.btnAdu
      Else

        ' This branch runs for any ServiceMode other than 0 and 1. It repeats the mode 1
        ' service-counter frame with editable fields.
        prFrmTimesCounters.PnlSCounter.Visible = True
        prFrmTimesCounters.PnlInternal.Visible = True

        'First the Command buttons "Reset", "Send" and ADU are placed, then the internparameters, and at last the Servicecounters panel
        lOffset = 0.015 * prFrmTimesCounters.PnlCounter.Height 'Here also,otherwise the offset changes
        LeftBorder = 0.02 * prFrmTimesCounters.PnlCounter.Width
        ' Here PnlHeigth reads back the mode 2 row height, which is 30 on an 800 × 600 form.
        PnlHeigth = prFrmTimesCounters.PnlFilterD.Height
        PnlWidth = 0.96 * prFrmTimesCounters.PnlCounter.Width
        Top = 0.054 * FormHeight

        ' Frame SCounter
        With prFrmTimesCounters.PnlSCounter
          .BorderStyle = BorderStyle.Fixed3D
          .Width = FormWidth * 0.93
          .Height = Top + PnlHeigth + lOffset
          .Top = Col + prFrmTimesCounters.PnlCounter.Top + prFrmTimesCounters.PnlCounter.Height
          .Left = FormWidth * 0.04
          .Parent = prFrmTimesCounters
        End With 'prFrmTimesCounters.PnlSCounter

        ' Label SCounter
        With prFrmTimesCounters.LblSCounter
          .ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = prFrmMain.BackColor
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(45)
          .Left = 0.0282 * FormWidth
          .Top = 0.00675 * FormHeight
        End With 'prFrmTimesCounters.LblSCounter

        ' Panel SStandby
        With prFrmTimesCounters.PnlSStandby
          .Left = LeftBorder
          .Top = Top
          .Height = PnlHeigth
          .Width = prFrmTimesCounters.PnlSCounter.Width * 0.3
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label SStandby
        With prFrmTimesCounters.LblSStandby
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(4)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With prFrmTimesCounters.LblSStandbyValue
          .AutoSize = True
          .Visible = True
          .Text = " h"
          ' The " h" label is right-aligned at 55% of PnlWidth, while the text box beside it ends
          ' at 50%. The unit therefore appears just right of the digits.
          .Left = (0.55 * PnlWidth) - .Width
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
        End With

        ' The text box is sized with the LblTest seven-digit measurement used elsewhere, right
        ' edge at 50% of PnlWidth.
        With prFrmTimesCounters.TxtSStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
          prFrmTimesCounters.LblTest.AutoSize = True
          prFrmTimesCounters.LblTest.Text = "9999999"
          .Width = prFrmTimesCounters.LblTest.Width * 1.1
          .Height = prFrmTimesCounters.LblTest.Height
          .Left = (0.5 * PnlWidth) - .Width
          .Top = (PnlHeigth - .Height) / 2
        End With

        ' Panel SBlowerR
        With prFrmTimesCounters.PnlSBlowerR
          .Left = LeftBorder + (prFrmTimesCounters.PnlSCounter.Width * 0.4)
          .Top = Top
          .Height = PnlHeigth
          .Width = prFrmTimesCounters.PnlSCounter.Width * 0.3
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label SBlowerR
        With prFrmTimesCounters.LblSBlowerR
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(5)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label SBlowerRValue
        With prFrmTimesCounters.LblSBlowerRValue
          .AutoSize = True
          .Visible = True
          .Text = " h"
          .Left = (0.55 * PnlWidth) - .Width
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With prFrmTimesCounters.TxtSBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
          prFrmTimesCounters.LblTest.AutoSize = True
          prFrmTimesCounters.LblTest.Text = "9999999"
          .Width = prFrmTimesCounters.LblTest.Width * 1.1
          .Height = prFrmTimesCounters.LblTest.Height
          .Left = (0.5 * PnlWidth) - .Width
          .Top = (PnlHeigth - .Height) / 2
        End With

        ' Delete Button of SCounter
        With prFrmTimesCounters.BtnSCDelete
          .Text = prFrmMain.ServiceLng(44)
          .Height = PnlHeigth * 0.8
          .Width = prFrmTimesCounters.PnlSCounter.Width * 0.15
          ' The delete button is placed exactly as in mode 1, after the second panel plus a 10%
          ' gap.
          .Left = prFrmTimesCounters.PnlSBlowerR.Left + prFrmTimesCounters.PnlSBlowerR.Width + (0.1 * prFrmTimesCounters.PnlSCounter.Width)
          .Top = Top + (PnlHeigth - .Height) / 2
          .BackColor = prFrmMain.BackColor
        End With

        ' On 800 × 600 in mode 2 the frame starts at 12 + 12 + 240 = 264 and is 8 + 32 + 30 = 70
        ' high. The internal frame then starts at 70 + 264 + 12 = 346.
        prFrmTimesCounters.PnlSCounter.Height = (lOffset * 2) + prFrmTimesCounters.PnlSStandby.Top + prFrmTimesCounters.PnlSStandby.Height
        Top = prFrmTimesCounters.PnlSCounter.Height + prFrmTimesCounters.PnlSCounter.Top + Col

        'second the Internparameter

        ' Panel Internal Parameters
        lOffset = 0.015 * prFrmTimesCounters.PnlCounter.Height 'Here also,otherwise the offset changes
        LeftBorder = 0.02 * prFrmTimesCounters.PnlCounter.Width
        PnlHeigth = prFrmTimesCounters.PnlFilterD.Height
        PnlWidth = 0.96 * prFrmTimesCounters.PnlCounter.Width

        With prFrmTimesCounters.PnlInternal
          .BackColor = prFrmMain.BackColor
          .Width = 0.93 * FormWidth
          .Left = 0.04 * FormWidth
          .Top = Top
          .BorderStyle = BorderStyle.Fixed3D
          .Parent = prFrmTimesCounters
        End With 'prFrmTimesCounters.PnlInternal

        ' Label Internal Parameters
        With prFrmTimesCounters.LblInternal
          .ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = prFrmMain.BackColor
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(21)
          .Left = 0.0282 * FormWidth
          .Top = 0.00675 * FormHeight
        End With 'prFrmTimesCounters.LblInternal

        ' Panel DIntro
        prFrmTimesCounters.PnlDIntro.Visible = True
        ' All eight internal rows are shown. They are split into a left column of four and a right
        ' column of five, with the counter rows moved to the right column.
        prFrmTimesCounters.PnlDSVersion.Visible = True
        prFrmTimesCounters.PnlDTherapy.Visible = True
        prFrmTimesCounters.PnlMC.Visible = True
        prFrmTimesCounters.PnlPCancel.Visible = True
        prFrmTimesCounters.PnlIStandbyD.Visible = True
        prFrmTimesCounters.PnlSN.Visible = True

        prFrmTimesCounters.PnlIStandby.Visible = True
        prFrmTimesCounters.PnlIBlowerR.Visible = True

        Top = 0.054 * FormHeight   'Starting point is always the same

        ' Panel DIntro
        With prFrmTimesCounters.PnlDIntro
          ' The left column starts at y = 32 and advances one row plus one gap each time: 32, 66,
          ' 100 and 134 with 30-high rows.
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label DIntro
        With prFrmTimesCounters.LblDIntro
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(23)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' ComboBox DIntro
        With prFrmTimesCounters.CboDIntro
          .Visible = True
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
          .Items.Clear()
          i = 0
          ' The display lists divide by Convert and append Unit. A value of exactly 0 becomes the
          ' DeviceLng(19) text.
          Do While i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min <= DevicePara(ParaNames.DisplayIntro).Max
            If i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min = 0 Then
              .Items.Add(prFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min)) / DevicePara(ParaNames.DisplayIntro).Convert & " " & DevicePara(ParaNames.DisplayIntro).Unit)
            End If
            i = i + 1
          Loop
          ' This uses the same Value-to-index mapping as every other list.
          .SelectedIndex = (DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep
        End With

        ' Top advances one row plus one gap for the next left row.
        Top = Top + (PnlHeigth + lOffset)

        ' Panel DSVersion
        With prFrmTimesCounters.PnlDSVersion
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label DSVersion
        With prFrmTimesCounters.LblDSVersion
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(24)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Combobox DSVersion
        With prFrmTimesCounters.CboDSVersion
          .Visible = True
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
          .Items.Clear()
          i = 0
          Do While i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min <= DevicePara(ParaNames.DisplaySWVersion).Max
            If i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then
              .Items.Add(prFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min)) / DevicePara(ParaNames.DisplaySWVersion).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep
        End With

        Top = Top + (PnlHeigth + lOffset)

        ' Panel DTherapy
        With prFrmTimesCounters.PnlDTherapy
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label DTherapy
        With prFrmTimesCounters.LblDTherapy
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(25)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Combobox DTherapy
        With prFrmTimesCounters.CboDTherapy
          .Visible = True
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
          .Items.Clear()
          i = 0
          Do While i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min <= DevicePara(ParaNames.DisplayTherapy).Max
            If i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min = 0 Then
              .Items.Add(prFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min)) / DevicePara(ParaNames.DisplayTherapy).Convert & " " & DevicePara(ParaNames.DisplayTherapy).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep
        End With

        Top = Top + (PnlHeigth + lOffset)

        ' Panel MC
        With prFrmTimesCounters.PnlMC
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label MC
        With prFrmTimesCounters.LblMC
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(26)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' ComboBox MC
        With prFrmTimesCounters.CboMC
          .Visible = True
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
          .Items.Clear()
          i = 0
          ' The MC list uses the same zero-as-text rule as the three display lists above it.
          Do While i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min <= DevicePara(ParaNames.EEPROMStorage).Max
            If i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min = 0 Then
              .Items.Add(prFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min)) / DevicePara(ParaNames.EEPROMStorage).Convert & " " & DevicePara(ParaNames.EEPROMStorage).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep
        End With

        ' Panel PCancel
        LeftBorder = prFrmTimesCounters.PnlInternal.Width - LeftBorder - PnlWidth
        ' The right column starts at the mirrored left border, e.g. 930 - 9 - 432 = 489 for a
        ' 1000-pixel-wide form. Its first row, PCancel, lines up with the first left row, DIntro,
        ' and its last row, SN, sits one row plus one gap below MC.
        Top = 0.054 * FormHeight
        With prFrmTimesCounters.PnlPCancel
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label PCancel
        With prFrmTimesCounters.LblPCancel
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(27)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' ComboBox PCancel
        With prFrmTimesCounters.CboPCancel
          .Visible = True
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
          .Items.Clear()
          i = 0
          Do While i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min <= DevicePara(ParaNames.DisplayParameter).Max
            If i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min = 0 Then
              .Items.Add(prFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min)) / DevicePara(ParaNames.DisplayParameter).Convert & " " & DevicePara(ParaNames.DisplayParameter).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep
        End With

        Top = Top + (PnlHeigth + lOffset)

        ' Panel IStandbyD
        With prFrmTimesCounters.PnlIStandbyD
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label IStandbyD
        With prFrmTimesCounters.LblIStandbyD
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(28) & " (" & prFrmMain.ServiceLng(40) & ")"
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' ComboBox IStandbyD
        With prFrmTimesCounters.CboIStandbyD
          .Visible = True
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
          .Items.Clear()
          i = 0
          ' Unlike the display lists, this one has no zero special case. Every item is numeric,
          ' divided by Convert and followed by Unit.
          Do While i * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min <= DevicePara(ParaNames.StandByCycle).Max
            .Items.Add(((i * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min)) / DevicePara(ParaNames.StandByCycle).Convert & " " & DevicePara(ParaNames.StandByCycle).Unit)
            i = i + 1
          Loop
          .SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep
        End With

        Top = Top + (PnlHeigth + lOffset)

        ' Panel IStandby
        With prFrmTimesCounters.PnlIStandby
          ' This panel, placed at the left in mode 1, is repositioned here as the third
          ' right-column row.
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label IStandby
        With prFrmTimesCounters.LblIStandby
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(4)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Textfield IStandby
        With prFrmTimesCounters.TxtIStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
          prFrmTimesCounters.LblTest.AutoSize = True
          prFrmTimesCounters.LblTest.Text = "9999999"
          .Width = prFrmTimesCounters.LblTest.Width * 1.1
          .Height = prFrmTimesCounters.LblTest.Height
          .Left = (0.5 * PnlWidth) - .Width
          .Top = (PnlHeigth - .Height) / 2
        End With 'prFrmTimesCounters.TxtIStandby

        ' Label IStandbyValue
        With prFrmTimesCounters.LblIStandbyValue
          .Visible = True
          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
        End With

        ' Delete Standby Button
        With prFrmTimesCounters.BtnIStandby
          .Visible = True
          .Height = PnlHeigth * 0.8
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = prFrmMain.BackColor
          .Text = prFrmMain.ServiceLng(44)
        End With

        Top = Top + (PnlHeigth + lOffset)

        ' Panel IBlowerR
        With prFrmTimesCounters.PnlIBlowerR
          .Width = PnlWidth
          .Height = PnlHeigth
          ' LeftBorder now holds the mirrored right-column border, so this row joins the right
          ' column instead of the mode 1 position.
          .Left = LeftBorder
          .Top = Top
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label IBlowerR
        With prFrmTimesCounters.LblIBlowerR
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(5)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Textfield IBlowerR
        With prFrmTimesCounters.TxtIBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
          prFrmTimesCounters.LblTest.AutoSize = True
          prFrmTimesCounters.LblTest.Text = "9999999"
          .Width = prFrmTimesCounters.LblTest.Width * 1.1
          .Height = prFrmTimesCounters.LblTest.Height
          .Left = (0.5 * PnlWidth) - .Width
          .Top = (PnlHeigth - .Height) / 2
        End With 'prFrmTimesCounters.TxtIBlowerR

        ' Label IBlowerRValue
        With prFrmTimesCounters.LblIBlowerRValue
          .Visible = True
          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = System.Drawing.Color.Black
        End With

        ' Delete Blower R Button
        With prFrmTimesCounters.BtnIBlowerR
          .Visible = True
          .Height = PnlHeigth * 0.8
          .Width = PnlWidth * 0.3
          .Left = 0.65 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = prFrmMain.BackColor
          .Text = prFrmMain.ServiceLng(44)
        End With

        Top = Top + (PnlHeigth + lOffset)

        ' Panel SN
        With prFrmTimesCounters.PnlSN
          ' SN is the fifth right-column row, at y = 168 for 30-high rows, ending at 198.
          .Left = LeftBorder
          .Top = Top
          .Width = PnlWidth
          .Height = PnlHeigth
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Label SN
        With prFrmTimesCounters.LblSN
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(29)
          .Left = 0.02 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Textfield SN
        With prFrmTimesCounters.TxtSN
          .Visible = True
          .Width = PnlWidth * 0.2
          ' The two text boxes match the height of the combo boxes in the neighbouring rows. VB is
          ' case-insensitive, so cboDIntro is CboDIntro.
          .Height = prFrmTimesCounters.cboDIntro.Height
          .Left = 0.25 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
        End With 'prFrmTimesCounters.TxtSN

        ' Label Controller
        With prFrmTimesCounters.LblController
          .AutoSize = True
          .Text = prFrmMain.ServiceLng(46)
          .Left = 0.52 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' Control
        With prFrmTimesCounters.TxtController
          .Visible = True
          .Width = PnlWidth * 0.2
          .Height = prFrmTimesCounters.cboDIntro.Height
          .Left = 0.75 * PnlWidth
          .Top = (PnlHeigth - .Height) / 2
          .ForeColor = System.Drawing.Color.Black
        End With

        'Set panel PnlInternal on the right hight
        prFrmTimesCounters.PnlInternal.Height = prFrmTimesCounters.PnlSN.Height + prFrmTimesCounters.PnlSN.Top + (2 * lOffset)

        ' btnAdu is laid out below but stays hidden. Only this branch shows the end-check button.
        prFrmTimesCounters.BtnSend.Visible = True
        prFrmTimesCounters.BtnReset.Visible = True
        prFrmTimesCounters.btnAdu.Visible = False
        prFrmTimesCounters.BtnEndcheck.Visible = True

        'Panel Buttons
        With prFrmTimesCounters.PnlButtons
          .BorderStyle = BorderStyle.Fixed3D
          .Width = FormWidth * 0.93
          .Height = FormHeight * 0.1
          ' For a 1000 x 1000 form in mode 2: PnlInternal starts at 577 and is 345 high, so this
          ' is 20 + 577 + 345 = 942, and the 100-pixel panel ends at 1042.
          .Top = Col + prFrmTimesCounters.PnlInternal.Top + prFrmTimesCounters.PnlInternal.Height
          .Left = FormWidth * 0.04
          .Parent = prFrmTimesCounters
        End With 'prFrmTimesCounters.PnlButtons

        'Button Send
        With prFrmTimesCounters.BtnSend
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(9)
          ' Four 20%-wide buttons at 4%, 28%, 52% and 76% leave equal 4% margins and gaps, with
          ' the last ending at 96%.
          .Left = 0.04 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.BtnSend

        'Button Reset
        With prFrmTimesCounters.BtnReset
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(7)
          .Left = 0.28 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.BtnReset

        'Button ADU
        With prFrmTimesCounters.btnAdu
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(10)
          .Left = 0.52 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'prFrmTimesCounters.btnAdu

        'Button Endcheck
        With prFrmTimesCounters.BtnEndcheck
          .BackColor = prFrmMain.BackColor
          .Height = prFrmTimesCounters.PnlButtons.Height / 2
          .Width = prFrmTimesCounters.PnlButtons.Width * 0.2
          .Text = prFrmMain.ServiceLng(47)
          .Left = 0.76 * prFrmTimesCounters.PnlButtons.Width
          .Top = (prFrmTimesCounters.PnlButtons.Height - .Height) / 2
        End With 'frmController.BtnEndcheck

      End If

      ' The serial-number repair panel can appear only in mode 1. Every other mode hides it.
      If ServiceMode = 1 Then

        ServiceSign = False
        ' The stored serial number is converted to text, cut to at most 16 characters and trimmed
        ' before it is checked.
        sSerialNumber = Trim(Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))  'Serialnumber
        ' The panel is shown only when isSerialNumberValid rejects the value.
        ServiceSign = RCIParameterDefinition.isSerialNumberValid(sSerialNumber)
        If ServiceSign = False Then

          With prFrmTimesCounters.PnlSNSerivce
            .BorderStyle = BorderStyle.Fixed3D
            .Width = 0.45 * FormWidth
            .Height = 0.1 * FormHeight
            ' The panel goes one Col below the button bar: 468 + 60 + 12 = 540 on an 800 × 600
            ' form.
            .Top = prFrmTimesCounters.PnlButtons.Top + prFrmTimesCounters.PnlButtons.Height + Col
            .Left = 0.04 * FormWidth
            .Parent = prFrmTimesCounters
          End With 'prFrmTimesCounters.PnlSNService

          'Label
          With prFrmTimesCounters.LblSNService
            .ForeColor = Drawing.ColorTranslator.FromOle(COLOR_FONT)
            .BackColor = prFrmMain.BackColor
            .AutoSize = True
            .Text = prFrmMain.ServiceLng(29)
            .Left = 0.0282 * FormWidth
            .Top = 0.0005 * FormHeight
          End With 'prFrmTimesCounters.LblSNService

          ' Row metrics come from the date/time frame width, which equals this panel's 45% width.
          ' This gives LeftBorder 7 and PnlWidth 346 again.
          lOffset = 0.015 * prFrmTimesCounters.PnlCounter.Height
          LeftBorder = 0.02 * prFrmTimesCounters.PnlDTA.Width
          Top = 0.04 * FormHeight
          PnlWidth = 0.96 * prFrmTimesCounters.PnlDTA.Width


          ' Panel SN
          With prFrmTimesCounters.PnlServicePnl
            .Left = LeftBorder
            .Top = Top
            .Width = PnlWidth
            ' PnlHeigth still holds the mode 1 row height (35), and the row starts at 4% of the
            ' form height: 24 on a 600-high form.
            .Height = PnlHeigth
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .Visible = True
          End With ' prFrmTimesCounters.PnlSN


          ' Label SN
          With prFrmTimesCounters.LblSNPnl
            .AutoSize = True
            .Text = prFrmMain.ServiceLng(29)
            .Left = 0.02 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          End With

          With prFrmTimesCounters.TxtSNPnl
            .AutoSize = True
            .Text = ""
            .Width = PnlWidth * 0.2
            ' The text box starts just past its caption, with a gap of 10% of the caption's width.
            .Left = 0.02 * PnlWidth + (1.1 * prFrmTimesCounters.LblSNPnl.Width)
            .Top = CInt((PnlHeigth - .Height) / 2)
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            ' The box is prefilled with the same trimmed, 16-character-limited serial number that
            ' failed the check.
            .Text = Trim(Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))
          End With 'prFrmTimesCounters.TxtSNPnl


          With prFrmTimesCounters.BtnSNPnl
            .Text = prFrmMain.BtnLng(0)
            .Height = PnlHeigth * 0.8
            .Width = PnlWidth * 0.3
            .Left = 0.65 * PnlWidth
            .Top = (PnlHeigth - .Height) / 2
            .BackColor = Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
          End With 'prFrmTimesCounters.BtnSNPnl

          prFrmTimesCounters.PnlSNSerivce.Visible = True
        Else
          prFrmTimesCounters.PnlSNSerivce.Visible = False
        End If
      Else
        ' Outside mode 1 the repair panel is always hidden, whatever the serial number holds.
        prFrmTimesCounters.PnlSNSerivce.Visible = False

      End If

      ' The three main frames are made visible only after all their children have been placed.
      prFrmTimesCounters.PnlCounter.Visible = 1
      prFrmTimesCounters.PnlDTA.Visible = 1
      prFrmTimesCounters.PnlButtons.Visible = 1

      ' This flag is reached only when every step above completed. An exception leaves it
      ' unchanged.
      prFrmTimesCounters.IsInitialized = True

    Catch ex As Exception
      ' Any exception stops the layout where it occurred. It is reported only when Debugvar is
      ' set; otherwise it is swallowed.
      If Debugvar Then
        ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString, "AutoTREND")
      End If
    Finally
      ' The pen and string format created at the start are released here, whether the layout
      ' finished or threw.
      PenCircleDTA.Dispose()
      DefFonts.Dispose()
    End Try
  End Sub
#End Region

End Class
