Option Strict Off
Option Explicit On

Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports System.Threading.Thread

Public Class TRENDlife
    Inherits MonoLevel

    'Konstruktor
    Public Sub New()


        ' ShowAll, Bound and WaitTime are inherited settings; Bound + 1 is the length that
        ' SendParameters passes to ReadData when it reads the parameter block back after a send.
        Me.ShowAll = True
        Me.Bound = Deklarationen.EnumBounds.Bound95

        ' Real-time data starts as an allocated 2 x 1 array (upper bounds 1 and 0), so code that
        ' reads it before the first real-time update finds an array rather than Nothing.
        ReDim Device.RealTimeData(1, 0)

        WaitTime = 2200

        'Timer bei Realtime Run standardmaessig disabled
        prFrmTimesCounters.TimerNow.Enabled = False

    End Sub

    ''' <summary>
    ''' Adds nothing to the base behaviour; the function never assigns a return value, so callers
    ''' receive Nothing.
    ''' </summary>
    Public Overrides Function CreateViews() As Object

        ' All view creation happens in the base class; the view order it relies on is set by
        ' DefViewIndex.
        MyBase.CreateViews()


    End Function

    Public Overrides Sub DefViewIndex()
        ' The four inherited view indices are fixed positions; any code that selects views by
        ' these fields depends on this numbering, so changing one value moves that view to another
        ' slot.
        Try
            'Allgemeine Reihenfolge der Views
            ViewPatient = 0
            ViewSettings = 1
            ViewDataEvents = 2
            ViewTimesCounters = 3


        Catch ex As Exception
            ' Errors are shown only when Debugvar is set, so in normal runs a failure here is
            ' silent.
            If Debugvar Then
                ErrorMessage("DefViewIndex, " & ex.ToString, "BiLevel.vb")
            End If
        End Try

    End Sub

    'Allgemeine Zuordnung der Datenbankfelder
    Public Overrides Function DefStructPara()

        ' A new ParaNameCollection replaces any previous one on every call, so every ParaNames
        ' index used in this class refers to the table built here; the name table is filled first
        ' and the parameter definitions are initialized after it, in that order.
        ParaNames = New ParaNameCollection()
        ParaNames.ParaNamesCalypso()
        ParaNames.initializeCalypsoParameter()

    End Function

    'Design der Service View
    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
        'Rahmen um die Counters und Timers
        Dim UnusedLabelPen As Pen = New Pen(Color.DarkGoldenrod)
        Dim UnusedDrawFormat As StringFormat = New StringFormat


        Dim Height As Long
        Dim Width As Long

        Dim ics As Long         'Differenz zwischen oberer Kante einer Box und der oberen Kante der darauf folgenden Box
        Dim isy As Long         'Ein Abstand, der die Box oben und unten loslaesst
        Dim ish As Long         'Ein Abstand, der die Box links und rechts loslaesst
        Dim iyFrm As Long       'Differenz zwischen oberer Kante einer Box und der oberen Kante des Hauptformulars
        Dim iBoxheight As Long  'Hoehe einer Box
        Dim iBoxWidth As Long   'Breite einer Box

        Try
            'Einstellen der Formatierung
            UnusedDrawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            'Default Font und Brush setzen
            Fonts = FontNormal
            ' Brush is shared, inherited state; the previous brush is disposed before the new
            ' black one replaces it, so repeated layouts do not leave GDI brushes behind.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' Every position below is a fraction of the form's current size, so the layout scales
            ' with the form. Assigning a Double to a Long or Integer under Option Strict Off
            ' rounds to the nearest whole number, ties to even, rather than truncating.
            Width = Frm.Width
            Height = Frm.Height


            ' The counter panel takes 45% of the width and 30% of the height, 3% from the top and
            ' 4% from the left; a 1000 x 800 form gives a 450 x 240 panel at left 40, top 24.
            With Frm.PnlCounter
                .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                .Width = CInt(Width * 0.45) 'OK
                .Height = CInt(Height * 0.3)
                .Top = CInt(Height * 0.03)
                .Left = CInt(Width * 0.04) 'OK
                .Parent = Frm
            End With

            ' The header label sits in the panel's top-left corner, offset by fractions of the
            ' form size rather than of the panel.
            With Frm.LblCounter
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = prFrmMain.BackColor
                .AutoSize = True
                ' Captions come from the indexed ServiceLng table, so texts follow the loaded
                ' language; index 44 is the caption reused for every delete button in this view.
                .Text = prFrmMain.ServiceLng(0)
                .Left = 0.0282 * Width
                .Top = 0.00675 * Height
            End With

            ' Row geometry for the 450 x 240 example: iyFrm = 0.015 x 240 = 3.6, rounded to 4; ish
            ' = 0.02 x 450 = 9; isy = 0.054 x 800 = 43.2, rounded to 43. The first row's top
            ' offset comes from the form height, not the panel height.
            iyFrm = 0.015 * Frm.PnlCounter.Height
            ish = 0.02 * Frm.PnlCounter.Width
            isy = 0.054 * Height
            ' Rows are 96% of the panel width, leaving 2% on each side when placed at ish: 0.96 x
            ' 450 = 432.
            iBoxWidth = 0.96 * Frm.PnlCounter.Width 'OK
            ' Four rows share the panel height after five gaps and the top offset are removed:
            ' (240 - 20 - 43) / 4 = 44.25, rounded to 44. The rows then start at 43, 91, 139 and
            ' 187, and the last one ends at 231, inside the 240-pixel panel.
            iBoxheight = (Frm.PnlCounter.Height - 5 * iyFrm - isy) / 4 'OK


            'Panels definieren

            Frm.PnlFilterD.Visible = False
            ' The three D-suffixed panels are hidden here, but PnlFilterD's height is read again
            ' below as the row height for the internal counters.
            Frm.PnlBlowerD.Visible = False
            Frm.PnlStandByD.Visible = False

            ' Each counter row is a coloured panel that holds a caption label, a value label, a
            ' hidden text box and a delete button, all positioned relative to the row panel.
            With Frm.PnlFilterAge
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblFilterAge
                .AutoSize = True
                .Text = prFrmMain.ServiceLng(3)
                .Left = 0.02 * iBoxWidth
                ' Vertical centring uses the label's own Height, which AutoSize has already set
                ' from the font.
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Abhaengig vom Servicemode: Button zum loeschen bzw. TextFeld fuer die Eingabe des Reset Wertes
            If ServiceMode = 1 Or ServiceMode = 2 Then
                ' The filter row tests for ServiceMode 1 or 2, while the following three rows test
                ' for ServiceMode = 0. For any other mode value the filter row is therefore
                ' read-only, while the standby, blower and therapy rows show delete buttons.
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    ' Hours are Value divided by the parameter's Convert factor, shown with one
                    ' decimal; for example, Value 1234 with Convert 10 shows "123.4 h". Text is
                    ' set before Left so that the right alignment below uses the width of the new
                    ' text.
                    .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    ' Subtracting the label width right-aligns the value at 45% of the row, which
                    ' leaves the space from 65% onward for the delete button.
                    .Left = 0.45 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                ' The delete button is 80% of the row height and 30% of its width; starting at
                ' 65%, it ends at 95% of the row, and its Top centres it vertically.
                With Frm.BtnFADelete
                    .Visible = True
                    .Height = iBoxheight * 0.8
                    .Width = iBoxWidth * 0.3
                    .Left = 0.65 * iBoxWidth
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = prFrmMain.BackColor
                    .Text = prFrmMain.ServiceLng(44)
                End With

            Else

                ' In this branch the filter row is display only, with the text box and the delete
                ' button both hidden.
                Frm.TxtFilterAge.Visible = False
                With Frm.LblFilterAgeValue
                    .AutoSize = True
                    .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    ' Without a delete button, the value is right-aligned further out, at 75% of
                    ' the row.
                    .Left = 0.75 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black

                End With

                ' The button is only hidden here; its size and position keep whatever an earlier
                ' layout set.
                With Frm.BtnFADelete
                    .Visible = False
                End With
            End If

            ' Moves to the next row: one row height plus one gap, for example 43 + 44 + 4 = 91.
            isy = isy + iBoxheight + iyFrm 'OK

            ' The standby counter row in the second slot, with the same structure as the filter
            ' row.
            With Frm.PnlStandby
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblStandby
                .AutoSize = True
                .Text = prFrmMain.ServiceLng(4)
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Abhaengig vom Servicemode: Button zum loeschen bzw. TextFeld fuer die Eingabe des Reset Wertes
            If ServiceMode = 0 Then
                ' From this row on, ServiceMode 0 means display only; any non-zero mode shows the
                ' value at 45% and a delete button.
                Frm.TxtStandby.Visible = False
                With Frm.LblStandbyValue
                    .AutoSize = True
                    ' StandByTime is the 16-bit counter that WriteDeviceParameters decodes from
                    ' device bytes 4 and 5.
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.75 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnSBDelete
                    .Visible = False
                End With
            Else
                'StandbyLabel
                Frm.TxtStandby.Visible = False
                ' Visible is forced on only in the editable branch, so a label hidden elsewhere
                ' reappears once the service mode is non-zero.
                With Frm.LblStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .Left = 0.45 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                ' Same button geometry as the filter row: 80% of the height, 30% of the width,
                ' starting at 65%.
                With Frm.BtnSBDelete
                    .Visible = True
                    .Height = iBoxheight * 0.8
                    .Width = iBoxWidth * 0.3
                    .Left = 0.65 * iBoxWidth
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = prFrmMain.BackColor
                    .Text = prFrmMain.ServiceLng(44)
                End With

            End If


            ' Third slot, for example 91 + 44 + 4 = 139.
            isy = isy + iBoxheight + iyFrm 'OK


            ' The blower runtime row, built like the standby row.
            With Frm.PnlBlowerR
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblBlowerR
                .AutoSize = True
                .Text = prFrmMain.ServiceLng(5)
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Abhaengig vom Servicemode: Button zum loeschen bzw. TextFeld fuer die Eingabe des Reset Wertes
            If ServiceMode = 0 Then
                ' Mode 0 shows only the hours; the reset button for this counter stays hidden.
                Frm.TxtBlowerR.Visible = False
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    ' BlowerTime is decoded from device bytes 2 and 3 by WriteDeviceParameters.
                    .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.75 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = False
                End With
            Else

                Frm.TxtBlowerR.Visible = False
                ' The editable branch: the value is right-aligned at 45% so that it does not
                ' overlap the button at 65%.
                With Frm.LblBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .Left = 0.45 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnBlowerRDelete
                    .Visible = True
                    .Height = iBoxheight * 0.8
                    .Width = iBoxWidth * 0.3
                    .Left = 0.65 * iBoxWidth
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = prFrmMain.BackColor
                    .Text = prFrmMain.ServiceLng(44)
                End With
            End If

            ' Fourth and last slot, for example 139 + 44 + 4 = 187.
            isy = isy + iBoxheight + iyFrm 'OK

            ' The therapy runtime row, built like the standby and blower rows.
            With Frm.PnlTherapy
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblTherapy
                .AutoSize = True
                .Text = prFrmMain.ServiceLng(6)
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Abhaengig vom Servicemode: Button zum loeschen bzw. TextFeld fuer die Eingabe des Reset Wertes
            If ServiceMode = 0 Then
                ' The text box stays hidden in both branches; only the button's visibility depends
                ' on the mode.
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    ' TherapyTime is decoded from device bytes 6 and 7 by WriteDeviceParameters.
                    .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.75 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = False
                End With
            Else
                ' The editable branch shows the value at 45% and a delete button for the therapy
                ' counter.
                Frm.TxtTherapy.Visible = False
                With Frm.LblTherapyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .Left = 0.45 * iBoxWidth - .Width
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .ForeColor = Color.Black
                End With
                With Frm.BtnTherapyDelete
                    .Visible = True
                    .Height = iBoxheight * 0.8
                    .Width = iBoxWidth * 0.3
                    .Left = 0.65 * iBoxWidth
                    .Top = (iBoxheight - .Height) / 2
                    .BackColor = prFrmMain.BackColor
                    .Text = prFrmMain.ServiceLng(44)
                End With

            End If

            'Buttons aktuallisieren
            Frm.PnlDTA.Visible = False
            ' The DTA and alarm panels are hidden in every service mode.
            Frm.PnlAlarm.Visible = False

            ' Mode 0 has no internal counters: the button bar sits directly below the counter
            ' panel.
            If ServiceMode = 0 Then ' für die Thereapieanzeige
                ' Both service-only panels are hidden, so nothing appears between the counter
                ' panel and the buttons.
                Frm.PnlSCounter.Visible = False

                Frm.PnlInternal.Visible = False

                ' The bar is 93% of the form width and 10% of its height, 3% below the counter
                ' panel; in the example its top is 24 + 240 + 24 = 288.
                With Frm.PnlButtons
                    .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                    .Width = Width * 0.93
                    .Height = Height * 0.1
                    .Top = Height * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
                    .Left = Width * 0.04
                    .Parent = Frm
                End With

                ' Mode 0 offers only Send and Reset; ADU and Endcheck are hidden.
                Frm.BtnSend.Visible = True
                Frm.BtnReset.Visible = True
                Frm.BtnADU.Visible = False
                Frm.BtnEndcheck.Visible = False


                ' Buttons are half the bar height and a fifth of its width, and their Top centres
                ' them; Send sits at 20% and Reset at 60% of the bar.
                With Frm.BtnSend
                    .BackColor = prFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2

                    .Width = Frm.PnlButtons.Width * 0.2 'OK
                    .Text = prFrmMain.ServiceLng(9)
                    .Left = 0.2 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

                ' Reset uses ServiceLng(7) and Send uses ServiceLng(9); the same captions are
                ' reused in the other mode branches.
                With Frm.BtnReset
                    .BackColor = prFrmMain.BackColor
                    .Height = Frm.PnlButtons.Height / 2

                    .Width = Frm.PnlButtons.Width * 0.2
                    .Text = prFrmMain.ServiceLng(7)
                    .Left = 0.6 * Frm.PnlButtons.Width
                    .Top = (Frm.PnlButtons.Height - .Height) / 2
                End With

            Else
                ' Non-zero modes insert the internal counter panel between the counter panel and
                ' the button bar, using the same 3% gap.
                Frm.PnlInternal.Visible = True


                ' The geometry variables are recomputed from the counter panel so that the
                ' internal rows use the same margins as the rows above.
                isy = CLng(Height * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height)
                iyFrm = 0.015 * Frm.PnlCounter.Height
                ish = 0.02 * Frm.PnlCounter.Width
                ' The row height comes from PnlFilterD, which is hidden earlier in this method, so
                ' the internal rows follow that panel's designed height rather than the computed
                ' row height.
                iBoxheight = Frm.PnlFilterD.Height
                iBoxWidth = 0.96 * Frm.PnlCounter.Width

                ' The internal panel spans 93% of the form width, about twice the counter panel;
                ' its height is set only after its rows are placed.
                With Frm.PnlInternal
                    .BackColor = prFrmMain.BackColor
                    .Width = 0.93 * Width
                    .Left = 0.04 * Width
                    .Top = isy
                    .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                    .Parent = Frm
                End With

                ' The header label uses the same offsets as the counter panel's header.
                With Frm.LblInternal
                    .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = prFrmMain.BackColor
                    .AutoSize = True
                    .Text = prFrmMain.ServiceLng(22)
                    .Left = 0.0282 * Width
                    .Top = 0.00675 * Height
                End With

                ' Only the standby and blower real-time panels are used; every other internal
                ' panel is hidden.
                Frm.PnlDIntro.Visible = False
                Frm.PnlDSVersion.Visible = False
                Frm.PnlDTherapy.Visible = False
                Frm.PnlMC.Visible = False
                Frm.PnlPCancel.Visible = False
                Frm.PnlIStandbyD.Visible = False
                Frm.PnlSN.Visible = False
                ' Both real-time counter panels are shown in every non-zero mode; the next branch
                ' decides their size and whether a delete button appears.
                Frm.PnlIStandby.Visible = True
                Frm.PnlIBlowerR.Visible = True

                ' Mode 1 places the two real-time counters as full-width, display-only boxes at
                ' the left and right edges. Any other non-zero mode narrows them to 70% and adds
                ' one delete button shared by both.
                If ServiceMode = 1 Then
                    'Service Mode: TherapyHours

                    isy = CLng(0.054 * Height)

                    ' The standby real-time box sits at the left margin, on the same top as the
                    ' blower box.
                    With Frm.PnlIStandby
                        .Left = ish
                        .Top = isy
                        .Width = iBoxWidth
                        .Height = iBoxheight
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandby
                        .AutoSize = True
                        .Text = prFrmMain.ServiceLng(4)
                        .Left = 0.02 * iBoxWidth
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandbyValue
                        .AutoSize = True
                        .Visible = True
                        ' StandByRealTime comes from device bytes 12 and 13.
                        .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                        .Left = 0.75 * iBoxWidth - .Width
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With
                    ' No input or per-counter button for the real-time values in mode 1.
                    Frm.TxtIStandby.Visible = False
                    Frm.BtnIStandby.Visible = False

                    ' Width is set before Left because Left is computed from the box width.
                    With Frm.PnlIBlowerR
                        .Width = iBoxWidth
                        .Height = iBoxheight
                        ' Right-aligned inside the internal panel: with a 930-wide panel, 930 - 9
                        ' - 432 = 489.
                        .Left = Frm.PnlInternal.Width - ish - iBoxWidth
                        .Top = isy
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerR
                        .AutoSize = True
                        .Text = prFrmMain.ServiceLng(5)
                        .Left = 0.02 * iBoxWidth
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerRValue
                        .AutoSize = True
                        .Visible = True
                        ' BlowerRealTime comes from device bytes 14 and 15.
                        .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                        .Left = 0.75 * iBoxWidth - .Width
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    Frm.TxtIBlowerR.Visible = False
                    Frm.BtnIBlowerR.Visible = False

                    ' Mode 1 has no delete button for the internal counters.
                    Frm.BtnSCDelete.Visible = False
                    ' The internal panel ends two gaps below the blower box. The button bar's Top
                    ' is computed from this height further down, so this assignment must come
                    ' first.
                    Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * iyFrm


                Else
                    'Service Mode: StandardMode PC Control Parameter

                    'Standby Real pnl
                    isy = CLng(0.054 * Height)

                    ' The standby box keeps the left margin but shrinks so that the delete button
                    ' fits on the right.
                    With Frm.PnlIStandby
                        .Left = ish
                        .Top = isy
                        ' Boxes are 70% of the row width, for example 0.7 x 432 = 302.4, rounded
                        ' to 302.
                        .Width = 0.7 * iBoxWidth
                        .Height = iBoxheight
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandby
                        .AutoSize = True
                        .Text = prFrmMain.ServiceLng(4)
                        .Left = 0.02 * iBoxWidth
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIStandbyValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                        ' Within the narrower box, the value is right-aligned at 55% of the full
                        ' row width.
                        .Left = 0.55 * iBoxWidth - .Width
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    Frm.TxtIStandby.Visible = False
                    Frm.BtnIStandby.Visible = False

                    'Service Blower Real
                    With Frm.PnlIBlowerR
                        ' The blower box also uses the 70% width, placed 1.2 row widths in from
                        ' the right edge.
                        .Width = 0.7 * iBoxWidth
                        .Height = iBoxheight
                        ' For the example: 930 - 9 - 518.4 = 402.6, rounded to 403.
                        .Left = CLng(Frm.PnlInternal.Width - ish - 1.2 * iBoxWidth)
                        .Top = isy
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerR
                        .AutoSize = True
                        .Text = prFrmMain.ServiceLng(5)
                        .Left = 0.02 * iBoxWidth
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    With Frm.LblIBlowerRValue
                        .AutoSize = True
                        .Visible = True
                        .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                        .Left = 0.55 * iBoxWidth - .Width
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                        .ForeColor = Color.Black
                    End With

                    Frm.TxtIBlowerR.Visible = False
                    Frm.BtnIBlowerR.Visible = False

                    'Servicecounter PnlInternal Height neu setzen
                    Frm.PnlInternal.Height = Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + 2 * iyFrm

                    'Button zum löschen der Service Counter
                    With Frm.BtnSCDelete
                        ' One button resets the service counters; WriteServiceParaSend later
                        ' reports counter changes through bit 6 of ParaSend byte 12.
                        .Text = prFrmMain.ServiceLng(44)
                        .Height = iBoxheight * 0.8
                        ' The button starts 20% of a row width after the blower box: 403 + 302 +
                        ' 86.4 = 791.4, rounded to 791.
                        .Left = Frm.PnlIBlowerR.Left + Frm.PnlIBlowerR.Width + 0.2 * iBoxWidth
                        ' It then stretches to 7% of a row width short of the panel edge: 930 -
                        ' 791 - 30.24 is about 109.
                        .Width = Frm.PnlInternal.Width - .Left - 0.07 * iBoxWidth
                        .Top = isy + (iBoxheight - .Height) / 2
                        .BackColor = prFrmMain.BackColor
                        .Visible = True
                        ' Reparented into PnlInternal, so its coordinates above are relative to
                        ' that panel.
                        .Parent = Frm.PnlInternal
                    End With

                End If

                ' The button bar is placed below the internal panel, and its layout depends on the
                ' mode.
                If ServiceMode = 1 Then
                    With Frm.PnlButtons
                        .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                        .Width = Width * 0.93
                        .Height = Height * 0.1

                        ' 3% gap below the internal panel, which therefore must have its final
                        ' height already.
                        .Top = CLng(Height * 0.03 + Frm.PnlInternal.Top + Frm.PnlInternal.Height)
                        .Left = Width * 0.04
                        .Parent = Frm
                    End With
                    Frm.BtnSend.Visible = True
                    Frm.BtnReset.Visible = True
                    ' BtnADU is positioned at 70% below but stays hidden, so mode 1 shows only
                    ' Send and Reset.
                    Frm.BtnADU.Visible = False
                    Frm.BtnEndcheck.Visible = False

                    With Frm.BtnSend
                        .BackColor = prFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = prFrmMain.ServiceLng(9)
                        ' Send sits at 10% and Reset at 40% of the bar, each 20% wide.
                        .Left = 0.1 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With

                    With Frm.BtnReset
                        .BackColor = prFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = prFrmMain.ServiceLng(7)
                        ' Reset uses the same 20% width and half height as Send, centred
                        ' vertically.
                        .Left = 0.4 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    ' Laid out even though it is invisible, so showing it elsewhere needs no
                    ' further positioning.
                    With Frm.BtnADU
                        .BackColor = prFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = prFrmMain.ServiceLng(10)
                        .Left = 0.7 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With

                Else

                    'Serivece mode: Standardmode
                    With Frm.PnlButtons
                        .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                        .Width = Width * 0.93
                        .Height = Height * 0.1

                        ' Other non-zero modes use a 4% gap and four slots at 4%, 28%, 52% and
                        ' 76%; ADU at 52% stays hidden and Endcheck is shown.
                        .Top = CLng(Height * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height)
                        .Left = Width * 0.04
                        .Parent = Frm
                    End With
                    Frm.BtnSend.Visible = True
                    Frm.BtnReset.Visible = True
                    Frm.BtnADU.Visible = False
                    ' Endcheck is visible only in this branch.
                    Frm.BtnEndcheck.Visible = True

                    With Frm.BtnSend
                        .BackColor = prFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = prFrmMain.ServiceLng(9)
                        ' Each slot is 20% wide and slots start 24% apart, leaving 4% between
                        ' neighbours.
                        .Left = 0.04 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With

                    With Frm.BtnReset
                        .BackColor = prFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = prFrmMain.ServiceLng(7)
                        .Left = 0.28 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnADU
                        .BackColor = prFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = prFrmMain.ServiceLng(10)
                        .Left = 0.52 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                    With Frm.BtnEndcheck
                        .BackColor = prFrmMain.BackColor
                        .Height = Frm.PnlButtons.Height / 2
                        .Width = Frm.PnlButtons.Width * 0.2
                        .Text = prFrmMain.ServiceLng(47)
                        .Left = 0.76 * Frm.PnlButtons.Width
                        .Top = (Frm.PnlButtons.Height - .Height) / 2
                    End With
                End If
            End If

            ' The serial-number entry panel exists only in mode 1 and only when the stored serial
            ' fails the validity check; WriteServiceParaSend sends the serial only while this
            ' panel is visible.
            If ServiceMode = 1 Then
                'SN definition
                Dim SNCheck As Boolean
                SNCheck = False
                ' Only the first 16 characters are checked, trimmed of surrounding spaces;
                ' WriteDeviceParameters builds the serial from 8 device bytes, so this cut does
                ' not shorten a received value.
                Dim SNService As String = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                ' The result decides whether the entry panel is shown at all; a valid serial hides
                ' it below.
                SNCheck = RCIParameterDefinition.isSerialNumberValid(SNService)
                ' An invalid serial shows a panel below the button bar where a new serial can be
                ' entered.
                If Not SNCheck Then
                    With Frm.PnlSNSerivce
                        .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                        .Width = CInt(Width * 0.45)
                        .Height = CInt(Height * 0.1)
                        ' 3% gap below the button bar, which must already be placed.
                        .Top = CInt(Height * 0.03 + Frm.PnlButtons.Top + Frm.PnlButtons.Height)
                        .Left = CInt(Width * 0.04)
                        .Parent = Frm
                    End With

                    With Frm.LblSNService
                        .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                        .BackColor = prFrmMain.BackColor
                        .AutoSize = True
                        .Text = prFrmMain.ServiceLng(29)
                        .Left = 0.0282 * Width
                        .Top = 0.0005 * Height
                    End With

                    ' Margins are recomputed from the counter panel so that the serial box lines
                    ' up with the counter rows.
                    iyFrm = 0.015 * Frm.PnlCounter.Height
                    ish = 0.02 * Frm.PnlCounter.Width
                    ' The row height is not recomputed; in mode 1 it still holds PnlFilterD's
                    ' height from the internal-counter branch.
                    isy = 0.04 * Height
                    iBoxWidth = 0.96 * Frm.PnlCounter.Width

                    With Frm.PnlServicePnl
                        .Left = ish
                        .Top = isy
                        .Width = iBoxWidth
                        .Height = iBoxheight
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                        .Visible = True
                    End With

                    With Frm.LblSNPnl
                        .AutoSize = True
                        .Text = prFrmMain.ServiceLng(29)
                        .Left = 0.02 * iBoxWidth
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    End With

                    ' The text box is a fifth of the row wide.
                    With Frm.TxtSNPnl
                        .AutoSize = True
                        .Text = ""
                        .Width = iBoxWidth * 0.2
                        ' The box starts just past the caption: a 2% margin plus 110% of the label
                        ' width.
                        .Left = 0.02 * iBoxWidth + 1.1 * Frm.LblSNPnl.Width
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                        ' The box is cleared first and then filled with the trimmed serial, so an
                        ' empty stored serial leaves it empty.
                        .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    End With

                    ' The button caption comes from BtnLng(0) rather than the service caption
                    ' table.
                    With Frm.BtnSNPnl
                        .Text = prFrmMain.BtnLng(0) ' Empfangen
                        .Height = iBoxheight * 0.8
                        .Width = iBoxWidth * 0.3
                        .Left = 0.65 * iBoxWidth
                        .Top = (iBoxheight - .Height) / 2
                        .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    End With
                    ' The panel is shown only after all its children are laid out.
                    Frm.PnlSNSerivce.Visible = True
                Else
                    ' A valid serial keeps the entry panel hidden, which also stops
                    ' WriteServiceParaSend from sending the serial in mode 1.
                    Frm.PnlSNSerivce.Visible = False
                End If
            Else
                ' Modes other than 1 never show the serial entry panel.
                Frm.PnlSNSerivce.Visible = False
            End If

            ' Both main panels are shown only at the end, after all positioning is done.
            Frm.PnlCounter.Visible = True
            Frm.PnlButtons.Visible = True
            ' If an exception stops the layout, this line is skipped and IsInitialized keeps its
            ' previous value.
            Frm.IsInitialized = True


        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise the form keeps whatever
            ' layout was applied before the failure.
            If Debugvar Then
                ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString, "AutoTREND")
            End If

        End Try

    End Function

    'Erstelle Benutzeroberflaeche Patient View
    Public Overrides Function DesignView(ByVal Frm As FrmPatient)

        Dim UnusedLabelPen As Pen = New Pen(Color.DarkGoldenrod)
        Dim UnusedDrawFormat As StringFormat = New StringFormat

        Dim Height As Long
        Dim Width As Long

        Dim iyFrm As Long
        Dim ish As Long
        Dim isy As Long
        Dim iBoxheight As Long
        Dim iBoxWidth As Long
        Dim sLabels As Integer


        ' The patient view is built as a two-column entry panel on top, with a display panel and a
        ' characteristics panel side by side below it.
        Try
            UnusedDrawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            Fonts = FontNormal
            ' Same brush handling as in the counter view: dispose, then replace.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)


            ' As in the counter view, all positions are fractions of the form size, and
            ' conversions to whole pixels round.
            Width = Frm.Width
            Height = Frm.Height


            'right
            ''Patient Box
            With Frm.PnlPatient
                .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                ' The patient panel starts at 94% x 45% of the form; its height is replaced near
                ' the end of this method to fit the buttons.
                .Width = CInt(Width * 0.94)
                .Height = CInt(Height * 0.45)
                .Top = CInt(Height * 0.03)
                .Left = CInt(Width * 0.04)
                .Parent = Frm
            End With
            With Frm.LblPatient
                .Font = FontHead
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = prFrmMain.BackColor
                .AutoSize = True
                ' The panel header uses the larger head font; its offsets are reused later to
                ' align other headers.
                .Text = prFrmMain.MnuLng(17)
                .Left = 0.03 * Frm.PnlPatient.Width
                .Top = 0.015 * Frm.PnlPatient.Height
            End With

            'Parameter fuer die ?bereinanderstehenden gleich grossen Boxen
            iBoxheight = 0.1 * Frm.PnlPatient.Height
            ' Two equal columns: for a 940-wide panel, 0.9174468085106382 x 940 / 2 = 431.2,
            ' rounded to 431.
            iBoxWidth = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            ish = 0.01 * Frm.PnlPatient.Width
            ' Rows are 10% of the panel height with a 1% gap and start 12% down; for a 360-high
            ' panel this gives rows of 36 with gaps of 4, starting at 43.
            isy = 0.12 * Frm.PnlPatient.Height
            ' Nine left rows at this spacing can run past the initial panel height; the panel is
            ' resized later to fit its content.
            iyFrm = 0.01 * Frm.PnlPatient.Height

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'patient box left
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            'PatID
            With Frm.PnlPatID
                ' The first left row; each following row adds one row height plus one gap.
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblPatID
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(0)
            End With

            With Frm.TxtPatID
                ' Input boxes are 90% of the row height and 60% of the row width, starting at 37%,
                ' so they end at 97% of the row.
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                ' ID, names, address, phone, insurance and physician are copied from
                ' Device.PatientPara without any formatting.
                .Text = Device.PatientPara(PatientNames.ID).Value

            End With

            ' Next row, for example 43 + 36 + 4 = 83.
            isy = isy + iBoxheight + iyFrm

            'Lname
            With Frm.PnlLName
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblLName
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(1)
            End With
            With Frm.TxtLName
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.LastName).Value
            End With


            isy = isy + iBoxheight + iyFrm

            'Fname
            With Frm.PnlFName
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblFName
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(2)
            End With

            With Frm.TxtFName
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.FirstName).Value
            End With

            isy = isy + iBoxheight + iyFrm

            'Sex
            With Frm.PnlSex
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)

            End With
            With Frm.LblSex
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(3)
            End With

            ' Each sex radio button is half the text-box width: 30% of the row, at 37% and 67%.
            With Frm.RBtnMale
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6 / 2
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = prFrmMain.PatLng(16)
            End With


            ' The female button follows directly after the male button, so the pair covers the
            ' same span as a text box.
            With Frm.RBtnFemale
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6 / 2
                .Left = 0.67 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = prFrmMain.PatLng(17)
            End With

            With Frm.RBtnMale
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.RBtnFemale
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' Stored value 1 checks male, 2 checks female, and any other value clears both.
            If Device.PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf Device.PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                ' Clearing both explicitly stops an earlier selection from surviving a redraw.
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            isy = isy + iBoxheight + iyFrm


            'Birthday
            With Frm.PnlBirthday
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblBirthday
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(4)
            End With

            With Frm.TxtBirthday
                .Height = iBoxheight * 0.9
                ' This width uses PnlBirthday.Width, which equals iBoxWidth at this point, so it
                ' matches the other input boxes.
                .Width = Frm.PnlBirthday.Width * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                ' A zero birthday leaves the box unchanged.
                If Device.PatientPara(PatientNames.Birthday).Value <> 0 Then
                    ' Otherwise the date is packed as year times 65536, plus month times 256, plus
                    ' day. For example, 130024721 gives year 130024721 \ 65536 = 1984, month
                    ' (130024721 \ 256) And 255 = 5 and day 17. The resulting Date is converted to
                    ' text in the current culture.
                    .Text = DateSerial(Device.PatientPara(PatientNames.Birthday).Value \ 65536, (Device.PatientPara(PatientNames.Birthday).Value \ 256) And 255, Device.PatientPara(PatientNames.Birthday).Value And 255)
                End If
            End With

            isy = isy + iBoxheight + iyFrm


            'Street
            With Frm.PnlStreet
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblStreet
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(5)
            End With

            With Frm.TxtStreet
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.Street).Value
            End With

            isy = isy + iBoxheight + iyFrm

            'City
            With Frm.PnlCity
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblCity
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(6)
            End With

            With Frm.TxtCity
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                ' Left is based on PnlCity.Width, which equals iBoxWidth, so it gives the same 37%
                ' offset as the other rows.
                .Left = 0.37 * Frm.PnlCity.Width
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.City).Value
            End With


            isy = isy + iBoxheight + iyFrm

            'ZipCode
            With Frm.PnlZipCode
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblZipCode
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(7)
            End With

            With Frm.TxtZipCode
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.Zip).Value
            End With


            isy = isy + iBoxheight + iyFrm

            'Phone
            With Frm.PnlPhone
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblPhone
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(8)
            End With

            With Frm.TxtPhone
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.Phone).Value
            End With


            ''''''''''''''''''''''''''''''''''''''''
            ' Box right side
            '''''''''''''''''''''''''''''''''''''''''

            isy = Frm.PnlPatID.Top

            'width
            ish = 0.5312765957446809 * Frm.PnlPatient.Width
            ' The right column starts at the top of the first left row. Its left edge is
            ' 0.5312765957446809 of the patient panel width, for example 499 for a 940-wide panel,
            ' while the left column ends at 9 + 431 = 440.
            With Frm.PnlWeight
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblWeight
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(9)
            End With

            ' Numeric inputs are narrower: the box is 20% of the row, with a unit label at 58% and
            ' two unit radio buttons at 68% and 83%, each 15% wide.
            With Frm.TxtWeight
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.2
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
            End With

            ' The unit text is filled below from UnitWeight rather than from a caption table.
            With Frm.LblWeightUnit
                .AutoSize = True
                .Left = 0.58 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'unit
            With Frm.RBtnKg
                ' The radio buttons only reflect the current unit here; this method does not react
                ' to them.
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.15
                .Left = 0.68 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
            End With

            With Frm.RBtnLb
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.15
                .Left = 0.83 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
            End With

            With Frm.RBtnKg
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.RBtnLb
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            isy = isy + iBoxheight + iyFrm

            'Height
            With Frm.PnlHeight
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblHeight
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(10)
            End With

            With Frm.TxtHeight
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.2
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
            End With

            With Frm.LblHeightUnit
                .AutoSize = True
                .Left = 0.58 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'unit
            With Frm.RBtnCm
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.15
                .Left = 0.68 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
            End With

            With Frm.RBtnIn
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.15
                .Left = 0.83 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
            End With

            With Frm.RBtnCm
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.RBtnIn
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' UnitWeight and UnitHeight set the radio buttons and unit labels: 0 means kg or cm,
            ' and any other value means lb or in.
            If UnitWeight = 0 Then
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"
            Else
                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"
            End If
            ' The height unit is handled independently of the weight unit.
            If UnitHeight = 0 Then
                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"
            Else
                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"
            End If
            ' A zero weight leaves the box empty, which also suppresses the BMI below.
            If Device.PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    ' In lb mode the stored kilograms are scaled by 2.204623; for example, Value
                    ' 800 with Convert 10 is 80.0 kg, shown as "176.4".
                    Frm.TxtWeight.Text = Format(2.204623 * Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                End If

            End If
            If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    ' In inch mode the value is multiplied by 0.393701 and rounded to a whole
                    ' number: 180 gives 70.87, shown as 71.
                    Frm.TxtHeight.Text = Math.Round(Device.PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    ' In cm mode the raw Value is shown, without the Convert division that the
                    ' weight and the BMI use.
                    Frm.TxtHeight.Text = Device.PatientPara(PatientNames.Height).Value
                End If
            End If

            isy = isy + iBoxheight + iyFrm


            'BMI
            With Frm.PnlBMI
                .Left = ish
                .Top = isy
                ' The BMI box is 40% of a row and the blood-pressure box is 58%, starting at 42%,
                ' so together they fill the row with a 2% gap.
                .Width = CInt(iBoxWidth * 0.4)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblBMI
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(11)
            End With

            With Frm.LblBMIValue
                .AutoSize = True
                ' The BMI value sits just past its caption: a 4% margin plus the caption width.
                .Left = 0.04 * iBoxWidth + Frm.LblBMI.Width
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            'Blood Pressure
            With Frm.PnlBP
                ' The BP box's left edge is offset from the column edge, not from the BMI box.
                .Left = ish + 0.42 * iBoxWidth
                .Top = isy
                .Width = CInt(iBoxWidth * 0.58)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblBP
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(12)
            End With


            ' Blood-pressure fields are laid out as max at 60%, a slash at 75% and min at 80% of
            ' the BP box, each input 15% wide.
            With Frm.TxtMin
                .Height = iBoxheight * 0.9
                .Width = Frm.PnlBP.Width * 0.15
                .Left = 0.8 * Frm.PnlBP.Width
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                ' A zero diastolic value leaves the field empty rather than showing 0.
                If Device.PatientPara(PatientNames.BPdias).Value <> 0 Then
                    .Text = Device.PatientPara(PatientNames.BPdias).Value
                End If
            End With
            With Frm.LblSlash
                .AutoSize = True
                .Text = "/"
                .Left = 0.75 * Frm.PnlBP.Width
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            ' TxtMax holds the systolic value and sits left of the slash; zero again leaves it
            ' empty.
            With Frm.TxtMax
                .Height = iBoxheight * 0.9
                .Width = Frm.PnlBP.Width * 0.15
                .Left = 0.6 * Frm.PnlBP.Width
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                If Device.PatientPara(PatientNames.BPsys).Value <> 0 Then
                    .Text = Device.PatientPara(PatientNames.BPsys).Value
                End If
            End With

            ' BMI is computed only when both boxes have text and the stored height is non-zero,
            ' which prevents a division by zero.
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                    ' The BMI uses the stored values divided by Convert, not the displayed lb or
                    ' in figures. With the units named in the existing comment, 80 kg and 1.80 m
                    ' give 80 / 3.24 = 24.69, shown as "24.7".
                    Dim sgWeight As Single = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert
                    Dim sgHeight As Single
                    ' The height's Convert must turn the stored value into metres for the formula
                    ' below to give a standard BMI.
                    sgHeight = Device.PatientPara(PatientNames.Height).Value / Device.PatientPara(PatientNames.Height).Convert
                    'BMI = Gewicht [kg] / (Groesse [m])^2
                    Frm.LblBMIValue.Text = Format(sgWeight / (sgHeight ^ 2), "0.0")
                End If
            End If

            isy = isy + iBoxheight + iyFrm

            'Insurance
            With Frm.PnlInsurance
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblInsurance
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(13)
            End With

            With Frm.TxtInsurance
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.Insurance).Value
            End With

            isy = isy + iBoxheight + iyFrm

            'GP
            With Frm.PnlGP
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblGP
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(14)
            End With

            With Frm.TxtGP
                .Height = iBoxheight * 0.9
                .Width = iBoxWidth * 0.6
                .Left = 0.37 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .ForeColor = Color.Black
                .Text = Device.PatientPara(PatientNames.Physician).Value
            End With

            isy = isy + iBoxheight + iyFrm

            'Comment
            With Frm.LblComment
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = prFrmMain.BackColor
                .AutoSize = True
                .Text = prFrmMain.PatLng(15)
                ' The comment caption is indented by the column margin plus the header's own
                ' offset, and sits 2% of the panel height below the row position.
                .Left = ish + Frm.LblPatient.Left
                .Top = isy + 0.02 * Frm.PnlPatient.Height
            End With

            With Frm.TxtComment
                .ForeColor = Color.Black
                ' Text is set before the size and Multiline below; the order does not affect the
                ' content.
                .Text = Device.PatientPara(PatientNames.Comment).Value
            End With

            isy = isy + iBoxheight + iyFrm

            With Frm.TxtComment
                ' The comment box spans three rows and the two gaps between them: 3 x 36 + 2 x 4 =
                ' 116 in the example.
                .Height = 3 * iBoxheight + 2 * iyFrm
                .Width = iBoxWidth
                .Left = ish
                .Top = isy
                .Multiline = True
            End With

            ' Below the comment box plus two gaps is where the button row goes.
            isy = isy + Frm.TxtComment.Height + iyFrm * 2

            'Datenmenge = Test
            Frm.LblTest.Text = prFrmMain.PatLng(18) 'Loeschen und Uebernehmen
            ' LblTest is a measuring label. Each caption is placed in it in turn and the larger
            ' auto-sized width is kept, so both buttons get the same width, 2.5 times the wider
            ' caption.
            sLabels = Frm.LblTest.Width
            Frm.LblTest.Text = prFrmMain.PatLng(37)
            ' Only the second caption remains in LblTest afterwards; the label is used only for
            ' measuring.
            If sLabels < Frm.LblTest.Width Then sLabels = Frm.LblTest.Width

            With Frm.BtnReset
                .Text = prFrmMain.PatLng(18)
            End With

            With Frm.BtnAccept
                .Text = prFrmMain.PatLng(37)
            End With

            With Frm.BtnReset
                ' Both buttons get the same width, which the Left calculations below rely on.
                .Width = 2.5 * sLabels
            End With

            With Frm.BtnAccept
                .Width = 2.5 * sLabels
            End With

            With Frm.BtnReset
                .Height = iBoxheight
            End With

            With Frm.BtnAccept
                .Height = iBoxheight
            End With

            With Frm.BtnReset
                .Top = isy
            End With
            With Frm.BtnAccept
                .Top = isy
            End With
            With Frm.BtnAccept
                ' Accept is right-aligned with the comment box's right edge.
                .Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            End With

            With Frm.BtnReset
                ' Reset is moved two button widths left of Accept's left edge, which leaves a gap
                ' of exactly one button width between them.
                .Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width
            End With

            ' The patient panel is resized to end below the buttons, with a bottom margin equal to
            ' the header's top offset. In the example 407 + 36 + 5 = 448.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top


            'Display
            With Frm.PnlDisplay
                .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                .Width = CInt(Width * 0.6)
                ' The display panel fills what is left of 90% of the form height: 720 - 448 = 272
                ' in the example. Its top is 24 + 448 + 24 = 496.
                .Height = CInt(Height * 0.9 - Frm.PnlPatient.Height)
                .Top = CInt(Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * Height)
                .Left = CInt(Width * 0.04)
                .Parent = Frm
            End With

            ''characteristic Box
            With Frm.PnlCharacter
                .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                ' The characteristics panel matches the display panel's height and top, so the two
                ' sit side by side.
                .Width = CInt(Width * 0.3)
                .Height = Frm.PnlDisplay.Height
                .Top = Frm.PnlDisplay.Top
                ' It starts at 68% of the width, leaving a 4% gap after the 60%-wide display panel
                ' that starts at 4%.
                .Left = CInt(Width * 0.08 + Width * 0.6)
                .Parent = Frm
            End With

            With Frm.LblDisplay
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = prFrmMain.BackColor
                .AutoSize = True

                .Text = prFrmMain.PatLng(28)
                ' Both panel headers reuse the patient header's offsets, so all three headers line
                ' up.
                .Left = Frm.LblPatient.Left
                .Top = Frm.LblPatient.Top
            End With
            With Frm.LblCharacter
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = prFrmMain.BackColor
                .AutoSize = True

                .Text = prFrmMain.PatLng(21)
                .Left = Frm.LblPatient.Left
                .Top = Frm.LblPatient.Top
            End With


            ish = 0.01 * Frm.PnlPatient.Width
            isy = Frm.PnlPatID.Top
            ' The display area below the top offset holds six row slots, split 95% box and 5% gap.
            ' For a 272-high panel with offset 43, 229 / 6 = 38.17, giving rows of 36.
            iBoxheight = 0.95 * (Frm.PnlDisplay.Height - isy) / 6
            ' The matching gap: 0.05 x 229 / 6 = 1.9, rounded to 2.
            iyFrm = 0.05 * (Frm.PnlDisplay.Height - isy) / 6

            'Calibration
            With Frm.PnlBlower
                .Left = ish
                .Top = isy
                .Width = iBoxWidth
                ' The blower panel spans three rows and two gaps; it holds the on/off button in
                ' its first row and the pressure bar below it.
                .Height = iBoxheight * 3 + 2 * iyFrm
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.PicBlower
                ' Status icons are square, with a side of 2.5 times less than the row height.
                .Width = CInt(iBoxheight / 2.5)
                .Height = CInt(iBoxheight / 2.5)
                .Left = 0.05 * iBoxWidth
                .Top = CInt((iBoxheight - .Height) / 2)
            End With

            With Frm.LblBlower
                .AutoSize = True
                .Left = 0.1 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(30)
            End With

            ' A label that is never shown measures the height of the start/stop caption in the
            ' normal font.
            Dim onoffLabel As New Windows.Forms.Label
            onoffLabel.AutoSize = True
            onoffLabel.Font = FontNormal
            onoffLabel.Text = prFrmMain.BtnLng(5) + " / " + prFrmMain.BtnLng(6)
            ' If 70% of the row is too short for the caption, the button grows to 71% and its top
            ' moves up to 7.5% of the row. Otherwise it is 70% high and vertically centred, with
            ' its top at 15%.
            If 0.7 * iBoxheight < onoffLabel.Height Then
                With Frm.BtnOnoff
                    .Height = 0.71 * iBoxheight
                    .Top = 0.15 * iBoxheight / 2
                End With
            Else
                With Frm.BtnOnoff
                    .Height = 0.7 * iBoxheight
                    .Top = (iBoxheight - .Height) / 2
                End With
            End If

            With Frm.BtnOnoff
                .Width = 0.3 * iBoxWidth
                ' The button is 30% of the row wide and right-aligned at 98% of the row.
                .Left = 0.98 * iBoxWidth - .Width
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.BtnLng(5) + " / " + prFrmMain.BtnLng(6) 'Start / Stopp
            End With

            isy = isy + iyFrm + iBoxheight

            'Pressure Box
            'Create Label for Ruler
            With Frm.LblPressure
                .AutoSize = True
                .Left = 0.1 * iBoxWidth
                ' The pressure caption sits just above the bottom of the three-row panel: three
                ' rows minus 1.1 label heights.
                .Top = iBoxheight * 3 - 1.1 * .Height
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(34)
            End With

            With Frm.LblPressureUnit
                .AutoSize = True
                ' The unit label shares the caption's top, so both read as one line.
                .Left = 0.4 * iBoxWidth
                .Top = Frm.LblPressure.Top
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = "hPa"
            End With

            Dim iPixBackground As Long
            Dim iPixPanel As Long
            Dim iPixSpace As Long
            Dim DoubleLineCount As Int32
            Dim iPoint As Long
            Dim i As Int32


            'Pressure Box
            'Defintion des Hintergrunds
            iPixBackground = CInt(CInt(0.7 * iBoxWidth) / 39)
            ' Bar geometry is derived from 70% of the box width divided by 39. For a 431-wide box,
            ' 301.7 rounds to 302, and 302 / 39 = 7.74, rounded to 8. iPoint temporarily holds
            ' three bar widths, 24.
            iPoint = CInt(3 * iPixBackground)
            ' A separator is a 28th of three bar widths, for example 24 / 28 = 0.86, which rounds
            ' to 1.
            iPixPanel = iPoint / 28
            ' Separators are at least 2 pixels wide, so the example uses 2.
            If iPixPanel < 2 Then iPixPanel = 2
            ' Spaces are half a separator, for example 1. With a minimum separator of 2, a space
            ' never rounds below 1.
            iPixSpace = iPixPanel / 2
            iPoint = 0
            'Falls noch keine Anzeige aufgebaut wurde...
            If Not Frm.IsInitialized Then
                ' The bar is built only on the first layout of this form. Later calls keep the
                ' existing panels and their colours, so resizing the form does not rescale the
                ' bar.
                With Frm.PnlBack
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    .Top = 1.3 * iBoxheight
                    .Height = iBoxheight
                    ' The background width covers 36 bars, 19 separators and 18 spaces: 36 x 8 +
                    ' 19 x 2 + 18 x 1 = 344 in the example.
                    .Width = iPixBackground * 36 + iPixPanel * 19 + iPixSpace * 18
                    .Left = 0.1 * iBoxWidth
                End With
                With Frm.PnlColor
                    .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = 0
                    ' A strip 10% of a row high, in the panel colour, across the top of the
                    ' background; it holds the separator panels.
                    .Height = CInt(0.1 * iBoxheight)
                    .Width = (iPixBackground * 36 + iPixPanel * 19 + iPixSpace * 18)
                    .Left = 0
                    .Parent = Frm.PnlBack
                End With

                ' Any separators from an earlier build are removed from the colour strip before
                ' the array is replaced, working from the last index down.
                If Not PnlPressureBack Is Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For i = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                        Next
                    End If
                End If

                ' 35 separators are created. Even indices get the space width and odd indices the
                ' separator width, and iPoint accumulates the widths already placed.
                PnlPressureBack = New PnlArray(Frm)
                ' Each new panel is added to the strip's Controls before it is positioned, so its
                ' coordinates are relative to the strip.
                For i = 0 To 34
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(i))
                    PnlPressureBack(i).Top = 0
                    PnlPressureBack(i).Height = iBoxheight
                    ' Worked positions with bar 8, separator 2 and space 1: index 0 starts at 2 +
                    ' 8 = 10 and is 1 wide; index 1 starts at 2 + 8 + 8 + 1 = 19 and is 2 wide.
                    ' These fill the gaps between the bars placed below.
                    PnlPressureBack(i).Left = CInt(iPixPanel + iPixBackground + i * iPixBackground + iPoint)
                    ' The even/odd alternation must match the bar loop below so that separators
                    ' and bars interleave.
                    If i Mod 2 = 0 Then
                        PnlPressureBack(i).Width = CInt(iPixSpace)
                        iPoint += iPixSpace
                    Else
                        PnlPressureBack(i).Width = CInt(iPixPanel)
                        iPoint += iPixPanel
                    End If
                    PnlPressureBack(i).BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next

                'Erzeuge Liste von Panels
                If Not PnlPressureBar Is Nothing Then
                    ' Old bars are removed from the background panel before the array is replaced.
                    If PnlPressureBar.Count > 0 Then
                        For i = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                        Next
                    End If
                End If
                ' 36 bars, each one bar width wide and 80% of a row high, starting 15% down. Bars
                ' are created in the panel colour and are recoloured elsewhere.
                PnlPressureBar = New PnlArray(Frm)
                iPoint = 0
                For i = 0 To 35
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(i))
                    ' Bars start 15% down, below the 10% colour strip, and leave 5% at the bottom.
                    PnlPressureBar(i).Top = CInt(0.15 * iBoxheight)
                    PnlPressureBar(i).Height = CInt(0.8 * iBoxheight)
                    PnlPressureBar(i).Width = CInt(iPixBackground)
                    ' Before each bar is placed, iPoint grows by a separator width for even
                    ' indices and by a space width for odd ones.
                    If i Mod 2 = 0 Then
                        iPoint += iPixPanel
                    Else
                        iPoint += iPixSpace
                    End If
                    ' Worked positions: bar 0 at 2, bar 1 at 8 + 3 = 11, bar 2 at 16 + 5 = 21.
                    ' Each bar is 8 wide, which leaves the gaps at 10 and at 19 to 20 for the
                    ' separators placed above.
                    PnlPressureBar(i).Left = CInt(i * iPixBackground + iPoint)
                    PnlPressureBar(i).BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                Next
                'Arbeite Labels für Pressure sowie Pressureunit ein
                Frm.LblFirstPress.Text = "0"
                ' Scale labels 0, 9 and 18 mark the start, the middle and the end of the bar.
                Frm.LblMiddlePress.Text = "9"
                Frm.LblEndPress.Text = "18"
                ' All three scale labels use the first label's height for their top, so they share
                ' one baseline.
                Frm.LblFirstPress.Top = CInt(1.4 * iBoxheight - Frm.LblFirstPress.Height)
                Frm.LblMiddlePress.Top = CInt(1.4 * iBoxheight - Frm.LblFirstPress.Height)
                Frm.LblEndPress.Top = CInt(1.4 * iBoxheight - Frm.LblFirstPress.Height)
                ' Each label is centred on its mark by subtracting half its own width: at the
                ' bar's left edge, at half its width, and at its full width.
                Frm.LblFirstPress.Left = CInt(0.1 * iBoxWidth - Frm.LblFirstPress.Width * 0.5)
                Frm.LblMiddlePress.Left = CInt(0.1 * iBoxWidth + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5)
                Frm.LblEndPress.Left = CInt(0.1 * iBoxWidth + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5)

            End If


            'Therapy
            isy = Frm.PnlPatID.Top
            With Frm.PnlTherapy
                ' The status column sits to the right of the blower panel. Its width is what
                ' remains of the display panel: 600 - 3 x 9 - 431 = 142 in the example.
                .Left = 2 * ish + Frm.PnlBlower.Width
                .Top = Frm.PnlPatID.Top
                ' Four status rows, stacked with the display panel's row height and gap.
                .Width = CInt(Frm.PnlDisplay.Width - 3 * ish - iBoxWidth)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.PicTherapy
                .Width = CInt(iBoxheight / 2.5)
                .Height = CInt(iBoxheight / 2.5)
                .Left = 0.05 * iBoxWidth
                .Top = CInt((iBoxheight - .Height) / 2)
            End With

            With Frm.LblTherapy
                .AutoSize = True
                .Left = 0.1 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                ' Uses caption index 30, the same text as the blower label.
                .Text = prFrmMain.PatLng(30) ' "Calibration"
            End With
            Frm.PnlTherapy.Visible = True

            'Softstart
            isy = isy + iyFrm + iBoxheight
            With Frm.PnlSoftstart
                .Left = 2 * ish + Frm.PnlBlower.Width
                .Top = isy
                .Width = CInt(Frm.PnlDisplay.Width - 3 * ish - iBoxWidth)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.PicSoftstart
                .Width = CInt(iBoxheight / 2.5)
                .Height = CInt(iBoxheight / 2.5)
                .Left = 0.05 * iBoxWidth
                .Top = CInt((iBoxheight - .Height) / 2)
            End With

            With Frm.LblSoftstart
                .AutoSize = True
                .Left = 0.1 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(31)
            End With
            Frm.PnlSoftstart.Visible = True


            'Calibration
            isy = isy + iyFrm + iBoxheight
            With Frm.PnlLeakage
                .Left = 2 * ish + Frm.PnlBlower.Width
                .Top = isy
                .Width = CInt(Frm.PnlDisplay.Width - 3 * ish - iBoxWidth)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.PicLeakage
                .Width = CInt(iBoxheight / 2.5)
                .Height = CInt(iBoxheight / 2.5)
                .Left = 0.05 * iBoxWidth
                .Top = CInt((iBoxheight - .Height) / 2)
            End With

            With Frm.LblLeakage
                .AutoSize = True
                .Left = 0.1 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.DataLng(25)
            End With
            Frm.PnlLeakage.Visible = True

            'Automatic
            isy = isy + iyFrm + iBoxheight
            With Frm.PnlAutomatic
                .Left = 2 * ish + Frm.PnlBlower.Width
                .Top = isy
                .Width = CInt(Frm.PnlDisplay.Width - 3 * ish - iBoxWidth)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.PicAutomatic
                .Width = CInt(iBoxheight / 2.5)
                .Height = CInt(iBoxheight / 2.5)
                .Left = 0.05 * iBoxWidth
                .Top = CInt((iBoxheight - .Height) / 2)
            End With

            With Frm.LblAutomatic
                .AutoSize = True
                .Left = 0.1 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(39)
            End With
            Frm.PnlAutomatic.Visible = True


            'Kasten fuer die Parameter
            ish = 0.01 * Frm.PnlPatient.Width
            isy = Frm.PnlPatID.Top


            'Mode
            With Frm.PnlMode
                ' The characteristics panel lists mode, start pressure, serial and software
                ' version in rows 65% of a box wide, at the same tops as the first display rows.
                .Left = ish
                .Top = isy
                .Width = CInt(iBoxWidth * 0.65)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblMode
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(22)
            End With

            With Frm.LblModeValue
                .AutoSize = True
                .Left = 0.45 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                ' DeviceMode.getMode maps the stored mode number to its display text;
                ' WriteDeviceParameters always stores 0 when it decodes a block.
                .Text = DeviceMode.getMode(Device.DevicePara(ParaNames.Mode).Value).DisplayValue
            End With
            ' Maximum and minimum pressure panels are hidden; only one pressure is shown.
            Frm.PnlMaxPressure.Visible = False

            isy = isy + iyFrm + iBoxheight

            'IPAP
            With Frm.PnlStartPressure
                .Left = ish
                .Top = isy
                .Width = CInt(iBoxWidth * 0.65)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            With Frm.LblStartPressure
                .AutoSize = True
                .Text = prFrmMain.DeviceLng(7)
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblStartPressureValue
                .AutoSize = True
                .Left = 0.45 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                ' The pressure is Value / Convert followed by the unit, without a fixed format.
                ' For example, 125 with Convert 10 shows "12.5" and the unit.
                .Text = Device.DevicePara(ParaNames.PressureInsp).Value / Device.DevicePara(ParaNames.PressureInsp).Convert & " " & Device.DevicePara(ParaNames.PressureInsp).Unit
            End With
            ' The minimum pressure panel is hidden like the maximum one, leaving a single pressure
            ' row.
            Frm.PnlMinPressure.Visible = False

            'Serial Number
            isy = isy + iyFrm + iBoxheight

            With Frm.PnlSN
                .Left = ish
                .Top = isy
                .Width = CInt(iBoxWidth * 0.65)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblSN
                .AutoSize = True
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Text = prFrmMain.PatLng(26)
            End With

            With Frm.LblSNValue
                .AutoSize = True
                .Left = 0.45 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                ' The first 16 characters of the stored serial, untrimmed, unlike the trimmed copy
                ' used in the service view.
                .Text = Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16)
            End With

            'Software
            isy = isy + iyFrm + iBoxheight
            With Frm.PnlSVersion
                .Left = ish
                .Top = isy
                .Width = CInt(iBoxWidth * 0.65)
                .Height = iBoxheight
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblSVersion
                .AutoSize = True
                .Text = prFrmMain.PatLng(27)
                .Left = 0.02 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Frm.LblSVersionValue
                .AutoSize = True
                .Left = 0.45 * iBoxWidth
                .Top = (iBoxheight - .Height) / 2
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                ' The version number is split into its whole part and three digits of its
                ' fraction; for example, 3.5 shows as "3.500".
                .Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            End With

            ' The three panels are shown only after every child has been positioned.
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True
            ' Setting this stops later calls from rebuilding the pressure bar.
            Frm.IsInitialized = True

        Catch ex As Exception
            If Debugvar Then
                ' On an error the layout stays partial; IsInitialized stays False if it was False,
                ' so the next call builds the bar again.
                ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
            End If


        End Try

    End Function

    '*******************************************
    'zentrale Funktionen - i.d.R. geerbt
    '*******************************************

    Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)

        ' Holds the eight bits of one byte, least significant bit at index 0.
        Dim BitArray(7) As Byte
        Dim sgIntroText As String
        Dim ParameterArray() As Byte
        Dim index As Integer = 0
        Dim Bitindex As Integer
        Dim ByteValue As Byte
        Dim byteTemp As String
        Dim paraIndex As Integer
        Dim wertInt As Long
        Dim i As Integer


        Try
            ' Arrays are reference types, so ParameterArray is the same array as ParameterRawData
            ' and nothing is copied.
            ParameterArray = ParameterRawData

            ' Counters are 16-bit big-endian values: bytes 0x01, 0x2C give 44 + 1 x 256 = 300.
            Device.DevicePara(ParaNames.FilterTime).Value = ParameterArray(1) + ParameterArray(0) * 256
            Device.DevicePara(ParaNames.BlowerTime).Value = ParameterArray(3) + ParameterArray(2) * 256
            Device.DevicePara(ParaNames.StandByTime).Value = ParameterArray(5) + ParameterArray(4) * 256
            Device.DevicePara(ParaNames.TherapyTime).Value = ParameterArray(7) + ParameterArray(6) * 256

            ' Bytes 8 to 11 are not read; the real-time counters come from bytes 12 to 15 in the
            ' same big-endian order.
            Device.DevicePara(ParaNames.StandByRealTime).Value = ParameterArray(13) + ParameterArray(12) * 256
            Device.DevicePara(ParaNames.BlowerRealTime).Value = ParameterArray(15) + ParameterArray(14) * 256

            'System Control Data
            ByteValue = ParameterArray(16)
            ' Splits byte 16 into bits by repeated Mod 2 and \ 2. For example, 33 yields 1 at
            ' indices 0 and 5 and 0 elsewhere.
            For Bitindex = 0 To 7
                BitArray(Bitindex) = ByteValue Mod 2
                ByteValue = ByteValue \ 2
            Next

            ' Bit 0 becomes AutoState, bit 4 BlowerState and bit 5 SoftStartState, so 33 gives
            ' AutoState 1, BlowerState 0 and SoftStartState 1. WriteParaSend writes bits 0 and 5
            ' back into the same byte.
            Device.DevicePara(ParaNames.AutoState).Value = BitArray(0)
            Device.DevicePara(ParaNames.BlowerState).Value = BitArray(4)
            Device.DevicePara(ParaNames.SoftStartState).Value = BitArray(5)

            'Pressure SpontBipapInsp
            Device.DevicePara(ParaNames.PressureInsp).Value = ParameterArray(17)

            'SoftStartTime
            Device.DevicePara(ParaNames.SoftStartTime).Value = ParameterArray(18)
            'Pressure SpontBipapExsp
            Device.DevicePara(ParaNames.PressureExsp).Value = ParameterArray(22)

            'Byte 51 System State Data
            ByteValue = ParameterArray(51)
            ' Byte 51 is split into bits, but none of them is stored. Bytes 17, 18 and 22 above
            ' are kept raw, and WriteParaSend writes them back at ParaSend indices 1, 2 and 6,
            ' which are the same device offsets minus 16.
            For Bitindex = 0 To 7
                BitArray(Bitindex) = ByteValue Mod 2
                ByteValue = ByteValue \ 2
            Next

            ' The mode is always stored as 0, whatever byte 51 contains.
            Device.DevicePara(ParaNames.Mode).Value = 0

            ' The PIN is four characters from bytes 52 to 55, taken as Chr of each byte;
            ' WriteParaSend writes it back at ParaSend indices 36 to 39.
            Device.DevicePara(ParaNames.PinCode).Value = Chr(ParameterArray(52)) & Chr(ParameterArray(53)) & Chr(ParameterArray(54)) & Chr(ParameterArray(55))

            'Seriennummer
            Device.DevicePara(ParaNames.SerialNumber).Value = ""
            ' The serial is always 8 characters from bytes 56 to 63. Zero bytes become Chr(0)
            ' characters and stay in the string.
            For i = 56 To 63
                Device.DevicePara(ParaNames.SerialNumber).Value = Device.DevicePara(ParaNames.SerialNumber).Value & Chr(ParameterArray(i))
            Next

            ' The intro text is rebuilt from scratch from 32 bytes, 64 to 95, so it always has 32
            ' characters.
            Device.DevicePara(ParaNames.IntroText).Value = ""
            ' This loop reads index 95, so a block shorter than 96 bytes throws here. The
            ' exception is caught below after the earlier fields have already been updated.
            For i = 64 To 95

                wertInt = ParameterArray(i)

                ' Seven byte values are replaced by other character codes before they are
                ' appended; WriteParaSend turns characters back into bytes through DeviceTextCode.
                If wertInt = 132 Then
                    byteTemp = Chr(228)
                ElseIf wertInt = 142 Then
                    byteTemp = Chr(196)
                ElseIf wertInt = 129 Then
                    byteTemp = Chr(252)
                ElseIf wertInt = 154 Then
                    byteTemp = Chr(220)
                ElseIf wertInt = 148 Then
                    byteTemp = Chr(246)
                ElseIf wertInt = 153 Then
                    byteTemp = Chr(214)
                ElseIf wertInt = 224 Then
                    byteTemp = Chr(223)
                Else
                    ' All other byte values are taken as Chr of the byte itself.
                    byteTemp = Chr(ParameterArray(i))
                End If

                ' Appending to the stored value one character at a time keeps the order of bytes
                ' 64 to 95.
                Device.DevicePara(ParaNames.IntroText).Value = Device.DevicePara(ParaNames.IntroText).Value & byteTemp
            Next

            Device.DevicePara(ParaNames.IntroText).Saved = Device.DevicePara(ParaNames.IntroText).Value

            ' Saved is set to Value for every parameter, so the freshly decoded block becomes the
            ' baseline. Changed flags are not touched, which lets SendParameters still inspect
            ' them after calling this.
            For paraIndex = 0 To UBound(Device.DevicePara)
                Device.DevicePara(paraIndex).Saved = Device.DevicePara(paraIndex).Value
            Next

        Catch ex As Exception
            ' After an exception, only the fields decoded before the failure are updated, and
            ' Saved keeps its old baseline.
            If Debugvar Then
                ErrorMessage("WriteDeviceParameters, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim UnusedDummy As Bitmap
        Dim iIndex As Integer
        Dim GraphicsImage As Graphics
        Dim lineIndex As Integer
        Dim pointX As Single
        ' This font is disposed at once and replaced by the shared FontNormal. The Finally block
        ' disposes only the image graphics and the pen, so the shared font stays usable.
        Dim Fnt As Font = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim dPen As Pen = New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim maxPressure As Integer
        Dim minPressure As Integer
        Dim ystep2 As Integer

        'Default Font setzen
        Dim pointY As Single


        Try
            'Default Font setzen
            Fnt.Dispose()
            ' Text is drawn with the shared normal font.
            Fnt = FontNormal

            'Aufruf der Instanz des Frontends (Calypso, Excellence,...)
            With prFrmSettings
                ' Curve indices 1 to 4 set the title from the matching setting label; any other
                ' index leaves the title unchanged.
                iIndex = .SelectedCurveIndex
                'wähle Label
                'Abhängig vom Ausgewählten Index wird der Titel geändert
                Select Case iIndex
                    'Pressure / hPa
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                        'Respiration Rate / Min-1
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                        'Softstart Time
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                        'MaskAlarm Time
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select
                'Falls das Bild nicht existiert
                If .PicDrawCanvas.Image Is Nothing Then
                    ' Without a canvas image nothing is drawn; the Finally block still runs, skips
                    ' the image graphics, which are still Nothing, and disposes the pen.
                    Exit Sub
                End If

                'erstelle einen Handle fürdas Bild
                GraphicsImage = Graphics.FromImage(.PicDrawCanvas.Image)
                'Handle, mit dem in das PnlGraphic gezeichnet wird
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                ' The previous panel graphics are disposed before they are replaced. The panel is
                ' cleared to the panel colour and the canvas image to the diagram colour, so no
                ' earlier axis remains.
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                'Lösche Hintergrund in der Graphik
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))

                'Loesche alten Hintergrund der Graphik
                GraphicsImage.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                'Berechnung der Einheitenmarkierungen
                maxPressure = Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert
                'Y-Ordinate zusammenstellen
                If maxPressure Mod 5 = 0 Then
                    ystep2 = 5
                ElseIf maxPressure Mod 3 = 0 Then
                    ystep2 = 3
                Else
                    ystep2 = 3
                End If

                'Berechne unteren Wert / Dummy
                minPressure = Device.DevicePara(ParaNames.PressureInsp).Min / Device.DevicePara(ParaNames.PressureInsp).Convert

                ' Cases 1 and 3 draw a pressure axis from 0 at the bottom to maxPressure at the
                ' top; cases 2 and 4 leave the cleared canvas.
                Select Case iIndex
                    'Hintergrund Pressure
                    Case 1
                        'Berechne Schritt fuer Wert
                        .StepY = .PicHeight / (maxPressure)
                        ' One axis unit is PicHeight / maxPressure. For example, a 200-high
                        ' picture with maxPressure 20 gives StepY 10. The X step splits the width
                        ' into sixths.
                        .StepX = .PicWidth / 6

                        'Definiere Mittelpunkt(x-obere Kante) der aktuellen Box(siehe Seiteneigenschaften)
                        pointX = 0
                        'Mittelpunkt(y-linke Kante) der aktuellen Box
                        pointY = .LblGraphic.Top + .LblGraphic.Height

                        'Beschrifte die aktuelle Y-Ordinate
                        .LblTest.Text = "hPa"
                        'erstelle den Schreibstift
                        Brush.Color = Color.Black
                        ' The unit caption is drawn on the panel, below the title label, not into
                        ' the image.
                        .GraPnlGraphic.DrawString(.LblTest.Text, Fnt, Brush, pointX, pointY)


                        'Punkt(x-obere Kante) der aktuellen Box(siehe Seiteneigenschaften)
                        pointX = .PicLeft
                        'Punkt(y-linke Kante) der aktuellen Box
                        pointY = .PicTop
                        'erstelle einen Zeichenstift
                        dPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)

                        'Zeichne Hintergrund
                        For lineIndex = 0 To maxPressure

                            'Beschrifte die aktuelle Y-Ordinate
                            ' hier muss der Hintergrund des Graphikenzeigers zugewiesen werden
                            .LblTest.Text = maxPressure - lineIndex
                            ' Level lineIndex is labelled maxPressure - lineIndex, so the top
                            ' reads the maximum. With StepY 10, level 5 is labelled "15" at PicTop
                            ' + 50.
                            pointY = .PicTop + lineIndex * .StepY
                            ' LblTest measures each label, so the text is right-aligned against
                            ' the picture's left edge and vertically centred on its level.
                            .GraPnlGraphic.DrawString(.LblTest.Text, Fnt, Brush, pointX - .LblTest.Width, pointY - .LblTest.Height / 2)

                            'Zeichne die H?ilfslinien Rest der Werte
                            If lineIndex <> 0 And lineIndex <> maxPressure Then
                                ' Grid lines use image coordinates, so PicTop is subtracted.
                                ' Levels 0 and maxPressure are skipped because they lie on the
                                ' image's top and bottom edges.
                                GraphicsImage.DrawLine(dPen, 0, pointY - .PicTop, .PicWidth, pointY - .PicTop)
                            End If
                        Next
                        'weise dieses orginale und nicht beschriftete Bild der gesamten Bitmapfolge neu zu
                        .VerBitmap1 = .PicAux1.Image

                    ' Curve 2 gets only the title and cleared backgrounds.
                    Case 2

                    Case 3
                        'Berechne Schritt für Wert
                        .StepY = .PicHeight / (maxPressure)
                        ' The X axis here is split into tenths for the time labels below.
                        .StepX = .PicWidth / 10

                        'Definiere Mittelpunkt(x-obere Kante) der aktuellen Box(siehe Seiteneigenschaften)
                        pointX = 0
                        'Mittelpunkt(y-linke Kante) der aktuellen Box
                        pointY = .LblGraphic.Top + .LblGraphic.Height

                        'Beschrifte die aktuelle Y-Ordinate
                        .LblTest.Text = "hPa"
                        'erstelle den Schreibstift
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Fnt, Brush, pointX, pointY)


                        ' Punkt(x-obere Kante) der aktuellen Box(siehe Seiteneigenschaften)
                        pointX = .PicLeft
                        'Punkt(y-linke Kante) der aktuellen Box
                        pointY = .PicTop
                        'erstelle einen Zeichenstift
                        dPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        'Zeichne Hintergrund
                        For lineIndex = 0 To maxPressure

                            'Beschrifte die aktuelle Y-Ordinate
                            ' hier muss der Hintergrund des Graphikenzeigers zugewiesen werden
                            .LblTest.Text = maxPressure - lineIndex
                            pointY = .PicTop + lineIndex * .StepY
                            .GraPnlGraphic.DrawString(.LblTest.Text, Fnt, Brush, pointX - .LblTest.Width, pointY - .LblTest.Height / 2)

                            'Zeichne die Hilfslinien Rest der Werte
                            If lineIndex <> 0 And lineIndex <> maxPressure Then
                                GraphicsImage.DrawLine(dPen, 0, pointY - .PicTop, .PicWidth, pointY - .PicTop)
                            End If
                        Next

                        ' After the grey grid, the pen switches to black for the minimum-pressure
                        ' line.
                        dPen.Color = Color.Black
                        ' A black line marks the minimum pressure level: with maxPressure 20,
                        ' minPressure 4 and StepY 10 it lies at y = 160 in the image.
                        GraphicsImage.DrawLine(dPen, 0, .StepY * (maxPressure - minPressure), .PicWidth, .StepY * (maxPressure - minPressure))

                        'Minuten Beschriftung und 1. - 4. Ordinate Linie
                        'Definiere Mittelpunkt(x-obere Kante) der aktuellen Box(siehe Seiteneigenschaften)
                        pointX = .PicLeft
                        ' Time labels go just below the picture's bottom edge.
                        pointY = .PicTop + .PicHeight
                        'erstelle den Schreibstift
                        Brush.Color = Color.Black
                        .LblTest.Text = ("min.")

                        ' hier muss der Hintergrund des Graphikenzeigers zugewiesen werden
                        .GraPnlGraphic.DrawString(.LblTest.Text, Fnt, Brush, pointX + .PicWidth - .LblTest.Width, pointY)

                        For lineIndex = 1 To 9

                            'Definiere Mittelpunkt(x-obere Kante) der aktuellen Box(siehe Seiteneigenschaften)
                            pointX = .PicLeft + lineIndex * .StepX
                            'Zeichne die Beschriftung der jeweiligen Linien
                            If lineIndex >= 5 And lineIndex <= 8 Then

                                .LblTest.Text = (lineIndex - 5) * 10
                                'erstelle den Schreibstift
                                Brush.Color = Color.Black
                                ' hier muss der Hintergrund des Graphikenzeigers zugewiesen werden
                                .GraPnlGraphic.DrawString(.LblTest.Text, Fnt, Brush, pointX - .LblTest.Width / 2, pointY)
                            End If

                            'erstelle die Linien
                            If lineIndex = 5 Then
                                dPen.Color = Color.Black
                            Else
                                dPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            ' X is converted to image coordinates by subtracting PicLeft, so the
                            ' line spans the full image height.
                            GraphicsImage.DrawLine(dPen, pointX - .PicLeft, 0, pointX - .PicLeft, .PicHeight)

                        Next

                        'weise dieses orginale und nicht beschriftete Bild der gesamten Bitmapfolge neu zu
                        .HorBitmap2 = .PicAux4.Image

                    ' Curve 4 gets only the title and cleared backgrounds.
                    Case 4

                End Select

                'Zeige als erstes die Hintergrundbitmap an
                .SelectedBitmapIndex = 0
                'Zeige zur Kontrolle manche Bitmaps in PicAux1 an
                .PicAux1.Visible = False
                ' The auxiliary pictures and panel are hidden after each redraw.
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False

                'Seite neu zeichnen
                .PicDrawCanvas.Invalidate()

            End With

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "Calypso.vb")
            End If
        Finally
            ' The image graphics exist only when the method got past the canvas check, hence the
            ' Nothing test; the pen is always disposed.
            If GraphicsImage IsNot Nothing Then GraphicsImage.Dispose()
            dPen.Dispose()
        End Try
    End Sub


    'Betaetigen Send - Button
    Public Overrides Sub SendParametersClicked()
        Try

            ' The parameters are sent before the view is refreshed, so the settings view shows the
            ' values read back from the device.
            SendParameters(False, False)

            ' This refresh also runs after a failed send, because SendParameters reports errors in
            ' its own dialogs and does not throw.
            WriteValuesOfView(prFrmSettings)
        Catch ex As Exception
            ' Exceptions are only logged; the user sees no message from this method.
            Log.Error("error in Mehtod SendParametersClicked", ex)
        End Try
    End Sub

    Public Overrides Function SendServiceParametersClicked() As Boolean
        Try
            ' The service flag makes SendParameters build ParaSend with WriteServiceParaSend and
            ' verify only parameters whose Form is 1.
            SendParameters(False, True)
            WriteValuesOfView(prFrmTimesCounters)
            ' True means the calls finished, not that the device accepted the values;
            ' SendParameters reports rejections in its own dialogs.
            Return True
        Catch ex As Exception
            ' After an exception the function ends without a Return, so the caller receives the
            ' default False.
            Log.Error("error in Method SendServiceParametersClicked", ex)
        End Try
    End Function
    Public Overrides Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        'Gesendete Daten
        Dim serialNumberChanged As Boolean = False
        ' These two flags are set only when a sent serial number or mode is read back unchanged.
        ' They are passed to updateCurrentDeviceData at the end.
        Dim modeChanged As Boolean = False
        'empfangensdaten
        Dim pIndex As Integer
        Dim error_ As Boolean
        Dim i As Long
        Dim DeSave() As Object
        Dim s As String

        'Parameter zwischenspeichern
        Dim Form As Integer
        Try

            ' error_ collects every failure, so later dialogs can be suppressed and the final 1080
            ' message shown once.
            error_ = False

            'Definiere das zu sendende Objekt eindeutig
            If Not Clock Then
                'Initialisiere die Parameter vor dem Senden
                IniParaSend(79)

                ' Outside a clock send, ParaSend is initialized and then filled from the last
                ' received block. Settings sends use WriteParaSend and Form 0; service sends use
                ' WriteServiceParaSend and Form 1.
                If Not TimesCounters Then
                    'Schreibe die zu sendenden Parameter in ParaSend
                    WriteParaSend()

                    ' Form picks which parameters the verification loop below checks.
                    Form = 0
                Else
                    'Schreibe die zu sendenden Parameter in ParaSend
                    WriteServiceParaSend()

                    ' Form 1 limits the verification to service parameters.
                    Form = 1
                End If

            End If

            ' The snapshot holds the values as edited by the user, which are the values the device
            ' should report after the send. It is taken after ParaSend is built and before
            ' anything is read back.
            ReDim DeSave(UBound(Device.DevicePara))

            For i = 0 To UBound(Device.DevicePara)
                DeSave(i) = Device.DevicePara(i).Value
            Next

            ' A fixed 3.5-second pause blocks the calling thread before the write.
            System.Threading.Thread.Sleep(3500) 'OK

            ' ParaSend is written with command value 65. In a clock send ParaSend is not rebuilt
            ' here, so it goes out with its existing contents. An answer of 0 counts as success in
            ' every check below.
            Dim answer As Long = DeviceModel.getInstance().PortCommunication.WriteData(65, ParaSend)

            'Zeigt fehlerfreie Daten mit zwischengreifenden Commandos an(Realdata,Messdata,Spezialcommandos)
            If Clock And answer = 16 Then
                ' In a clock send, answer 16 only shows a warning and does not set error_.
                MsgBox(prFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' In a clock send, any other non-zero answer is a failure, shown with the answer code
            ' appended.
            If Clock And answer <> 0 And answer <> 16 Then
                MsgBox(prFrmMain.IniLng(4) & answer & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                error_ = True
            End If

            'zweite Leitung:Realtime Laeuft und soll an dieser Funktion gehindert werden
            If Clock Then Exit Sub

            'In der zweiten Leitung: Realtime laeuft
            'Antwortdaten(65 7 16) Fehler bei uns(65,7,17) FileSendingErrors(-1,65,7,18)
            'aufgrund dessen immer fehler
            If Not Clock And answer <> 0 Then
                ' In a parameter send, any non-zero answer is a failure, including 16.
                MsgBox(prFrmMain.IniLng(4) & answer & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                error_ = True
            End If

            ' A further 5-second pause on the calling thread before the block is read back.
            System.Threading.Thread.Sleep(5000) 'OK

            ' The resource lookup falls back to the English text when index 38 is missing.
            s = ResourceTools.getResourceString(prFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(s)


            'Lese aktuelle Device-Daten ein... im Patient View gibt es Daten
            If DeviceModel.getInstance().PortCommunication.ReadData(CommandTypes.READ_DEVICEPARAMETER, Bound + 1) <> 0 Then
                ' The 1070 message appears only if no earlier failure was shown, so one send never
                ' shows two dialogs; error_ is set in both cases.
                If Not error_ Then
                    MsgBox(prFrmMain.IniLng(4) & "1070" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ' Any failure so far ends the method before the read-back is decoded, so the
                ' Changed flags stay as they were.
                error_ = True
            End If

            'Event Starte Anzeigemaske. Daten werden nicht mehr benötigt
            If error_ Then Exit Sub

            'Patientendaten zwischenspeichern
            DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data

            'Schreibe empfangene Device und Patientparameter
            WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)

            ' A failed plausibility check shows message 1060 but does not stop the verification.
            If Not PlausibilityPara() Then
                MsgBox(prFrmMain.IniLng(4) & "1060" & vbCrLf & prFrmMain.IniLng(34) & vbCrLf & prFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            'Falls irgendein Wert falsch ist auf fehler gehen
            For pIndex = 0 To UBound(DeSave)
                'Pruefe ob bei Device oder Patientenwerten etwas veraendert wurde
                If Device.DevicePara(pIndex).Changed = 1 And Device.DevicePara(pIndex).Form = Form Then

                    'wenn ein Parameter anders als erwartet uebernommen wurde(nicht im Patient View)
                    If Device.DevicePara(pIndex).Value = DeSave(pIndex) And Not pIndex = ParaNames.FilterTime Then
                        ' A changed parameter that comes back exactly as sent is accepted and its
                        ' flag cleared. FilterTime never takes this branch, and the serial number
                        ' and mode also raise their notification flags here.
                        If pIndex = ParaNames.SerialNumber Then
                            serialNumberChanged = True
                        End If

                        If pIndex = ParaNames.Mode Then
                            modeChanged = True
                        End If
                        ' Clearing Changed marks the value as stored on the device.
                        Device.DevicePara(pIndex).Changed = 0

                    ElseIf pIndex = ParaNames.IntroText Then
                        ' This branch is reached only when the read-back intro text differs from
                        ' what was sent.
                        If StrComp(Left(Device.DevicePara(pIndex).Value, 1), "", CompareMethod.Text) <> 0 Then
                            ' A non-empty text that lacks a fixed marker string, compared without
                            ' case, counts as a failure and keeps Changed = 1. A text that
                            ' contains it clears the flag.
                            If InStr(Device.DevicePara(pIndex).Value, "SydaRia", CompareMethod.Text) = 0 Then
                                error_ = True
                                Device.DevicePara(pIndex).Changed = 1
                            Else
                                Device.DevicePara(pIndex).Changed = 0
                            End If
                        Else
                            ' An empty read-back intro text clears the flag without an error.
                            Device.DevicePara(pIndex).Changed = 0
                        End If
                    Else

                        'wenn alle Werte uebernommen wurden
                        error_ = True
                        ' Any other changed parameter that differs from what was sent keeps its
                        ' flag and marks the send as failed.
                        Device.DevicePara(pIndex).Changed = 1

                    End If
                End If
            Next

            ' A single 1080 message covers every mismatch found in the loop.
            If error_ Then
                MsgBox(prFrmMain.IniLng(4) & "1080" & vbCrLf & prFrmMain.IniLng(5) & vbCrLf & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)


            End If
            ' Reached whenever the verification ran, even after the 1080 message, so the main form
            ' updates with the values that were read back.
            prFrmMain.updateCurrentDeviceData(serialNumberChanged, modeChanged)

        Catch ex As Exception
            ' Exceptions are only logged; the Changed flags keep whatever state they had reached.
            Log.Error("error in Method SendParameters", ex)

        End Try


    End Sub

    'Gebe IPPV-Static-Bereich zurueck  IPPV Realtime
    'Sendet daten an Gerät
    'Löscht zwischenspeichervariable

    Public Overrides Function GetShortRealtimeData() As Boolean

        ' Holds the status code returned by LoadBlock; only 0 and 100 are accepted.
        Dim ReadValue As Long
        Try
            ' A short pause before each request.
            System.Threading.Thread.Sleep(100)


            'Sende 112
            Dim emptyByteArray(0) As Byte
            ' The previous reply is replaced by a one-byte array and pending input is discarded,
            ' so an old block cannot be taken for the new reply.
            DeviceModel.getInstance().PortCommunication.Data = emptyByteArray
            DeviceModel.getInstance().PortCommunication.ClearInputBuffer()
            Dim bytedata(0) As Byte
            bytedata(0) = 112
            ' The request is the single byte 112.
            DeviceModel.getInstance().PortCommunication.write(bytedata)

            'Empfange 112
            ReadValue = DeviceModel.getInstance().PortCommunication.LoadBlock(0, 4)

            'Nehme nur fehlerfreie Daten entgegen und verweigere die anderen
            If ReadValue = 0 Or ReadValue = 100 Then
                ' Only status 0 or 100 counts as valid data; any other status returns False and
                ' leaves CurrentValuesShort unchanged.
                GetShortRealtimeData = True

                'Übergebe Daten an Daten Event
                ReDim CurrentValuesShort(0)
                ' The ReDim is immediately replaced: CurrentValuesShort ends up referring to the
                ' port's Data array itself.
                CurrentValuesShort = DeviceModel.getInstance.PortCommunication.Data

            Else
                ' On a rejected status the old short values stay in place.
                GetShortRealtimeData = False
            End If


        Catch ex As Exception
            ' After an exception the function returns its default, False.
            If Debugvar Then
                ErrorMessage("GetShortRealTimeData, " & ex.ToString, "BiLevel.vb")

            End If
        End Try
    End Function

    Public Overrides Function WriteParaSend()

        ' True while every character checked so far is a space; it decides whether the intro text
        ' is replaced by the blank pattern.
        Dim BiCalculation As Boolean
        Dim laenge As Integer
        Dim VarString As String
        Dim i As Long
        Dim bstValues As Integer

        Try
            'Kopiere Daten
            For i = 0 To UBound(ParaSend)
                ' ParaSend index i is device byte i + 16, so index 0 is the control byte, 1 is the
                ' pressure and 35 is byte 51. Fields that are not flagged as changed go back
                ' exactly as received.
                ParaSend(i) = DeviceParameterData(i + 16)
            Next

            'Setting Parameters
            If Device.DevicePara(ParaNames.AutoState).Changed = 1 Then
                ' bstValues isolates bit 0 of the control byte.
                bstValues = ParaSend(0) And 1
                ' Subtraction binds tighter than Or, so bit 0 is first cleared and then set from
                ' the new value. For example, 33 with AutoState 0 gives 33 - 1 = 32, Or 0, which
                ' is 32.
                ParaSend(0) = ParaSend(0) - bstValues Or 1 * Device.DevicePara(ParaNames.AutoState).Value
            End If

            If Device.DevicePara(ParaNames.SoftStartState).Changed = 1 Then
                bstValues = ParaSend(0) And 32
                ' The same clear-then-set pattern for bit 5: with SoftStartState 1, 0 - 0 Or 32
                ' gives 32.
                ParaSend(0) = ParaSend(0) - bstValues Or 32 * Device.DevicePara(ParaNames.SoftStartState).Value
            End If

            If Device.DevicePara(ParaNames.PressureInsp).Changed = 1 Then
                ' CByte rounds and throws when the value is above 255. The exception is caught
                ' below, which skips the remaining fields and the Saved update.
                ParaSend(1) = CByte(Device.DevicePara(ParaNames.PressureInsp).Value)
            End If

            If Device.DevicePara(ParaNames.SoftStartTime).Changed = 1 Then
                ' Soft start time goes back to device byte 18 as a raw byte, the same position
                ' WriteDeviceParameters reads it from.
                ParaSend(2) = CByte(Device.DevicePara(ParaNames.SoftStartTime).Value)
            End If

            If Device.DevicePara(ParaNames.PressureExsp).Changed = 1 Then
                ' Expiratory pressure goes to device byte 22.
                ParaSend(6) = CByte(Device.DevicePara(ParaNames.PressureExsp).Value)
            End If

            'Modus
            If Device.DevicePara(ParaNames.Mode).Changed = 1 Then
                ' bstValues isolates bits 5 and 6 (32 + 64) of device byte 51.
                bstValues = ParaSend(35) And 96
                ' BIPAPS clears both bits, BIPAPST sets only bit 5 and BIPAPT sets only bit 6. A
                ' mode matching none of them leaves the byte as received.
                If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                    ParaSend(35) = ParaSend(35) - bstValues
                End If
                If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value Then
                    ' Clear-then-set as above, with 32 selecting bit 5.
                    ParaSend(35) = ParaSend(35) - bstValues Or 32
                End If
                If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                    ' 64 selects bit 6.
                    ParaSend(35) = ParaSend(35) - bstValues Or 64
                End If
            End If

            If Device.DevicePara(ParaNames.PinCode).Changed = 1 Then
                ' A PIN shorter than four characters (or none) is padded with zero bytes.
                VarString = CStr(Device.DevicePara(ParaNames.PinCode).Value).PadRight(4, Chr(0))
                ' Each of the four characters becomes one byte through Asc.
                ParaSend(36) = Asc(Mid(VarString, 1, 1))
                ParaSend(37) = Asc(Mid(VarString, 2, 1))
                ParaSend(38) = Asc(Mid(VarString, 3, 1))
                ParaSend(39) = Asc(Mid(VarString, 4, 1))

            End If

            'Language Text
            If Device.DevicePara(ParaNames.IntroText).Changed = 1 Then
                ' VarString is consumed character by character to test whether the text holds only
                ' spaces.
                VarString = Device.DevicePara(ParaNames.IntroText).Value
                BiCalculation = True
                ' Each pass drops the leading character if it is a space. The loop stops at the
                ' first non-space, so an all-space text, or an empty one, keeps BiCalculation
                ' True.
                For laenge = 0 To Len(VarString) - 1
                    ' CompareMethod.Text makes the comparison case-insensitive; for a space this
                    ' has no effect.
                    If StrComp(Left(VarString, 1), " ", CompareMethod.Text) <> 0 Then
                        BiCalculation = False
                        Exit For
                    End If
                    VarString = Right(VarString, VarString.Length - 1)
                Next laenge
                VarString = Device.DevicePara(ParaNames.IntroText).Value
                ' The original text is restored before this test, so only a blank text is
                ' replaced.
                If BiCalculation = True Then
                    ' A blank text becomes two 16-character halves, each a null character followed
                    ' by 15 spaces.
                    VarString = vbNullChar & "               " & vbNullChar & "               "
                End If

                ' Characters 1 to 32 go to bytes 48 to 79; a shorter text is padded with zeros.
                VarString = VarString.PadRight(32, Chr(0))
                ' Only characters 1 to 32 are sent, so a longer text is cut at 32 characters.
                For i = 48 To 79
                    ' Character position i - 47 maps to byte i, so byte 48 takes character 1 and
                    ' byte 79 takes character 32; DeviceTextCode turns each character into its
                    ' byte.
                    ParaSend(i) = DeviceTextCode(Mid(VarString, i - 47, 1))
                Next
            End If
            ' After building, Saved is set to Value for every parameter; the Changed flags stay
            ' set until SendParameters checks the read-back.
            For i = 0 To UBound(Device.DevicePara)
                Device.DevicePara(i).Saved = Device.DevicePara(i).Value
            Next

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("WriteParaSend, " & ex.ToString, "Calypso.vb")

            End If
        End Try
    End Function

    Public Overrides Function WriteServiceParaSend()

        Dim i As Long
        Dim index As Integer
        Dim Bytepointer As Long
        Dim VarString As String

        Try
            ' Same copy as in WriteParaSend: ParaSend index i is device byte i + 16.
            For i = 0 To UBound(ParaSend)
                ParaSend(i) = DeviceParameterData(i + 16)
            Next


            ' Mode 0 sends the copied block unchanged.
            If ServiceMode >= 1 Then
                index = ParaNames.FilterTime
                ' Any of the four counter flags sets bit 6 once. The four counters share one flag,
                ' so resetting one of them is signalled the same way as resetting all four.
                If Device.DevicePara(index).Changed = 1 Or Device.DevicePara(ParaNames.BlowerTime).Changed = 1 Or Device.DevicePara(ParaNames.StandByTime).Changed = 1 Or Device.DevicePara(ParaNames.TherapyTime).Changed = 1 Then
                    ' Byte 12 is device byte 28. The flag is combined with Or, so bit 6 is set
                    ' without touching the other bits of the copied byte.
                    ParaSend(12) = ParaSend(12) Or 64
                End If
                'Serviceaddresse
                If prFrmTimesCounters.PnlSNSerivce.Visible Then
                    index = ParaNames.SerialNumber
                    ' Under Option Strict Off, Changed is compared with the text "1" after
                    ' conversion, which behaves like the numeric comparison used elsewhere.
                    If Device.DevicePara(index).Changed = "1" Then
                        Bytepointer = 40
                        VarString = Device.DevicePara(index).Value
                        ' The serial fills bytes 40 to 47, device bytes 56 to 63, one character
                        ' per byte. A shorter serial is padded with spaces and a longer one is
                        ' cut: "AB12" is sent as A, B, 1, 2 and four spaces.
                        Do While Bytepointer < 48
                            If Len(VarString) > 0 Then
                                ParaSend(Bytepointer) = Asc(Left(VarString, 1))
                                VarString = Mid(VarString, 2)
                            Else
                                ' The padding here is spaces, unlike the zero padding used for the
                                ' PIN and intro text.
                                ParaSend(Bytepointer) = Asc(" ")
                            End If
                            Bytepointer = Bytepointer + 1
                        Loop
                    End If
                End If


                ' Mode 2 also sets bit 7 of the same byte when the standby real-time counter
                ' changed.
                If ServiceMode = 2 Then 'TH
                    index = ParaNames.StandByRealTime
                    If Device.DevicePara(index).Changed = 1 Then
                        ' Or keeps bit 6 if it was set above, so both flags can go in one send.
                        ParaSend(12) = ParaSend(12) Or 128
                    End If
                    'Serviceaddresse
                    index = ParaNames.SerialNumber
                    ' In mode 2 the serial is written whenever it changed, whether or not the
                    ' entry panel is visible.
                    If Device.DevicePara(index).Changed = 1 Then
                        Bytepointer = 40
                        VarString = Device.DevicePara(index).Value
                        Do While Bytepointer < 48
                            If Len(VarString) > 0 Then
                                ParaSend(Bytepointer) = Asc(Left(VarString, 1))
                                VarString = Mid(VarString, 2)
                            Else
                                ParaSend(Bytepointer) = Asc(" ")
                            End If
                            Bytepointer = Bytepointer + 1
                        Loop
                    End If
                End If


            End If

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("WriteSerivceParaSend, " & ex.ToString, "Calypso.vb")
            End If
        End Try
    End Function

    Public Overrides Sub SendParametersClickedDuringReal()
        Try
            ' The same send path as the settings button, followed by a refresh of both affected
            ' views.
            SendParameters(False, False)

            'Darstellung aktualliesieren im Context prDeviceHandle
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            ' The patient view is refreshed too, because it shows the mode, the pressure and the
            ' serial number.
            prDeviceHandle.WriteValuesofView(prFrmPatient)
        Catch ex As Exception
            Log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try
    End Sub

    'Zum Schreiben von Patienten oder Geraeteparameter neue Daten vorhanden
    '(auf Änderungen von Geraeteparamtern eingehen!)
    Public Overrides Function IsAllChangesSaved() As Boolean
        'Bool -> True: Save OK,  False: Save Notwendig

        Dim PNameSaveFlag As Boolean = False
        ' Four independent flags: patient file not saved, patient data changed, therapy parameters
        ' changed, service counters changed.
        Dim SNameSaveFlag As Boolean = False
        Dim DVParaTherapyFlag As Boolean = False
        Dim DVParaTimeCounterFlag As Boolean = False
        ' True means the caller may continue; only a Cancel answer below returns False.
        Dim ret As Boolean = True
        Dim SaveQuestion As Long
        Dim aeventargs As EventArgs
        Dim obj As Object

        Dim i As Long
        Dim m As Long

        Try


            'Patientenstammdaten geändert
            For i = LBound(Device.PatientPara) To UBound(Device.PatientPara)
                ' Any changed patient field marks the patient master data for saving.
                If Device.PatientPara(i).Changed = 1 Then
                    SNameSaveFlag = True
                End If
            Next i

            'Patienten noch nicht gespeichert
            If Not PatDataSave Then
                ' PatDataSave False means the patient file still needs saving.
                PNameSaveFlag = True
            End If


            For m = LBound(Device.DevicePara) To UBound(Device.DevicePara)
                ' BlowerState is skipped, so a change to it never triggers a question.
                If Not m = ParaNames.BlowerState Then
                    If Device.DevicePara(m).Changed = 1 Then
                        'siehe deklaration: wert ge?ndert und breich 1 kleiner 3++ sowie 8 kleiner 11++
                        If m = 2 Or (m > 3 And m < 8) Or (m > 8 And m < 11) Then
                            ' Service mode data changed = True
                            DVParaTimeCounterFlag = True
                        Else
                            ' Realtime therapy data changed = True
                            DVParaTherapyFlag = True
                        End If
                    End If
                End If

            Next m

            ' The send questions are asked only while online; the file-save question below is also
            ' asked offline.
            If Online Then

                ' The save question appears once if any of the four flags is set.
                If PNameSaveFlag Or SNameSaveFlag Or DVParaTherapyFlag Or DVParaTimeCounterFlag Then
                    'Question - save changes
                    SaveQuestion = MsgBox(prFrmMain.IniLng(50) & vbCrLf & prFrmMain.IniLng(51), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, ProgName)

                    'Antwort: Ja (6) nein (7) Abbrechen (2)
                    Select Case SaveQuestion
                        ' MsgBoxResult values: 6 is Yes, 7 is No and 2 is Cancel. After Yes the
                        ' method goes on to the later questions; other answers fall through the
                        ' same way.
                        Case 6
                            If DVParaTherapyFlag Then
                                SelectView(MainViews.ParameterSettings)

                                'Frage ob send durchzuführen
                                If MsgBox(prFrmMain.IniLng(52) & vbCrLf & prFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then

                                    ' Therapy changes switch to the settings view and send only if
                                    ' the user agrees.
                                    SendParametersClicked()
                                End If

                            End If

                            ' Service-counter changes are handled after therapy changes, in the
                            ' times view.
                            If DVParaTimeCounterFlag Then
                                SelectView(MainViews.TimesAndCounters)
                                If MsgBox(prFrmMain.IniLng(52) & vbCrLf & prFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    SendServiceParametersClicked()
                                End If

                            End If
                        ' No returns True at once and skips every later question, including the
                        ' patient and file saves.
                        Case 7
                            'dann zurück ohne Speichern
                            ret = True
                            Return ret

                        ' Cancel returns False, which tells the caller to stop.
                        Case 2
                            ret = False
                            Return ret

                    End Select

                End If

                'Patientenstammdaten geändert ?
                If SNameSaveFlag Then
                    ' Changed patient data switches to the patient view first, so the user sees
                    ' the data being asked about.
                    SelectView(MainViews.Patient)
                    'SaveQuestion an Benutzer stellen
                    If MsgBox(prFrmMain.IniLng(54) & vbCrLf & prFrmMain.IniLng(55), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                        'Patienten speichern
                        AcceptPatientDataClicked()
                        ' An accepted patient record also raises the file-save flag, so the next
                        ' question follows.
                        PNameSaveFlag = True
                    End If

                End If
            End If

            ' Geräteparameter geändert und nicht im Realtime laufen ?
            If PNameSaveFlag Then

                'SaveQuestion an Benutzer stellen?
                If MsgBox(prFrmMain.IniLng(56) & vbCrLf & prFrmMain.IniLng(57), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    ' The question is asked whenever the patient file is unsaved or patient data
                    ' were just accepted.
                    SelectView(MainViews.Patient)


                    ' Saving is refused while real-time data are running; only the error message
                    ' appears then.
                    If Not DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                        ' Without an open file the user is sent to Save As, otherwise to Save.
                        ' Both handlers receive Nothing as sender and event arguments.
                        If Not FileOpened Then
                            'Falls keine Datei geöffnet, gehe zu Speichern unter
                            prFrmMain.MnuSaveAs_Click(obj, aeventargs)
                        Else
                            'Daten sichern ?
                            prFrmMain.MnuSave_Click(obj, aeventargs)
                        End If
                    Else
                        'Fehler - Realtime laeuft
                        MsgBox(prFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)


                    End If
                End If

            End If

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("IsAllChangesSaved, " & ex.ToString, "Calypso")

            End If
        End Try
        ' Also reached after an exception, which returns the current value of ret, normally True.
        Return ret
    End Function

    Public Overrides Function CheckDevicePower() As Integer
        ' Always reports 2 without contacting the device.
        Return 2
    End Function

    ''Erstelle Benutzeroberflaeche Settings View
    Public Overrides Function WriteValuesOfView(ByVal Frm As FrmSettings)
        'Anzeigefüllen

        Dim i As Integer
        ' The two 16-character halves of the 32-character intro text.
        Dim Introtext1 As String
        Dim Introtext2 As String

        Try


            ' Lists are filled only on the first pass; later calls only change the selections.
            If Not Frm.IsInitialized Then


                'Modus füllen
                With Frm.CboMode
                    .Items.Clear()
                    ' A single entry, so SelectedIndex below only works for mode 0; any other
                    ' value throws, and the catch skips the rest of the refresh.
                    .Items.Add("MonoLevel")
                End With
                'IntroText füllen
                With Frm.CboIntroText
                    .Items.Clear()
                    ' Items 0 to 17 are preset names, and index 18 is the language entry added
                    ' next, which SelectedIndex 18 picks below.
                    For i = 1 To 18
                        .Items.Add("Intro" & i)
                    Next
                    ' This entry at index 18 is the one selected on every refresh.
                    .Items.Add(prFrmMain.DeviceLng(32))
                End With

                'Startzeit füllen
                With Frm.CboSTime
                    .Items.Clear()
                    i = 0
                    'Softstart wird dem Text formatiert
                    Do While i * Device.DevicePara(ParaNames.SoftStartTime).VStep + Device.DevicePara(ParaNames.SoftStartTime).Min <= Device.DevicePara(ParaNames.SoftStartTime).Max

                        ' Items run from Min to Max in steps of VStep and show value / Convert
                        ' with the unit. With Min 0, VStep 5, Max 30 and Convert 1 this gives 7
                        ' items, 0 to 30.
                        .Items.Add((i * Device.DevicePara(ParaNames.SoftStartTime).VStep + Device.DevicePara(ParaNames.SoftStartTime).Min) / Device.DevicePara(ParaNames.SoftStartTime).Convert & " " & Device.DevicePara(ParaNames.SoftStartTime).Unit)
                        i = i + 1

                    Loop
                End With
                'Druck 1 fuellen
                With Frm.CboPress1
                    .Items.Clear()
                    i = 0
                    'Druckeinheit formatieren
                    Do While i * Device.DevicePara(ParaNames.PressureInsp).VStep + Device.DevicePara(ParaNames.PressureInsp).Min <= Device.DevicePara(ParaNames.PressureInsp).Max
                        ' Pressure items use one decimal; for example, Min 40, VStep 5 and Convert
                        ' 10 give "4.0", "4.5" and so on, each followed by the unit.
                        .Items.Add(Format((i * Device.DevicePara(ParaNames.PressureInsp).VStep + Device.DevicePara(ParaNames.PressureInsp).Min) / Device.DevicePara(ParaNames.PressureInsp).Convert, "0.0") & " " & Device.DevicePara(ParaNames.PressureInsp).Unit)
                        i = i + 1
                    Loop
                End With
            End If


            With Frm.CboMode
                .ForeColor = Color.Black
                ' WriteDeviceParameters always stores mode 0, which matches the single entry.
                .SelectedIndex = Device.DevicePara(ParaNames.Mode).Value
            End With

            With Frm.LblAutomatic
                .ForeColor = Color.Black
            End With

            With Frm.LblAutomaticValue
                .AutoSize = True
                ' AutoState 1 shows DeviceLng(18); any other value shows DeviceLng(19).
                If Device.DevicePara(ParaNames.AutoState).Value = 1 Then
                    .Text = prFrmMain.DeviceLng(18)
                Else
                    .Text = prFrmMain.DeviceLng(19)
                End If
                .ForeColor = Color.Black
            End With

            With Frm.TxtPINCode
                ' The PIN is shown as stored, including any Chr(0) characters decoded from the
                ' device.
                .Text = Device.DevicePara(ParaNames.PinCode).Value
                .ForeColor = Color.Black
            End With

            'Text für Introtext fuellen
            If Len(Device.DevicePara(ParaNames.IntroText).Value) > 16 Then
                ' Longer than 16 characters: the first 16 and the next 16 go to the two boxes,
                ' with trailing spaces trimmed. For example, "Good night      Sleep well      "
                ' shows "Good night" and "Sleep well".
                Introtext1 = Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                Introtext1 = Introtext1.TrimEnd(" "c)
                Frm.TxtIntro1.Text = Introtext1
                ' Mid from position 17 takes at most 16 characters, so anything past 32 is not
                ' shown.
                Introtext2 = Mid(Device.DevicePara(ParaNames.IntroText).Value, 17, 16)
                Introtext2 = Introtext2.TrimEnd(" "c)
                Frm.TxtIntro2.Text = Introtext2
            ElseIf Len(Device.DevicePara(ParaNames.IntroText).Value) <= 16 Then
                ' Up to 16 characters fill only the first box, and the second is cleared.
                Introtext1 = Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                Introtext1 = Introtext1.TrimEnd(" "c)
                Frm.TxtIntro1.Text = Introtext1
                Frm.TxtIntro2.Text = ""
            Else
                Frm.TxtIntro1.Text = ""
                Frm.TxtIntro2.Text = ""
            End If

            Frm.TxtIntro1.ForeColor = Color.Black
            Frm.TxtIntro2.ForeColor = Color.Black

            Frm.CboIntroText.ForeColor = Color.Black
            ' Always selects the language entry at index 18, whatever the intro text holds.
            Frm.CboIntroText.SelectedIndex = 18

            'Cbo Startzeit
            With Frm.CboSTime
                ' The selected index is (Value - Min) / VStep, the reverse of the list built
                ' above. With Min 0 and VStep 5, Value 15 selects index 3; a value off the step
                ' grid rounds to the nearest index.
                .ForeColor = Color.Black
                'Wenn Wert veraendert wurde -> setze auf alten Wert
                .SelectedIndex = (Device.DevicePara(ParaNames.SoftStartTime).Value - Device.DevicePara(ParaNames.SoftStartTime).Min) / Device.DevicePara(ParaNames.SoftStartTime).VStep
            End With

            'Cbo Druck 1
            With Frm.CboPress1
                ' Same reverse mapping for pressure: with Min 40 and VStep 5, Value 60 selects (60
                ' - 40) / 5 = 4, shown as "6.0".
                .ForeColor = Color.Black
                'Wenn Wert veraendert wurde -> setze auf alten Wert
                .SelectedIndex = (Device.DevicePara(ParaNames.PressureInsp).Value - Device.DevicePara(ParaNames.PressureInsp).Min) / Device.DevicePara(ParaNames.PressureInsp).VStep
            End With


        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("WriteValuesOfView(FrmSettings), " & ex.ToString, "MonoLevel")

            End If
        End Try

    End Function

    'Aktualliesiere Service Timer and Conters
    Public Overrides Function WriteValuesOfView(ByVal Frm As FrmTimesCounters)
        Dim snvalid As Boolean
        Dim snString As String

        Try

            ' Both branches show the filter hours the same way. Unlike DesignView, only the text
            ' and colour are refreshed, not the positions.
            If ServiceMode = 1 Or ServiceMode = 2 Then    ' WZ

                With Frm.LblFilterAgeValue
                    .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            Else

                With Frm.LblFilterAgeValue
                    .Text = Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            End If


            ' Only the mode-0 branch hides the text box; in both branches the standby hours are
            ' refreshed the same way.
            If ServiceMode = 0 Then
                Frm.TxtStandby.Visible = False

                With Frm.LblStandbyValue
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            Else
                With Frm.LblStandbyValue
                    .Text = Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With


            End If

            If ServiceMode = 0 Then
                'Blower Runtime
                With Frm.LblBlowerRValue
                    .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            Else
                'Blower Runtime
                With Frm.LblBlowerRValue
                    .Text = Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            End If
            If ServiceMode = 0 Then
                'TherapyRuntime
                With Frm.LblTherapyValue
                    .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With
            Else
                'TherapyRuntime
                With Frm.LblTherapyValue
                    .Text = Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            End If

            ' The internal counters exist only in the non-zero modes that DesignView lays out; in
            ' mode 0 their labels are not touched.
            If ServiceMode = 1 Then

                'Standby Realtime
                With Frm.LblIStandbyValue
                    .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

                'Blower Real Run
                With Frm.LblIBlowerRValue
                    .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            ElseIf ServiceMode = 2 Then

                'Standby Realtime
                With Frm.LblIStandbyValue
                    .Text = Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

                'Blower Real
                With Frm.LblIBlowerRValue
                    .Text = Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                    .ForeColor = Color.Black
                End With

            End If


            ' In mode 1 an invalid serial refills the entry box from the stored value; a valid
            ' serial leaves the box, which is hidden, unchanged.
            If ServiceMode = 1 Then ' Changed This for Serial Number Again

                'Serial Number Check
                snvalid = False

                ' Trimmed and cut to 16 characters, the same way as in DesignView, so the check
                ' gives the same result for the same stored value.
                snString = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))

                snvalid = RCIParameterDefinition.isSerialNumberValid(snString)
                If Not snvalid Then
                    With Frm.TxtSNPnl
                        .Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
                    End With
                End If

            End If

        Catch ex As Exception
            ' Unlike the other handlers here, this one reports errors without checking Debugvar.
            ErrorMessage("WriteValuesOfView(FrmTimesCounters), " & ex.ToString, "AutoTREND")
        End Try
    End Function

End Class
