Imports ObdeRa.devicedef

Partial Public Class MELODY2
    Inherits BiLevel

#Region "Device Data Exchange Functions"

#Region "Abstract Methods MUST BE OVERRIDEN"

    ''' <summary>
    ''' Lays out every panel of the service screen from the form's current size and the active
    ''' ServiceMode. It fills the combo boxes and fields from the device parameters, and ends by
    ''' marking the form initialized.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters) As Object
        'Panel Layout for Service-Mode "Handterminal" für "TRENDcontrol 1.0.3.1" 
        Dim Stift As New Pen(Color.DarkGoldenrod)
        Dim drawFormat As New System.Drawing.StringFormat

        ' Every layout step runs inside this one Try. An exception from any control or device
        ' parameter stops the layout at that step. Controls already touched keep their new values,
        ' and the closing block that shows PnlCounter, PnlDTA and PnlButtons and sets
        ' IsInitialized is skipped.
        Try
            ' These calls replace the shared Deklarationen font and brush, which stay changed
            ' after this method returns.
            drawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            ' Fonts and Brush are shared fields on Deklarationen, not locals. The normal font and
            ' the black brush set here stay in effect for any code that reads them after this
            ' method.
            Deklarationen.Fonts = Deklarationen.FontNormal
            ' The previous brush is captured before the swap. It is disposed only after the shared
            ' field already points at the new black brush, so the field never holds a disposed
            ' brush in between.
            Dim OldBrush As Brush = Deklarationen.Brush
            Deklarationen.Brush = New SolidBrush(Color.Black)
            ' A Nothing brush is skipped rather than disposed, so the swap also works when no
            ' brush was assigned before.
            If OldBrush IsNot Nothing Then OldBrush.Dispose()

            ' Counter drives every range loop below that fills a combo box. Each loop resets it to
            ' 0 before counting, so its value never carries from one list to the next.
            Dim Counter As Long
            ' Breite and Hoehe are read once from the form. Every panel size, margin and position
            ' below is a fraction of one of them, so the whole screen scales with the form's size
            ' and no fixed pixel offsets are used.
            Dim Breite, Hoehe As Long
            'Einstellen der Panelvariablen
            Breite = Frm.Width
            Hoehe = Frm.Height

            ' PnlCounter is sized first because its Width and Height feed SpacingX, SpacingY,
            ' dWidth and DeltaY. Through them it sets every row, the right-hand panels and the
            ' lower panels.
            Frm.PnlCounter.BorderStyle = BorderStyle.Fixed3D
            ' Counter panel width is 45 % of the form. With Breite = 1000 it is 450, giving
            ' SpacingX 9 and a row width of 432.
            Frm.PnlCounter.Width = Breite * 0.45
            ' The Manufacturer layout gets a shorter counter panel. Every row height, and both
            ' right-hand panels, scale from this value.
            If Deklarationen.ServiceMode = ServiceModes.Manufacturer Then
                ' In the Manufacturer layout with Hoehe = 1000 the panel is 350 high. SpacingY is
                ' then 5, and DeltaY = (350 - 35 - 54) / 6 = 43.5, which the Long rounds to 44.
                Frm.PnlCounter.Height = Hoehe * 0.35
            Else
                Frm.PnlCounter.Height = Hoehe * 0.4
            End If
            ' PnlCounter and PnlDTA both take Top = 3 % of Hoehe, 30 in the example, so the two
            ' top panels line up at their upper edges.
            Frm.PnlCounter.Top = Hoehe * 0.03
            ' This 4 % left margin, 40 in the example, is shared by PnlButtons, PnlInternal and
            ' PnlSNSerivce, so every left-hand panel starts at the same x position.
            Frm.PnlCounter.Left = Breite * 0.04
            ' Setting Parent puts the panel in the form's control collection, so its Left and Top
            ' count from the form's client area.
            Frm.PnlCounter.Parent = Frm  'Voraussetzung Frm.AutoScroll = True

            'Filter Part
            Frm.LblCounter.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
            ' The title label takes the main window's background colour, while the rows below it
            ' use COLOR_PANEL.
            Frm.LblCounter.BackColor = Deklarationen.PRFrmMain.BackColor
            Frm.LblCounter.AutoSize = True
            ' Captions come from ServiceLng by fixed index, one index per caption on this screen.
            ' Changing the order of that text table changes which caption appears where.
            Frm.LblCounter.Text = Deklarationen.PRFrmMain.ServiceLng(0)
            ' The title offset is a fraction of the form, not of the panel. PnlCounter, PnlDTA,
            ' PnlAlarm and PnlInternal therefore all place their title at 28 by 7 in the example
            ' (0.0282 * 1000 = 28.2 and 0.00675 * 1000 = 6.75, both rounded).
            Frm.LblCounter.Left = 0.0282 * Breite
            Frm.LblCounter.Top = 0.00675 * Hoehe
            ' These five Longs are reused for every panel group. Each group resets SpacingX,
            ' SpacingY, dTop and dWidth before use. DeltaY is computed once below, and every later
            ' row in every panel keeps that same height.
            Dim SpacingY, SpacingX, DeltaY, dTop, dWidth As Long
            ' SpacingY is always taken from PnlCounter.Height, even for the right-hand and lower
            ' panels, so vertical gaps are the same size everywhere on the screen.
            SpacingY = 0.015 * Frm.PnlCounter.Height
            ' SpacingX is the left margin of each row inside its panel. Together with dWidth at 96
            ' % it leaves an equal right margin: 9 + 432 + 9 = 450 in the example.
            SpacingX = 0.02 * Frm.PnlCounter.Width
            ' dTop is the top of the first row inside the panel. At 5.4 % of the form height, 54
            ' in the example, it leaves room above for the title label, and each later row
            ' advances it by DeltaY + SpacingY.
            dTop = 0.054 * Hoehe
            ' Rows fill 96 % of the panel width and start at 2 %, leaving equal margins on both
            ' sides.
            dWidth = 0.96 * Frm.PnlCounter.Width
            ' Six counter rows and seven gaps share the panel height after the title offset. With
            ' Hoehe = 1000 (not Manufacturer), the height is 400, SpacingY is 6 and dTop is 54, so
            ' DeltaY = (400 - 42 - 54) / 6 = 50.67, which is stored as 51. Every later row height
            ' reuses this value.
            DeltaY = (Frm.PnlCounter.Height - 7 * SpacingY - dTop) / 6

            ' The first row starts at SpacingX, dTop (9, 54 in the example) and measures dWidth by
            ' DeltaY, 432 by 51.
            With Frm.PnlFilterD
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                ' Colour constants are held as OLE colour values and are converted with
                ' ColorTranslator.FromOle at each use.
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblFilterD
                .AutoSize = True
                ' The caption joins two ServiceLng entries, with the second shown in parentheses
                ' after the first.
                .Text = Deklarationen.PRFrmMain.ServiceLng(1) & " (" & Deklarationen.PRFrmMain.ServiceLng(39) & ")"
                ' The label is inset by 2 % of the row width, 8.64 rounded to 9 in the example.
                ' Every row label below uses the same offset.
                .Left = 0.02 * dWidth
                ' Centring uses .Height, so AutoSize and Text must be set before Top in every
                ' label block like this.
                .Top = (DeltaY - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            Frm.CboFilterD.ForeColor = Color.Black
            ' The items are cleared first, so running the layout again does not append a second
            ' copy of the range to the list.
            Frm.CboFilterD.Items.Clear()
            Counter = 0 'Werteberich der Collection aufbauen 
            ' Builds one item per step: Min, Min+VStep, and so on up to Max. Min 0, Max 1000,
            ' VStep 100 gives 11 items. VStep must be above zero, or this loop never ends while
            ' Min <= Max.
            While Device.DevicePara(ParaNames.FilterCycle).VStep * Counter + Device.DevicePara(ParaNames.FilterCycle).Min <= _
                    Device.DevicePara(ParaNames.FilterCycle).Max
                ' Items show the raw step divided by Convert. A raw 500 with Convert 10 is listed
                ' as "50 h".
                Frm.CboFilterD.Items.Add(((Device.DevicePara(ParaNames.FilterCycle).VStep * Counter + _
                      Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).Convert) & " h")
                ' When the loop ends, Counter equals the item count. The index set next is (Value
                ' - Min) / VStep, rounded to a whole number: Min 0, VStep 100 and Value 300 give
                ' 3, and a Value of 350 gives 3.5, which rounds to the even index 4. An index
                ' outside the list raises an exception, and the layout ends in the Catch block.
                Counter = Counter + 1
            End While
            'Voreinstellung des <ComboBoxIdx>
            Frm.CboFilterD.SelectedIndex = _
                   (Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) _
                   / Device.DevicePara(ParaNames.FilterCycle).VStep
            ' Factory gets a read-only filter-cycle label and the combo box is hidden. Every other
            ' mode gets the combo box and the label is hidden, so exactly one of the two is
            ' visible after this block.
            If ServiceMode = ServiceModes.Factory Then
                With Frm.LblFilterDValue
                    .Visible = True
                    .AutoSize = True
                    ' Format "0" shows whole units. The other counters use "0.0", so a raw 1234
                    ' with Convert 10 reads "123.4 h".
                    .Text = Format((Device.DevicePara(ParaNames.FilterCycle).Value / Device.DevicePara(ParaNames.FilterCycle).Convert), "0") & " h"
                    ' The right edge of the value is held at 75 % of the row; .Width is read after
                    ' Text so the label has its final size.
                    .Left = 0.75 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.CboFilterD.Visible = False
            Else
                Frm.LblFilterDValue.Visible = False
                With Frm.CboFilterD
                    .Visible = True
                    ' The combo box spans 65 % to 95 % of the row, the same slot the delete
                    ' buttons use.
                    .Width = dWidth * 0.3
                    ' With dWidth 432 the combo box is 130 wide (129.6 rounded) and starts at 281
                    ' (280.8 rounded), so it ends at 411, inside the 432-wide row.
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                End With
            End If

            'Filter Age
            dTop = dTop + DeltaY + SpacingY
            ' The second row starts at 54 + 51 + 6 = 111 in the example. Each later row in this
            ' panel moves down by the same 57.
            With Frm.PnlFilterAge
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblFilterAge
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(3)
                .Left = 0.02 * dWidth
                .Top = (DeltaY - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' Only Manufacturer can edit the filter age in a text box. Every other mode shows it
            ' read-only; the delete button appears in both cases.
            If ServiceMode = ServiceModes.Manufacturer Then
                ' The Manufacturer edit box shows FilterTime divided by Convert with one decimal.
                ' The raw device value is not shown anywhere in this row.
                With Frm.TxtFilterAge
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    ' LblTest is used only as a ruler. Its auto-sized width for seven digits, plus
                    ' 10 %, sizes the edit box. The text must be set before Width is read.
                    Frm.LblTest.Text = "9999999"
                    ' If LblTest measures 70 pixels for the seven digits, the box is 77 wide. Its
                    ' height also comes from LblTest, so the box is one text line tall.
                    .Width = 1.1 * Frm.LblTest.Width
                    .Height = Frm.LblTest.Height
                    .Text = Format((Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert), "0.0")
                    ' The box ends at 50 % of the row and the " h" label starts there, so the unit
                    ' follows the number directly.
                    .Left = 0.5 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                End With

                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    ' The leading space in " h" puts a gap between the number and the unit, since
                    ' this label starts exactly where the box ends.
                    .Text = " h"
                    .Left = 0.5 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnFADelete
                    .Visible = True
                    ' Buttons are 80 % of the row height and centred vertically.
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    ' Every delete button on this screen takes its caption from ServiceLng(44).
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                ' Outside Manufacturer the box is hidden and the label carries both the number and
                ' the unit. The delete-button block below matches the Manufacturer one, so the
                ' button is the same in every mode.
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = Format((Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert), "0.0") & " h"
                    ' A right edge at 45 % keeps the value clear of the delete button, which
                    ' starts at 65 %. With dWidth 432 the value ends at 194.
                    .Left = 0.45 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnFADelete
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If
            'Standby
            dTop = dTop + DeltaY + SpacingY
            ' The third row starts at 168 in the example (111 + 57).
            With Frm.PnlStandby
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblStandby
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                .Left = 0.02 * dWidth
                .Top = (DeltaY - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' Factory shows the value read-only at 75 % with no delete button. Service shows it
            ' read-only at 45 % with a delete button. Every other mode gets an editable box and a
            ' delete button.
            If Deklarationen.ServiceMode = ServiceModes.Factory Then
                'Factory
                Frm.TxtStandby.Visible = False
                ' Factory's read-only standby value is right-aligned at 75 % like the filter
                ' cycle, because no delete button takes the right side of this row.
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Text = Format((Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert), "0.0") & " h"
                    .Left = 0.75 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = False
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.Service Then
                ' Service shows the standby value read-only at the 45 % edge used by the filter
                ' age, leaving the 65 % slot free for the delete button.
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format((Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert), "0.0") & " h"
                    .Left = 0.45 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                'Operator
                With Frm.TxtStandby
                    ' Every mode other than Factory and Service reaches this branch, Manufacturer
                    ' included. It gets an editable standby box sized from LblTest, followed by
                    ' the " h" label and a delete button.
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = 1.1 * Frm.LblTest.Width
                    .Height = Frm.LblTest.Height
                    .Text = Format((Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert), "0.0")
                    .Left = 0.5 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                End With

                With Frm.LblStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If

            'Blower Run
            dTop = dTop + DeltaY + SpacingY
            ' The fourth row starts at 225 in the example.
            With Frm.PnlBlowerR
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblBlowerR
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                .Left = 0.02 * dWidth
                .Top = (DeltaY - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' Blower running time uses the same three-way split as standby. Factory shows it
            ' read-only at 75 % with no button, Service read-only at 45 % with a button, and any
            ' other mode in an editable box with a button.
            If Deklarationen.ServiceMode = ServiceModes.Factory Then
                'Factory
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Text = Format((Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert), "0.0") & " h"
                    .Left = 0.75 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = False
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.Service Then
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format((Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert), "0.0") & " h"
                    .Left = 0.45 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                'Operator Mode
                With Frm.TxtBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = 1.1 * Frm.LblTest.Width
                    .Height = Frm.LblTest.Height
                    .Text = Format((Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert), "0.0")
                    .Left = 0.5 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                End With

                With Frm.LblBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If

            'Blower Therapy
            dTop = dTop + DeltaY + SpacingY
            ' This is the fifth and last row placed in PnlCounter: top 282 and bottom 333 in the
            ' example. The height budgeted for a sixth row stays empty below it inside the
            ' 400-high panel.
            With Frm.PnlTherapy
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblTherapy
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(6)
                .Left = 0.02 * dWidth
                .Top = (DeltaY - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' Therapy time follows the same three-way split as the standby and blower rows,
            ' reading TherapyTime.
            If Deklarationen.ServiceMode = ServiceModes.Factory Then
                'Factory
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Text = Format((Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert), "0.0") & " h"
                    .Left = 0.75 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = False
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.Service Then
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format((Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert), "0.0") & " h"
                    .Left = 0.45 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            Else
                'Operator Mode
                With Frm.TxtTherapy
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = 1.1 * Frm.LblTest.Width
                    .Height = Frm.LblTest.Height
                    .Text = Format((Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert), "0.0")
                    .Left = 0.5 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                End With

                With Frm.LblTherapyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With
            End If

            'Start PART II
            With Frm.PnlDTA
                .BorderStyle = BorderStyle.Fixed3D
                ' PnlDTA is the upper right-hand panel and has the same width as the counter
                ' panel: 450 wide at Left 520 in the example. A 30-pixel gap separates it from
                ' PnlCounter, which ends at 490.
                .Width = Breite * 0.45
                ' Counter height minus 4 rows and 5 gaps leaves dTop plus two rows and two gaps,
                ' which is room for the date row and the send-time row. In the example this is 400
                ' - 204 - 30 = 166.
                .Height = Frm.PnlCounter.Height - 4 * DeltaY - 5 * SpacingY
                ' This is the same Top as PnlCounter, 30 in the example.
                .Top = Hoehe * 0.03
                .Left = Breite * 0.52
                .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
            End With
            With Frm.LblDTA
                .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(32)
                .Left = 0.0282 * Breite
                .Top = 0.00675 * Hoehe
            End With

            'Filter Part
            SpacingY = 0.015 * Frm.PnlCounter.Height
            SpacingX = 0.02 * Frm.PnlDTA.Width
            dTop = 0.054 * Hoehe
            dWidth = 0.96 * Frm.PnlDTA.Width

            'Date
            With Frm.PnlDate
                ' The date row reuses DeltaY from the counter panel, so rows on both sides are the
                ' same 51 pixels high.
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Visible = True
            End With
            With Frm.LblDate
                .AutoSize = True
                ' This caption comes from NightLng, a text table separate from ServiceLng.
                .Text = Deklarationen.PRFrmMain.NightLng(2)
                .Left = 0.02 * dWidth
                .Top = (DeltaY - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            With Frm.m_DatePicker
                ' Only width and position are set on the picker. It keeps its own height, which
                ' the centring below reads. With dWidth 432 it is 86 wide at Left 108.
                .Width = 0.2 * dWidth
                .Left = 0.25 * dWidth
                .Top = (DeltaY - .Height) / 2
            End With
            With Frm.LblTime
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(49)
                ' The date row uses fixed fractions: caption at 2 %, date picker at 25 %, time
                ' caption at 52 % and time picker at 75 %. The alarm parameter row below uses the
                ' same four positions.
                .Left = 0.52 * dWidth
                .Top = (DeltaY - .Height) / 2
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            With Frm.m_TimePicker
                ' Matches the date picker width, so it must follow the date picker's sizing.
                .Width = Frm.m_DatePicker.Width
                .Left = 0.75 * dWidth
                .Top = (DeltaY - .Height) / 2
            End With
            'Send PC-Time
            dTop = dTop + DeltaY + SpacingY
            ' The second row of PnlDTA starts at 111 and ends at 162 in the example, inside the
            ' 166-high panel.
            With Frm.PnlTime
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                ' This row takes COLOR_BACKGROUND instead of COLOR_PANEL, so it is drawn in a
                ' different colour from the date row above it.
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
            End With
            With Frm.BtnSendPCTime
                .Text = Deklarationen.PRFrmMain.ServiceLng(50)
                ' The button is 41 high and fills the right half of the row, Width 216 at Left
                ' 216, so it ends at the row's right edge.
                .Height = 0.8 * DeltaY
                .Width = 0.5 * dWidth
                .Left = 0.5 * dWidth
                .Top = (DeltaY - .Height) / 2
                .BackColor = Deklarationen.PRFrmMain.BackColor
            End With

            'Panel Layout for Alarm Clock 
            With Frm.PnlAlarm
                .BorderStyle = BorderStyle.Fixed3D
                ' PnlAlarm sits in the same right-hand column as PnlDTA, with Left 520 and Width
                ' 450 in the example.
                .Width = Breite * 0.45
                ' This panel keeps one gap more than PnlDTA. Its Top is set from its own height so
                ' that its bottom edge lines up with the counter panel's bottom. In the example,
                ' height 172 gives Top 258.
                .Height = Frm.PnlCounter.Height - 4 * DeltaY - 4 * SpacingY
                ' Top depends on .Height, which must be set first within this block.
                .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
                .Left = Breite * 0.52
                .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
                ' PnlAlarm is made visible here, while PnlDTA is shown only at the end of the Try.
                .Visible = True
            End With
            With Frm.LblAlarm
                .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(48)
                .Left = 0.0282 * Breite
                .Top = 0.00675 * Hoehe
            End With

            'Voreinstellungen
            SpacingY = 0.015 * Frm.PnlCounter.Height
            SpacingX = 0.02 * Frm.PnlDTA.Width
            dTop = 0.054 * Hoehe
            dWidth = 0.96 * Frm.PnlDTA.Width

            'Active Alarm Clock'
            With Frm.PnlActiveAlarm
                ' In the example the alarm rows start at 54 and 111 inside PnlAlarm; the second
                ' ends at 162, within the 172-high panel.
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            With Frm.ChkActiveAlarm
                ' Unlike the direct ServiceLng lookups elsewhere, this caption is fetched through
                ' common.ResourceTools.getResourceString with index 34 and an English text as the
                ' last argument.
                Dim MyText As String = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
                .Text = MyText
                .Left = 0.02 * dWidth
                .Top = (DeltaY - .Height) / 2
                ' The checkbox spans 80 % of the row, 346 in the example, because this row holds
                ' no other control.
                .Width = 0.8 * dWidth
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .ForeColor = Color.Black
                ' Any nonzero state counts as an active alarm.
                If Device.DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Checked = False
                Else
                    .Checked = True
                End If
            End With

            'Alarm Clock Parameters
            dTop = dTop + DeltaY + SpacingY
            With Frm.PnlAlarmPara
                .Left = SpacingX
                .Top = dTop
                .Width = dWidth
                .Height = DeltaY
                ' The colours and Enabled states of the alarm row follow the checkbox only as it
                ' stands at this point in the layout.
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                End If
            End With
            ' The alarm-time caption reuses ServiceLng(49), the same text as LblTime in the date
            ' row.
            With Frm.LblAlarmTime
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(49)
                .Left = 0.02 * dWidth
                .Top = (DeltaY - .Height) / 2
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                End If
            End With
            ' DTPAlarm takes the same 20 % width and 25 % position as m_DatePicker: 86 wide at 108
            ' in the example.
            With Frm.DTPAlarm
                .Width = dWidth * 0.2
                .Left = 0.25 * dWidth
                .Top = (DeltaY - .Height) / 2
                .ForeColor = Color.Black
                Counter = 0
                ' TimeSerial carries only hour and minute, on a date in year 1. That lies below
                ' DateTimePicker.MinDate, so assigning it directly would throw.
                Dim dTimeAlarm As Date = TimeSerial(Device.DevicePara(ParaNames.AlarmClockHour).Value, Device.DevicePara(ParaNames.AlarmClockMinute).Value, 0)
                ' Adding 1999 years lifts the value into the picker's allowed range. Only hour and
                ' minute are meaningful to the alarm.
                dTimeAlarm = DateAdd(DateInterval.Year, 1999, dTimeAlarm)
                ' For hour 7 and minute 30 the picker receives 07:30 in year 2000 (year 1 plus
                ' 1999).
                .Value = dTimeAlarm
                ' The picker is enabled only while the alarm checkbox is checked, which matches
                ' the row colours set above.
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With
            'Alarm Clock Slumber'
            With Frm.LblSlumber
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(37)    ' havn't free string in contl
                ' The slumber caption and list sit at the 52 % and 75 % positions used by the time
                ' caption and picker in the date row.
                .Left = 0.52 * dWidth
                .Top = (DeltaY - .Height) / 2
                If Frm.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

                Else
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                End If
            End With
            With Frm.CboSlumber
                .Width = dWidth * 0.2
                .Left = 0.75 * dWidth
                .Top = (DeltaY - .Height) / 2
                .ForeColor = Color.Black
                .Items.Clear()
                ' Unlike the filter-cycle list, slumber items are not divided by Convert. Each
                ' shows the raw step followed by a space and the parameter's Unit. With Min 0,
                ' VStep 5 and Max 15 the list holds DeviceLng(19), then 5, 10 and 15, each with
                ' the unit.
                Counter = 0
                While Device.DevicePara(ParaNames.AlarmClockSlumber).VStep * Counter + Device.DevicePara(ParaNames.AlarmClockSlumber).Min <= _
                        Device.DevicePara(ParaNames.AlarmClockSlumber).Max
                    ' A step that evaluates to zero is shown as DeviceLng(19) instead of a number.
                    ' It still takes one slot, so the index arithmetic below stays valid.
                    If (Device.DevicePara(ParaNames.AlarmClockSlumber).VStep * Counter + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                        .Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        .Items.Add(((Device.DevicePara(ParaNames.AlarmClockSlumber).VStep * Counter + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit))
                    End If
                    Counter = Counter + 1
                End While
                ' A Value of 0 with Min 0 selects index 0, the DeviceLng(19) entry. A Value of 10
                ' with VStep 5 selects index 2.
                .SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) _
                       / Device.DevicePara(ParaNames.AlarmClockSlumber).VStep
                ' Like the picker, the slumber list is enabled only while the checkbox is checked.
                If Frm.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With
            ' Factory has no internal panel: the button row sits directly below the counter panel,
            ' and only Send and Reset are visible.
            If Deklarationen.ServiceMode = ServiceModes.Factory Then ' Hanterminal Mode
                ' Factory hides PnlInternal and PnlSCounter. Its screen is PnlCounter, the
                ' right-hand panels and a single button row.
                Frm.PnlSCounter.Visible = False
                Frm.PnlInternal.Visible = False
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    ' The button panel's 93 % width runs from the 4 % margin to 97 % of the form,
                    ' spanning both columns. In the example that is 40 to 970: PnlCounter starts
                    ' at 40 and PnlDTA ends at 970.
                    .Width = Breite * 0.93
                    .Height = Hoehe * 0.1
                    ' In the example the button panel starts at 30 + 30 + 400 = 460, a 3 % gap
                    ' below the counter panel, and is 100 high.
                    .Top = Hoehe * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                    .Left = Breite * 0.04
                    .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
                End With

                ' Factory shows only Send and Reset; ADU and Endcheck are hidden.
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False
                With Frm.BtnSend
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    ' Each button is half the panel height and 20 % of its width, 50 by 186 in the
                    ' example, and is centred at Top 25.
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(9)
                    .Text = Deklarationen.PRFrmMain.ServiceLng(33)
                    ' Two 20 %-wide buttons start at 20 % and 60 %, so the row is symmetric with
                    ' 20 % margins.
                    .Left = 0.2 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(7)
                    ' In the example Reset starts at 558 (0.6 * 930) and Send at 186.
                    .Left = 0.6 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            ElseIf Deklarationen.ServiceMode = ServiceModes.Service Then 'Internal Panel sichtbar machen
                ' Service shows an internal panel below the counter panel. It holds only the two
                ' real-time counters, both read-only.
                Frm.PnlInternal.Visible = True
                ' The internal panel starts 3 % of the form height below PnlCounter: 30 + 30 + 400
                ' = 460 in the example.
                dTop = Hoehe * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                SpacingY = 0.015 * Frm.PnlCounter.Height
                SpacingX = 0.02 * Frm.PnlCounter.Width
                ' Rows in the internal panel take the height already computed for the counter
                ' rows.
                DeltaY = Frm.PnlFilterD.Height
                ' dWidth goes back to the counter-panel row width, 432, so the internal rows are
                ' the same size as the counter rows.
                dWidth = 0.96 * Frm.PnlCounter.Width
                ' PnlInternal's height is not set here. It is computed after its rows are placed,
                ' from the bottom of the last row.
                With Frm.PnlInternal
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    ' The panel is 930 wide at Left 40 in the example, the same span as
                    ' PnlButtons.
                    .Width = 0.93 * Breite
                    .Left = 0.04 * Breite
                    .Top = dTop
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
                End With
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(22)
                    .Left = 0.0282 * Breite
                    .Top = 0.00675 * Hoehe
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

                'Aufstellen der Panels
                dTop = 0.054 * Hoehe
                ' The standby row sits at the left edge of the internal panel, at SpacingX 9 and
                ' top 54 in the example.
                With Frm.PnlIStandby
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                ' Standby
                With Frm.LblIStandbyValue
                    .AutoSize = True
                    .Visible = True
                    ' This row reads StandByRealTime, a different parameter from the StandByTime
                    ' shown in the counter panel, and shows it divided by Convert with one
                    ' decimal.
                    .Text = Format((Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert), "0.0") & " h"
                    ' Read-only values here end at 75 % of the row, because this branch has no
                    ' delete button.
                    .Left = 0.75 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                ' Only the read-only label is used here, so the edit box and its button are
                ' hidden.
                Frm.TxtIStandby.Visible = False
                Frm.BtnIStandby.Visible = False

                ' The blower real-time row has the same top as the standby row, so the two sit
                ' side by side on one line.
                With Frm.PnlIBlowerR
                    .Width = dWidth
                    .Height = DeltaY
                    ' Right-aligns the second column inside PnlInternal. With Breite = 1000,
                    ' PnlInternal is 930 wide and dWidth is 432, so Left = 930 - 9 - 432 = 489,
                    ' beside the left column at 9.
                    .Left = Frm.PnlInternal.Width - SpacingX - dWidth
                    .Top = dTop
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblIBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    ' This reads BlowerRealTime, which is separate from the BlowerTime shown in
                    ' the counter panel.
                    .Text = Format((Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert), "0.0") & " h"
                    .Left = 0.75 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                Frm.TxtIBlowerR.Visible = False
                Frm.BtnIBlowerR.Visible = False
                ' The panel height is the bottom of its single row plus two gaps.
                Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * SpacingY

                ' Panel Layout for Button Operation 
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = Breite * 0.93
                    .Height = Hoehe * 0.1
                    ' In the example the button panel starts at 30 + 460 + 117 = 607.
                    .Top = Hoehe * 0.03 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                    .Left = Breite * 0.04
                    .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
                End With

                ' Service shows Send, Reset and ADU; Endcheck is hidden.
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False
                With Frm.BtnSend
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(9)
                    ' Three 20 % buttons start at 10 %, 40 % and 70 %, leaving 10 % gaps.
                    .Left = 0.1 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(7)
                    ' In the example Send starts at 93, Reset at 372 and ADU at 651 (0.1, 0.4 and
                    ' 0.7 of 930).
                    .Left = 0.4 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnADU
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(10)
                    .Left = 0.7 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With
            Else
                'Operator Mode, Factory Mode
                Frm.PnlInternal.Visible = True
                ' This gap uses 4 % of the height, one point more than the Service branch.
                dTop = Hoehe * 0.04 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                ' Every mode other than Factory and Service reaches this branch, Manufacturer
                ' among them. The spacing values are taken again from PnlCounter; with the
                ' Manufacturer height of 350 they are SpacingY 5, DeltaY 44 and dWidth 432.
                SpacingY = 0.015 * Frm.PnlCounter.Height
                SpacingX = 0.02 * Frm.PnlCounter.Width
                DeltaY = Frm.PnlFilterD.Height
                dWidth = 0.96 * Frm.PnlCounter.Width
                ' In the Manufacturer example the panel starts at 40 + 30 + 350 = 420.
                With Frm.PnlInternal
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Width = 0.93 * Breite
                    .Left = 0.04 * Breite
                    .Top = dTop
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
                End With
                With Frm.LblInternal
                    .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .AutoSize = True
                    ' This panel's caption is ServiceLng(21), unlike the ServiceLng(22) used for
                    ' the same panel in the Service layout.
                    .Text = Deklarationen.PRFrmMain.ServiceLng(21)
                    .Left = 0.0282 * Breite
                    .Top = 0.00675 * Hoehe
                End With
                ' This branch shows every internal row except PnlIStandbyD: four rows in a left
                ' column and four in a right column.
                Frm.PnlDIntro.Visible = True
                Frm.PnlDSVersion.Visible = True
                Frm.PnlDTherapy.Visible = True
                Frm.PnlMC.Visible = True
                Frm.PnlPCancel.Visible = True
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = True
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True

                'Aufstellen der Panels
                dTop = 0.054 * Hoehe
                ' In the Manufacturer example the left-column rows advance by 44 + 5 = 49, giving
                ' tops 54, 103, 152 and 201.
                With Frm.PnlDIntro
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblDIntro
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(23)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.CboDIntro
                    .Visible = True
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    ' For the intro list, each nonzero step is divided by Convert and followed by
                    ' a space and the Unit, while a zero step shows DeviceLng(19). The other combo
                    ' lists in this panel are filled the same way from their own parameters.
                    Counter = 0 'Werteberich der Collection aufbauen , Deaktivier, da Code mit Index gesetzt wird
                    While Device.DevicePara(ParaNames.DisplayIntro).VStep * Counter + Device.DevicePara(ParaNames.DisplayIntro).Min <= _
                            Device.DevicePara(ParaNames.DisplayIntro).Max
                        If (Device.DevicePara(ParaNames.DisplayIntro).VStep * Counter + Device.DevicePara(ParaNames.DisplayIntro).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((Device.DevicePara(ParaNames.DisplayIntro).VStep * Counter + Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).Convert) & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        Counter = Counter + 1
                    End While
                    'Voreinstellung der <ComboBoxIdx> unabhängig von der SW-Version
                    'Caution : 0 for deletable paras. Evaluation requires VStep > 0
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) _
                                        / Device.DevicePara(ParaNames.DisplayIntro).VStep
                End With

                dTop = dTop + (DeltaY + SpacingY)
                ' The second left row starts at 103 in the Manufacturer example.
                With Frm.PnlDSVersion
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblDSVersion
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(24)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.CboDSVersion
                    .Visible = True
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    Counter = 0 'Werteberich der Collection aufbauen , Deaktivier , da Code mit Index gesetzt wird
                    While Device.DevicePara(ParaNames.DisplaySWVersion).VStep * Counter + Device.DevicePara(ParaNames.DisplaySWVersion).Min <= _
                            Device.DevicePara(ParaNames.DisplaySWVersion).Max
                        If (Device.DevicePara(ParaNames.DisplaySWVersion).VStep * Counter + Device.DevicePara(ParaNames.DisplaySWVersion).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((Device.DevicePara(ParaNames.DisplaySWVersion).VStep * Counter + Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).Convert) & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        Counter = Counter + 1
                    End While
                    'Voreinstellung der <ComboBoxIdx> unabhängig von der SW-Version
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) _
                                        / Device.DevicePara(ParaNames.DisplaySWVersion).VStep
                End With

                dTop = dTop + (DeltaY + SpacingY)
                ' The third left row starts at 152 in the Manufacturer example.
                With Frm.PnlDTherapy
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblDTherapy
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(25)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.CboDTherapy
                    .Visible = True
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    Counter = 0 'Werteberich der Collection aufbauen, Deaktivier , da Code mit Index gesetzt wird
                    While Device.DevicePara(ParaNames.DisplayTherapy).VStep * Counter + Device.DevicePara(ParaNames.DisplayTherapy).Min <= _
                            Device.DevicePara(ParaNames.DisplayTherapy).Max
                        If (Device.DevicePara(ParaNames.DisplayTherapy).VStep * Counter + Device.DevicePara(ParaNames.DisplayTherapy).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((Device.DevicePara(ParaNames.DisplayTherapy).VStep * Counter + Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).Convert) & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        Counter = Counter + 1
                    End While
                    'Voreinstellung der <ComboBoxIdx> unabhängig von der SW-Version
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) _
                                        / Device.DevicePara(ParaNames.DisplayTherapy).VStep

                End With

                dTop = dTop + (DeltaY + SpacingY)
                ' This is the fourth and last left row, at 201. Its bottom later sets the height
                ' of PnlInternal.
                With Frm.PnlMC
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblMC
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(26)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.CboMC
                    .Visible = True
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    Counter = 0 'Werteberich der Collection aufbauen, Deaktivier , da Code mit Index gesetzt wird
                    While Device.DevicePara(ParaNames.EEPROMStorage).VStep * Counter + Device.DevicePara(ParaNames.EEPROMStorage).Min <= _
                            Device.DevicePara(ParaNames.EEPROMStorage).Max
                        If (Device.DevicePara(ParaNames.EEPROMStorage).VStep * Counter + Device.DevicePara(ParaNames.EEPROMStorage).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((Device.DevicePara(ParaNames.EEPROMStorage).VStep * Counter + Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).Convert) & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        Counter = Counter + 1
                    End While
                    'Voreinstellung der <ComboBoxIdx> unabhängig von der SW-Version
                    .SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) _
                                        / Device.DevicePara(ParaNames.EEPROMStorage).VStep
                End With

                ' Operator Mode , Factory Mode
                ' Paramters Time Parameter
                'Aufstellen der Panels
                SpacingX = Frm.PnlInternal.Width - SpacingX - dWidth

                ' From here SpacingX no longer holds a gap: the statement above turned it into the
                ' left edge of the right-hand column. All right-column panels below use it as
                ' their Left.
                dTop = 0.054 * Hoehe
                ' The right column repeats the same dTop sequence, so each right row lines up with
                ' the left row of the same rank. In the Manufacturer example the tops are 54, 103,
                ' 152 and 201, with x at 930 - 9 - 432 = 489.
                With Frm.PnlPCancel
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblPCancel
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(27)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.CboPCancel
                    .Visible = True
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .ForeColor = Color.Black
                    .Items.Clear()
                    Counter = 0 'Werteberich der Collection aufbauen, Deaktivier , da Code mit Index gesetzt wird
                    While Device.DevicePara(ParaNames.DisplayParameter).VStep * Counter + Device.DevicePara(ParaNames.DisplayParameter).Min <= _
                            Device.DevicePara(ParaNames.DisplayParameter).Max
                        If (Device.DevicePara(ParaNames.DisplayParameter).VStep * Counter + Device.DevicePara(ParaNames.DisplayParameter).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add(((Device.DevicePara(ParaNames.DisplayParameter).VStep * Counter + Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).Convert) & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        Counter = Counter + 1
                    End While
                    'Voreinstellung der <ComboBoxIdx> unabhängig von der SW-Version
                    .SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) _
                                        / Device.DevicePara(ParaNames.DisplayParameter).VStep
                End With

                dTop = dTop + (DeltaY + SpacingY)
                ' The second right row holds the StandByRealTime value that the Service layout
                ' shows read-only; here it sits in an editable box with a delete button.
                With Frm.PnlIStandby
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblIStandby
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(4)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                ' Standby
                With Frm.TxtIStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = 1.1 * Frm.LblTest.Width
                    .Height = Frm.LblTest.Height
                    ' The box holds StandByRealTime divided by Convert with one decimal and no
                    ' unit; the label that follows supplies " h".
                    .Text = Format((Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert), "0.0")
                    .Left = 0.5 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                End With

                ' In this branch the value lives in the text box, and this label carries only the
                ' unit.
                With Frm.LblIStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                ' The delete button takes the 65 % to 95 % slot of the row, the same as the
                ' counter-panel buttons.
                With Frm.BtnIStandby
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With

                dTop = dTop + (DeltaY + SpacingY)
                ' The third right row takes its Left from SpacingX, which now holds the right
                ' column's x position.
                With Frm.PnlIBlowerR
                    .Width = dWidth
                    .Height = DeltaY
                    .Left = SpacingX
                    .Top = dTop
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                With Frm.LblIBlowerR
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(5)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                ' Blower Running
                With Frm.TxtIBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                    Frm.LblTest.AutoSize = True
                    Frm.LblTest.Text = "9999999"
                    .Width = 1.1 * Frm.LblTest.Width
                    .Height = Frm.LblTest.Height
                    .Text = Format((Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert), "0.0")
                    .Left = 0.5 * dWidth - .Width
                    .Top = (DeltaY - .Height) / 2
                End With

                With Frm.LblIBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = 0.5 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .ForeColor = Color.Black
                End With

                With Frm.BtnIBlowerR
                    .Visible = True
                    .Height = DeltaY * 0.8
                    .Width = dWidth * 0.3
                    .Left = 0.65 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Text = Deklarationen.PRFrmMain.ServiceLng(44)
                End With

                'Serial Number
                dTop = dTop + (DeltaY + SpacingY)

                ' The fourth right row starts at 201 in the Manufacturer example, level with
                ' PnlMC.
                With Frm.PnlSN
                    .Left = SpacingX
                    .Top = dTop
                    .Width = dWidth
                    .Height = DeltaY
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.LblSN
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(29)
                    .Left = 0.02 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.TxtSN
                    .Visible = True
                    ' The box is 20 % wide at 25 % of the row, 86 wide at Left 108 in the example,
                    ' the slot the date picker uses.
                    .Width = dWidth * 0.2
                    ' Copies the combo box height so text and combo rows match; CboDIntro is sized
                    ' earlier in this branch.
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.25 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    ' The first 16 characters go to the serial field and the last 16 to the
                    ' controller field. A value of 16 characters or fewer appears in both fields.
                    .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    .ForeColor = Color.Black
                End With

                With Frm.LblController
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(46)
                    .Left = 0.52 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                With Frm.TxtController
                    .Visible = True
                    .Width = dWidth * 0.2
                    .Height = Frm.CboDIntro.Height
                    .Left = 0.75 * dWidth
                    .Top = (DeltaY - .Height) / 2
                    .ForeColor = Color.Black
                    ' With a 20-character value, TxtSN shows characters 1 to 16 and TxtController
                    ' shows characters 5 to 20, so characters 5 to 16 appear in both. Trim removes
                    ' the outer spaces from each part.
                    .Text = Trim(Right(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                End With

                ' Both columns hold four rows at the same tops, so the bottom of PnlMC equals the
                ' bottom of PnlSN. The panel height is that bottom plus two gaps.
                Frm.PnlInternal.Height = Frm.PnlMC.Height + Frm.PnlMC.Top + 2 * SpacingY

                ' Panel Layout for Button Operation 
                With Frm.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = Breite * 0.93
                    .Height = Hoehe * 0.1
                    ' In the Manufacturer example PnlInternal is 44 + 201 + 10 = 255 high, so the
                    ' button panel starts at 40 + 420 + 255 = 715.
                    .Top = Hoehe * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                    .Left = Breite * 0.04
                    .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
                End With

                ' This branch shows Send, Reset and Endcheck; ADU is hidden.
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = True

                With Frm.BtnSend
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(9)
                    ' Four 20 % buttons start at 4 %, 28 %, 52 % and 76 %, giving equal 4 % gaps.
                    ' BtnADU is placed here even though it is hidden.
                    .Left = 0.04 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnReset
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(7)
                    ' In the example the buttons start at 37, 260, 484 and 707 (0.04, 0.28, 0.52
                    ' and 0.76 of 930, rounded).
                    .Left = 0.28 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnADU
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(10)
                    .Left = 0.52 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                With Frm.BtnEndcheck
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2
                    .Width = Frm.PnlButtons.Width * 0.20
                    .Text = Deklarationen.PRFrmMain.ServiceLng(47)
                    .Left = 0.76 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

            End If

            'Serial Number for Service display
            If Deklarationen.ServiceMode = ServiceModes.Service Then
                ' Only Service checks the serial number. Every other mode hides the serial-number
                ' panel below.
                Dim serialNumberValid As Boolean = False
                Dim serialNumber As String
                ' The check uses the first 16 characters of the SerialNumber value with the outer
                ' spaces trimmed, the same text the wider internal layout puts into TxtSN.
                serialNumber = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                ' The serial-number entry panel is shown only when this check fails. A serial
                ' number that passes hides the panel.
                serialNumberValid = RCIParameterDefinition.isSerialNumberValid(serialNumber)
                'set the panel visible only
                'if the serial number look reasonable

                If (Not serialNumberValid) Then
                    ' In the Service example the panel starts at 30 + 607 + 100 = 737 and is 450
                    ' wide and 100 high, at Left 40.
                    With Frm.PnlSNSerivce
                        .BorderStyle = BorderStyle.Fixed3D
                        .Width = Breite * 0.45
                        .Height = Hoehe * 0.1
                        ' This is placed below PnlButtons, so the button panel must already be
                        ' laid out; the Service branch above does that.
                        .Top = Hoehe * 0.03 + Frm.PnlButtons.Top + Frm.PnlButtons.Height
                        .Left = Breite * 0.04
                        .Parent = Frm  'Voraussetzung Frm.AutoScroll = True
                    End With

                    'Titel SNOperator-Mode
                    'Lbl-Member in Abhängigkeit vom gewählten Controller
                    With Frm.LblSNService
                        .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                        .BackColor = Deklarationen.PRFrmMain.BackColor
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(29)
                        .Left = 0.0282 * Breite
                        ' The title offset is 0.05 % of Hoehe, about half a pixel in the example,
                        ' so this title sits at the panel's top edge rather than about 7 pixels
                        ' down like the other titles.
                        .Top = 0.0005 * Hoehe
                    End With

                    'Panelvariabel
                    SpacingY = 0.015 * Frm.PnlCounter.Height
                    ' Widths come from PnlDTA, which has the same 0.45 * Breite width as this
                    ' panel.
                    SpacingX = 0.02 * Frm.PnlDTA.Width
                    ' The first row starts at 4 % of Hoehe, 40 in the example, instead of the 5.4
                    ' % used in the other panels.
                    dTop = 0.04 * Hoehe
                    dWidth = 0.96 * Frm.PnlDTA.Width

                    'Aufstellen der Content-Panels 

                    With Frm.PnlServicePnl
                        .Left = SpacingX
                        .Top = dTop
                        .Width = dWidth
                        ' The row keeps DeltaY, 51, so in the example it spans 40 to 91 inside the
                        ' 100-high panel.
                        .Height = DeltaY
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                        .Visible = True
                    End With

                    With Frm.LblSNPnl
                        .AutoSize = True
                        .Text = Deklarationen.PRFrmMain.ServiceLng(29)
                        .Left = 0.02 * dWidth
                        .Top = (DeltaY - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    End With

                    With Frm.TxtSNPnl
                        .AutoSize = True
                        .Text = ""
                        .Width = dWidth * 0.2
                        ' The box starts just past the label's measured width, so LblSNPnl must
                        ' already hold its text.
                        .Left = 0.02 * dWidth + 1.1 * Frm.LblSNPnl.Width
                        .Top = (DeltaY - .Height) / 2
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                        .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    End With

                    'Activate channge of serial number
                    With Frm.BtnSNPnl
                        ' The button caption comes from BtnLng, a text table separate from
                        ' ServiceLng.
                        .Text = PRFrmMain.BtnLng(0)
                        .Height = 0.8 * DeltaY
                        .Width = 0.3 * dWidth
                        .Left = 0.65 * dWidth
                        .Top = (DeltaY - .Height) / 2
                        ' This button uses COLOR_BACKGROUND, while the other buttons on the screen
                        ' take the main window's background colour.
                        .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                    End With
                    ' The panel is shown only after its content has been placed.
                    Frm.PnlSNSerivce.Visible = True


                Else
                    'disable the panel if not needed
                    Frm.PnlSNSerivce.Visible = False

                End If
            Else
                ' Outside Service the serial panel is hidden whatever the serial number holds.
                Frm.PnlSNSerivce.Visible = False
            End If 'End of Serice Mode
            ' Panels are made visible only after all of them are positioned, and IsInitialized is
            ' set only when the whole layout succeeded.
            Frm.PnlCounter.Visible = True
            Frm.PnlDTA.Visible = True
            Frm.PnlButtons.Visible = True
            Frm.IsInitialized = True
            ' PnlBlowerD is hidden in every mode. It is the only panel changed after IsInitialized
            ' is set.
            Frm.PnlBlowerD.Visible = False
        Catch EX As Exception
            ' The error is reported only when Debugvar is set; otherwise it is dropped silently.
            ' The function has no Return on either path, so callers always get Nothing.
            If Deklarationen.Debugvar Then
                ' The message carries the method name and the exception's full text, including its
                ' stack trace, to Deklarationen.ErrorMessage.
                Deklarationen.ErrorMessage("DesignView(FrmTimesCounters), " & EX.ToString, "AutoTREND")
            End If
        Finally
            ' Finally disposes the pen whether the layout completed or threw.
            Stift.Dispose()
        End Try
    End Function  'Alles-Design

#End Region
#End Region

End Class
