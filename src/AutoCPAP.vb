#Region " Imports "

Imports System.Text
Imports ObdeRa.Converter
Imports ObdeRa.common
Imports ObdeRa.common.ResourceTools

#End Region

Partial Public Class AutoCPAP
    Inherits Device

    ''' <summary>
    ''' Lays out every panel of FrmTimesCounters for the current Deklarationen.ServiceMode, then
    ''' passes the form to prDeviceHandle.WriteValuesOfView. All sizes are fractions of the form's
    ''' own Width and Height, so the form must already have its final size when this runs. There are
    ''' three layouts. NONE shows read-only values. CONTROLLER adds delete buttons and a reduced
    ''' internal panel. Every other mode, PHTController included, reaches the last branch with
    ''' editable text boxes and the full internal panel.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters)
        ' These are all Long, and the code assigns Double results to Long and Integer properties
        ' implicitly. Every fractional layout value is therefore rounded to a whole pixel on
        ' assignment. Rows built by repeated adding can end a pixel or two away from the exact
        ' fractions.
        Dim l_Counter, l_Width, l_Height, Scope, Scope2, TPWidth, TPHeight, l As Long
        ' Pen and FormatCenter are declared before the Try so that the Finally block can reach
        ' them and dispose them, whether the layout finishes or throws part way through.
        Dim Pen As New Pen(Color.DarkGoldenrod)
        Dim FormatCenter As New StringFormat
        Try
            ' DisplayFormatControl makes a StringFormat draw Unicode format-control characters as
            ' visible glyphs instead of hiding them.
            FormatCenter.FormatFlags = StringFormatFlags.DisplayFormatControl

            ' These settings live on Deklarationen, not on this form, so they stay set after this
            ' method returns.
            Deklarationen.Fonts = Deklarationen.FontNormal
            ' Disposing the previous Deklarationen.Brush before replacing it releases its GDI
            ' handle. Because of this, repeated calls to DesignView do not pile up undisposed
            ' brushes. The null check covers the first call, when no brush exists yet.
            If Deklarationen.Brush IsNot Nothing Then Deklarationen.Brush.Dispose()
            Deklarationen.Brush = New SolidBrush(Color.Black)

            ' The form size is copied once into Long locals, and every later size and position is
            ' a fraction of these two numbers. Resizing the form after this call leaves the layout
            ' as it was until DesignView runs again.
            l_Width = Frm.Width
            l_Height = Frm.Height

            ' Fixed3D gives the section a sunken frame. PnlDTA, PnlAlarm, PnlSCounter, PnlInternal
            ' and PnlButtons get the same border, so all the sections look alike.
            Frm.PnlCounter.BorderStyle = BorderStyle.Fixed3D
            ' For a 1000 px wide form this is 450 px. PnlDTA and PnlAlarm use the same 45 % at a
            ' Left of 52 %, so the gutter between the columns is 52 − 4 − 45 = 3 % of the width,
            ' 30 px.
            Frm.PnlCounter.Width = CInt(0.45 * l_Width)
            ' PHTController mode gets a shorter counter panel, 35 % of the form height instead of
            ' 40 %. That shrinks all six rows through TPHeight below.
            If Deklarationen.ServiceMode = ServiceModes.PHTController Then
                ' PHTController example on a 1000 px high form: the height is 350, Scope = 5.25 is
                ' stored as 5, and TPHeight = (350 − 35 − 54) / 6 = 43.5. That value rounds
                ' half-to-even to 44, so the rows are seven pixels shorter than in the other
                ' modes.
                Frm.PnlCounter.Height = CInt(0.35 * l_Height)
            Else
                Frm.PnlCounter.Height = CInt(0.4 * l_Height)
            End If
            ' The Top of 3 % and Left of 4 % give 30 and 40 px on a 1000 × 1000 form. PnlDTA uses
            ' the same Top, so both columns start level.
            Frm.PnlCounter.Top = CInt(0.03 * l_Height)
            Frm.PnlCounter.Left = CInt(0.04 * l_Width)
            ' Setting Parent adds the panel to the form's Controls, so its Top and Left are
            ' measured from the form's client area and not from some other container.
            Frm.PnlCounter.Parent = Frm

            ' COLOR_FONT is an OLE color value, which FromOle turns into a Color. LblCounter takes
            ' PRFrmMain's background rather than COLOR_PANEL, as do LblDTA, LblAlarm, LblSCounter
            ' and LblInternal, so every section caption stands out from the row panels.
            Frm.LblCounter.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
            Frm.LblCounter.BackColor = Deklarationen.PRFrmMain.BackColor
            Frm.LblCounter.AutoSize = True
            ' ServiceLng is indexed with fixed positions throughout this method. Each position
            ' feeds one or more captions, so changing the order of that list changes every label
            ' and button that reads it.
            Frm.LblCounter.Text = Deklarationen.PRFrmMain.ServiceLng(0)
            ' Left and Top are Integer properties. On a 1000 px form, 0.0282 × 1000 = 28.2 becomes
            ' 28 and 0.00675 × 1000 = 6.75 becomes 7. The same two caption offsets are reused for
            ' every section caption below.
            Frm.LblCounter.Left = 0.0282 * l_Width
            Frm.LblCounter.Top = 0.00675 * l_Height

            ' Scope is the vertical gap between rows and Scope2 the left inset, both taken from
            ' PnlCounter. l_Counter is the running Top of the next row and starts below the
            ' caption.
            Scope = 0.015 * Frm.PnlCounter.Height
            ' For the 1000 px example Scope2 = 0.02 × 450 = 9. This inset is applied only on the
            ' left; the right margin comes from TPWidth below.
            Scope2 = 0.02 * Frm.PnlCounter.Width
            ' The start offset is taken from the form height, not the panel height. The first row
            ' therefore begins 54 px down on a 1000 px high form in every mode, even though
            ' PnlCounter is shorter in PHTController mode.
            l_Counter = 0.054 * l_Height
            ' TPWidth = 0.96 × 450 = 432 in the example. With the 9 px left inset, each row ends
            ' at 441, leaving 9 px on the right as well.
            TPWidth = 0.96 * Frm.PnlCounter.Width
            ' Six equal rows and seven gaps fill the space under the caption. Example: a 1000 px
            ' high form outside PHTController mode gives panel 400, Scope 6 and start 54. TPHeight
            ' = (400 - 42 - 54) / 6 = 50.67, stored as 51. Every later column reuses this row
            ' height.
            TPHeight = (Frm.PnlCounter.Height - (7 * Scope) - l_Counter) / 6

            ' Every counter row panel gets this same Left, Width and Height; only Top moves down.
            ' CInt rounds halves to the even integer, the same way the implicit conversions
            ' elsewhere in this method do.
            With Frm.PnlFilterD
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblFilterD
                .AutoSize = True
                ' The caption joins two ServiceLng entries, the second in parentheses. Text is
                ' assigned before Top so that the centring below uses the auto-sized height of the
                ' new text.
                .Text = Deklarationen.PRFrmMain.ServiceLng(1) & " (" & Deklarationen.PRFrmMain.ServiceLng(39) & ")"
                .Left = 0.02 * TPWidth
                ' This centres the label vertically in its row. Example: a 51 px row and a 13 px
                ' label give Top = (51 − 13) / 2 = 19.
                .Top = (TPHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.CboFilterD
                ' Setting SelectedIndex further down raises this combo box's SelectedIndexChanged
                ' event. Any handler attached to it therefore runs while the form is still being
                ' laid out, before IsInitialized is set.
                .ForeColor = Color.Black
                ' The list is cleared before it is refilled, so a second call to DesignView does
                ' not append a second copy of the steps. Clearing also drops the previous
                ' selection.
                .Items.Clear()

                ' l counts steps from Min. It is the single Long counter shared by every list loop
                ' in this method and is reset to 0 before each loop.
                l = 0
                ' Lists every step from Min to Max inclusive, each divided by Convert and followed
                ' by " h". VStep must be positive, or the loop never ends. Example: Min 100, VStep
                ' 100, Max 300 and Convert 1 give "100 h", "200 h", "300 h".
                Do While ((l * Device.DevicePara(ParaNames.FilterCycle).VStep) + Device.DevicePara(ParaNames.FilterCycle).Min) <= Device.DevicePara(ParaNames.FilterCycle).Max
                    ' Each entry is (Min + l × VStep) / Convert. In VB the / operator always gives
                    ' a Double, so a whole result prints without decimals and a fractional one
                    ' uses the current culture's separator. Example: 150 / 100 shows as 1.5 or
                    ' 1,5.
                    .Items.Add(((l * Device.DevicePara(ParaNames.FilterCycle).VStep) + Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).Convert & " h")
                    l = l + 1
                Loop

                ' The list index is the number of steps from Min. Example: Value 300 with Min 100
                ' and VStep 100 gives index 2. An off-grid Value is rounded to the nearest step by
                ' the implicit conversion. A Value outside Min..Max makes SelectedIndex throw,
                ' which ends the whole layout in the Catch below.
                .SelectedIndex = (Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).VStep
            End With

            ' TxtBlowerD is hidden in every mode; the blower interval is only shown as a label or
            ' picked from CboBlowerD.
            Frm.TxtBlowerD.Visible = False
            ' In NONE mode the interval is read-only, and the value label takes the place of the
            ' combo box.
            If Deklarationen.ServiceMode = ServiceModes.NONE Then
                With Frm.LblFilterDValue
                    .Visible = True
                    .AutoSize = True

                    ' Places the label's right edge at 75 % of the row. The width is read from
                    ' whatever text the label holds at this moment, because no text is assigned
                    ' here.
                    .Left = 0.75 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                ' The combo box is hidden in NONE mode but has still been filled and selected
                ' above, so its SelectedIndex follows FilterCycle in every mode.
                Frm.CboFilterD.Visible = False
            Else
                Frm.LblFilterDValue.Visible = False
                With Frm.CboFilterD
                    .Visible = True
                    ' The combo box spans 65–95 % of the row, the same slot the delete buttons use
                    ' in the other rows.
                    .Width = 0.3 * TPWidth
                    ' For a 432 px row this gives Left 0.65 × 432 = 280.8, stored as 281, and
                    ' Width 0.3 × 432 = 129.6, stored as 130. The box ends at 411, inside the row.
                    .Left = 0.65 * TPWidth
                    ' Top is read after Width is set. A combo box's height follows its font rather
                    ' than the row, so the centring uses the control's own height.
                    .Top = (TPHeight - .Height) / 2
                End With
            End If


            ' This moves the running Top down by one row and one gap. In the example the second
            ' row lands at 54 + 51 + 6 = 111, and each later step adds 57, giving 168, 225, 282
            ' and 339.
            l_Counter = l_Counter + TPHeight + Scope

            With Frm.PnlBlowerD
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' This list is built like the filter list but from BlowerCycle's Min, Max, VStep and
            ' Convert. CboBlowerD is filled and selected in every mode, including NONE, where it
            ' is hidden.
            With Frm.CboBlowerD
                .ForeColor = Color.Black
                .Items.Clear()

                l = 0
                Do While ((l * Device.DevicePara(ParaNames.BlowerCycle).VStep) + Device.DevicePara(ParaNames.BlowerCycle).Min) <= Device.DevicePara(ParaNames.BlowerCycle).Max
                    .Items.Add(((l * Device.DevicePara(ParaNames.BlowerCycle).VStep) + Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).Convert & " h")
                    l = l + 1
                Loop

                ' Same index rule as the filter list. A throw here skips every panel laid out
                ' after this point.
                .SelectedIndex = (Device.DevicePara(ParaNames.BlowerCycle).Value - Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).VStep
            End With

            ' The blower caption is set inside both branches, unlike the filter caption, because
            ' its vertical position depends on the mode: it is centred in NONE mode and pinned to
            ' the top edge otherwise.
            If Deklarationen.ServiceMode = ServiceModes.NONE Then
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(2) & " (" & Deklarationen.PRFrmMain.ServiceLng(40) & ")"
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                ' LblBlowerDS only shows outside NONE mode. It is hidden here, leaving a single
                ' centred caption in the row.
                Frm.LblBlowerDS.Visible = False

                With Frm.LblBlowerDValue
                    .Visible = True
                    .AutoSize = True

                    ' As with LblFilterDValue, the right edge of the label sits at 75 % of the
                    ' row, and its width comes from whatever text it already holds.
                    .Left = 0.75 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.CboBlowerD.Visible = False
            Else
                ' Outside NONE mode this row carries two lines of text. The caption sits at the
                ' top edge and LblBlowerDS fills the lower half, so both must fit within TPHeight.
                With Frm.LblBlowerD
                    .Visible = True
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(2) & " (" & Deklarationen.PRFrmMain.ServiceLng(40) & ")"
                    .Left = 0.02 * TPWidth
                    .Top = 0
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblBlowerDS
                    .Visible = True
                    .AutoSize = True
                    ' Shows the current StandByCycle value divided by its Convert factor, followed
                    ' by " h".
                    .Text = "(" & Deklarationen.PRFrmMain.ServiceLng(28) & " " & Device.DevicePara(ParaNames.StandByCycle).Value / Device.DevicePara(ParaNames.StandByCycle).Convert & " h)"
                    .Left = 0.02 * TPWidth
                    ' In the example, TPHeight / 2 = 51 / 2 = 25.5 rounds half-to-even to 26, so
                    ' the second line begins 26 px down the row.
                    .Top = TPHeight / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                Frm.LblBlowerDValue.Visible = False
                With Frm.CboBlowerD
                    .Visible = True
                    .Width = 0.3 * TPWidth
                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                End With
            End If

            ' This advances to the third counter row, 168 in the example.
            l_Counter = l_Counter + TPHeight + Scope


            With Frm.PnlFilterAge
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblFilterAge
                .AutoSize = True
                ' The FilterAge caption is a single ServiceLng entry with no parenthesised part,
                ' unlike the two interval rows above it.
                .Text = Deklarationen.PRFrmMain.ServiceLng(3)
                .Left = 0.02 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            ' FilterAge is editable only in PHTController mode; every other mode, NONE included,
            ' shows the value as a label. Unlike the later counter rows, BtnFADelete is visible in
            ' all modes.
            If Deklarationen.ServiceMode = ServiceModes.PHTController Then
                With Frm.TxtFilterAge
                    .Visible = True
                    ' With no border and the panel's own background, the text box blends into the
                    ' row, so only the typed number and its unit label show.
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black

                    ' LblTest measures seven digits in the current font. The text box gets 110 %
                    ' of that width and the same height, so a seven-digit counter fits without a
                    ' border.
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    ' The width is rounded on assignment. Example: a 56 px measurement gives 61.6,
                    ' stored as 62.
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    ' The text box ends at the row's midpoint, and LblFilterAgeValue with " h"
                    ' starts there, so the number and its unit read as one value.
                    .Left = 0.5 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                End With

                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    ' The unit label holds only " h"; in this mode the number itself is typed into
                    ' TxtFilterAge.
                    .Text = " h"


                    ' The label starts exactly where the text box ends, 0.5 × 432 = 216 px in the
                    ' example, so there is no gap between the number and " h".
                    .Left = 0.5 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnFADelete
                    .Visible = True

                    ' Every delete button in the counter rows is 80 % of the row high and 30 % of
                    ' it wide, at 65 %. For a 51 × 432 row that is 41 × 130 at Left 281 and Top
                    ' (51 − 41) / 2 = 5.
                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    ' ServiceLng(44) is the caption of every delete button in this method,
                    ' including BtnSCDelete, BtnIStandby and BtnIBlowerR.
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                ' Outside PHTController mode the text box is hidden and the value label alone
                ' shows FilterAge. The label is right-aligned at 45 % so it ends before the delete
                ' button at 65 %.
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True

                    ' No Text is assigned in this branch, so the label's current text decides its
                    ' width and therefore where its left edge lands.
                    .Left = 0.45 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True

                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If

            ' This advances to the fourth counter row, 225 in the example.
            l_Counter = l_Counter + TPHeight + Scope

            With Frm.PnlStandby
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblStandby
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                .Left = 0.02 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            ' Three cases apply. NONE shows only the value. CONTROLLER adds a delete button. Every
            ' other mode shows an editable text box plus the delete button.
            If Deklarationen.ServiceMode = ServiceModes.NONE Then
                ' In NONE mode the text box and the delete button are both hidden, leaving
                ' LblStandbyValue right-aligned at 75 % like the other read-only values.
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True

                    .Left = 0.75 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = False
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.CONTROLLER Then
                ' In CONTROLLER mode the counter can be cleared but not typed in. The value stays
                ' a label, pulled left to end at 45 % so it clears the delete button at 65 %.
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True

                    .Left = 0.45 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True

                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                ' This is the same text box, unit label and delete button arrangement as the
                ' FilterAge row in PHTController mode, with the text box ending and the unit label
                ' starting at 50 %.
                With Frm.TxtStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black

                    ' LblTest is measured again before each editable counter. Its text is always
                    ' the same seven digits, so every such text box ends up the same width while
                    ' the font stays the same.
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Left = 0.5 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                End With
                With Frm.LblStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True

                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If

            ' This advances to the fifth counter row, 282 in the example.
            l_Counter = l_Counter + TPHeight + Scope

            With Frm.PnlBlowerR
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblBlowerR
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                .Left = 0.02 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            ' Same three-way split as the standby row.
            If Deklarationen.ServiceMode = ServiceModes.NONE Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True

                    .Left = 0.75 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = False
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.CONTROLLER Then
                ' The CONTROLLER branch of the blower row mirrors the standby row: the text box is
                ' hidden, the label is right-aligned at 45 %, and the delete button sits at 65 %.
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True

                    .Left = 0.45 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True

                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                ' The editable blower counter uses the LblTest measurement and the 50 % split
                ' between the text box and " h", the same as the standby row.
                With Frm.TxtBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black

                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Left = 0.5 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                End With
                With Frm.LblBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True

                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If

            ' This advances to the sixth and last counter row, 339 in the example. That row ends
            ' at 390, inside the 400 px PnlCounter.
            l_Counter = l_Counter + TPHeight + Scope

            With Frm.PnlTherapy
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblTherapy
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(6)
                .Left = 0.02 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            ' Same three-way split as the standby row.
            If Deklarationen.ServiceMode = ServiceModes.NONE Then
                ' The therapy row repeats the three-way split once more, using TxtTherapy,
                ' LblTherapyValue and BtnTherapyDelete.
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True

                    .Left = 0.75 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = False
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.CONTROLLER Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True

                    .Left = 0.45 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True

                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                With Frm.TxtTherapy
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black

                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Left = 0.5 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                End With
                With Frm.LblTherapyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True

                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If

            'Für die General-Ansicht
            With Frm.PnlDTA
                ' The general panel uses the same border and width as PnlCounter and the same Top,
                ' so the two columns start level at the top of the form.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(0.45 * l_Width)
                ' Subtracting four rows and five gaps from the counter panel leaves the caption
                ' offset plus two rows and two gaps, room for PnlDate and PnlTime. With the
                ' numbers above: 400 - 204 - 30 = 166.
                .Height = CInt(Frm.PnlCounter.Height - (4 * TPHeight) - (5 * Scope))
                .Top = CInt(0.03 * l_Height)
                ' Left 0.52 × 1000 = 520, so the right column spans 520 to 970 px, the same right
                ' edge that the 93 %-wide sections below reach from 40.
                .Left = CInt(0.52 * l_Width)
                .Parent = Frm
            End With

            With Frm.LblDTA
                .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(32)
                .Left = 0.0282 * l_Width
                .Top = 0.00675 * l_Height
            End With

            ' Gaps still follow PnlCounter's height, so both columns space their rows alike; only
            ' the inset and row width switch to PnlDTA. TPHeight is kept, so rows on the right are
            ' as tall as those on the left.
            Scope = 0.015 * Frm.PnlCounter.Height
            Scope2 = 0.02 * Frm.PnlDTA.Width
            ' Rows restart at the same 54 px offset, now measured inside PnlDTA.
            l_Counter = 0.054 * l_Height
            TPWidth = 0.96 * Frm.PnlDTA.Width

            ' In the example PnlDate sits at Top 54 and PnlTime at 111. PnlTime ends at 162, just
            ' inside PnlDTA's 166 px height.
            With Frm.PnlDate
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Visible = True
            End With

            With Frm.LblDate
                .AutoSize = True
                ' The date caption comes from NightLng, not ServiceLng. The time caption next to
                ' it uses ServiceLng(49), as LblAlarmTime does.
                .Text = Deklarationen.PRFrmMain.NightLng(2)
                .Left = 0.02 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' The date picker spans 25–45 % of the row: Left 0.25 × 432 = 108 and Width 86.4,
            ' stored as 86, so it ends at 194, before LblTime at 52 %.
            With Frm.m_DatePicker
                .Width = 0.2 * TPWidth
                .Left = 0.25 * TPWidth
                .Top = (TPHeight - .Height) / 2
            End With

            With Frm.LblTime
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(49)
                .Left = 0.52 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.m_TimePicker
                ' The time picker copies the date picker's width, which is already rounded, so the
                ' two pickers are exactly the same size. Its Left is 0.75 × 432 = 324.
                .Width = Frm.m_DatePicker.Width
                .Left = 0.75 * TPWidth
                .Top = (TPHeight - .Height) / 2
            End With

            ' PnlTime goes one row and one gap below PnlDate, at 111 in the example.
            l_Counter = l_Counter + TPHeight + Scope

            With Frm.PnlTime
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                ' Unlike the other rows, PnlTime takes the background color, not the panel color.
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
            End With

            With Frm.BtnSendPCTime
                ' BtnSendPCTime fills the right half of PnlTime: 0.5 × 432 = 216 px wide starting
                ' at 216, and 0.8 × 51 = 40.8, stored as 41 px high.
                .Height = 0.8 * TPHeight
                .Width = 0.5 * TPWidth

                .Left = 0.5 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .Text = Deklarationen.PRFrmMain.ServiceLng(50)
            End With

            ' PnlAlarm shares the right column with PnlDTA. Its Top is derived from its own
            ' Height, so Height must be assigned before Top.
            With Frm.PnlAlarm
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(0.45 * l_Width)
                ' One gap taller than PnlDTA, with four gaps subtracted instead of five. With the
                ' Top set below, its bottom edge lines up with PnlCounter's bottom. With the
                ' numbers above: 400 - 204 - 24 = 172.
                .Height = CInt(Frm.PnlCounter.Height - (4 * TPHeight) - (4 * Scope))
                ' Example: Top = 30 + 400 − 172 = 258. That leaves a 62 px gap between PnlDTA's
                ' bottom at 196 and PnlAlarm's top.
                .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
                .Left = CInt(0.52 * l_Width)
                .Parent = Frm
                .Visible = True
            End With

            With Frm.LblAlarm
                .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .AutoSize = True
                ' ServiceLng(48) captions the alarm section.
                .Text = Deklarationen.PRFrmMain.ServiceLng(48)
                .Left = 0.0282 * l_Width
                .Top = 0.00675 * l_Height
            End With

            ' The spacing values are assigned again here. They come out the same as for PnlDTA, so
            ' this block does not depend on what the date and time rows left in them.
            Scope = 0.015 * Frm.PnlCounter.Height
            ' Uses PnlDTA's width for PnlAlarm's rows. Both panels are 45 % of the form width, so
            ' the values come out the same.
            Scope2 = 0.02 * Frm.PnlDTA.Width
            l_Counter = 0.054 * l_Height
            TPWidth = 0.96 * Frm.PnlDTA.Width

            ' PnlActiveAlarm and PnlAlarmPara are two rows at 54 and 111 inside PnlAlarm. The
            ' second ends at 162, within the panel's 172 px height.
            With Frm.PnlActiveAlarm
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.ChkActiveAlarm
                ' Unlike the other captions, this text goes through
                ' ResourceTools.getResourceString. It receives the ServiceLng list, index 34 and
                ' an English text, instead of indexing ServiceLng directly.
                Dim lTxt As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
                .Text = lTxt
                .Left = 0.02 * TPWidth
                .Top = (TPHeight - .Height) / 2
                ' The checkbox is 80 % of the row wide, 0.8 × 432 = 345.6, stored as 346 px. It
                ' keeps its own height and is centred like the labels.
                .Width = 0.8 * TPWidth
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .ForeColor = Color.Black
                ' Any non-zero AlarmClockState counts as active.
                If Device.DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    ' Assigning Checked raises CheckedChanged whenever the state flips. A handler
                    ' on the checkbox can therefore run here, before the dependent row below has
                    ' been coloured.
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With

            l_Counter = l_Counter + TPHeight + Scope
            With Frm.PnlAlarmPara
                .Left = CInt(Scope2)
                .Top = CInt(l_Counter)
                .Width = CInt(TPWidth)
                .Height = CInt(TPHeight)
                ' The alarm parameter row, its labels and both pickers take their color and
                ' Enabled state from the checkbox as it was set just above.
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                End If

            End With

            With Frm.LblAlarmTime
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(49)
                .Left = 0.02 * TPWidth
                .Top = (TPHeight - .Height) / 2
                ' LblAlarmTime is coloured by the same checked test as PnlAlarmPara, so an
                ' inactive alarm row reads as plain background.
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                End If

            End With

            ' DTPAlarm takes the same slot as m_DatePicker above it, 25–45 % of the row.
            With Frm.DTPAlarm
                .Width = 0.2 * TPWidth
                .Left = 0.25 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .ForeColor = Color.Black

                l = 0
                ' A disabled picker keeps its value but cannot be edited while the alarm is off.
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If

            End With

            With Frm.LblSlumber
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(37)
                .Left = 0.52 * TPWidth
                .Top = (TPHeight - .Height) / 2
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                End If
            End With

            ' CboSlumber takes the slot of m_TimePicker above it: 20 % of the row wide, at 75 %.
            With Frm.CboSlumber
                .Width = 0.2 * TPWidth
                .Left = 0.75 * TPWidth
                .Top = (TPHeight - .Height) / 2
                .ForeColor = Color.Black
                .Items.Clear()

                ' Example: Min 0, VStep 5, Max 15 and Unit U give the entries DeviceLng(19), "5
                ' U", "10 U" and "15 U".
                l = 0
                Do While ((l * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep) + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) <= Device.DevicePara(ParaNames.AlarmClockSlumber).Max
                    ' A step value of exactly 0 is shown as DeviceLng(19) instead of a number.
                    ' Slumber values are listed raw with their Unit, not divided by Convert like
                    ' the interval lists.
                    If (l * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep) + Device.DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
                        .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
                    Else
                        .Items.Add(((l * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep) + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    l = l + 1
                Loop

                ' Same index rule as the interval lists: the selected entry is (Value - Min) /
                ' VStep, and a Value outside the list throws into the Catch.
                .SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) / Device.DevicePara(ParaNames.AlarmClockSlumber).VStep

                ' The slumber list is filled and selected before it is disabled, so it still shows
                ' the stored value while the alarm is off.
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            If Deklarationen.ServiceMode = ServiceModes.NONE Then
                ' NONE mode hides all four lower sections, PnlSCounter, PnlInternal, PnlSNSerivce
                ' and PnlMenu, so only PnlButtons is placed below the counters.
                Frm.PnlSCounter.Visible = False
                Frm.PnlInternal.Visible = False
                Frm.PnlSNSerivce.Visible = False
                Frm.PnlMenu.Visible = False
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    ' The strip is 93 % wide at 4 %, 930 px running from 40 to 970 on a 1000 px
                    ' form, so it spans both columns.
                    .Width = CInt(0.93 * l_Width)
                    .Height = CInt(0.1 * l_Height)

                    ' With the service panels hidden, the button strip sits directly under
                    ' PnlCounter after a 3 % gap.
                    .Top = CInt((0.03 * l_Height) + Frm.PnlCounter.Top + Frm.PnlCounter.Height)
                    .Left = CInt(0.04 * l_Width)
                    .Parent = Frm
                End With

                ' In NONE mode only BtnSend and BtnReset show. BtnADU and BtnEndcheck are hidden
                ' and left where they were.
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False

                With Frm.BtnSend
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    ' Each button is half the strip high (50 of 100 px) and 20 % of it wide (186
                    ' px). Top then centres it at (100 − 50) / 2 = 25.
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(9)
                    ' This second assignment replaces the first, so in NONE mode BtnSend shows
                    ' ServiceLng(33). The other modes keep ServiceLng(9).
                    .Text = Deklarationen.PRFrmMain.ServiceLng(33)
                    ' With BtnSend at 20 % (186 px) and BtnReset at 60 % (558 px), the strip
                    ' splits evenly: 186 px margins on both outer sides and a 186 px gap between
                    ' the two buttons.
                    .Left = 0.2 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(7)
                    .Left = 0.6 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.CONTROLLER Then
                ' PnlSCounter is made visible first so that the version check below can turn it
                ' off again. The If further down then reads this visibility to decide whether to
                ' lay the panel out at all.
                Frm.PnlSCounter.Visible = True
                ' A device reporting SoftwareVersion 1.3 gets no PnlSCounter. Without a current
                ' device the panel stays visible.
                If devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
                    If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion = 1.3F Then Frm.PnlSCounter.Visible = False
                End If
                Frm.PnlInternal.Visible = True
                Frm.PnlSNSerivce.Visible = True
                Frm.PnlMenu.Visible = True

                ' These values were last set for the right column, using PnlDTA, so they are reset
                ' to the left-column sizes before the lower sections are placed.
                Scope = 0.015 * Frm.PnlCounter.Height
                Scope2 = 0.02 * Frm.PnlCounter.Width
                ' Row height is read back from PnlFilterD, so the service panels match the counter
                ' rows exactly.
                TPHeight = Frm.PnlFilterD.Height
                TPWidth = 0.96 * Frm.PnlCounter.Width

                ' The next section starts below PnlCounter. When PnlSCounter is hidden,
                ' PnlInternal takes this position.
                l_Counter = (0.03 * l_Height) + Frm.PnlCounter.Top + Frm.PnlCounter.Height


                'nur ausserhalb der Servicestation PHT anzeigen !
                If Frm.PnlSCounter.Visible Then

                    With Frm.PnlSCounter
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = CInt(0.93 * l_Width)
                        ' A provisional height; it is recomputed from PnlSStandby once the
                        ' children are placed.
                        .Height = CInt((0.054 * l_Height) + TPHeight + Scope)
                        ' This is the same Top as the l_Counter value computed above: 30 + 400 +
                        ' 30 = 460 in the example.
                        .Top = CInt((0.03 * l_Height) + Frm.PnlCounter.Top + Frm.PnlCounter.Height)
                        .Left = CInt(0.04 * l_Width)
                        .Parent = Frm
                    End With

                    With Frm.LblSCounter
                        .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                        .BackColor = Deklarationen.PRFrmMain.BackColor
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(45)
                        .Left = 0.0282 * l_Width
                        .Top = 0.00675 * l_Height
                    End With

                    ' PnlSStandby is 30 % of PnlSCounter wide, 279 of 930 px, at the standard
                    ' inset. It is one row high at the 54 px caption offset.
                    With Frm.PnlSStandby
                        .Left = CInt(Scope2)
                        .Top = CInt(0.054 * l_Height)
                        .Height = CInt(TPHeight)
                        .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With

                    With Frm.LblSStandby
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                        ' The labels in these half-width panels are still placed with the
                        ' left-column TPWidth: 0.02 × 432 = 9 px from the panel's left edge.
                        .Left = 0.02 * TPWidth
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With

                    With Frm.LblSStandbyValue
                        .AutoSize = True
                        .Visible = True
                        ' TPWidth is still the left-column row width, 0.432 of the form width. So
                        ' 0.45 × TPWidth ≈ 0.194 of the form, which keeps the value label inside
                        ' the 0.279-wide PnlSStandby.
                        .Left = 0.45 * TPWidth - .Width
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With
                    ' In CONTROLLER mode these service counters are read-only labels; their text
                    ' boxes are shown only in the last branch.
                    Frm.TxtSStandby.Visible = False

                    With Frm.PnlSBlowerR
                        ' The blower panel starts 40 % across PnlSCounter, leaving a 10 % gap
                        ' after the 30 %-wide standby panel. BtnSCDelete follows after another 10
                        ' % gap and is 15 % wide.
                        .Left = CInt(Scope2 + (Frm.PnlSCounter.Width * 0.4))
                        ' Example: Left = 9 + 0.4 × 930 = 381 and Width 279, so PnlSBlowerR ends
                        ' at 660.
                        .Top = CInt(0.054 * l_Height)
                        .Height = CInt(TPHeight)
                        .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With

                    With Frm.LblSBlowerR
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                        .Left = 0.02 * TPWidth
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With
                    With Frm.LblSBlowerRValue
                        .AutoSize = True
                        .Visible = True

                        .Left = 0.45 * TPWidth - .Width
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With
                    Frm.TxtSBlowerR.Visible = False

                    With Frm.BtnSCDelete
                        .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                        .Height = 0.8 * TPHeight
                        .Width = 0.15 * Frm.PnlSCounter.Width

                        ' Example: Left = 660 + 93 = 753, and Width 0.15 × 930 = 139.5 rounds to
                        ' the even 140, so the button ends at 893 of 930.
                        .Left = Frm.PnlSBlowerR.Left + Frm.PnlSBlowerR.Width + (0.1 * Frm.PnlSCounter.Width)
                        ' BtnSCDelete sits directly on PnlSCounter, not inside a row panel, so its
                        ' Top must include the caption offset.
                        .Top = (0.054 * l_Height) + (TPHeight - .Height) / 2
                        .BackColor = Deklarationen.PRFrmMain.BackColor
                    End With

                    ' The final height is the row's bottom plus two gaps. l_Counter then moves
                    ' below it for PnlInternal.
                    Frm.PnlSCounter.Height = CInt((Scope * 2) + Frm.PnlSStandby.Top + Frm.PnlSStandby.Height)
                    ' Example: the final height is 12 + 54 + 51 = 117, so l_Counter = 117 + 460 +
                    ' 30 = 607.
                    l_Counter = CInt(Frm.PnlSCounter.Height + Frm.PnlSCounter.Top + (0.03 * l_Height))

                End If

                ' These are reset whether or not the PnlSCounter block ran. They equal the earlier
                ' values either way, so PnlInternal's rows match the counter rows.
                Scope = 0.015 * Frm.PnlCounter.Height
                Scope2 = 0.02 * Frm.PnlCounter.Width
                TPHeight = Frm.PnlFilterD.Height
                TPWidth = 0.96 * Frm.PnlCounter.Width

                ' PnlInternal's Top follows whichever section came last: PnlCounter when
                ' PnlSCounter is hidden, PnlSCounter otherwise. Its Height is set only after its
                ' rows have been placed.
                With Frm.PnlInternal

                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Width = CInt(0.93 * l_Width)
                    .Left = CInt(0.04 * l_Width)
                    .Top = CInt(l_Counter)
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With

                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(22)
                    .Left = 0.0282 * l_Width
                    .Top = 0.00675 * l_Height
                End With

                ' CONTROLLER mode shows only the standby and blower rows of the internal panel,
                ' side by side.
                Frm.PnlDIntro.Visible = False
                Frm.PnlDSVersion.Visible = False
                Frm.PnlDTherapy.Visible = False
                Frm.PnlMC.Visible = False
                Frm.PnlPCancel.Visible = False
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = False
                Frm.PnlIStandby.Visible = True
                ' The seven hidden internal rows are not repositioned in this branch; they keep
                ' whatever bounds they had before.
                Frm.PnlIBlowerR.Visible = True


                ' Row Tops restart at the caption offset, now measured inside PnlInternal.
                l_Counter = 0.054 * l_Height

                With Frm.PnlIStandby
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblIStandbyValue
                    .AutoSize = True
                    .Visible = True
                    ' The value label is right-aligned at 75 %, like the NONE-mode counter rows,
                    ' because both the text box and the delete button in this row stay hidden.
                    .Left = 0.75 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                Frm.TxtIStandby.Visible = False
                ' CONTROLLER mode gives the internal counters no editing and no delete button;
                ' TxtIStandby, BtnIStandby, TxtIBlowerR and BtnIBlowerR are all hidden.
                Frm.BtnIStandby.Visible = False

                With Frm.PnlIBlowerR
                    .Width = TPWidth
                    .Height = TPHeight
                    ' Right-aligned in PnlInternal on the same Top as PnlIStandby. Example for a
                    ' 1000 px wide form: 930 - 9 - 432 = 489, while PnlIStandby spans 9 to 441.
                    .Left = CInt(Frm.PnlInternal.Width - Scope2 - TPWidth)
                    .Top = CInt(l_Counter)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblIBlowerRValue
                    .AutoSize = True
                    .Visible = True

                    .Left = 0.75 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtIBlowerR.Visible = False
                Frm.BtnIBlowerR.Visible = False


                ' The height covers the caption offset, one row and two gaps.
                Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + (2 * Scope)
                ' Example: PnlInternal's height is 51 + 54 + 12 = 117 with Top 607, so the next
                ' section starts at 607 + 117 + 30 = 754.
                l_Counter = CInt(Frm.PnlInternal.Height + Frm.PnlInternal.Top + (0.03 * l_Height))

                ' Both layout helpers receive the form size, the running Top and the row size
                ' computed here. This is why PnlInternal's height must be final before they are
                ' called.
                Frm.layoutMenuActive(l_Width, l_Height, l_Counter, TPWidth, TPHeight)
                Frm.layoutSerialPanel(l_Width, l_Height, l_Counter, TPWidth, TPHeight)

                ' PnlButtons is placed from PnlMenu's bounds as they stand after the two layout
                ' calls above, so those calls must come first.
                l_Counter = Frm.PnlMenu.Height + Frm.PnlMenu.Top + (0.03 * l_Height)

                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(0.93 * l_Width)
                    .Height = CInt(0.1 * l_Height)

                    .Top = l_Counter
                    .Left = CInt(0.04 * l_Width)
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False

                With Frm.BtnSend
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(9)
                    ' On the 930 px strip, BtnSend sits at 10 % (93 px) and BtnReset at 40 % (372
                    ' px), each 186 px wide and centred vertically like the NONE-mode buttons.
                    .Left = 0.1 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(7)
                    .Left = 0.4 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnADU
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(10)
                    .Left = 0.7 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            Else
                Frm.PnlSCounter.Visible = True
                If devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
                    If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion = 1.3F Then Frm.PnlSCounter.Visible = False
                End If
                Frm.PnlInternal.Visible = True
                ' This mode hides the menu and serial-number sections, so PnlInternal is the last
                ' section above the button strip.
                Frm.PnlSNSerivce.Visible = False
                Frm.PnlMenu.Visible = False
                Scope = 0.015 * Frm.PnlCounter.Height
                Scope2 = 0.02 * Frm.PnlCounter.Width
                TPHeight = Frm.PnlFilterD.Height
                TPWidth = 0.96 * Frm.PnlCounter.Width

                ' This mode uses 4 % gaps between the stacked sections instead of 3 %.
                l_Counter = (0.04 * l_Height) + Frm.PnlCounter.Top + Frm.PnlCounter.Height


                If Frm.PnlSCounter.Visible Then
                    'die Standby und BlowerR Zeiten neu gestalten (links und rechts)

                    With Frm.PnlSCounter
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = CInt(0.93 * l_Width)
                        .Height = CInt((0.054 * l_Height) + TPHeight + Scope)

                        ' Example: 40 + 30 + 400 = 470, 10 px lower than in CONTROLLER mode
                        ' because of the wider gap.
                        .Top = CInt(l_Counter)
                        .Left = CInt(0.04 * l_Width)
                        .Parent = Frm
                    End With
                    With Frm.LblSCounter
                        .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                        .BackColor = Deklarationen.PRFrmMain.BackColor
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(45)
                        .Left = 0.0282 * l_Width
                        .Top = 0.00675 * l_Height
                    End With

                    With Frm.PnlSStandby
                        .Left = CInt(Scope2)
                        .Top = CInt(0.054 * l_Height)
                        .Height = CInt(TPHeight)
                        .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With

                    With Frm.LblSStandby
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                        .Left = 0.02 * TPWidth
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With

                    With Frm.LblSStandbyValue
                        .AutoSize = True
                        .Visible = True
                        ' The unit label's right edge sits at 55 % of the row, just past the text
                        ' box that ends at 50 %.
                        .Text = " h"
                        .Left = 0.55 * TPWidth - .Width
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    ' The text box ends at 0.5 × 432 = 216 and the unit label ends at 0.55 × 432 =
                    ' 237.6, stored as 238. Both fit inside the 279 px PnlSStandby.
                    With Frm.TxtSStandby
                        .Visible = True
                        .BorderStyle = BorderStyle.None
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                        .ForeColor = Color.Black

                        Frm.LblTest.AutoSize = True
                        Frm.LblTest.Text = "9999999"
                        .Width = Frm.LblTest.Width * 1.1
                        .Height = Frm.LblTest.Height
                        .Left = 0.5 * TPWidth - .Width
                        .Top = (TPHeight - .Height) / 2
                    End With

                    With Frm.PnlSBlowerR
                        ' The placement is the same as in CONTROLLER mode: Left 381 and Width 279
                        ' in the example, ending at 660.
                        .Left = CInt(Scope2 + (Frm.PnlSCounter.Width * 0.4))
                        .Top = CInt(0.054 * l_Height)
                        .Height = CInt(TPHeight)
                        .Width = CInt(Frm.PnlSCounter.Width * 0.3)
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With

                    With Frm.LblSBlowerR
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                        .Left = 0.02 * TPWidth
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With
                    With Frm.LblSBlowerRValue
                        .AutoSize = True
                        .Visible = True

                        ' This uses the same fixed " h" text and right edge at 55 % as the standby
                        ' unit label.
                        .Text = " h"
                        .Left = 0.55 * TPWidth - .Width
                        .Top = (TPHeight - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With
                    With Frm.TxtSBlowerR
                        .Visible = True
                        .BorderStyle = BorderStyle.None
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                        .ForeColor = Color.Black

                        Frm.LblTest.AutoSize = True
                        Frm.LblTest.Text = "9999999"
                        .Width = Frm.LblTest.Width * 1.1
                        .Height = Frm.LblTest.Height
                        .Left = 0.5 * TPWidth - .Width
                        .Top = (TPHeight - .Height) / 2
                    End With

                    With Frm.BtnSCDelete
                        .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                        .Height = 0.8 * TPHeight
                        .Width = 0.15 * Frm.PnlSCounter.Width

                        .Left = Frm.PnlSBlowerR.Left + Frm.PnlSBlowerR.Width + (0.1 * Frm.PnlSCounter.Width)
                        .Top = (0.054 * l_Height) + (TPHeight - .Height) / 2
                        .BackColor = Deklarationen.PRFrmMain.BackColor
                    End With

                    Frm.PnlSCounter.Height = CInt((Scope * 2) + Frm.PnlSStandby.Top + Frm.PnlSStandby.Height)

                    ' Example: 117 + 470 + 40 = 627, which becomes PnlInternal's Top.
                    l_Counter = CInt(Frm.PnlSCounter.Height + Frm.PnlSCounter.Top + (0.04 * l_Height))
                End If

                Scope = 0.015 * Frm.PnlCounter.Height
                Scope2 = 0.02 * Frm.PnlCounter.Width
                TPHeight = Frm.PnlFilterD.Height
                TPWidth = 0.96 * Frm.PnlCounter.Width

                With Frm.PnlInternal

                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Width = CInt(0.93 * l_Width)
                    .Left = CInt(0.04 * l_Width)
                    .Top = CInt(l_Counter)
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm
                End With
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .AutoSize = True
                    ' The caption is ServiceLng(21) here; CONTROLLER mode uses ServiceLng(22).
                    .Text = Deklarationen.PRFrmMain.ServiceLng(21)
                    .Left = 0.0282 * l_Width
                    .Top = 0.00675 * l_Height
                End With

                ' Every internal row is shown in this mode, in two columns: PnlDIntro to PnlMC on
                ' the left, PnlPCancel to PnlSN on the right.
                Frm.PnlDIntro.Visible = True
                Frm.PnlDSVersion.Visible = True
                Frm.PnlDTherapy.Visible = True
                Frm.PnlMC.Visible = True
                Frm.PnlPCancel.Visible = True
                Frm.PnlIStandbyD.Visible = True
                Frm.PnlSN.Visible = True
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True


                ' In the example the left-column Tops are 54, 111, 168 and 225, for PnlDIntro,
                ' PnlDSVersion, PnlDTherapy and PnlMC.
                l_Counter = 0.054 * l_Height

                With Frm.PnlDIntro
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblDIntro
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(23)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                ' The combo box is placed before it is filled. Its height, read for Top, follows
                ' the font and not the items, so the order does not matter for centring.
                With Frm.CboDIntro
                    .Visible = True
                    .Width = 0.3 * TPWidth
                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    l = 0
                    Do While ((l * Device.DevicePara(ParaNames.DisplayIntro).VStep) + Device.DevicePara(ParaNames.DisplayIntro).Min) <= Device.DevicePara(ParaNames.DisplayIntro).Max
                        ' Same zero rule as the slumber list: a step of exactly 0 shows
                        ' DeviceLng(19). Every other step is divided by Convert and followed by
                        ' Unit.
                        If (l * Device.DevicePara(ParaNames.DisplayIntro).VStep) + Device.DevicePara(ParaNames.DisplayIntro).Min = 0 Then
                            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((l * Device.DevicePara(ParaNames.DisplayIntro).VStep) + Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).Convert & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        l = l + 1
                    Loop

                    ' Same index rule as the interval lists; a Value outside Min..Max throws into
                    ' the Catch.
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).VStep
                End With

                l_Counter = CInt(l_Counter + TPHeight + Scope)

                ' This is the second left row, at 111 in the example. Its list comes from
                ' DisplaySWVersion with the same zero rule and index rule as CboDIntro.
                With Frm.PnlDSVersion
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblDSVersion
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(24)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.CboDSVersion
                    .Visible = True
                    .Width = 0.3 * TPWidth
                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    l = 0
                    Do While ((l * Device.DevicePara(ParaNames.DisplaySWVersion).VStep) + Device.DevicePara(ParaNames.DisplaySWVersion).Min) <= Device.DevicePara(ParaNames.DisplaySWVersion).Max
                        If (l * Device.DevicePara(ParaNames.DisplaySWVersion).VStep) + Device.DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then
                            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((l * Device.DevicePara(ParaNames.DisplaySWVersion).VStep) + Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).Convert & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        l = l + 1
                    Loop

                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).VStep
                End With

                l_Counter = CInt(l_Counter + TPHeight + Scope)

                ' This is the third left row, at 168 in the example. Its list is built from
                ' DisplayTherapy in the same way.
                With Frm.PnlDTherapy
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblDTherapy
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(25)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.CboDTherapy
                    .Visible = True
                    .Width = 0.3 * TPWidth
                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    l = 0
                    Do While ((l * Device.DevicePara(ParaNames.DisplayTherapy).VStep) + Device.DevicePara(ParaNames.DisplayTherapy).Min) <= Device.DevicePara(ParaNames.DisplayTherapy).Max
                        If (l * Device.DevicePara(ParaNames.DisplayTherapy).VStep) + Device.DevicePara(ParaNames.DisplayTherapy).Min = 0 Then
                            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((l * Device.DevicePara(ParaNames.DisplayTherapy).VStep) + Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).Convert & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        l = l + 1
                    Loop

                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).VStep
                End With

                l_Counter = CInt(l_Counter + TPHeight + Scope)

                ' This is the fourth and last left row, at 225 in the example. Its list is built
                ' from EEPROMStorage in the same way.
                With Frm.PnlMC
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblMC
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(26)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.CboMC
                    .Visible = True
                    .Width = 0.3 * TPWidth
                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    l = 0
                    Do While ((l * Device.DevicePara(ParaNames.EEPROMStorage).VStep) + Device.DevicePara(ParaNames.EEPROMStorage).Min) <= Device.DevicePara(ParaNames.EEPROMStorage).Max
                        If (l * Device.DevicePara(ParaNames.EEPROMStorage).VStep) + Device.DevicePara(ParaNames.EEPROMStorage).Min = 0 Then
                            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((l * Device.DevicePara(ParaNames.EEPROMStorage).VStep) + Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).Convert & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        l = l + 1
                    Loop

                    .SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).VStep
                End With

                ' Moves the inset to the right column: PnlInternal width minus the left inset
                ' minus one row width. Example for a 1000 px wide form: 930 - 9 - 432 = 489.
                Scope2 = Frm.PnlInternal.Width - Scope2 - TPWidth
                l_Counter = CInt(0.054 * l_Height - Scope - TPHeight)

                With Frm.PnlPCancel
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblPCancel
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(27)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                ' CboPCancel is filled from DisplayParameter with the same zero rule and index
                ' rule as the other display lists.
                With Frm.CboPCancel
                    .Visible = True
                    .Width = 0.3 * TPWidth
                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    l = 0
                    Do While ((l * Device.DevicePara(ParaNames.DisplayParameter).VStep) + Device.DevicePara(ParaNames.DisplayParameter).Min) <= Device.DevicePara(ParaNames.DisplayParameter).Max
                        If (l * Device.DevicePara(ParaNames.DisplayParameter).VStep) + Device.DevicePara(ParaNames.DisplayParameter).Min = 0 Then
                            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((l * Device.DevicePara(ParaNames.DisplayParameter).VStep) + Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).Convert & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        l = l + 1
                    Loop

                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).VStep
                End With

                ' With the start value set above, this row lands at 0.054 of the form height,
                ' level with PnlDIntro. The rows that follow line up one by one with the left
                ' column.
                l_Counter = CInt(l_Counter + TPHeight + Scope)

                With Frm.PnlIStandbyD
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblIStandbyD
                    .AutoSize = True
                    ' The caption uses the same two-part pattern as the interval rows, with
                    ' ServiceLng(40) in parentheses.
                    .Text = Deklarationen.PRFrmMain.ServiceLng(28) & " (" & Deklarationen.PRFrmMain.ServiceLng(40) & ")"
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                ' Unlike CboDIntro and the lists after it, the StandByCycle list has no zero rule.
                ' Each entry is divided by Convert and followed by the parameter's Unit, not a
                ' fixed " h".
                With Frm.CboIStandbyD
                    .Visible = True
                    .Width = 0.3 * TPWidth
                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()

                    l = 0
                    Do While ((l * Device.DevicePara(ParaNames.StandByCycle).VStep) + Device.DevicePara(ParaNames.StandByCycle).Min) <= Device.DevicePara(ParaNames.StandByCycle).Max
                        .Items.Add(((l * Device.DevicePara(ParaNames.StandByCycle).VStep) + Device.DevicePara(ParaNames.StandByCycle).Min) / Device.DevicePara(ParaNames.StandByCycle).Convert & " " & Device.DevicePara(ParaNames.StandByCycle).Unit)
                        l = l + 1
                    Loop

                    .SelectedIndex = (Device.DevicePara(ParaNames.StandByCycle).Value - Device.DevicePara(ParaNames.StandByCycle).Min) / Device.DevicePara(ParaNames.StandByCycle).VStep
                End With

                l_Counter = CInt(l_Counter + TPHeight + Scope)

                ' This is the second right row, at 111 in the example: the editable standby
                ' counter, with its unit label and delete button laid out like the editable rows
                ' in PnlCounter.
                With Frm.PnlIStandby
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.TxtIStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black

                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Left = 0.5 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                End With
                With Frm.LblIStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnIStandby
                    .Visible = True
                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With

                l_Counter = CInt(l_Counter + TPHeight + Scope)

                ' This is the third right row, at 168 in the example: the editable blower counter,
                ' with the same text box, unit label and delete button arrangement.
                With Frm.PnlIBlowerR
                    .Width = TPWidth
                    .Height = TPHeight
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.TxtIBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black

                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = Frm.LblTest.Width * 1.1
                    .Height = Frm.LblTest.Height
                    .Left = 0.5 * TPWidth - .Width
                    .Top = (TPHeight - .Height) / 2
                End With

                With Frm.LblIBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnIBlowerR
                    .Visible = True
                    .Height = 0.8 * TPHeight
                    .Width = 0.3 * TPWidth

                    .Left = 0.65 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With

                l_Counter = CInt(l_Counter + TPHeight + Scope)

                ' This is the fourth right row, at 225 in the example, level with PnlMC. It holds
                ' two captioned text boxes instead of a list or a counter.
                With Frm.PnlSN
                    .Left = CInt(Scope2)
                    .Top = CInt(l_Counter)
                    .Width = CInt(TPWidth)
                    .Height = CInt(TPHeight)
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblSN
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(29)
                    .Left = 0.02 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.TxtSN
                    .Visible = True
                    ' TxtSN takes the date-picker slot, 25–45 % of the row, and TxtController
                    ' takes the time-picker slot at 75 %.
                    .Width = 0.2 * TPWidth
                    ' The height is taken from CboDIntro, so these text boxes match the combo
                    ' boxes in the neighbouring rows.
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.25 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                End With

                With Frm.LblController
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(46)
                    .Left = 0.52 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.TxtController
                    .Visible = True
                    .Width = 0.2 * TPWidth
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.75 * TPWidth
                    .Top = (TPHeight - .Height) / 2
                    .ForeColor = Color.Black
                End With


                ' PnlSN is level with PnlMC, so fitting the panel to PnlMC's bottom covers both
                ' columns.
                Frm.PnlInternal.Height = Frm.PnlMC.Height + Frm.PnlMC.Top + (2 * Scope)

                ' Example: PnlInternal's height is 225 + 51 + 12 = 288 with Top 627, so
                ' PnlButtons' Top = 40 + 627 + 288 = 955.
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(0.93 * l_Width)
                    .Height = CInt(0.1 * l_Height)

                    .Top = CInt((0.04 * l_Height) + Frm.PnlInternal.Top + Frm.PnlInternal.Height)
                    .Left = CInt(0.04 * l_Width)
                    .Parent = Frm
                End With

                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                ' BtnEndcheck appears only in this branch. The buttons start at 4 %, 28 %, 52 %
                ' and 76 % of the strip, each 20 % wide.
                Frm.BtnEndcheck.Visible = True

                With Frm.BtnSend
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(9)
                    ' On the 930 px strip the Lefts are 37.2, 260.4, 483.6 and 706.8, stored as
                    ' 37, 260, 484 and 707. Each button is 186 px wide.
                    .Left = 0.04 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(7)
                    .Left = 0.28 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnADU
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(10)
                    .Left = 0.52 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnEndcheck
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = Deklarationen.PRFrmMain.ServiceLng(47)
                    .Left = 0.76 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            End If


            'Jetzt das General Panel anzeigen 
            Frm.PnlCounter.Visible = True
            Frm.PnlDTA.Visible = True
            Frm.PnlButtons.Visible = True

            ' Set only when the whole layout ran without an exception.
            Frm.IsInitialized = True

        Catch ex As Exception
            ' Any exception is logged and swallowed here, which leaves the form laid out only up
            ' to the failing step.
            log.ErrorFormat("DesignView(FrmTimesCounters), " & ex.ToString(), ex.StackTrace)
        Finally
            ' Disposing in Finally releases both GDI objects whether the layout finished or ended
            ' in the Catch.
            Pen.Dispose()
            FormatCenter.Dispose()
        End Try
        ' Runs even after a caught failure, on whatever part of the form was laid out.
        Call prDeviceHandle.WriteValuesOfView(Frm)
    End Function

End Class
