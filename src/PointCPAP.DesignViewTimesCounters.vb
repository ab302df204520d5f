' Lays out the times-and-counters service form for a PointCPAP device by sizing and placing its
' panels, labels, text boxes, combo boxes and buttons as fractions of the form's width and height.
' The same pass fills those controls from the device's parameter table and the main form's
' language string arrays. The single DesignView overload works down the form section by section,
' keeping a running vertical cursor and a small set of layout variables that each section resets
' for its own panel. The service mode decides whether values appear as read-only labels, as labels
' with delete buttons, or as editable text boxes, and which extra panels and bottom buttons show.
' Option Strict Off lets the many Double results be assigned to Long and Integer properties, and
' each such conversion rounds to the nearest whole number, with halves going to the even
' neighbour.
Option Strict Off
Option Explicit On
Imports ObdeRa.common

Partial Public Class PointCPAP
	Inherits MonoLevel
    ''' <summary>
    ''' Call this once the form has its final size, because all geometry derives from Frm.Width and
    ''' Frm.Height as read on entry; calling it again recomputes everything from the current size.
    ''' The result is never assigned, so callers receive Nothing, and success shows only in
    ''' Frm.IsInitialized being set at the very end. Internal mode shortens the counter panel and
    ''' makes filter age editable. Intro shows values as labels. Extern shows labels with delete
    ''' buttons. Any other mode shows editable text boxes, delete buttons and the full
    ''' internal-settings panel.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmTimesCounters) As Object
      '***************************************************************************************
      'Function Name: Design View
      'Arguments: Instance of the form which called the function
      '***************************************************************************************
      Dim JX As Long
      ' These locals form the layout cursor for whichever panel is being filled: LX is the left
      ' edge of a row, JX its width, JY the top of the next row, HX the gap between rows and
      ' JHeight the row height. Each panel section recomputes them, so a value holds only within
      ' the section that last set it.
      Dim LX As Long
      Dim HX As Long
      Dim JY As Long
      Dim JHeight As Long
      Dim JIndex As Long
      Dim LWidth As Long
      Dim LStart As Long
      ' Receives the alarm time built from the device's hour and minute parameters; it is shifted
      ' into a year the date picker accepts before being assigned.
      Dim counter As System.DateTime
      Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.DarkGoldenrod)
      Dim TStringAlignment As New StringFormat
      Dim MenuPoint As New Point
      Dim g As System.Drawing.Graphics
      Dim JSize As System.Drawing.Size

      ' Any exception raised from here on ends the layout where it happened, for example a
      ' SelectedIndex outside a combo's item range. Controls placed so far keep their new bounds,
      ' later ones keep their old ones, and IsInitialized stays unset.
      Try
      TStringAlignment.FormatFlags = StringFormatFlags.DisplayFormatControl
      Fonts = FontNormal

      ' Brush is a shared member, so the brush left by an earlier call is disposed before a new
      ' one replaces it, and repeated layouts release the old GDI object.
      If Brush IsNot Nothing Then Brush.Dispose()
      Brush = New SolidBrush(Color.Black)


      'Calculate PnlCounter Height in Number Values
      LWidth = Frm.Width
      ' Each size and position below is a fraction of these two snapshots. Worked examples in
      ' later comments assume a 1000 by 800 form.
      LStart = Frm.Height
      Frm.TxtBlowerD.Visible = False


      'Set the Position and Dimension of the Screen
      Frm.PnlCounter.BorderStyle = BorderStyle.Fixed3D

      ' The counter panel takes 45% of the width, which is 450 in the example. Internal mode gives
      ' it 35% of the height (280) and every other mode 40% (320). Examples below use 320.
      Frm.PnlCounter.Width = LWidth * 0.45
      If ServiceMode = Mode.Internal Then
        Frm.PnlCounter.Height = LStart * 0.35
      Else
        Frm.PnlCounter.Height = LStart * 0.4
      End If
      ' The counter panel and the date/time panel both start at 3% of the height (24). They sit
      ' side by side: this one spans 4% to 49% of the width and the date/time panel spans 52% to
      ' 97%.
      Frm.PnlCounter.Top = LStart * 0.03
      Frm.PnlCounter.Left = LWidth * 0.04
      Frm.PnlCounter.Parent = Frm


      Frm.LblCounter.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
      Frm.LblCounter.BackColor = PRFrmMain.BackColor
      Frm.LblCounter.AutoSize = True
      Frm.LblCounter.Text = PRFrmMain.ServiceLng(0)
      ' The same two offsets, 2.82% of the width and 0.675% of the height, place the title label
      ' of each framed panel in this method: counter, date/time, alarm, service counter and
      ' internal.
      Frm.LblCounter.Left = 0.0282 * LWidth
      Frm.LblCounter.Top = 0.00675 * LStart

      HX = 0.015 * Frm.PnlCounter.Height
      LX = 0.02 * Frm.PnlCounter.Width
      JY = 0.054 * LStart
      JX = 0.96 * Frm.PnlCounter.Width
      ' Everything left after the top offset JY and seven gaps is split into six equal row slots.
      ' Example with a 320-high panel: HX = 4.8 → 5, LX = 9, JY = 43.2 → 43, JX = 432, and JHeight
      ' = (320 − 35 − 43) / 6 = 40.33 → 40. Each later row therefore starts 45 below the one
      ' before.
      JHeight = (Frm.PnlCounter.Height - 7 * HX - JY) / 6
      '***************************************************************************************
      '****************** Layout Filter Days ********************************
      With Frm.PnlFilterD
        ' The filter-cycle row and the blower-cycle row share this first row rectangle. The blower
        ' panel is hidden further down, so only the filter row is visible here.
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With


      With Frm.LblFilterD
        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(1) & " (" & PRFrmMain.ServiceLng(39) & ")"
        .Left = 0.02 * JX
        ' Subtracting the control height from the row height and halving it centres the control
        ' vertically in its row. AutoSize and Text are set first so that .Height is the measured
        ' value: a 15-high label in a 40-high row gets Top 12.5, which rounds to 12.
        .Top = (JHeight - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With
      Frm.CboFilterD.ForeColor = Color.Black
      Frm.CboFilterD.Items.Clear()
      JIndex = 0
      ' Lists each allowed value from Min up to Max in VStep increments, shown in hours after
      ' dividing by Convert. The item at index i is therefore Min + i·VStep, and the selection
      ' below depends on that. VStep must be positive for the loop to end. Example: Min 60, VStep
      ' 60, Max 240 and Convert 60 give "1 h", "2 h", "3 h" and "4 h".
      Do While (JIndex * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min) <= Device.DevicePara(ParaNames.FilterCycle).Max
        'Adds the value on the right place 1 =  1440 Min
        Frm.CboFilterD.Items.Add((JIndex * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).Convert & " h")
        JIndex = JIndex + 1
      Loop
      ' Inverts the item formula to select the device's current value. With Value 180, Min 60 and
      ' VStep 60 the index is 2, which is "3 h". A value between steps rounds to the nearest
      ' index. A value below Min or above Max gives an index the combo rejects, and the layout
      ' then stops in the Catch.
      Frm.CboFilterD.SelectedIndex = (Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).VStep

      ' In Intro mode the filter cycle is shown as a fixed label and the combo is hidden. In all
      ' other modes the combo is visible for editing and the label is hidden.
      If ServiceMode = Mode.Intro Then
        With Frm.LblFilterDValue
          .Visible = True
          .AutoSize = True
          ' The "0" format rounds to whole hours: a Value of 90 with Convert 60 is 1.5, which
          ' displays as "2 h".
          .Text = Format(Device.DevicePara(ParaNames.FilterCycle).Value / Device.DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"


          ' Right-aligns the label so its right edge sits at 75% of the row. Width is read after
          ' AutoSize and Text are set, which keeps that edge fixed whatever the text length.
          .Left = 0.75 * JX - .Width

          .Top = (JHeight - .Height) / 2

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

          .ForeColor = Color.Black

        End With

        Frm.CboFilterD.Visible = False
      Else
        With Frm.LblFilterDValue
          .Visible = False
        End With

        With Frm.CboFilterD
          .Visible = True
          ' Combos take 30% of the row width and start at 65%, so they end at 95%. Delete buttons
          ' further down use the same column.
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2

        End With
      End If


      '****************** Layout Blower Days ********************************
      With Frm.PnlBlowerD
        ' This panel is hidden, yet its size, position and controls are still set up below. It
        ' occupies exactly the rectangle of the filter-cycle row.
        .Visible = False
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

      End With

      Frm.CboBlowerD.ForeColor = Color.Black
      Frm.CboBlowerD.Items.Clear()
      JIndex = 0
      ' Same list-building rule as the filter cycle: each value is Min + i·VStep up to Max,
      ' divided by Convert for display. The index formula after the loop follows the same reversal
      ' and the same range rule.
      Do While (JIndex * Device.DevicePara(ParaNames.BlowerCycle).VStep + Device.DevicePara(ParaNames.BlowerCycle).Min) <= Device.DevicePara(ParaNames.BlowerCycle).Max
        'Adds the value on the right place 1 =  1Min
        Frm.CboBlowerD.Items.Add((JIndex * Device.DevicePara(ParaNames.BlowerCycle).VStep + Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).Convert & " h")
        JIndex = JIndex + 1
      Loop
      Frm.CboBlowerD.SelectedIndex = (Device.DevicePara(ParaNames.BlowerCycle).Value - Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).VStep
      If ServiceMode = Mode.Intro Then
        With Frm.LblBlowerD
          .Visible = True
          .AutoSize = True
          ' In Intro mode the caption is centred in the row and the value appears as a
          ' right-aligned label at 75%, as in the filter row.
          .Text = PRFrmMain.ServiceLng(2) & " (" & PRFrmMain.ServiceLng(40) & ")"
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblBlowerDS
          .Visible = False
        End With

        With Frm.LblBlowerDValue
          .Visible = True
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.BlowerCycle).Value / Device.DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
          .Left = 0.75 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        Frm.CboBlowerD.Visible = False
      Else
        With Frm.LblBlowerD
          .Visible = True
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(2) & " (" & PRFrmMain.ServiceLng(40) & ")"
          .Left = 0.02 * JX
          ' Outside Intro mode the row holds two stacked lines: the caption at the row's top edge
          ' and, starting at half the row height, a second label giving the standby cycle.
          .Top = 0

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblBlowerDS
          .Visible = True
          .AutoSize = True
          ' The standby cycle is written as the raw quotient Value / Convert with no format
          ' string, so a non-whole result keeps its decimals, for example "1.5" rather than a
          ' rounded figure.
          .Text = "(" & PRFrmMain.ServiceLng(28) & " " & Device.DevicePara(ParaNames.StandByCycle).Value / Device.DevicePara(ParaNames.StandByCycle).Convert & " h)"
          .Left = 0.02 * JX

          .Top = JHeight / 2

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblBlowerDValue
          .Visible = False
        End With

        With Frm.CboBlowerD
          .Visible = True
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2

        End With

      End If
      '*********************** Layout the Services *************
      JY = JY + JHeight + HX

      With Frm.PnlFilterAge
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

      End With
      With Frm.LblFilterAge
        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(3)
        .Left = 0.02 * JX
        .Top = (JHeight - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      ' Only Internal mode makes filter age editable through a text box. Every other mode, Intro
      ' included, shows it as a label but still shows the delete button.
      If ServiceMode = Mode.Internal Then
        With Frm.TxtFilterAge
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          ' LblTest serves as a ruler. With AutoSize on and seven nines as its text it measures
          ' the current font, so the text box beneath is sized to fit about seven digits with 10%
          ' slack.
          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          ' The text box holds only the number, formatted to one decimal place. The " h" unit goes
          ' in a separate label, so the edited text can be parsed as a plain number.
          .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0")
          ' The text box ends at the middle of the row and the unit label starts there, so the
          ' unit reads directly after the number: 216 in the example row of width 432.
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2


        End With

        With Frm.LblFilterAgeValue
          .AutoSize = True
          .Text = " h"

          .Left = 0.5 * JX
          .Top = (JHeight - .Height) / 2

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnFADelete
          .Visible = True
          ' Delete buttons are 80% of the row height and are centred vertically. Their caption
          ' comes from the same language string for every counter row.
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With
      Else

        With Frm.TxtFilterAge
          .Visible = False
        End With


        With Frm.LblFilterAgeValue
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"

          ' Without the text box the whole "value h" label is right-aligned at 45% of the row,
          ' leaving the 65%–95% column to the delete button.
          .Left = 0.45 * JX - .Width
          .Top = (JHeight - .Height) / 2

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnFADelete
          .Visible = True

          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2

          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)
        End With


      End If

      ' Moves the cursor down one row and one gap. In the example the counter rows start at 43,
      ' 88, 133, 178 and 223, and the last ends at 263, inside the 320-high panel.
      JY = JY + JHeight + HX

      With Frm.PnlStandby
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

      End With

      With Frm.LblStandby

        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(4)
        .Left = 0.02 * JX
        .Top = (JHeight - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)


      End With
      ' Standby, blower run time and therapy rows follow the same three cases. Intro shows a label
      ' right-aligned at 75% and hides the delete button. Extern shows a label right-aligned at
      ' 45% next to a delete button. Any other mode shows a text box, a unit label and a delete
      ' button.
      If ServiceMode = Mode.Intro Then
        Frm.TxtStandby.Visible = False
        With Frm.LblStandbyValue
          .AutoSize = True
          ' The "0.0" format keeps one decimal place: a Value of 150 with Convert 60 is shown as
          ' "2.5 h".
          .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
          .Left = 0.75 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black


        End With

        With Frm.BtnSBDelete
          .Visible = False
        End With

      ElseIf ServiceMode = Mode.Extern Then
        Frm.TxtStandby.Visible = False
        With Frm.LblStandbyValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
          .Left = 0.45 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With
        With Frm.BtnSBDelete
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)
        End With
      Else

        With Frm.TxtStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          ' Edit mode puts the standby time, already divided by Convert, into the text box; the
          ' delete button goes in the right-hand column.
          .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0")
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2


        End With

        With Frm.LblStandbyValue
          .Visible = True
          .AutoSize = True
          .Text = " h"

          .Left = 0.5 * JX
          .Top = (JHeight - .Height) / 2

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With


        With Frm.BtnSBDelete
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With


      End If


      JY = JY + JHeight + HX


      With Frm.PnlBlowerR
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

      End With

      With Frm.LblBlowerR

        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(5)
        .Left = 0.02 * JX
        .Top = (JHeight - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)


      End With

      If ServiceMode = Mode.Intro Then
        Frm.TxtBlowerR.Visible = False

        With Frm.LblBlowerRValue
          .AutoSize = True
          ' Blower run time is laid out like standby: Intro gives a read-only label at 75% and no
          ' delete button.
          .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"


          .Left = 0.75 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnBlowerRDelete
          .Visible = False
        End With

      ElseIf ServiceMode = Mode.Extern Then


        With Frm.TxtBlowerR
          .Visible = False
        End With

        With Frm.LblBlowerRValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"


          ' Extern mode places the label's right edge at 45% so it clears the delete button that
          ' starts at 65%.
          .Left = 0.45 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnBlowerRDelete
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With

      Else

        With Frm.TxtBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          ' The editable blower time uses the same seven-digit text box width measured with
          ' LblTest.
          .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0")
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2


        End With

        With Frm.LblBlowerRValue
          .Visible = True
          .AutoSize = True
          .Text = " h"

          .Left = 0.5 * JX
          .Top = (JHeight - .Height) / 2

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnBlowerRDelete
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With


      End If


      JY = JY + JHeight + HX


      With Frm.PnlTherapy
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      With Frm.LblTherapy
        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(6)
        .Left = 0.02 * JX
        .Top = (JHeight - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

      End With
      If ServiceMode = Mode.Intro Then
        Frm.TxtTherapy.Visible = False
        With Frm.LblTherapyValue
          .AutoSize = True

          ' Therapy time uses the same Intro layout, a right-aligned label with its delete button
          ' hidden.
          .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
          .Left = 0.75 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnTherapyDelete
          .Visible = False
        End With


      ElseIf ServiceMode = Mode.Extern Then
        Frm.TxtTherapy.Visible = False

        With Frm.LblTherapyValue
          .AutoSize = True
          .Visible = True

          .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
          .Left = 0.45 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnTherapyDelete
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With

      Else

        With Frm.TxtTherapy
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          ' The editable therapy time is shown with one decimal place and the unit label to its
          ' right.
          .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0")
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2


        End With
        With Frm.LblTherapyValue
          .Visible = True
          .AutoSize = True
          .Text = " h"

          .Left = 0.5 * JX
          .Top = (JHeight - .Height) / 2

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnTherapyDelete
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With


      End If


      'Layout Date/Time  PnlDTA
      '***************************************************
      With Frm.PnlDTA
        .BorderStyle = BorderStyle.Fixed3D
        .Width = LWidth * 0.45
        ' Sized to hold exactly two rows using the counter panel's row metrics: 320 − 4·40 − 5·5 =
        ' 135. Its rows then start at 43 and 88 and end at 128.
        .Height = Frm.PnlCounter.Height - 4 * JHeight - 5 * HX
        .Top = LStart * 0.03
        .Left = LWidth * 0.52
        .Parent = Frm
      End With

      With Frm.LblDTA
        .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
        .BackColor = PRFrmMain.BackColor
        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(32)
        .Left = 0.0282 * LWidth
        .Top = 0.00675 * LStart

      End With

      ' The cursor is reset for the date/time panel. HX still comes from the counter panel's
      ' height and JHeight is left unchanged, so rows here match the counter rows in height and
      ' spacing. Because both panels are 45% wide, LX and JX come out as 9 and 432 again.
      HX = 0.015 * Frm.PnlCounter.Height
      LX = 0.02 * Frm.PnlDTA.Width
      JY = 0.054 * LStart
      JX = 0.96 * Frm.PnlDTA.Width
      '*********************DATE*****************************
      With Frm.PnlDate
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        .Visible = True

      End With

      With Frm.LblDate
        .AutoSize = True
        .Text = PRFrmMain.NightLng(2)
        .Left = 0.02 * JX
        .Top = (JHeight - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With
      With Frm.m_DatePicker
        ' The date picker takes 20% of the row starting at 25%. The time picker copies its width
        ' and starts at 75%, with captions at 2% and 52%.
        .Width = 0.2 * JX
        .Left = 0.25 * JX
        .Top = (JHeight - .Height) / 2
      End With

      With Frm.LblTime
        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(49)
        .Left = 0.52 * JX
        .Top = (JHeight - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      With Frm.m_TimePicker
        .Width = Frm.m_DatePicker.Width
        .Left = 0.75 * JX
        .Top = (JHeight - .Height) / 2
      End With
      '********************TIME****************************
      JY = JY + JHeight + HX
      With Frm.PnlTime
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        ' This row uses the background colour instead of the panel colour, so only its button
        ' stands out.
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
      End With

      With Frm.BtnSendPCTime
        .Height = JHeight * 0.8
        ' The button is half the row wide and starts at the midpoint, so it fills the right half
        ' up to the row's end.
        .Width = JX * 0.5
        .Left = 0.5 * JX
        .Top = (JHeight - .Height) / 2
        .BackColor = PRFrmMain.BackColor
        .Text = PRFrmMain.ServiceLng(50)

      End With

      '***************************************************
      '***************************************************
      With Frm.PnlAlarm
        .BorderStyle = BorderStyle.Fixed3D
        .Width = LWidth * 0.45
        ' One gap taller than the date/time panel, and placed so its bottom lines up with the
        ' counter panel's bottom: height 320 − 160 − 20 = 140, top 24 + 320 − 140 = 204.
        .Height = Frm.PnlCounter.Height - 4 * JHeight - 4 * HX
        .Top = Frm.PnlCounter.Top + Frm.PnlCounter.Height - .Height
        .Left = LWidth * 0.52
        .Parent = Frm
        .Visible = True
      End With
      With Frm.LblAlarm
        .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
        .BackColor = PRFrmMain.BackColor
        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(48)
        .Left = 0.0282 * LWidth
        .Top = 0.00675 * LStart

      End With


      HX = 0.015 * Frm.PnlCounter.Height
      ' The alarm panel has the same width as the date/time panel, so its row metrics are taken
      ' from that panel.
      LX = 0.02 * Frm.PnlDTA.Width
      JY = 0.054 * LStart
      JX = 0.96 * Frm.PnlDTA.Width
      '*********************ACTIVE ALARM*****************************
      With Frm.PnlActiveAlarm
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

      End With

      With Frm.ChkActiveAlarm
        ' This caption goes through ResourceTools with an inline English text as its third
        ' argument, unlike the other captions, which index ServiceLng directly.
        Dim ActiveAlarmText As String = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
        .Text = ActiveAlarmText

        .Left = 0.02 * JX
        .Top = (JHeight - .Height) / 2
        .Width = 0.8 * JX
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        .ForeColor = Color.Black

        ' A stored state of 0 leaves the alarm unchecked; any other value checks it.
        If Device.DevicePara(ParaNames.AlarmClockState).Value = 0 Then .Checked = False Else .Checked = True
      End With

      '***************************************************
      '****************** Layout Datime and Slumber Value *************
      JY = JY + JHeight + HX
      With Frm.PnlAlarmPara
        .Left = LX
        .Top = JY
        .Width = JX
        .Height = JHeight
        ' The checkbox is set just above, and this panel, the time caption, the picker and the
        ' slumber controls all read its state, so it has to be assigned first. Checked rows get
        ' the panel colour and unchecked rows the background colour.
        If Frm.ChkActiveAlarm.Checked = True Then
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If

      End With
      With Frm.LblAlarmTime
        .AutoSize = True
        .Text = PRFrmMain.ServiceLng(49)
        .Left = 0.02 * JX
        .Top = (JHeight - .Height) / 2
        If Frm.ChkActiveAlarm.Checked = True Then
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If

      End With
      With Frm.DTPAlarm
        .Width = 0.2 * JX
        .Left = 0.25 * JX
        .Top = (JHeight - .Height) / 2
        .ForeColor = Color.Black
        JIndex = 0
        ' TimeSerial produces the given hour and minute on the first day of year 1. Adding 1999
        ' years moves it to 1 January 2000, because a DateTimePicker refuses values before its
        ' minimum date in 1753. For example, 7 and 30 become 2000-01-01 07:30.
        counter = TimeSerial(Device.DevicePara(ParaNames.AlarmClockHour).Value, Device.DevicePara(ParaNames.AlarmClockMinute).Value, 0)
        counter = DateAdd(DateInterval.Year, 1999, counter)

        .Value = counter
        ' The picker can be edited only while the alarm is active.
        If Frm.ChkActiveAlarm.Checked = True Then .Enabled = True _
        Else .Enabled = False
      End With

      '***************************************************
      '****************** Layout Slumber  Value *************
      With Frm.LblSlumber
        .AutoSize = True

        .Text = PRFrmMain.ServiceLng(37)
        .Left = 0.52 * JX
        .Top = (JHeight - .Height) / 2
        If Frm.ChkActiveAlarm.Checked = True Then
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If

      End With

      '***************************************************
      '****************** Layout Slumber  Value *************
      With Frm.CboSlumber
        .Width = 0.2 * JX
        .Left = 0.75 * JX
        .Top = (JHeight - .Height) / 2
        .ForeColor = Color.Black

        .Items.Clear()
        JIndex = 0

        'Adds the value on the right place 1 =  1/atu Sec
        Do While (JIndex * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) <= Device.DevicePara(ParaNames.AlarmClockSlumber).Max
          ' A slot whose value is exactly 0 shows the language text DeviceLng(19) instead of a
          ' number. The other slots show the raw value followed by the parameter's unit, without
          ' dividing by Convert.
          If ((JIndex * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) = 0) Then
            .Items.Add(PRFrmMain.DeviceLng(19))
          Else
            .Items.Add(((JIndex * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit))
          End If
          JIndex = JIndex + 1
        Loop
        ' Selects the current slumber value with the same index rule, so the stored value must lie
        ' on the Min + i·VStep grid within Min..Max.
        .SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) / Device.DevicePara(ParaNames.AlarmClockSlumber).VStep
        If Frm.ChkActiveAlarm.Checked = True Then .Enabled = True _
        Else .Enabled = False

      End With
      '***************************************************
      If ServiceMode = Mode.Intro Then
        ' Intro mode hides the service-counter, internal, serial-number and menu panels, and
        ' places the button bar directly under the counter panel.
        Frm.PnlSCounter.Visible = False
        Frm.PnlInternal.Visible = False
        Frm.PnlSNSerivce.Visible = False
        Frm.PnlMenu.Visible = False

        With Frm.PnlButtons
          .BorderStyle = BorderStyle.Fixed3D
          .Width = LWidth * 0.93
          .Height = LStart * 0.1
          ' The button bar starts one 3% gap below the counter panel: 24 + 24 + 320 = 368 in the
          ' example.
          .Top = LStart * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
          .Left = LWidth * 0.04
          .Parent = Frm
        End With

        With Frm.BtnSend
          .Visible = True

        End With
        With Frm.BtnReset
          .Visible = True
        End With

        With Frm.BtnADU
          .Visible = False
        End With
        With Frm.BtnEndcheck
          .Visible = False
        End With


        With Frm.BtnSend
          .BackColor = PRFrmMain.BackColor
          .Height = Frm.PnlButtons.Height / 2
          .Width = Frm.PnlButtons.Width * 0.2
          .Text = PRFrmMain.ServiceLng(9)
          ' The caption is assigned twice, and the second string is the one displayed.
          .Text = PRFrmMain.ServiceLng(33)

          ' Two buttons, each 20% of the bar width, start at 20% and 60%, which leaves equal 20%
          ' spaces at the left, the middle and the right.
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


      ElseIf ServiceMode = Mode.Extern Then
        ' Extern mode hides the service-counter panel but still lays it out, and shows the
        ' internal panel in its place.
        Frm.PnlSCounter.Visible = False

        Frm.PnlInternal.Visible = True

        HX = 0.015 * Frm.PnlCounter.Height
        LX = 0.02 * Frm.PnlCounter.Width
        ' Row height is read back from the filter panel's actual height so rows in the lower
        ' panels match the counter rows exactly.
        JHeight = Frm.PnlFilterD.Height
        JX = 0.96 * Frm.PnlCounter.Width
        JY = 0.054 * LStart

        '****************** Layout Save /Set all Parameters ********************
        With Frm.PnlSCounter
          .BorderStyle = BorderStyle.Fixed3D
          .Width = LWidth * 0.93
          ' This is a provisional height; it is recomputed from the standby row's bottom once that
          ' row has been placed.
          .Height = JY + JHeight + HX
          .Top = LStart * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
          .Left = LWidth * 0.04
          .Parent = Frm
        End With


        With Frm.LblSCounter
          .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = PRFrmMain.BackColor
          .AutoSize = True

          .Text = PRFrmMain.ServiceLng(45)
          .Left = 0.0282 * LWidth
          .Top = 0.00675 * LStart

        End With

        '****************** Layout Standby ********************************

        With Frm.PnlSStandby
          .Left = LX
          .Top = JY
          .Height = JHeight
          ' Standby and blower run time sit side by side, each 30% of the bar width. With a bar
          ' width of 930, standby spans 9 to 288 and blower run time starts at 9 + 372 = 381.
          .Width = Frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With


        With Frm.LblSStandby
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(4)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblSStandbyValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
          ' Offsets inside these narrower panels still use JX from the counter row (432), so the
          ' value label's right edge lands at 194, inside the 279-wide panel.
          .Left = 0.45 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        Frm.TxtSStandby.Visible = False

        '****************** Layout Blower Run Time ********************************
        With Frm.PnlSBlowerR
          .Left = LX + Frm.PnlSCounter.Width * 0.4
          .Top = JY
          .Height = JHeight
          .Width = Frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblSBlowerR
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(5)

          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With
        With Frm.LblSBlowerRValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
          .Left = 0.45 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

          .ForeColor = Color.Black

        End With

        Frm.TxtSBlowerR.Visible = False

        '--------Memory Save Button------------

        With Frm.BtnSCDelete
          .Text = PRFrmMain.ServiceLng(44)
          .Height = JHeight * 0.8
          .Width = Frm.PnlSCounter.Width * 0.15
          .Left = Frm.PnlSBlowerR.Left + Frm.PnlSBlowerR.Width + Frm.PnlSCounter.Width * 0.1
          ' The button is placed 10% of the bar width to the right of the blower panel: 381 + 279
          ' + 93 = 753, with width 279·0.5 = 140. Adding JY to its Top lines it up with the two
          ' panels rather than with a row inside one.
          .Top = JY + (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor

        End With

        '---------------------------
        'End of Blower Run Time Layout
        With Frm.PnlSCounter
          ' Final height is the standby row's bottom plus two gaps: 43 + 40 + 10 = 93 in the
          ' example.
          .Height = 2 * HX + Frm.PnlSStandby.Top + Frm.PnlSStandby.Height
        End With
        ' The internal panel takes the hidden service-counter panel's top, so in this mode it
        ' appears right below the counter panel. The other cursor values are reset to
        ' counter-panel geometry.
        JY = Frm.PnlSCounter.Top
        HX = 0.015 * Frm.PnlCounter.Height
        LX = 0.02 * Frm.PnlCounter.Width
        JHeight = Frm.PnlFilterD.Height
        JX = 0.96 * Frm.PnlCounter.Width


        '****************** Layout Internal Values ********************
        With Frm.PnlInternal
          .BackColor = PRFrmMain.BackColor
          .Width = 0.93 * LWidth
          .Left = 0.04 * LWidth
          .Top = JY
          .BorderStyle = BorderStyle.Fixed3D
          .Parent = Frm
        End With


        With Frm.LblInternal
          .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = PRFrmMain.BackColor
          .AutoSize = True

          .Text = PRFrmMain.ServiceLng(22)
          .Left = 0.0282 * LWidth
          .Top = 0.00675 * LStart

        End With

        ' The internal-settings rows used by the edit mode are hidden; only the standby and blower
        ' real-time rows remain, as read-only labels.
        Frm.PnlDIntro.Visible = False

        Frm.PnlDSVersion.Visible = False

        Frm.PnlDTherapy.Visible = False

        Frm.PnlMC.Visible = False

        Frm.PnlPCancel.Visible = False
        '****************** IStandby *****************************


        Frm.PnlIStandbyD.Visible = False

        Frm.PnlSN.Visible = False

        Frm.PnlIStandby.Visible = True

        Frm.PnlIBlowerR.Visible = True

        JY = 0.054 * LStart


        With Frm.PnlIStandby
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblIStandby
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(4)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblIStandbyValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
          .Left = 0.75 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        Frm.TxtIStandby.Visible = False
        Frm.BtnIStandby.Visible = False

        '****************** IBlowerR ***************************

        With Frm.PnlIBlowerR
          .Width = JX
          .Height = JHeight
          ' Right-aligns the blower row in the internal panel with the same margin as on the left:
          ' 930 − 9 − 432 = 489.
          .Left = Frm.PnlInternal.Width - LX - JX
          .Top = JY
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With Frm.LblIBlowerR

          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(5)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblIBlowerRValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
          .Left = 0.75 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        Frm.TxtIBlowerR.Visible = False
        Frm.BtnIBlowerR.Visible = False

        With Frm.PnlInternal
          ' The internal panel ends two gaps below its single row: 40 + 43 + 10 = 93.
          .Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * HX
        End With


        '*******************Serialnumber *****************************
        JY = Frm.PnlInternal.Height + Frm.PnlInternal.Top + 0.03 * LStart


        ' Both form helpers receive the cursor positioned 3% below the internal panel. The next
        ' line reads PnlMenu's top and height as they stand after these calls to place the button
        ' bar.
        Frm.layoutMenuActive(LWidth, LStart, JY, JX, JHeight)

        Frm.layoutSerialPanel(LWidth, LStart, JY, JX, JHeight)

        JY = Frm.PnlMenu.Height + Frm.PnlMenu.Top + 0.03 * LStart

        '***************************************************
        With Frm.PnlButtons
          .BorderStyle = BorderStyle.Fixed3D
          .Width = LWidth * 0.93
          .Height = LStart * 0.1
          .Top = JY
          .Left = LWidth * 0.04
          .Parent = Frm
        End With

        With Frm.BtnSend
          .Visible = True

        End With
        With Frm.BtnReset
          .Visible = True
        End With

        With Frm.BtnADU
          .Visible = False
        End With
        With Frm.BtnEndcheck
          .Visible = False
        End With


        With Frm.BtnSend
          .BackColor = PRFrmMain.BackColor
          .Height = Frm.PnlButtons.Height / 2
          .Width = Frm.PnlButtons.Width * 0.2
          .Text = PRFrmMain.ServiceLng(9)
          ' Three buttons, each 20% of the bar width, start at 10%, 40% and 70%, leaving 10% gaps
          ' between them and at both ends.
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
        '************************************************************

      Else

        ' Every mode other than Intro and Extern gets the full editable layout. The menu and
        ' service serial panels are hidden, and the service-counter panel is hidden even though it
        ' is laid out below.
        Frm.PnlSCounter.Visible = False

        Frm.PnlInternal.Visible = True
        Frm.PnlMenu.Visible = False
        Frm.PnlSNSerivce.Visible = False

        HX = 0.015 * Frm.PnlCounter.Height
        LX = 0.02 * Frm.PnlCounter.Width
        JHeight = Frm.PnlFilterD.Height
        JX = 0.96 * Frm.PnlCounter.Width
        JY = 0.054 * LStart

        '****************** Layout Save /Set all Parameters ********************
        With Frm.PnlSCounter
          .BorderStyle = BorderStyle.Fixed3D
          .Width = LWidth * 0.93
          .Height = JY + JHeight + HX
          ' Here the service-counter panel starts 4% of the height below the counter panel, rather
          ' than the 3% used in Extern mode.
          .Top = LStart * 0.04 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
          .Left = LWidth * 0.04
          .Parent = Frm
        End With


        With Frm.LblSCounter
          .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = PRFrmMain.BackColor
          .AutoSize = True

          .Text = PRFrmMain.ServiceLng(45)
          .Left = 0.0282 * LWidth
          .Top = 0.00675 * LStart

        End With

        '****************** Layout Standby ********************************

        With Frm.PnlSStandby
          .Left = LX
          .Top = JY
          .Height = JHeight
          .Width = Frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With


        With Frm.LblSStandby
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(4)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblSStandbyValue
          .AutoSize = True
          .Visible = True
          .Text = " h"
          ' The " h" label is right-aligned at 55% of the counter-row width (238 in the example),
          ' just past the text box, which ends at 50% (216).
          .Left = 0.55 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.TxtSStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

          .ForeColor = Color.Black

          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          ' The service times go into text boxes for editing, formatted to one decimal place after
          ' dividing by Convert.
          .Text = Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2
        End With

        '****************** Layout Blower Run Time ********************************
        With Frm.PnlSBlowerR
          .Left = LX + Frm.PnlSCounter.Width * 0.4
          .Top = JY
          .Height = JHeight
          .Width = Frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblSBlowerR
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(5)

          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With
        With Frm.LblSBlowerRValue
          .AutoSize = True
          .Visible = True
          .Text = " h"
          .Left = 0.55 * JX - .Width
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With
        With Frm.TxtSBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2

        End With

        '--------Memory Save Button------------

        With Frm.BtnSCDelete
          .Text = PRFrmMain.ServiceLng(44)
          .Height = JHeight * 0.8
          .Width = Frm.PnlSCounter.Width * 0.15
          .Left = Frm.PnlSBlowerR.Left + Frm.PnlSBlowerR.Width + Frm.PnlSCounter.Width * 0.1
          .Top = JY + (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor

        End With

        '---------------------------
        'End of Blower Run Time Layout
        With Frm.PnlSCounter
          ' As in Extern mode, the final height is the standby row's bottom plus two gaps.
          .Height = 2 * HX + Frm.PnlSStandby.Top + Frm.PnlSStandby.Height
        End With
        JY = Frm.PnlSCounter.Top
        HX = 0.015 * Frm.PnlCounter.Height
        LX = 0.02 * Frm.PnlCounter.Width
        JHeight = Frm.PnlFilterD.Height
        JX = 0.96 * Frm.PnlCounter.Width


        '****************** Layout Internal Values ********************
        With Frm.PnlInternal
          .BackColor = PRFrmMain.BackColor
          .Width = 0.93 * LWidth
          .Left = 0.04 * LWidth
          .Top = JY
          .BorderStyle = BorderStyle.Fixed3D
          .Parent = Frm
        End With


        With Frm.LblInternal
          .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = PRFrmMain.BackColor
          .AutoSize = True

          .Text = PRFrmMain.ServiceLng(21)
          .Left = 0.0282 * LWidth
          .Top = 0.00675 * LStart

        End With

        ' Edit mode shows all internal-settings panels: four rows in the left column and four in
        ' the right.
        Frm.PnlDIntro.Visible = True

        Frm.PnlDSVersion.Visible = True

        Frm.PnlDTherapy.Visible = True

        Frm.PnlMC.Visible = True

        Frm.PnlPCancel.Visible = True
        '****************** IStandby *****************************


        Frm.PnlIStandbyD.Visible = False

        Frm.PnlSN.Visible = True

        Frm.PnlIStandby.Visible = True

        Frm.PnlIBlowerR.Visible = True

        ' The left column starts at the first row offset and advances one row and one gap per
        ' panel: 43, 88, 133 and 178 in the example.
        JY = 0.054 * LStart

        '****************** Display Intro ***************************
        With Frm.PnlDIntro
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblDIntro
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(23)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.CboDIntro
          .Visible = True
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .ForeColor = Color.Black

          .Items.Clear()
          JIndex = 0
          ' Each display option lists Min + i·VStep up to Max. A slot equal to 0 shows the
          ' DeviceLng(19) text; every other slot shows the value divided by Convert, followed by
          ' the unit. The selection after each loop uses the same index reversal and range rule as
          ' the counter combos.
          Do While (JIndex * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min) <= Device.DevicePara(ParaNames.DisplayIntro).Max
            If ((JIndex * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min) = 0) Then
              .Items.Add(PRFrmMain.DeviceLng(19))
            Else
              .Items.Add((JIndex * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).Convert & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
            End If
            JIndex = JIndex + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).VStep
        End With

        JY = JY + (JHeight + HX)

        '****************** Display Software Version ***************************
        With Frm.PnlDSVersion
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblDSVersion
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(24)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.CboDSVersion
          .Visible = True
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .ForeColor = Color.Black

          .Items.Clear()
          JIndex = 0
          Do While (JIndex * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min) <= Device.DevicePara(ParaNames.DisplaySWVersion).Max
            If ((JIndex * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min) = 0) Then
              .Items.Add(PRFrmMain.DeviceLng(19))
            Else
              .Items.Add((JIndex * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).Convert & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
            End If
            JIndex = JIndex + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).VStep
        End With

        JY = JY + (JHeight + HX)

        '****************** Display Therapy ***************************
        With Frm.PnlDTherapy
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblDTherapy
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(25)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.CboDTherapy
          .Visible = True
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .ForeColor = Color.Black

          .Items.Clear()
          JIndex = 0
          Do While (JIndex * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min) <= Device.DevicePara(ParaNames.DisplayTherapy).Max
            If ((JIndex * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min) = 0) Then
              .Items.Add(PRFrmMain.DeviceLng(19))
            Else
              .Items.Add((JIndex * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).Convert & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
            End If
            JIndex = JIndex + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).VStep
        End With

        JY = JY + (JHeight + HX)

        '****************** EEPROM Storage ***************************
        With Frm.PnlMC
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblMC
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(26)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.CboMC
          .Visible = True
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .ForeColor = Color.Black

          .Items.Clear()
          JIndex = 0
          Do While (JIndex * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min) <= Device.DevicePara(ParaNames.EEPROMStorage).Max
            If ((JIndex * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min) = 0) Then
              .Items.Add(PRFrmMain.DeviceLng(19))
            Else
              .Items.Add((JIndex * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).Convert & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
            End If
            JIndex = JIndex + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).VStep
        End With

        ' LX switches to the right column, right-aligned with the same margin (489 in the
        ' example), and JY returns to the first row so both columns start level.
        LX = Frm.PnlInternal.Width - LX - JX
        JY = 0.054 * LStart

        '****************** Display Parameter ***************************
        With Frm.PnlPCancel
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.LblPCancel
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(27)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With Frm.CboPCancel
          .Visible = True
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .ForeColor = Color.Black

          .Items.Clear()
          JIndex = 0
          Do While (JIndex * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min) <= Device.DevicePara(ParaNames.DisplayParameter).Max
            If ((JIndex * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min) = 0) Then
              .Items.Add(PRFrmMain.DeviceLng(19))
            Else
              .Items.Add((JIndex * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).Convert & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
            End If
            JIndex = JIndex + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).VStep
        End With

        JY = JY + (JHeight + HX)

        '****************** IStandby *****************************
        With Frm.PnlIStandby
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblIStandby
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(4)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.TxtIStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

          .ForeColor = Color.Black

          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          ' Same LblTest measurement as the counter rows, so this text box is sized for about
          ' seven digits in the current font.
          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2
        End With

        With Frm.LblIStandbyValue
          .Visible = True

          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnIStandby
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With

        JY = JY + (JHeight + HX)

        '****************** IBlowerR ***************************

        With Frm.PnlIBlowerR
          .Width = JX
          .Height = JHeight
          .Left = LX
          .Top = JY
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With Frm.LblIBlowerR

          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(5)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.TxtIBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

          .ForeColor = Color.Black

          Frm.LblTest.AutoSize = True
          ' 0.xxx Format
          Frm.LblTest.Text = "9999999"

          .Width = Frm.LblTest.Width * 1.1
          .Height = Frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
          .Left = 0.5 * JX - .Width
          .Top = (JHeight - .Height) / 2
        End With
        With Frm.LblIBlowerRValue
          .Visible = True

          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

        End With

        With Frm.BtnIBlowerR
          .Visible = True
          .Height = JHeight * 0.8
          .Width = JX * 0.3
          .Left = 0.65 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = PRFrmMain.BackColor
          .Text = PRFrmMain.ServiceLng(44)

        End With

        JY = JY + (JHeight + HX)


        '****************** Serial Number ***************************

        With Frm.PnlSN
          .Left = LX
          .Top = JY
          .Width = JX
          .Height = JHeight
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.LblSN
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(29)
          .Left = 0.02 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.TxtSN
          .Visible = True
          .Width = JX * 0.2
          ' The serial text boxes copy the combo height so they line up with the combos in the
          ' left column.
          .Height = Frm.CboDIntro.Height
          .Left = 0.25 * JX
          .Top = (JHeight - .Height) / 2
          ' The serial number parameter is split in two: its first 16 characters go into the
          ' serial box and its last 16 into the controller box, each trimmed. Left and Right
          ' return the whole string when it is shorter, so a value of 16 characters or fewer shows
          ' in full in both boxes.
          .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
          .ForeColor = Color.Black

        End With
        With Frm.LblController
          .AutoSize = True
          .Text = PRFrmMain.ServiceLng(46)
          .Left = 0.52 * JX
          .Top = (JHeight - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

        End With

        With Frm.TxtController
          .Visible = True
          .Width = JX * 0.2
          .Height = Frm.CboDIntro.Height
          .Left = 0.75 * JX
          .Top = (JHeight - .Height) / 2

          .ForeColor = Color.Black
          .Text = Trim(Right(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
        End With

        '***************************************************
        With Frm.PnlInternal
          ' The height is taken from the left column's fourth row, which ends level with the right
          ' column's fourth row: 178 + 40 + 10 = 228 in the example.
          .Height = Frm.PnlMC.Height + Frm.PnlMC.Top + 2 * HX
        End With

        With Frm.PnlButtons
          .BorderStyle = BorderStyle.Fixed3D
          .Width = LWidth * 0.93
          .Height = LStart * 0.1
          ' The button bar starts 4% of the height below the internal panel.
          .Top = LStart * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
          .Left = LWidth * 0.04
          '---------------
          .Parent = Frm
        End With

        With Frm.BtnSend
          .Visible = True

        End With
        With Frm.BtnReset
          .Visible = True
        End With

        ' The update button is hidden in this mode, yet it is still given a caption and the slot
        ' at 52% below, which therefore appears empty.
        With Frm.BtnADU
          .Visible = False
        End With
        With Frm.BtnEndcheck
          .Visible = True
        End With


        With Frm.BtnSend
          .BackColor = PRFrmMain.BackColor
          .Height = Frm.PnlButtons.Height / 2
          .Width = Frm.PnlButtons.Width * 0.2
          .Text = PRFrmMain.ServiceLng(9)
          ' Four slots, each 20% of the bar width, start at 4%, 28%, 52% and 76%, so the gaps and
          ' both margins are all 4% and the last slot ends at 96%.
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

      ' The three main panels are made visible only after all their children have final geometry.
      Frm.PnlCounter.Visible = True
      Frm.PnlDTA.Visible = True
      Frm.PnlButtons.Visible = True

      ' Reached only when no step above threw, so a form with IsInitialized set has gone through a
      ' complete layout.
      Frm.IsInitialized = True

    Catch ex As Exception
      ' Errors are reported only when Debugvar is set. Otherwise they are swallowed, and the form
      ' keeps whatever partial layout was applied before the failure.
      If Debugvar = True Then
        ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString, "POINT")
      End If
    Finally
      ' Runs on both the success and failure paths, releasing the pen and string format created at
      ' the start of the method.
      MyPen.Dispose()
      TStringAlignment.Dispose()
    End Try


  End Function


End Class
