' Lays out every control of the times-and-counters form, sizing and placing each one as a fraction
' of the form's current width and height. Controls are filled from the device parameters in
' Device.DevicePara. Deklarationen.ServiceMode chooses the variant: mode 0 shows read-only labels,
' mode 1 adds delete buttons and service panels, and any other value swaps labels for editable
' text boxes and combo boxes. Placement runs top to bottom: the counter panel on the left, the
' date/time and alarm panels on the right, then mode-dependent service panels and a button bar. A
' running top offset carries each row's position to the next, and the form is flagged initialized
' only when the whole pass succeeds.
Imports System.Xml.Serialization

Imports common = ObdeRa.common

Partial Public Class FlexTREND1700
  Inherits Device


#Region "Routines of logical layer to change graphical objects"

  ''' <summary>
  ''' Reads the device parameters and the shared language tables on Deklarationen.PRFrmMain and
  ''' writes only to frm's controls. It is written to run again on the same form: combo boxes are
  ''' cleared before they are refilled and every Visible flag is set explicitly. Any exception stops
  ''' the layout part-way, and frm.IsInitialized then keeps its previous value.
  ''' </summary>
  Public Overridable Overloads Function DesignView(ByVal frm As FrmTimesCounters)
    ' lX and lY hold the form size. lW and lH are the width and height of one row panel. lHGrid is
    ' the vertical gap between rows, lLGrid is the left margin inside a group panel, and lT is the
    ' running top of the next row. Assigning a Double product to these Long variables rounds to
    ' the nearest whole number, so 4.8 becomes 5.
    Dim lX, lY, i, lW, lH, lT, lHGrid, lLGrid As Long, p As New Pen(Color.DarkGoldenrod)
    Dim strFormat As New System.Drawing.StringFormat
    Dim time As DateTime

    Try

      'Fontdefinitions for this menu
      strFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
      ' The font and brush are shared through Deklarationen. The old brush is disposed before a
      ' new one replaces it, so repeated layout passes do not leak GDI handles.
      Deklarationen.Fonts = Deklarationen.FontNormal
      If Deklarationen.Brush IsNot Nothing Then Deklarationen.Brush.Dispose()
      Deklarationen.Brush = New System.Drawing.SolidBrush(Color.Black)
      ' Every size and position below is a fraction of these two values. A form of 1000 x 800 is
      ' used for the worked numbers in the comments that follow.
      lX = frm.Width : lY = frm.Height

      frm.TxtBlowerD.Visible = False

      ' PnlCounter
      frm.PnlCounter.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
      ' With a 1000-pixel form the counter panel is 450 wide. In mode 2 it is 35% of the height
      ' (280 for an 800-pixel form), otherwise 40% (320), which leaves mode 2 more room below for
      ' its extra service panels.
      frm.PnlCounter.Width = lX * 0.45
      If Deklarationen.ServiceMode = 2 Then
        frm.PnlCounter.Height = lY * 0.35
      Else
        frm.PnlCounter.Height = lY * 0.4
      End If
      ' Top 24 and left 40 for a 1000 x 800 form. PnlDTA and PnlAlarm later reuse this top and the
      ' counter panel's bottom edge to line up with it.
      frm.PnlCounter.Top = lY * 0.03
      frm.PnlCounter.Left = lX * 0.04
      frm.PnlCounter.Parent = frm

      frm.LblCounter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
      frm.LblCounter.BackColor = Deklarationen.PRFrmMain.BackColor
      frm.LblCounter.AutoSize = True
      ' The group caption sits near the panel's top-left corner, using the same 0.0282/0.00675
      ' offsets as every other group heading in this method.
      frm.LblCounter.Text = Deklarationen.PRFrmMain.ServiceLng(0)
      frm.LblCounter.Left = 0.0282 * lX
      frm.LblCounter.Top = 0.00675 * lY

      ' Six equal rows fill the counter panel. Example with height 320 and width 450: lHGrid = 5,
      ' lLGrid = 9, lT = 43, lW = 432, lH = (320 - 35 - 43) / 6 = 40. The row tops are then 43,
      ' 88, 133, 178, 223 and 268, so the last row ends at 308, inside the 320-pixel panel.
      lHGrid = 0.015 * frm.PnlCounter.Height
      lLGrid = 0.02 * frm.PnlCounter.Width
      lT = 0.054 * lY
      lW = 0.96 * frm.PnlCounter.Width
      lH = (frm.PnlCounter.Height - 7 * lHGrid - lT) / 6

      ' First row. Each row panel shares left, width and height and differs only in Top, which is
      ' lT at the time it is placed.
      With frm.PnlFilterD
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      With frm.LblFilterD
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(1) & " (" & Deklarationen.PRFrmMain.ServiceLng(39) & ")"
        .Left = 0.02 * lW
        ' Centers the label vertically in the row. This works only because AutoSize and Text are
        ' set first, so .Height already reflects the text.
        .Top = (lH - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'FilterCycleD
      frm.CboFilterD.ForeColor = Color.Black
      ' Builds one entry per allowed step from Min to Max, showing value / Convert with an hour
      ' suffix. Example: Min 100, Max 500, VStep 100, Convert 100 gives the five entries 1 h to 5
      ' h.
      frm.CboFilterD.Items.Clear()
      i = 0
      Do While (i * (Device.DevicePara(ParaNames.FilterCycle).VStep) + Device.DevicePara(ParaNames.FilterCycle).Min) <= Device.DevicePara(ParaNames.FilterCycle).Max
        frm.CboFilterD.Items.Add(((i * (Device.DevicePara(ParaNames.FilterCycle).VStep) + Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).Convert) & " h")
        i = i + 1
      Loop
      ' Converts the stored value back to its list position. Continuing the example, Value 300
      ' gives (300 - 100) / 100 = 2, the third entry. A value whose index falls outside the list
      ' makes the SelectedIndex setter throw, which ends the layout in the Catch block.
      frm.CboFilterD.SelectedIndex = CInt((Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).VStep)

      'LblFilterDValue,CboFilterD
      If Deklarationen.ServiceMode = 0 Then
        ' Mode 0 shows the filter cycle as plain text. Every other mode shows the combo box
        ' instead, so exactly one of the two controls is visible.
        With frm.LblFilterDValue
          .Visible = True
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.FilterCycle).Value / Device.DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
          ' Right-aligns the value at 75% of the row width: the left edge is that point minus the
          ' label's own width, which AutoSize has already set from the text.
          .Left = 0.75 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        frm.CboFilterD.Visible = False
      Else
        frm.LblFilterDValue.Visible = False
        With frm.CboFilterD
          .Visible = True
          ' The combo box takes 30% of the row, starting at 65%, so it ends at 95% of lW. Its
          ' height is not set here, so Top centers it using its own default height.
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2

        End With
      End If

      ' Moves the running top down by one row plus one gap, for example from 43 to 88 with lH 40
      ' and lHGrid 5.
      lT = lT + lH + lHGrid

      'PnlBlowerD
      With frm.PnlBlowerD
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'BlowerCycleD
      frm.CboBlowerD.ForeColor = Color.Black
      frm.CboBlowerD.Items.Clear()
      i = 0
      ' Same fill-and-select pattern as the filter cycle list, applied to the BlowerCycle
      ' parameter.
      Do While (i * (Device.DevicePara(ParaNames.BlowerCycle).VStep) + Device.DevicePara(ParaNames.BlowerCycle).Min) <= Device.DevicePara(ParaNames.BlowerCycle).Max
        frm.CboBlowerD.Items.Add(((i * (Device.DevicePara(ParaNames.BlowerCycle).VStep) + Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).Convert) & " h")
        i = i + 1
      Loop
      frm.CboBlowerD.SelectedIndex = CInt((Device.DevicePara(ParaNames.BlowerCycle).Value - Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).VStep)

      'LblBlowerD,LblBlowerDS,LblBlowerDValue,CboBlowerD
      If Deklarationen.ServiceMode = 0 Then
        ' Mode 0 centers a single caption line, like the other rows.
        With frm.LblBlowerD
          .Visible = True
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(2) & " (" & Deklarationen.PRFrmMain.ServiceLng(40) & ")"
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        frm.LblBlowerDS.Visible = False
        With frm.LblBlowerDValue
          .Visible = True
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.BlowerCycle).Value / Device.DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"
          .Left = 0.75 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        frm.CboBlowerD.Visible = False
      Else
        ' Outside mode 0 the caption is pinned to the top of the row so that the second line,
        ' LblBlowerDS, can sit at half the row height below it.
        With frm.LblBlowerD
          .Visible = True
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(2) & " (" & Deklarationen.PRFrmMain.ServiceLng(40) & ")"
          .Left = 0.02 * lW
          .Top = 0
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.LblBlowerDS
          .Visible = True
          .AutoSize = True
          ' The second line shows the StandByCycle value divided by its Convert factor,
          ' concatenated without a format string, so the number prints with as many digits as the
          ' division produces.
          .Text = "(" & Deklarationen.PRFrmMain.ServiceLng(28) & " " & Device.DevicePara(ParaNames.StandByCycle).Value / Device.DevicePara(ParaNames.StandByCycle).Convert & " h)"
          .Left = 0.02 * lW
          .Top = lH / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        frm.LblBlowerDValue.Visible = False
        With frm.CboBlowerD
          .Visible = True
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2

        End With
      End If

      ' Third row: filter age.
      lT = lT + lH + lHGrid
      'PnlFilterAge
      With frm.PnlFilterAge
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'LblFilterAge
      With frm.LblFilterAge
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(3)
        .Left = 0.02 * lW
        .Top = (lH - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'BtnFADelete,TxtFilterAge,LblFltAgeValue
      If Deklarationen.ServiceMode = 2 Then
        ' Mode 2 makes the filter age editable. The text box holds the number and
        ' LblFilterAgeValue holds only the unit, so the two meet at the row's midpoint.
        With frm.TxtFilterAge
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
          ' LblTest acts as a measuring label. Filling it with seven digits gives the pixel width
          ' of the widest expected number in the current font, and the text box gets 10% more than
          ' that so the digits are not clipped.
          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"
          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          ' The edit box shows the number with one decimal and no unit, and its right edge is
          ' placed at the middle of the row.
          .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With
        With frm.LblFilterAgeValue
          .AutoSize = True
          .Text = " h"
          ' The unit label starts exactly where the text box ends, at 0.5 * lW.
          .Left = 0.5 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        ' The delete button is laid out identically in both filter-age branches: 80% of the row
        ' height, 30% of the width, starting at 65%.
        With frm.BtnFADelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With

      Else
        frm.TxtFilterAge.Visible = False
        With frm.LblFilterAgeValue
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
          ' Outside mode 2 the read-only value is right-aligned at 45% of the row. That keeps it
          ' clear of the delete button, which starts at 65%.
          .Left = 0.45 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        With frm.BtnFADelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With
      End If

      ' Fourth row: standby time.
      lT = lT + lH + lHGrid

      'PnlStandby
      With frm.PnlStandby
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'LblStandby
      With frm.LblStandby
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(4)
        .Left = 0.02 * lW
        .Top = (lH - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'BtnSBDelete,LblStandbyValue,TxtStandby
      If Deklarationen.ServiceMode = 0 Then
        ' Mode 0 shows only the right-aligned value at 75% of the row and hides both the edit box
        ' and the delete button.
        frm.TxtStandby.Visible = False
        With frm.LblStandbyValue
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
          .Left = 0.75 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        With frm.BtnSBDelete
          .Visible = False
        End With
      ElseIf Deklarationen.ServiceMode = 1 Then
        frm.TxtStandby.Visible = False

        ' Mode 1 keeps the value read-only but moves it to 45% to make room for the delete button.
        With frm.LblStandbyValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
          .Left = 0.45 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        With frm.BtnSBDelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With
      Else
        ' Any other mode uses the same edit-box-plus-unit arrangement as the mode 2 filter age
        ' row, again sized with LblTest.
        With frm.TxtStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"
          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With
        With frm.LblStandbyValue
          .Visible = True
          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        With frm.BtnSBDelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With
      End If

      ' Fifth row: blower run time, with the same three-way mode split as the standby row.
      lT = lT + lH + lHGrid

      'PnlBlowerR
      With frm.PnlBlowerR
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'LblBlowerR
      With frm.LblBlowerR
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(5)
        .Left = 0.02 * lW
        .Top = (lH - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'BtnBRDelete,TxtBlowerR,LblBlowerRValue
      If Deklarationen.ServiceMode = 0 Then
        ' Mode 0: read-only blower time and no delete button.
        frm.TxtBlowerR.Visible = False
        With frm.LblBlowerRValue
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
          .Left = 0.75 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        With frm.BtnBlowerRDelete
          .Visible = False
        End With
      ElseIf Deklarationen.ServiceMode = 1 Then
        ' Mode 1: read-only value at 45% and a visible delete button.
        frm.TxtBlowerR.Visible = False

        With frm.LblBlowerRValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
          .Left = 0.45 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        With frm.BtnBlowerRDelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With
      Else
        ' Other modes: editable blower time with a separate unit label and a delete button.
        With frm.TxtBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"
          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With
        With frm.LblBlowerRValue
          .Visible = True
          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        With frm.BtnBlowerRDelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With
      End If

      ' Sixth and last row of the counter panel: therapy time, using the same three-way split
      ' again.
      lT = lT + lH + lHGrid

      'PnlTherapy
      With frm.PnlTherapy
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'LblTherapy
      With frm.LblTherapy
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(6)
        .Left = 0.02 * lW
        .Top = (lH - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'BtnTDelete,TxtTherapy,LblTherapyValue
      If Deklarationen.ServiceMode = 0 Then
        ' Mode 0: read-only therapy time and no delete button.
        frm.TxtTherapy.Visible = False
        With frm.LblTherapyValue
          .AutoSize = True
          .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
          .Left = 0.75 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        With frm.BtnTherapyDelete
          .Visible = False
        End With
      ElseIf Deklarationen.ServiceMode = 1 Then
        ' Mode 1: read-only value beside a delete button.
        frm.TxtTherapy.Visible = False

        With frm.LblTherapyValue
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
          .Left = 0.45 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        With frm.BtnTherapyDelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With
      Else
        ' Other modes: editable therapy time measured with LblTest.
        With frm.TxtTherapy
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"

          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With
        With frm.LblTherapyValue
          .Visible = True
          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        With frm.BtnTherapyDelete
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With
      End If

      'First submenu of the Main-menu

      'PnlDTA
      With frm.PnlDTA
        ' The date/time panel has the counter panel's width and top but sits at 52% of the form
        ' width.
        .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        .Width = lX * 0.45
        ' Sized to hold two rows: the counter height minus four rows and five gaps. Example: 320 -
        ' 4*40 - 5*5 = 135, which fits rows at 43 and 88 ending at 128.
        .Height = frm.PnlCounter.Height - 4 * lH - 5 * lHGrid
        .Top = lY * 0.03
        .Left = lX * 0.52
        .Parent = frm
      End With

      'LblDTA
      With frm.LblDTA
        .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
        .BackColor = Deklarationen.PRFrmMain.BackColor
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(32)
        .Left = 0.0282 * lX
        .Top = 0.00675 * lY
      End With

      'LHeight and HWidth
      lHGrid = 0.015 * frm.PnlCounter.Height
      ' The margin and row width are recomputed from PnlDTA's width. lH is deliberately left
      ' unchanged, so these rows match the counter rows in height.
      lLGrid = 0.02 * frm.PnlDTA.Width
      lT = 0.054 * lY
      lW = 0.96 * frm.PnlDTA.Width

      'PnlDate
      With frm.PnlDate
        ' lT is back at 0.054 * lY here, so this is the first row inside PnlDTA.
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        .Visible = True
      End With

      With frm.LblDate
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.NightLng(2)
        .Left = 0.02 * lW
        .Top = (lH - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'm_DatePicker
      With frm.m_DatePicker
        ' The date picker and the time picker below are each 20% of the row wide, at 25% and 75%.
        ' They share the row with two captions at 2% and 52%.
        .Width = 0.2 * lW
        .Left = 0.25 * lW
        .Top = (lH - .Height) / 2
      End With

      'LblTime
      With frm.LblTime
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(49)
        .Left = 0.52 * lW
        .Top = (lH - .Height) / 2
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      'm_TimePicker
      With frm.m_TimePicker
        ' The time picker copies the date picker's width, so any change to the date picker's width
        ' carries over.
        .Width = frm.m_DatePicker.Width
        .Left = 0.75 * lW
        .Top = (lH - .Height) / 2
      End With

      ' Second row of PnlDTA.
      lT = lT + lH + lHGrid

      'PnlTime
      With frm.PnlTime
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        ' This row uses the background colour instead of the panel colour, so it does not look
        ' like a field row. It holds only the button below.
        .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)

      End With

      'BtnSendPCTime
      'Date and Time are sended by the PC in this button
      With frm.BtnSendPCTime
        ' The button fills the right half of the row, from 0.5 * lW to lW.
        .Text = Deklarationen.PRFrmMain.ServiceLng(50)
        .Height = lH * 0.8
        .Width = lW * 0.5
        .Left = lW * 0.5
        .Top = (lH - .Height) / 2
        .BackColor = Deklarationen.PRFrmMain.BackColor

      End With

      'PnlAlarm
      'Alarm ,LblAlarm, LblAlarmActivate
      With frm.PnlAlarm
        ' The alarm panel is four rows and four gaps shorter than the counter panel, for example
        ' 320 - 160 - 20 = 140.
        .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        .Width = lX * 0.45
        .Height = frm.PnlCounter.Height - 4 * lH - 4 * lHGrid
        ' Bottom-aligns the alarm panel with the counter panel. Example: 24 + 320 - 140 = 204,
        ' which leaves a gap below PnlDTA, whose bottom is at 159.
        .Top = frm.PnlCounter.Top + frm.PnlCounter.Height - .Height
        .Left = lX * 0.52
        .Parent = frm
        .Visible = True
      End With

      'LblAlarm
      With frm.LblAlarm
        .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
        .BackColor = Deklarationen.PRFrmMain.BackColor
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(48)
        .Left = 0.0282 * lX
        .Top = 0.00675 * lY
      End With
      ' Recomputed from PnlDTA's width, which equals PnlAlarm's width, so the alarm rows line up
      ' with the date/time rows.
      lHGrid = 0.015 * frm.PnlCounter.Height
      lLGrid = 0.02 * frm.PnlDTA.Width
      lT = 0.054 * lY
      lW = 0.96 * frm.PnlDTA.Width

      'PnlActiveAlarm, ChkActAlarm
      With frm.PnlActiveAlarm
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
      End With

      With frm.ChkActiveAlarm
        Dim s As String
        ' Looks up entry 34 of the service language table through the resource helper, passing a
        ' fallback text for the caption.
        s = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ServiceLng, 34, "Activate Alarm Clock")
        .Text = s
        .Left = 0.02 * lW
        .Top = (lH - .Height) / 2
        .Width = 0.8 * lW
        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        .ForeColor = Color.Black
        ' Any non-zero AlarmClockState counts as active. The check state must be set here, before
        ' the controls below, because their colours and Enabled flags are read from it.
        If Device.DevicePara(ParaNames.AlarmClockState).Value = 0 Then
          .Checked = False
        Else
          .Checked = True
        End If

      End With

      'PnlAlarmst, LblAlarmDate,LblAlarmTime,datetimepicker
      lT = lT + lH + lHGrid

      'PnlAlarmPara
      With frm.PnlAlarmPara
        .Left = lLGrid
        .Top = lT
        .Width = lW
        .Height = lH

        ' An inactive alarm greys the row out by giving it the plain background colour. The
        ' caption and slumber labels below follow the same rule so they blend with the row.
        If frm.ChkActiveAlarm.Checked = True Then
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If

      End With

      'LblAlarmTime
      With frm.LblAlarmTime
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(49)
        .Left = 0.02 * lW
        .Top = (lH - .Height) / 2
        If frm.ChkActiveAlarm.Checked = True Then
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
      End With

      'DTPAlarm shows the hour and minute of the device alarm clock, with 1999 years added to the date
      With frm.DTPAlarm

        .Width = lW * 0.2
        .Left = 0.25 * lW
        .Top = (lH - .Height) / 2
        .ForeColor = Color.Black

        i = 0
        ' TimeSerial builds a value on the first day of year 1 that carries only the alarm hour
        ' and minute.
        time = TimeSerial(Device.DevicePara(ParaNames.AlarmClockHour).Value, Device.DevicePara(ParaNames.AlarmClockMinute).Value, 0)
        ' Moving the value forward by 1999 years keeps the hour and minute unchanged and brings
        ' the date above the DateTimePicker's minimum allowed date, which a year-1 value would
        ' violate.
        time = DateAdd(DateInterval.Year, 1999, time)

        .Value = time
        ' The alarm time and slumber controls can be edited only while the alarm checkbox is
        ' ticked.
        If frm.ChkActiveAlarm.Checked = True Then
          .Enabled = True
        Else
          .Enabled = False
        End If

      End With

      'LblSlumber
      With frm.LblSlumber
        .AutoSize = True
        .Text = Deklarationen.PRFrmMain.ServiceLng(37)
        .Left = 0.52 * lW
        .Top = (lH - .Height) / 2
        If frm.ChkActiveAlarm.Checked = True Then
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        Else
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
        End If
      End With


      'CboSlumber
      With frm.CboSlumber
        .Width = lW * 0.2
        .Left = 0.75 * lW
        .Top = (lH - .Height) / 2
        .ForeColor = Color.Black
        .Items.Clear()
        i = 0
        ' Like the hour lists, but a step value of 0 shows the text at DeviceLng index 19 instead
        ' of a number. Other values are shown undivided, followed by the parameter's Unit rather
        ' than an hour suffix.
        Do While (i * (Device.DevicePara(ParaNames.AlarmClockSlumber).VStep) + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) <= Device.DevicePara(ParaNames.AlarmClockSlumber).Max
          If (i * (Device.DevicePara(ParaNames.AlarmClockSlumber).VStep) + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
            .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
          Else
            .Items.Add(((i * (Device.DevicePara(ParaNames.AlarmClockSlumber).VStep) + Device.DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit))
          End If
          i = i + 1
        Loop
        ' The index is computed the same way as the other lists: (Value - Min) / VStep.
        .SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) / Device.DevicePara(ParaNames.AlarmClockSlumber).VStep

        If frm.ChkActiveAlarm.Checked = True Then
          .Enabled = True
        Else
          .Enabled = False
        End If

      End With

      ' Mode 0 hides the service counter, internal, serial and menu panels and places the button
      ' bar directly below the counter panel.
      If Deklarationen.ServiceMode = 0 Then
        frm.PnlSCounter.Visible = False
        frm.PnlInternal.Visible = False
        frm.PnlSNSerivce.Visible = False
        frm.PnlMenu.Visible = False


        With frm.PnlButtons
          .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
          .Width = lX * 0.93
          .Height = lY * 0.1
          ' The bar starts 0.03 * lY below the counter panel's bottom. Example: 24 + 320 + 24 =
          ' 368.
          .Top = lY * 0.03 + frm.PnlCounter.Top + frm.PnlCounter.Height
          .Left = lX * 0.04
          .Parent = frm

        End With

        frm.BtnSend.Visible = True
        frm.BtnReset.Visible = True

        frm.BtnADU.Visible = False
        frm.BtnEndcheck.Visible = False

        'BtnSEND,BtnReset,BtnADU,BtnEndcheck
        With frm.BtnSend
          .BackColor = Deklarationen.PRFrmMain.BackColor
          ' In mode 0 the two visible buttons are each half the bar's height and a fifth of its
          ' width, at 20% and 60%, which spreads them evenly.
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(9)

          .Text = Deklarationen.PRFrmMain.ServiceLng(33)

          .Left = 0.2 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2

        End With

        With frm.BtnReset
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(7)
          .Left = 0.6 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2

        End With

      ElseIf Deklarationen.ServiceMode = 1 Then

        ' Mode 1 shows the service counter, internal, serial and menu panels and stacks them below
        ' the counter panel.
        frm.PnlSCounter.Visible = True
        frm.PnlInternal.Visible = True
        frm.PnlSNSerivce.Visible = True
        frm.PnlMenu.Visible = True

        ' Row height is taken from PnlFilterD, which was sized above, so the service rows match
        ' the counter rows exactly.
        lHGrid = 0.015 * frm.PnlCounter.Height
        lLGrid = 0.02 * frm.PnlCounter.Width
        lH = frm.PnlFilterD.Height
        lW = 0.96 * frm.PnlCounter.Width
        lT = 0.054 * lY

        'Panel SCounter, LblSCounter
        With frm.PnlSCounter
          .BorderStyle = BorderStyle.Fixed3D
          .Width = lX * 0.93
          ' A provisional height: it is recalculated once the row inside has been placed.
          .Height = lT + lH + lHGrid 'bottom
          ' Mode 1 leaves 0.03 * lY between the counter panel and this panel; the last branch uses
          ' 0.04.
          .Top = lY * 0.03 + frm.PnlCounter.Top + frm.PnlCounter.Height  'top
          .Left = lX * 0.04
          .Parent = frm
        End With

        With frm.LblSCounter
          .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(45)
          .Left = 0.0282 * lX
          .Top = 0.00675 * lY
        End With

        'PnlSStandby, LblSStandby,LblSStandbyValue,TxtSStandby
        With frm.PnlSStandby
          .Left = lLGrid
          .Top = lT
          .Height = lH
          ' The service counter panel holds two short panels side by side, each 30% of its width:
          ' standby at the left margin and blower at 40%.
          .Width = frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblSStandby
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(4)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        'Service only Value, not change

        With frm.LblSStandbyValue
          .AutoSize = True
          .Visible = True
          ' Mode 1 shows the standby service time read-only, with one decimal and an hour suffix,
          ' and hides its edit box.
          .Text = Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
          .Left = 0.45 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        frm.TxtSStandby.Visible = False

        'PnlSBlowerR

        With frm.PnlSBlowerR
          ' Placed 40% of the panel width to the right of the standby panel's left edge.
          .Left = lLGrid + (frm.PnlSCounter.Width * 0.4)
          .Top = lT
          .Height = lH
          .Width = frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblSBlowerR
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(5)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        'Service only Value, not change

        With frm.LblSBlowerRValue
          .AutoSize = True
          .Visible = True
          ' The blower service time is also read-only in mode 1.
          .Text = Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
          .Left = 0.45 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        frm.TxtSBlowerR.Visible = False

        'BtnSCDelete
        With frm.BtnSCDelete
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
          .Height = lH * 0.8
          .Width = frm.PnlSCounter.Width * 0.15
          ' The button sits one tenth of the panel width to the right of PnlSBlowerR. With a
          ' 930-pixel panel that is 9 + 372 + 279 + 93 = 753, and its width of 139.5 rounds to 140
          ' pixels.
          .Left = frm.PnlSBlowerR.Left + frm.PnlSBlowerR.Width + (frm.PnlSCounter.Width * 0.1)
          ' lT is added because the button is positioned in the same coordinates as the two row
          ' panels, not inside one of them.
          .Top = lT + (lH - .Height) / 2  'top
          .BackColor = Deklarationen.PRFrmMain.BackColor
        End With


        'New Panel Internal
        frm.PnlSCounter.Height = lHGrid * 2 + frm.PnlSStandby.Top + frm.PnlSStandby.Height
        ' The service counter panel has just been shrunk to wrap its row, for example 2*5 + 43 +
        ' 40 = 93. The next panel starts 0.03 * lY below it.
        lT = frm.PnlSCounter.Height + frm.PnlSCounter.Top + 0.03 * lY

        lHGrid = 0.015 * frm.PnlCounter.Height
        lLGrid = 0.02 * frm.PnlCounter.Width
        lH = frm.PnlFilterD.Height
        lW = 0.96 * frm.PnlCounter.Width

        'PnlInternal,LblInternal
        With frm.PnlInternal
          ' PnlInternal gets its width and position here, and its height at the end of this
          ' branch, once its rows are placed.
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Width = 0.93 * lX
          .Left = 0.04 * lX
          .Top = lT
          .BorderStyle = BorderStyle.Fixed3D
          .Parent = frm
        End With

        With frm.LblInternal
          .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(22)
          .Left = 0.0282 * lX
          .Top = 0.00675 * lY
        End With

        ' PnlDIntro, PnlDSVersion, PnlDTherapy,PnlMC, PnlPcancel and the concerning Labels are invisible in the service mode
        frm.PnlDIntro.Visible = False
        ' In mode 1 the internal panel shows two read-only counters. All of the other internal
        ' rows are hidden.
        frm.PnlDSVersion.Visible = False
        frm.PnlDTherapy.Visible = False
        frm.PnlMC.Visible = False
        frm.PnlPCancel.Visible = False
        frm.PnlIStandbyD.Visible = False
        frm.PnlSN.Visible = False

        ' These two stay visible in mode 1 and are repositioned side by side below.
        frm.PnlIStandby.Visible = True
        frm.PnlIBlowerR.Visible = True

        'PnlIStandby, LblIStandby, LblIStandbyValue,TxtIStandby, BtnIStandby
        lT = 0.054 * lY
        ' Left column of PnlInternal, at the standard top of a group's first row.
        With frm.PnlIStandby
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblIStandby
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(4)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        'service only value, not change, only show
        With frm.LblIStandbyValue
          ' Shows StandByRealTime right-aligned at 75%. The edit box and button for it are hidden
          ' in mode 1.
          .AutoSize = True
          .Visible = True
          .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
          .Left = 0.75 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        frm.TxtIStandby.Visible = False
        frm.BtnIStandby.Visible = False


        'PnlIBlowerR, LblIBlowerR, LblIBlowerRValue,TxtIBlowerR, BtnIBlowerR

        With frm.PnlIBlowerR
          .Width = lW
          .Height = lH
          ' Right-aligns the blower panel inside PnlInternal with the same margin as the left
          ' side. Example: 930 - 9 - 432 = 489.
          .Left = frm.PnlInternal.Width - lLGrid - lW
          .Top = lT
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblIBlowerR
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(5)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        'service only value, not change, only show
        With frm.LblIBlowerRValue
          .AutoSize = True
          .Visible = True
          ' Shows BlowerRealTime read-only. Its edit box and button are hidden in mode 1.
          .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
          .Left = 0.75 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With
        frm.TxtIBlowerR.Visible = False
        frm.BtnIBlowerR.Visible = False

        ' Wraps the single row of the internal panel with two gaps of padding below it.
        frm.PnlInternal.Height = frm.PnlIBlowerR.Height + frm.PnlIBlowerR.Top + 2 * lHGrid

        'NewlayoutMenuPanel
        lT = frm.PnlInternal.Height + frm.PnlInternal.Top + 0.03 * lY
        ' Hands the form size, the next free top and the row size to the form's own layout
        ' routines for the menu and serial panels.
        frm.layoutMenuActive(lX, lY, lT, lW, lH)

        'New layoutSerialPanel
        frm.layoutSerialPanel(lX, lY, lT, lW, lH)


        ' The button bar is placed below PnlMenu, so PnlMenu's Top and Height must already be
        ' final at this point.
        lT = frm.PnlMenu.Height + frm.PnlMenu.Top + 0.03 * lY
        'PnlButtons, BtnSend, BtnReset, BtnADU, BtnEndcheck
        With frm.PnlButtons
          .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
          .Width = lX * 0.93
          .Height = lY * 0.1
          .Top = lT
          .Left = lX * 0.04
          .Parent = frm

        End With

        frm.BtnSend.Visible = True
        frm.BtnReset.Visible = True

        frm.BtnADU.Visible = False
        frm.BtnEndcheck.Visible = False

        'BtnSEND,BtnReset,BtnADU,BtnEndcheck
        With frm.BtnSend
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(9)
          ' In mode 1 the send, reset and ADU buttons are laid out at 10%, 40% and 70%. BtnADU is
          ' laid out, but its Visible flag is set to False above.
          .Left = 0.1 * frm.PnlButtons.Width

          .Top = (frm.PnlButtons.Height - .Height) / 2

        End With
        With frm.BtnReset
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(7)
          .Left = 0.4 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2

        End With
        With frm.BtnADU
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(10)
          .Left = 0.7 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2

        End With


      Else
        ' The last branch, for any mode other than 0 and 1, shows the service counter and internal
        ' panels with editable fields, and hides the serial and menu panels.
        frm.PnlSCounter.Visible = True
        frm.PnlInternal.Visible = True
        frm.PnlSNSerivce.Visible = False
        frm.PnlMenu.Visible = False


        lHGrid = 0.015 * frm.PnlCounter.Height
        lLGrid = 0.02 * frm.PnlCounter.Width
        lH = frm.PnlFilterD.Height
        lW = 0.96 * frm.PnlCounter.Width
        lT = 0.054 * lY

        With frm.PnlSCounter
          .BorderStyle = BorderStyle.Fixed3D
          .Width = lX * 0.93
          .Height = lT + lH + lHGrid 'bottom
          ' This branch leaves 0.04 * lY between panels instead of 0.03.
          .Top = lY * 0.04 + frm.PnlCounter.Top + frm.PnlCounter.Height  'top
          .Left = lX * 0.04
          .Parent = frm
        End With

        With frm.LblSCounter
          .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(45)
          .Left = 0.0282 * lX
          .Top = 0.00675 * lY
        End With

        With frm.PnlSStandby
          .Left = lLGrid
          .Top = lT
          .Height = lH
          .Width = frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblSStandby
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(4)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblSStandbyValue
          .AutoSize = True
          .Visible = True
          ' Here the value labels carry only the unit. The numbers go into the text boxes that
          ' follow, right-aligned at the middle of each short panel.
          .Text = " h"
          .Left = 0.55 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        With frm.TxtSStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"
          ' Measured with LblTest like the other edit boxes, and filled from StandByServiceTime
          ' with one decimal.
          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With


        With frm.PnlSBlowerR
          .Left = lLGrid + (frm.PnlSCounter.Width * 0.4)
          .Top = lT
          .Height = lH
          .Width = frm.PnlSCounter.Width * 0.3
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblSBlowerR
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(5)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblSBlowerRValue
          .AutoSize = True
          .Visible = True
          .Text = " h"
          .Left = 0.55 * lW - .Width
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.TxtSBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"
          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          ' The blower service time can be edited in this mode and uses the same measuring rule.
          .Text = Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With
        With frm.BtnSCDelete
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
          .Height = lH * 0.8
          .Width = frm.PnlSCounter.Width * 0.15
          .Left = frm.PnlSBlowerR.Left + frm.PnlSBlowerR.Width + (frm.PnlSCounter.Width * 0.1)
          .Top = lT + (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor

        End With


        'PnlInternal,LblInternal
        frm.PnlSCounter.Height = lHGrid * 2 + frm.PnlSStandby.Top + frm.PnlSStandby.Height
        ' Shrinks the service counter panel to wrap its row, then moves the next top down by 0.04
        ' * lY.
        lT = frm.PnlSCounter.Height + frm.PnlSCounter.Top + 0.04 * lY

        lHGrid = 0.015 * frm.PnlCounter.Height
        lLGrid = 0.02 * frm.PnlCounter.Width
        lH = frm.PnlFilterD.Height
        lW = 0.96 * frm.PnlCounter.Width

        'PnlInternal,LblInternal
        With frm.PnlInternal
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Width = 0.93 * lX
          .Left = 0.04 * lX
          .Top = lT
          .BorderStyle = BorderStyle.Fixed3D
          .Parent = frm
        End With

        With frm.LblInternal
          .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .AutoSize = True
          ' This branch captions the internal panel with entry 21 of the language table; mode 1
          ' uses entry 22.
          .Text = Deklarationen.PRFrmMain.ServiceLng(21)
          .Left = 0.0282 * lX
          .Top = 0.00675 * lY
        End With

        'Visible:
        frm.PnlDIntro.Visible = True
        ' Every internal row is shown in this mode. Rows hidden by an earlier mode 1 pass become
        ' visible again here.
        frm.PnlDSVersion.Visible = True
        frm.PnlDTherapy.Visible = True
        frm.PnlMC.Visible = True
        frm.PnlPCancel.Visible = True
        frm.PnlIStandbyD.Visible = True
        frm.PnlSN.Visible = True
        frm.PnlIStandby.Visible = True
        frm.PnlIBlowerR.Visible = True

        'PnlDIntro,LblDIntro,CboDIntro
        lT = 0.054 * lY
        ' Left column, first of four rows: DIntro, DSVersion, DTherapy and MC, each lH + lHGrid
        ' below the one before.
        With frm.PnlDIntro
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.LblDIntro
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(23)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.CboDIntro
          .Visible = True
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .ForeColor = Color.Black
          .Items.Clear()

          i = 0
          ' A step value of 0 shows the text at DeviceLng index 19. Other values are divided by
          ' Convert and followed by the parameter's Unit.
          Do While (i * (Device.DevicePara(ParaNames.DisplayIntro).VStep) + Device.DevicePara(ParaNames.DisplayIntro).Min) <= Device.DevicePara(ParaNames.DisplayIntro).Max
            If (i * (Device.DevicePara(ParaNames.DisplayIntro).VStep) + Device.DevicePara(ParaNames.DisplayIntro).Min) = 0 Then
              .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * (Device.DevicePara(ParaNames.DisplayIntro).VStep) + Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).Convert) & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) / Device.DevicePara(ParaNames.DisplayIntro).VStep
        End With

        'PnlDSversion,LblDSversion,CboDSVersion
        lT = lT + (lH + lHGrid)
        With frm.PnlDSVersion
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.LblDSVersion
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(24)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.CboDSVersion
          .Visible = True
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .ForeColor = Color.Black
          .Items.Clear()

          i = 0
          ' Same list-building rule, applied to the DisplaySWVersion parameter.
          Do While (i * (Device.DevicePara(ParaNames.DisplaySWVersion).VStep) + Device.DevicePara(ParaNames.DisplaySWVersion).Min) <= Device.DevicePara(ParaNames.DisplaySWVersion).Max
            If (i * (Device.DevicePara(ParaNames.DisplaySWVersion).VStep) + Device.DevicePara(ParaNames.DisplaySWVersion).Min) = 0 Then
              .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * (Device.DevicePara(ParaNames.DisplaySWVersion).VStep) + Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).Convert) & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) / Device.DevicePara(ParaNames.DisplaySWVersion).VStep
        End With

        'PnlDTherapy,LblDTherapy,CboDTherapy
        lT = lT + (lH + lHGrid)
        With frm.PnlDTherapy
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH

          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.LblDTherapy
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(25)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.CboDTherapy
          .Visible = True
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .ForeColor = Color.Black
          .Items.Clear()

          i = 0
          ' Same list-building rule for DisplayTherapy. The selection is again computed as (Value
          ' - Min) / VStep.
          Do While (i * (Device.DevicePara(ParaNames.DisplayTherapy).VStep) + Device.DevicePara(ParaNames.DisplayTherapy).Min) <= Device.DevicePara(ParaNames.DisplayTherapy).Max
            If (i * (Device.DevicePara(ParaNames.DisplayTherapy).VStep) + Device.DevicePara(ParaNames.DisplayTherapy).Min) = 0 Then
              .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * (Device.DevicePara(ParaNames.DisplayTherapy).VStep) + Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).Convert) & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) / Device.DevicePara(ParaNames.DisplayTherapy).VStep
        End With

        'PnLMC,LblMC and CboMc
        lT = lT + (lH + lHGrid)
        With frm.PnlMC
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.LblMC
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(26)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.CboMC
          .Visible = True
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .ForeColor = Color.Black
          .Items.Clear()


          i = 0
          ' Same list-building rule for EEPROMStorage.
          Do While (i * (Device.DevicePara(ParaNames.EEPROMStorage).VStep) + Device.DevicePara(ParaNames.EEPROMStorage).Min) <= Device.DevicePara(ParaNames.EEPROMStorage).Max
            If (i * (Device.DevicePara(ParaNames.EEPROMStorage).VStep) + Device.DevicePara(ParaNames.EEPROMStorage).Min) = 0 Then
              .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * (Device.DevicePara(ParaNames.EEPROMStorage).VStep) + Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).Convert) & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
            End If
            i = i + 1
          Loop

          .SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) / Device.DevicePara(ParaNames.EEPROMStorage).VStep
        End With

        'PnlPCancel,LblPCancel,CboPCancel
        'NewPosition
        lLGrid = frm.PnlInternal.Width - lLGrid - lW
        lT = 0.054 * lY - lHGrid - lH

        ' lLGrid was just reused as the right column's left edge: the panel width minus the margin
        ' minus lW. The column's right margin therefore equals the left column's left margin.
        ' Every right-column row below uses this value.
        With frm.PnlPCancel
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.LblPCancel
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(27)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.CboPCancel
          .Visible = True
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .ForeColor = Color.Black
          .Items.Clear()
          i = 0
          ' Fills the DisplayParameter list with the same zero-entry rule as the other internal
          ' lists.
          Do While (i * (Device.DevicePara(ParaNames.DisplayParameter).VStep) + Device.DevicePara(ParaNames.DisplayParameter).Min) <= Device.DevicePara(ParaNames.DisplayParameter).Max
            If (i * (Device.DevicePara(ParaNames.DisplayParameter).VStep) + Device.DevicePara(ParaNames.DisplayParameter).Min) = 0 Then
              .Items.Add(Deklarationen.PRFrmMain.DeviceLng(19))
            Else
              .Items.Add(((i * (Device.DevicePara(ParaNames.DisplayParameter).VStep) + Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).Convert) & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
            End If
            i = i + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) / Device.DevicePara(ParaNames.DisplayParameter).VStep
        End With

        'PnlIStandbyD,LblIStandbyD,CBoIStandbyD
        lT = lT + (lH + lHGrid)
        With frm.PnlIStandbyD
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblIStandbyD
          .AutoSize = True
          ' The caption combines two language entries, the second in parentheses, in the same form
          ' as the filter and blower cycle captions.
          .Text = Deklarationen.PRFrmMain.ServiceLng(28) & " (" & Deklarationen.PRFrmMain.ServiceLng(40) & ")"
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.CboIStandbyD
          .Visible = True
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .ForeColor = Color.Black
          .Items.Clear()
          i = 0
          ' Unlike the other internal lists, no entry here is replaced by a text. Every step is
          ' shown as value / Convert followed by the Unit.
          Do While (i * (Device.DevicePara(ParaNames.StandByCycle).VStep) + Device.DevicePara(ParaNames.StandByCycle).Min) <= Device.DevicePara(ParaNames.StandByCycle).Max
            .Items.Add(((i * (Device.DevicePara(ParaNames.StandByCycle).VStep) + Device.DevicePara(ParaNames.StandByCycle).Min) / Device.DevicePara(ParaNames.StandByCycle).Convert) & " " & Device.DevicePara(ParaNames.StandByCycle).Unit)
            i = i + 1
          Loop
          .SelectedIndex = (Device.DevicePara(ParaNames.StandByCycle).Value - Device.DevicePara(ParaNames.StandByCycle).Min) / Device.DevicePara(ParaNames.StandByCycle).VStep
        End With

        'PnlIStandby,LblSIStandby, TxtIStandby, LblIStandbyValue, BtnIStandby
        lT = lT + (lH + lHGrid)
        With frm.PnlIStandby
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblIStandby
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(4)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        ' The standby real time can be edited in this mode. It uses the same text-box, unit-label
        ' and delete-button arrangement as the counter rows.
        With frm.TxtIStandby
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"

          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With
        With frm.LblIStandbyValue
          .Visible = True
          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        With frm.BtnIStandby

          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With

        'PnlIBlowerR,LblIBlowerR,TxtIBlowerR,LblIBlowerRValue, BtnIBlowerR
        lT = lT + (lH + lHGrid)
        ' The blower real time row moves to the right column. Mode 1 places it from the panel's
        ' right edge, and here it uses the shared right-column lLGrid instead.
        With frm.PnlIBlowerR
          .Width = lW
          .Height = lH
          .Left = lLGrid
          .Top = lT
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.LblIBlowerR
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(5)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With

        With frm.TxtIBlowerR
          .Visible = True
          .BorderStyle = BorderStyle.None
          .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black

          frm.LblTest.AutoSize = True
          frm.LblTest.Text = "9999999"
          .Width = frm.LblTest.Width * 1.1
          .Height = frm.LblTest.Height
          .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
          .Left = 0.5 * lW - .Width
          .Top = (lH - .Height) / 2
        End With
        With frm.LblIBlowerRValue
          .Visible = True
          .AutoSize = True
          .Text = " h"
          .Left = 0.5 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
          .ForeColor = Color.Black
        End With

        'BtnIBlowerR
        With frm.BtnIBlowerR
          .Visible = True
          .Height = lH * 0.8
          .Width = lW * 0.3
          .Left = 0.65 * lW
          .Top = (lH - .Height) / 2
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Text = Deklarationen.PRFrmMain.ServiceLng(44)
        End With

        'PnlSN,LblSN,TxtSN
        lT = lT + (lH + lHGrid)

        With frm.PnlSN
          .Left = lLGrid
          .Top = lT
          .Width = lW
          .Height = lH
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.LblSN
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(29)
          .Left = 0.02 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.TxtSN
          .Visible = True
          .Width = lW * 0.2
          .Height = frm.CboDIntro.Height
          .Left = 0.25 * lW
          .Top = (lH - .Height) / 2
          ' Shows the first 16 characters of the serial number parameter, trimmed. The height is
          ' taken from CboDIntro so the text box matches the combo boxes in the other rows.
          .Text = Trim(Microsoft.VisualBasic.Left((CStr(DevicePara(ParaNames.SerialNumber).Value)), 16))
          .ForeColor = Color.Black
        End With
        With frm.LblController
          .AutoSize = True
          .Text = Deklarationen.PRFrmMain.ServiceLng(46)
          .Left = 0.52 * lW
          .Top = (lH - .Height) / 2
          .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
        End With
        With frm.TxtController
          .Visible = True
          .Width = lW * 0.2
          .Height = frm.CboDIntro.Height
          .Left = 0.75 * lW
          .Top = (lH - .Height) / 2
          .ForeColor = Color.Black
          ' Shows the last 16 characters of the same value. With 32 or more characters the two
          ' boxes show separate halves; with fewer they overlap.
          .Text = Trim(Microsoft.VisualBasic.Right((CStr(DevicePara(ParaNames.SerialNumber).Value)), 16))
        End With

        'PnlInternal,LblInternal
        frm.PnlInternal.Height = frm.PnlMC.Height + frm.PnlMC.Top + 2 * lHGrid

        'PnlButtons, BtnSend, BtnReset, BtnADU, BtnEndcheck
        With frm.PnlButtons
          ' PnlInternal's height was just set from the bottom of PnlMC plus two gaps, so the bar
          ' lands 0.04 * lY below the internal panel.
          .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
          .Width = lX * 0.93
          .Height = lY * 0.1
          .Top = lY * 0.04 + frm.PnlInternal.Top + frm.PnlInternal.Height
          .Left = lX * 0.04
          .Parent = frm
        End With

        frm.BtnSend.Visible = True
        frm.BtnReset.Visible = True

        frm.BtnADU.Visible = False
        ' This mode shows the end-check button as well as send and reset; BtnADU is positioned but
        ' stays hidden.
        frm.BtnEndcheck.Visible = True

        'BtnSEND,BtnReset,BtnADU,BtnEndcheck
        With frm.BtnSend
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(9)
          ' The four buttons are each 20% wide, at 4%, 28%, 52% and 76%. That leaves 4% of space
          ' between neighbours and 4% at the right edge.
          .Left = 0.04 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2
        End With
        With frm.BtnReset
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(7)
          .Left = 0.28 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2
        End With
        With frm.BtnADU
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(10)
          .Left = 0.52 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2
        End With
        With frm.BtnEndcheck
          .BackColor = Deklarationen.PRFrmMain.BackColor
          .Height = frm.PnlButtons.Height / 2
          .Width = frm.PnlButtons.Width * 0.2
          .Text = Deklarationen.PRFrmMain.ServiceLng(47)
          .Left = 0.76 * frm.PnlButtons.Width
          .Top = (frm.PnlButtons.Height - .Height) / 2
        End With
      End If

      ' These three panels are shown in every mode, once their children have been laid out.
      frm.PnlCounter.Visible = True
      frm.PnlDTA.Visible = True
      frm.PnlButtons.Visible = True

      ' Reached only when no exception occurred, so IsInitialized is True only after a complete
      ' layout pass.
      frm.IsInitialized = True

    Catch ex As Exception
      ' Errors are reported only when debugging is enabled. Otherwise the layout simply stops
      ' where it failed, with the remaining controls left as they were.
      If Deklarationen.Debugvar = True Then
        Deklarationen.ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString, "AutoTREND")
      End If
    Finally
      p.Dispose()
    End Try
  End Function

#End Region

End Class
