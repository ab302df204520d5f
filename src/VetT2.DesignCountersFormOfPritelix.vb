' Lays out and fills the times-and-counters form held in prFrmTimesCounters for the current
' device. Each panel, label, box and button is sized as a fraction of the form's width W and
' height H, and values come from DevicePara, divided by each parameter's Convert factor, shown in
' read-only labels or in editable text boxes and combo lists. ServiceMode 0, 1 or 2 decides which
' rows are editable and which lower panels appear. Whether the current device ID is in a
' thirteen-ID group or a five-ID group changes texts, hides rows and shifts positions. Rows stack
' by advancing a running BorderY by PnlHeight plus SpaceY, so a skipped row moves the later ones
' up. At the end the visible bottom buttons are spaced evenly and IsInitialized is set, while any
' exception is logged and not raised further.
Imports System.Windows.Forms
Imports System.Drawing
Imports ObdeRa.devicelog

Partial Public Class VetT2
Inherits Device

    ''' <summary>
    ''' Works on the form object and on DevicePara, and reads prDeviceHandle for saved values. Apart
    ''' from control properties and the Fonts and Brush fields, it writes back only the Changed flag
    ''' of AlarmClockState and, through SaveParaChanges, the alarm hour and minute.
    ''' </summary>
    Protected Sub designCountersFormOfPritelix()

        ' myPen and drawFormat are disposed in the Finally block, so both GDI objects are released
        ' whether the layout finishes or fails part way.
        Dim myPen As New Pen(Color.DarkGoldenrod)
        Dim drawFormat As New StringFormat()
        Try
            'holt Daten vom Formular
            Dim x As FrmTimesCounters
            x = prFrmTimesCounters
            drawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            Fonts = FontNormal 'Schriftart zuweisen
            ' The Brush left by an earlier call is disposed before a new one is assigned, so
            ' repeated calls do not pile up undisposed brushes. The Nothing check covers the first
            ' call.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black) 'Schriftfarbe zuweisen
            '___________________________________________________________________________________________________________
            'Variablendeklaration

            Dim W As Long = x.Width
            ' All positions below are fractions of these two form dimensions. The worked numbers
            ' in later comments assume W = 1000 and H = 800.
            Dim H As Long = x.Height
            ' Later branches disable these two boxes only in some modes or device groups. Enabling
            ' them first stops a disabled state from an earlier call on the same form from
            ' carrying over.
            x.TxtFilterAge.Enabled = True
            x.TxtTherapy.Enabled = True

            Dim i As Integer
            Dim d As Long
            Dim BorderX As Long
            Dim BorderY As Long
            Dim SpaceY As Long
            Dim PnlWidth As Long
            Dim PnlHeight As Long

            ' Left column panel for the counter rows: 45% of the form width, and 40% of the height
            ' in mode 2 or 45% otherwise. With H = 800 that is 320 or 360 pixels, and with W =
            ' 1000 the width is 450.
            With x.PnlCounter
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(W * 0.45)
                If ServiceMode = 2 Then
                    .Height = CInt(H * 0.4)
                Else
                    .Height = CInt(H * 0.45)
                End If
                ' i is 3% of H (24 for H = 800). It is kept unchanged to the end as the top of the
                ' two upper panels and as the vertical gap between stacked outer panels.
                i = CInt(H * 0.03)
                .Top = i
                .Left = CInt(W * 0.04)
                .Parent = x
            End With

            ' Caption label of the counter panel, placed at small fixed fractions of W and H. The
            ' same offsets are reused for the captions of every other outer panel below.
            With x.LblCounter
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(0)
                .Left = CInt(0.0282 * W)
                .Top = CInt(0.00675 * H)
            End With

            ' Row geometry for the left column: SpaceY is the gap between rows, BorderX the left
            ' inset, PnlWidth 96% of the panel width, and BorderY the running top of the next row.
            ' BorderY starts below the caption.
            SpaceY = CLng(0.015 * x.PnlCounter.Height)
            BorderX = CLng(0.02 * x.PnlCounter.Width)
            BorderY = CLng(0.054 * H)
            PnlWidth = CLng(0.96 * x.PnlCounter.Width)
            ' The panel height minus eight gaps and the caption inset is split into seven equal
            ' row heights. With a 360-pixel panel and H = 800: SpaceY = CLng(5.4) = 5, BorderY =
            ' CLng(43.2) = 43, PnlHeight = CLng(277 / 7) = 40. PnlHeight is also reused for the
            ' right column and the lower panels.
            PnlHeight = CLng((x.PnlCounter.Height - 8 * SpaceY - BorderY) / 7)

            'Filter Druckluftantrieb
            With x.PnlFilterD
                ' First row slot of the left column. Each later row copies this Left, Width and
                ' Height and differs only in Top.
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.LblFilterD
                .AutoSize = True
                ' For the thirteen device IDs listed here, the caption adds the resource text at
                ' index 60 (default "Change Filter") in parentheses; every other device gets
                ' ServiceLng(39) there. The Or operators do not short-circuit, so every comparison
                ' is evaluated.
                If (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2CPAP.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2AUTOCPAP.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.CARAAUTOCPAP.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.CARACPAP.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.PRUEFENPOINT2.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALCPAP.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID) Or
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID) Then
                    Dim DescriptionChangeFilter As String = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 60, "Change Filter")
                    .Text = PRFrmMain.ServiceLng(1) & " (" & DescriptionChangeFilter & ")"
                Else
                    .Text = PRFrmMain.ServiceLng(1) & " (" & PRFrmMain.ServiceLng(39) & ")"
                End If
                .Left = CInt(0.02 * PnlWidth)
                ' Centres the label vertically in the row as (PnlHeight - label height) / 2. For a
                ' 13-pixel label in a 40-pixel row that is 13.5, which CInt rounds to the even 14.
                ' Text is set before this line so AutoSize has already given the label its final
                ' height.
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The combo takes 30% of the row width, starting at 65%, so it spans 65%–95% of the
            ' row.
            With x.CboFilterD
                .Width = CInt(PnlWidth * 0.3)
                .Left = CInt(0.65 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With

            With x.LblFilterDValue
                .AutoSize = True
                ' The read-only value ends at 75% of the row, inside the area of the combo; only
                ' one of the two is shown. Left is computed from the label's width before its Text
                ' is assigned below.
                .Left = CInt(0.75 * PnlWidth - .Width)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' A filter cycle equal to its minimum shows the text DeviceLng(19); any other value
            ' shows Value / Convert with no decimals plus " h", for example 5000 / 1000 gives "5
            ' h".
            If DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Min Then
                x.LblFilterDValue.Text = PRFrmMain.DeviceLng(19)
            Else
                x.LblFilterDValue.Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"
            End If

            ' Mode 0 shows only the read-only label; every other mode shows the combo so the cycle
            ' can be chosen.
            If ServiceMode = 0 Then
                x.LblFilterDValue.Visible = True
                x.CboFilterD.Visible = False
            Else
                x.LblFilterDValue.Visible = False
                x.CboFilterD.Visible = True
            End If

            With x.CboFilterD
                .Items.Clear()
                ' When the parameter minimum is 3000, the first list entry is the DeviceLng(19)
                ' text and the numeric entries start at Min + VStep (d = 1). This keeps list index
                ' k equal to (Value - Min) / VStep for both layouts.
                If DevicePara(ParaNames.FilterCycle).Min = 3000 Then
                    .Items.Add(PRFrmMain.DeviceLng(19))
                    d = 1
                Else
                    d = 0
                End If

                ' Adds one entry per step from the start value while Min + d * VStep stays within
                ' Max. For example Min 3000, VStep 1000, Max 6000 and Convert 1000 give
                ' DeviceLng(19), "4 h", "5 h", "6 h".
                While (d * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) <= DevicePara(ParaNames.FilterCycle).Max
                    x.CboFilterD.Items.Add((d * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
                    d = d + 1
                End While

                ' Selects the entry for the current value: (Value - Min) / VStep, so in the
                ' example above 5000 selects index 2, "5 h". Convert.ToInt32 rounds a value
                ' between steps to the nearest index.
                .SelectedIndex = System.Convert.ToInt32((DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep)
            End With
            ' This row is never laid out here, and BorderY does not advance for it, so the
            ' filter-age row directly follows the filter row.
            x.PnlBlowerD.Visible = False
            x.TxtBlowerD.Visible = False

            ' Moves BorderY to the next row slot: 43 + 40 + 5 = 88 in the worked example.
            BorderY = BorderY + PnlHeight + SpaceY

            'Filter Zeit
            With x.PnlFilterAge
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.LblFilterAge
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(3)
                .Left = CInt(0.02 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' Fixed-width text box: LblTest is loaded with seven digits and auto-sized, and the
            ' box gets 110% of that width and the same height. The entry therefore fits a
            ' seven-digit value in the current font.
            With x.TxtFilterAge
                .BorderStyle = BorderStyle.None
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                x.LblTest.AutoSize = True
                x.LblTest.Text = "9999999"
                .Width = CInt(x.LblTest.Width * 1.1)
                .Height = x.LblTest.Height
                ' The box ends at the middle of the row, and the value label below starts there
                ' with the text " h". When the box is shown the label reads as its unit; otherwise
                ' the label carries the whole value.
                .Left = CInt(0.5 * PnlWidth - .Width)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With

            With x.LblFilterAgeValue
                .AutoSize = True
                .Text = " h"
                .Left = CInt(0.5 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The delete button for the filter age is made visible in every mode. It is 80% of the
            ' row height and placed where the combo sits in the first row.
            With x.BtnFADelete
                .Visible = True
                .Height = CInt(PnlHeight * 0.8)
                .Width = CInt(PnlWidth * 0.3)
                .Left = CInt(0.65 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = PRFrmMain.BackColor
                .Text = PRFrmMain.ServiceLng(44)
            End With
            ' Mode 2 shows an editable box. Mode 1 on the five-ID group shows the box disabled, so
            ' the value is visible but cannot be typed. All other cases hide the box and use the
            ' label.
            If ServiceMode = 2 Then
                x.TxtFilterAge.Visible = True

            ElseIf ServiceMode = 1 And
					(devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID) Then
                x.TxtFilterAge.Visible = True
                x.TxtFilterAge.Enabled = False
            Else
                x.TxtFilterAge.Visible = False

            End If
            ' Follows the same split as the visibility test above: the value (one decimal) goes
            ' into the text box wherever the box is shown, and into the label with " h" appended
            ' otherwise.
            If ServiceMode = 2 Or (ServiceMode = 1 And
                                            (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					                         devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					                         devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					                         devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					                         devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Then
                x.TxtFilterAge.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0")
            Else
                x.LblFilterAgeValue.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"

            End If
            'Standby
            If ServiceMode <> 2 And (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID) Then
                ' The standby row is dropped only for the five-ID group outside mode 2. BorderY is
                ' then not advanced, so the blower and therapy rows move up one slot.
                x.PnlStandby.Visible = False
            Else
                x.PnlStandby.Visible = True
                ' Row advanced only when the standby row is shown; the blower section below
                ' advances again for its own slot.
                BorderY = BorderY + PnlHeight + SpaceY

                With x.PnlStandby
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.TxtStandby
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    ' Same seven-digit sizing as for the filter age box, so all editable count
                    ' boxes line up at the row middle.
                    x.LblTest.AutoSize = True
                    x.LblTest.Text = "9999999"
                    .Width = CInt(x.LblTest.Width * 1.1)
                    .Height = x.LblTest.Height
                    .Left = CInt(0.5 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                End With

                With x.LblStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = CInt(0.5 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.BtnSBDelete
                    .Height = CInt(PnlHeight * 0.8)
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With

                ' Mode 0 shows only the value, mode 1 adds the delete button, and mode 2 adds both
                ' the editable box and the delete button.
                If ServiceMode = 0 Then
                    x.TxtStandby.Visible = False
                    x.BtnSBDelete.Visible = False
                ElseIf ServiceMode = 1 Then
                    x.TxtStandby.Visible = False
                    x.BtnSBDelete.Visible = True
                Else
                    x.TxtStandby.Visible = True
                    x.BtnSBDelete.Visible = True
                End If
                ' Modes 0 and 1 put the value with " h" into the label; mode 2 puts the bare
                ' number into the box, and the label keeps " h" as its unit.
                If ServiceMode = 0 Or ServiceMode = 1 Then
                    x.LblStandbyValue.Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
                ElseIf ServiceMode = 2 Then
                    x.TxtStandby.Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0")
                End If

            End If

            'Gesamtlaufzeit Verdichter
            BorderY = BorderY + PnlHeight + SpaceY

            ' Blower runtime row in the next slot. In the worked example it is the fourth row (Top
            ' 178) when the standby row is shown, or the third (Top 133) when it is not.
            With x.PnlBlowerR
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.LblBlowerR
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(5)
                .Left = CInt(0.02 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.TxtBlowerR
                .BorderStyle = BorderStyle.None
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                x.LblTest.AutoSize = True
                x.LblTest.Text = "9999999"
                .Width = CInt(x.LblTest.Width * 1.1)
                .Height = x.LblTest.Height
                .Left = CInt(0.5 * PnlWidth - .Width)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With

            With x.LblBlowerRValue
                .Visible = True
                .AutoSize = True
                .Text = " h"
                .Left = CInt(0.5 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.BtnBlowerRDelete
                .Height = CInt(PnlHeight * 0.8)
                .Width = CInt(PnlWidth * 0.3)
                .Left = CInt(0.65 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = PRFrmMain.BackColor
                .Text = PRFrmMain.ServiceLng(44)
            End With

            ' Mode 0 hides box and delete button. Mode 1 outside the five-ID group shows only the
            ' delete button. Every other case, including mode 1 on the five-ID group and mode 2,
            ' shows both.
            If ServiceMode = 0 Then
                x.TxtBlowerR.Visible = False
                x.BtnBlowerRDelete.Visible = False
            ElseIf ServiceMode = 1 And Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID) Then
                x.TxtBlowerR.Visible = False
                x.BtnBlowerRDelete.Visible = True
            Else
                x.TxtBlowerR.Visible = True
                x.BtnBlowerRDelete.Visible = True
            End If
            ' The label gets the value in exactly the cases where the box is hidden above;
            ' otherwise the box gets the bare number and the label keeps " h".
            If ServiceMode = 0 Or (ServiceMode = 1 And Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Then
                x.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
            Else
                x.TxtBlowerR.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0")

            End If

            'Gesamtlaufzeit Therapie
            BorderY = BorderY + PnlHeight + SpaceY

            ' Therapy runtime row, the last row of the left column.
            With x.PnlTherapy
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.LblTherapy
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(6)
                .Left = CInt(0.02 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.TxtTherapy
                ' The box is made visible here and hidden again below for the modes that only show
                ' the value.
                .Visible = True
                .BorderStyle = BorderStyle.None
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                x.LblTest.AutoSize = True
                x.LblTest.Text = "9999999"
                .Width = CInt(x.LblTest.Width * 1.1)
                .Height = x.LblTest.Height
                .Left = CInt(0.5 * PnlWidth - .Width)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With

            With x.LblTherapyValue
                .Visible = True
                .AutoSize = True
                .Text = " h"
                .Left = CInt(0.5 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.BtnTherapyDelete
                .Visible = True
                .Height = CInt(PnlHeight * 0.8)
                .Width = CInt(PnlWidth * 0.3)
                .Left = CInt(0.65 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = PRFrmMain.BackColor
                .Text = PRFrmMain.ServiceLng(44)

            End With
            ' Four cases: mode 0 is read-only; mode 1 outside the five-ID group hides the box but
            ' keeps delete; mode 1 on the five-ID group shows the box disabled; anything else, in
            ' practice mode 2, shows an editable box.
            If ServiceMode = 0 Then
                x.TxtTherapy.Visible = False
                x.BtnTherapyDelete.Visible = False

            ElseIf ServiceMode = 1 And Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID) Then
                x.TxtTherapy.Visible = False
                x.BtnTherapyDelete.Visible = True

            ElseIf ServiceMode = 1 And (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID) Then
                x.TxtTherapy.Visible = True
                x.TxtTherapy.Enabled = False
                x.BtnTherapyDelete.Visible = True
            Else
                x.TxtTherapy.Visible = True
                x.TxtTherapy.Enabled = True
                x.BtnTherapyDelete.Visible = True
            End If

            ' Matches the cases above. Label with " h" for mode 0 and mode 1 outside the five-ID
            ' group; box for mode 1 on the five-ID group and mode 2. A ServiceMode outside 0–2
            ' writes neither.
            If ServiceMode = 0 Or (ServiceMode = 1 And Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Then
                x.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
            ElseIf (ServiceMode = 1 And (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID)) Or ServiceMode = 2 Then
                x.TxtTherapy.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0")

            End If

            'Panel für die Laufzeit des Druckluftantriebs
            With x.PnlDTA
                ' Upper right panel, holding the date and time rows. It has the same width and top
                ' as the counter panel and starts at 52% of W.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(W * 0.45)
                ' The height leaves room for two rows and their gaps. With a 360-pixel counter
                ' panel, PnlHeight 40 and SpaceY 5 it is 360 - 200 - 30 = 130.
                .Height = CInt(x.PnlCounter.Height - 5 * PnlHeight - 6 * SpaceY)
                .Top = i
                .Left = CInt(W * 0.52)
                .Parent = x
            End With

            With x.LblDTA
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(32)
                .Left = CInt(0.0282 * W)
                .Top = CInt(0.00675 * H)
            End With

            ' Geometry for the right column, computed from PnlDTA's width. PnlHeight is not
            ' recomputed, so right rows match left rows in height; with equal panel widths BorderX
            ' and PnlWidth also come out the same (9 and 432).
            SpaceY = CLng(0.015 * x.PnlCounter.Height)
            BorderX = CLng(0.02 * x.PnlDTA.Width)
            BorderY = CLng(0.054 * H)
            PnlWidth = CLng(0.96 * x.PnlDTA.Width)

            'Datum
            With x.PnlDate
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .Visible = True
            End With

            With x.LblDate
                .AutoSize = True
                .Text = PRFrmMain.NightLng(2)
                .Left = CInt(0.02 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            ' The date picker spans 25%–45% of the row and the time picker 75%–95%, each with its
            ' label just to the left.
            With x.m_DatePicker
                .Width = CInt(0.2 * PnlWidth)
                .Left = CInt(0.25 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With

            With x.LblTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = CInt(0.52 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.m_TimePicker
                .Width = x.m_DatePicker.Width
                .Left = CInt(0.75 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With

            'Zeit
            BorderY = BorderY + PnlHeight + SpaceY

            ' Second row of the right column, coloured with the background colour instead of the
            ' panel colour.
            With x.PnlTime
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End With

            ' The button fills the right half of the row (50%–100%) and is 80% of the row height.
            With x.BtnSendPCTime
                .Height = CInt(PnlHeight * 0.8)
                .Width = CInt(PnlWidth * 0.5)
                .Left = CInt(PnlWidth * 0.5)
                .Top = CInt((PnlHeight - .Height) / 2)
                .BackColor = PRFrmMain.BackColor
                .Text = PRFrmMain.ServiceLng(50)
            End With

            'Panel für den Alarm-Button
            With x.PnlAlarm
                ' Lower right panel for the alarm clock rows, one column wide.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(W * 0.45)
                ' Sized so its bottom meets the bottom of the counter panel. With 360, 40 and 5
                ' the height is 360 - 160 - 20 = 180 and the top is 24 + 360 - 180 = 204, leaving
                ' a 50-pixel gap below PnlDTA (24 + 130 = 154).
                .Height = CInt(x.PnlCounter.Height - 4 * PnlHeight - 4 * SpaceY)
                .Top = x.PnlCounter.Top + x.PnlCounter.Height - .Height
                .Left = CInt(W * 0.52)
                .Parent = x
                .Visible = True
            End With

            With x.LblAlarm
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(48)
                .Left = CInt(0.0282 * W)
                .Top = CInt(0.00675 * H)
            End With

            ' BorderY restarts at the caption inset because rows are placed relative to PnlAlarm,
            ' not to the form.
            SpaceY = CLng(0.015 * x.PnlCounter.Height)
            BorderX = CLng(0.02 * x.PnlDTA.Width)
            BorderY = CLng(0.054 * H)
            PnlWidth = CLng(0.96 * x.PnlDTA.Width)

            'Alarm aktiv
            With x.PnlActiveAlarm
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With x.ChkActiveAlarm
                ' Caption built from two resource strings, indexes 55 and 53, joined by a space,
                ' with defaults used as fallback texts.
                Dim Description As String = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 55, "Alarm Clock function")
                Dim Description2 As String = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 53, "adjustable")
                .Text = Description & " " & Description2
                .Left = CInt(0.02 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .Width = CInt(0.8 * PnlWidth)
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                ' The mapping is inverted: the box is checked when AlarmClock is 0 and unchecked
                ' for any other value. The slumber row colours and the enabling of the alarm
                ' controls below read this checkbox.
                If DevicePara(ParaNames.AlarmClock).Value = 0 Then
                    .Checked = True
                Else
                    .Checked = False
                End If

            End With

            'Alarm setzen
            BorderY = BorderY + PnlHeight + SpaceY

            With x.PnlSlumber

                .Visible = True
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
                ' Panel colour when the alarm checkbox is checked, background colour otherwise.
                ' LblSlumberOnOff and LblSlumberOn follow the same rule.
                If x.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If

            End With

            With x.LblSlumberOn
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(48)
                .Left = CInt(0.02 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                If x.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            End With

            With x.LblSlumberOnOff
                .AutoSize = True
                .Width = CInt(PnlWidth * 0.2)
                .Left = CInt(0.52 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                d = 0
                If x.ChkActiveAlarm.Checked Then
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Else
                    .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
                ' The label shows DeviceLng(19) when AlarmClockState is 0 and DeviceLng(18)
                ' otherwise; the button below shows the other of the two texts.
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Text = PRFrmMain.DeviceLng(19)
                Else
                    .Text = PRFrmMain.DeviceLng(18)
                End If
            End With

            With x.BtnSlumber
                .Height = CInt(PnlHeight * 0.8)
                .Width = CInt(PnlWidth * 0.2)
                .Left = CInt(0.75 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                d = 0
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
                    .Text = PRFrmMain.DeviceLng(18)
                Else
                    .Text = PRFrmMain.DeviceLng(19)
                End If
            End With

            ' A state that differs from the saved value in prDeviceHandle is shown in red and
            ' marked with Changed = 1. A matching state resets the colour to black and Changed to
            ' 0, so the flag always reflects the current comparison.
            If DevicePara(ParaNames.AlarmClockState).Value <> prDeviceHandle.DevicePara(ParaNames.AlarmClockState).Saved Then
                x.LblSlumberOnOff.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                DevicePara(ParaNames.AlarmClockState).Changed = 1

            Else
                x.LblSlumberOnOff.ForeColor = Color.Black
                DevicePara(ParaNames.AlarmClockState).Changed = 0

            End If

            'Alarm Uhrzeit
            BorderY = BorderY + PnlHeight + SpaceY

            With x.PnlAlarmPara
                .Left = BorderX
                .Top = BorderY
                .Width = PnlWidth
                .Height = PnlHeight
            End With

            With x.LblAlarmTime
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(49)
                .Left = CInt(0.02 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With
            ' Holds the alarm time from the hour and minute parameters for the picker.
            Dim newTime As Date
            With x.DTPAlarm
                .Width = CInt(PnlWidth * 0.2)
                .Left = CInt(0.25 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                d = 0
                ' TimeSerial gives the time on the first day of year 1, which is below the minimum
                ' date a DateTimePicker accepts. Adding 1999 years moves it into the accepted
                ' range before it is assigned; only the time part is meaningful.
                newTime = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0)
                newTime = DateAdd(DateInterval.Year, 1999, newTime)

                x.DTPAlarm.Value = newTime

            End With

            ' When the current alarm hour or minute differs from the saved one, the current value
            ' is passed to SaveParaChanges as a Long. Unchanged values are left alone.
            If prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Value <> prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Saved Then
                prDeviceHandle.SaveParaChanges(ParaNames.AlarmClockHour, CLng(prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Value))
            End If
            If prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Value <> prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Saved Then
                prDeviceHandle.SaveParaChanges(ParaNames.AlarmClockMinute, CLng(prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Value))
            End If

            ' Provisional enabling from the checkbox. The AlarmClockState/AlarmClock test further
            ' down sets DTPAlarm.Enabled again in both of its branches and decides the final
            ' state.
            If x.ChkActiveAlarm.Checked Then
                x.DTPAlarm.Enabled = True
            Else
                x.DTPAlarm.Enabled = False
            End If

            'Schlummer
            With x.LblSlumber
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(37)
                .Left = CInt(0.52 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
            End With

            ' Slumber choices occupy the right half of the alarm-parameter row, beside the alarm
            ' time on the left.
            With x.CboSlumber
                .Width = CInt(PnlWidth * 0.2)
                .Left = CInt(0.75 * PnlWidth)
                .Top = CInt((PnlHeight - .Height) / 2)
                .Items.Clear()
                d = 0
                ' Same stepping as the filter list, but a value of 0 shows DeviceLng(19) and other
                ' values are not divided by Convert. With Min 0, VStep 5 and Max 15 the entries
                ' are DeviceLng(19), "5 <Unit>", "10 <Unit>", "15 <Unit>".
                While (d * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) <= DevicePara(ParaNames.AlarmClockSlumber).Max
                    If (d * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) = 0 Then
                        .Items.Add(PRFrmMain.DeviceLng(19))
                    Else
                        .Items.Add((d * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min) & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
                    End If
                    d = d + 1
                End While
                ' The index is (Value - Min) / VStep, so a value of 10 in the example above
                ' selects the third entry.
                .SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
                If x.ChkActiveAlarm.Checked Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            ' Final say on the alarm-parameter row. It is greyed and both controls disabled when
            ' AlarmClockState is 0 or AlarmClock is 1; otherwise the row uses the panel colour and
            ' both controls are enabled, whatever the checkbox gave above.
            If DevicePara(ParaNames.AlarmClockState).Value = 0 Or DevicePara(ParaNames.AlarmClock).Value = 1 Then
                x.PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                x.LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                x.LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                x.DTPAlarm.Enabled = False
                x.CboSlumber.Enabled = False
            Else
                x.PnlAlarmPara.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                x.LblAlarmTime.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                x.LblSlumber.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                x.DTPAlarm.Enabled = True
                x.CboSlumber.Enabled = True
            End If

            ' Mode 0 shows only the two upper panels and the button bar. Service, internal, menu
            ' and serial panels are hidden, and the button panel sits one gap i below the counter
            ' panel.
            If ServiceMode = 0 Then
                x.PnlSCounter.Visible = False
                x.PnlInternal.Visible = False
                x.PnlMenu.Visible = False
                x.PnlSNSerivce.Visible = False
                With x.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(W * 0.93)
                    .Height = CInt(H * 0.1)
                    .Top = i + x.PnlCounter.Top + x.PnlCounter.Height
                    .Left = CInt(W * 0.04)
                    .Parent = x
                End With

            ElseIf ServiceMode = 1 Then
                ' Mode 1: read-only service counters and a reduced internal-parameter panel, then
                ' an optional menu, the buttons and, for devices outside the thirteen-ID group,
                ' the serial panel.
                x.PnlInternal.Visible = True
                ' PnlSCounter is hidden here but still laid out. PnlInternal later takes its Top,
                ' so the internal panel appears directly one gap below the counter panel.
                x.PnlSCounter.Visible = False
                SpaceY = CLng(0.015 * x.PnlCounter.Height)
                BorderX = CLng(0.02 * x.PnlCounter.Width)
                ' Row height taken from the filter row so the lower panels use the same row height
                ' as the counter column.
                PnlHeight = x.PnlFilterD.Height
                PnlWidth = CLng(0.96 * x.PnlCounter.Width)
                BorderY = CLng(0.054 * H)
                With x.PnlSCounter
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(W * 0.93)
                    ' Provisional height; it is replaced once the row inside is placed.
                    .Height = CInt(BorderY + PnlHeight + SpaceY)
                    .Top = i + x.PnlCounter.Top + x.PnlCounter.Height
                    .Left = CInt(W * 0.04)
                    .Parent = x
                End With
                With x.LblSCounter
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(45)
                    .Left = CInt(0.0282 * W)
                    .Top = CInt(0.00675 * H)
                End With

                'Standby
                With x.PnlSStandby
                    .Left = BorderX
                    .Top = BorderY
                    .Height = PnlHeight
                    .Width = CInt(x.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                ' Caption at 2% of the counter-column row width; the service panels reuse PnlWidth
                ' from the counter column for their inner offsets.
                With x.LblSStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSStandbyValue
                    .AutoSize = True
                    .Visible = True
                    ' Right edge at 45% of PnlWidth, so the value appears left of the text-box
                    ' position used in mode 2.
                    .Left = CInt(0.45 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                x.TxtSStandby.Visible = False

                'Gesamtlaufzeit Verdichter (Service)
                With x.PnlSBlowerR
                    ' The blower panel starts 40% of the service panel width to the right. With W
                    ' = 1000 the service panel is 930 wide, the standby panel spans 9–288 and the
                    ' blower panel starts at 9 + 372 = 381, also 279 wide.
                    .Left = CInt(BorderX + x.PnlSCounter.Width * 0.4)
                    .Top = BorderY
                    .Height = PnlHeight
                    .Width = CInt(x.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Left = CInt(0.45 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                x.TxtSBlowerR.Visible = False

                'Delete Button
                With x.BtnSCDelete
                    .Text = PRFrmMain.ServiceLng(44)
                    .Height = CInt(PnlHeight * 0.8)
                    .Width = CInt(x.PnlSCounter.Width * 0.15)
                    ' The delete button sits right of the blower panel with a gap of 10% of the
                    ' service width. In the example: Left = 381 + 279 + 93 = 753, Width =
                    ' CInt(139.5) = 140.
                    .Left = CInt(x.PnlSBlowerR.Left + x.PnlSBlowerR.Width + (x.PnlSCounter.Width * 0.1))
                    .Top = CInt(BorderY + (PnlHeight - .Height) / 2)
                    .BackColor = PRFrmMain.BackColor
                End With
                ' Panel height made to end two gaps below the standby row: 5 * 2 + 43 + 40 = 93 in
                ' the worked example.
                x.PnlSCounter.Height = CInt(SpaceY * 2 + x.PnlSStandby.Top + x.PnlSStandby.Height)
                ' Next panel starts at the service panel's own top, so the internal panel takes
                ' the slot of the hidden service panel.
                BorderY = x.PnlSCounter.Top

                'interne Parameter
                SpaceY = CLng(0.015 * x.PnlCounter.Height)
                BorderX = CLng(0.02 * x.PnlCounter.Width)
                PnlHeight = x.PnlFilterD.Height
                PnlWidth = CLng(0.96 * x.PnlCounter.Width)
                ' The internal panel has the same width and left edge as the other full-width
                ' lower panels (93% of W at 4%).
                With x.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = CInt(0.93 * W)
                    .Left = CInt(0.04 * W)
                    .Top = BorderY
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = x
                End With

                With x.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(22)
                    .Left = CInt(0.0282 * W)
                    .Top = CInt(0.00675 * H)
                End With

                ' Mode 1 shows at most the standby and blower rows of the internal panel; every
                ' row that is edited only in mode 2 is hidden.
                x.PnlDIntro.Visible = False
                x.PnlDSVersion.Visible = False
                x.PnlDTherapy.Visible = False
                x.PnlMC.Visible = False
                x.PnlPCancel.Visible = False
                x.PnlIStandbyD.Visible = False
                x.PnlSN.Visible = False
                'Standby Zeit Debug
                If (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID) Then
                    x.PnlIStandby.Visible = False
                Else
                    x.PnlIStandby.Visible = True
                End If
                x.PnlIBlowerR.Visible = True
                ' The device-name and menu rows exist only in mode 2's layout for the thirteen-ID
                ' group, so they are hidden here for those devices.
                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                        devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                        devicedef.AcceptedDevices.POINT2ST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALS20.ID,
                        devicedef.AcceptedDevices.ATMOVITALST25.ID,
                        devicedef.AcceptedDevices.POINT2S20.ID,
                        devicedef.AcceptedDevices.POINT2ST25.ID
                        x.PnlInternDauerDeviceName.Visible = False
                        x.PnlInternMenu.Visible = False

                End Select
                'interne Parameter-Standby Zeit
                BorderY = CLng(0.054 * H)
                ' First row slot of the internal panel, on the left.
                With x.PnlIStandby
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblIStandbyValue
                    .AutoSize = True
                    .Visible = True
                    ' Read-only value ending at 75% of the row; the matching text box and delete
                    ' button are hidden in this mode.
                    .Left = CInt(0.75 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                x.TxtIStandby.Visible = False
                x.BtnIStandby.Visible = False

                'interne Parameter- erste Gesamtlaufzeit Verdichter
                With x.PnlIBlowerR
                    .Width = PnlWidth
                    .Height = PnlHeight
                    ' For the five-ID group the standby row is hidden, so the blower row takes the
                    ' left slot. For all other devices it is pushed to the right edge:
                    ' PnlInternal.Width - BorderX - PnlWidth, which is 930 - 9 - 432 = 489 in the
                    ' example.
                    If (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or
					 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID) Then
                        .Left = BorderX
                        .Top = BorderY
                    Else
                        .Left = x.PnlInternal.Width - BorderX - PnlWidth
                        .Top = BorderY
                    End If
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblIBlowerR

                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblIBlowerRValue

                    .AutoSize = True
                    .Visible = True
                    .Left = CInt(0.75 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                x.TxtIBlowerR.Visible = False
                x.BtnIBlowerR.Visible = False

                'Ende interne Parameter
                x.PnlInternal.Height = CInt(x.PnlIBlowerR.Height + x.PnlIBlowerR.Top + 2 * SpaceY)
                ' PnlInternal has just been sized to end two gaps below the blower row, and the
                ' next panel starts one gap i below it.
                BorderY = i + x.PnlInternal.Top + x.PnlInternal.Height

                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                        devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                        devicedef.AcceptedDevices.POINT2ST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALS20.ID,
                        devicedef.AcceptedDevices.ATMOVITALST25.ID,
                        devicedef.AcceptedDevices.POINT2S20.ID,
                        devicedef.AcceptedDevices.POINT2ST25.ID
                        ' For the thirteen-ID group, the menu and serial panels are laid out by
                        ' the form's own methods, starting at BorderY with the current row
                        ' geometry. BorderY then moves one gap below PnlMenu for the buttons.
                        x.layoutMenuActive(W, H, BorderY, PnlWidth, PnlHeight)
                        x.layoutSerialPanel(W, H, BorderY, PnlWidth, PnlHeight)
                        BorderY = i + x.PnlMenu.Top + x.PnlMenu.Height
                    Case Else
                        ' Devices outside the thirteen-ID group get no menu panel, and the buttons
                        ' follow the internal panel directly.
                        x.PnlMenu.Visible = False
                End Select

                ' Button bar across the full width, 10% of H high, at the running BorderY.
                With x.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(W * 0.93)
                    .Height = CInt(H * 0.1)
                    .Top = BorderY
                    .Left = CInt(W * 0.04)
                    .Parent = x
                End With

                ' Devices outside the thirteen-ID group lay out the serial panel after the
                ' buttons. PnlSNSerivce is then placed one gap i below the button bar at the
                ' common left edge.
                If Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2AUTOCPAP.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2CPAP.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.CARAAUTOCPAP.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.CARACPAP.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.PRUEFENPOINT2.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALCPAP.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or
                        devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID) Then
                    x.layoutSerialPanel(W, H, BorderY, PnlWidth, PnlHeight)

                    With x.PnlSNSerivce
                        .Top = i + x.PnlButtons.Top + x.PnlButtons.Height
                        .Left = CInt(W * 0.04)
                    End With
                End If

            Else
                ' Mode 2: all internal parameters are editable and laid out in two columns, and
                ' the button bar follows the internal panel. The service counter, menu and serial
                ' panels stay hidden.
                x.PnlSCounter.Visible = False
                x.PnlInternal.Visible = True
                x.PnlMenu.Visible = False
                x.PnlSNSerivce.Visible = False
                SpaceY = CLng(0.015 * x.PnlCounter.Height)
                BorderX = CLng(0.02 * x.PnlCounter.Width)
                PnlHeight = x.PnlFilterD.Height
                PnlWidth = CLng(0.96 * x.PnlCounter.Width)
                ' Same geometry as in mode 1, recomputed because the mode 0 and mode 1 branches
                ' are skipped.
                BorderY = CLng(0.054 * H)
                With x.PnlSCounter
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(W * 0.93)
                    .Height = CInt(BorderY + PnlHeight + SpaceY)
                    .Top = i + x.PnlCounter.Top + x.PnlCounter.Height
                    .Left = CInt(W * 0.04)
                    .Parent = x
                End With
                With x.LblSCounter
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(45)
                    .Left = CInt(0.0282 * W)
                    .Top = CInt(0.00675 * H)
                End With

                'Standby
                With x.PnlSStandby
                    .Left = BorderX
                    .Top = BorderY
                    .Height = PnlHeight
                    .Width = CInt(x.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSStandbyValue
                    .AutoSize = True
                    .Visible = True
                    .Text = " h"
                    ' The value label starts just right of the text box, which ends at 50% of
                    ' PnlWidth. Its fixed " h" then serves as the unit of the editable value.
                    .Left = CInt(0.55 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.TxtSStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    x.LblTest.AutoSize = True
                    x.LblTest.Text = "9999999"
                    ' Seven-digit sizing as for the counter boxes, so service values up to 9999999
                    ' fit.
                    .Width = CInt(x.LblTest.Width * 1.1)
                    .Height = x.LblTest.Height
                    .Left = CInt(0.5 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                End With

                'Gesamtlaufzeit Verdichter (Service)
                With x.PnlSBlowerR
                    .Left = BorderX
                    .Top = BorderY
                    .Height = PnlHeight
                    .Width = CInt(x.PnlSCounter.Width * 0.3)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSBlowerRValue
                    .AutoSize = True
                    .Visible = True
                    .Text = " h"
                    .Left = CInt(0.55 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.TxtSBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    x.LblTest.AutoSize = True
                    x.LblTest.Text = "9999999"
                    .Width = CInt(x.LblTest.Width * 1.1)
                    .Height = x.LblTest.Height
                    .Left = CInt(0.5 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                End With

                'Delete Button
                With x.BtnSCDelete
                    .Text = PRFrmMain.ServiceLng(44)
                    .Height = CInt(PnlHeight * 0.8)
                    .Width = CInt(x.PnlSCounter.Width * 0.15)
                    .Left = CInt(x.PnlSBlowerR.Left + x.PnlSBlowerR.Width + (x.PnlSCounter.Width * 0.1))
                    .Top = CInt(BorderY + (PnlHeight - .Height) / 2)
                    .BackColor = PRFrmMain.BackColor

                End With
                ' Height fitted to the standby row plus two gaps; the panel itself stays hidden in
                ' this mode.
                x.PnlSCounter.Height = CInt(SpaceY * 2 + x.PnlSStandby.Top + x.PnlSStandby.Height)
                BorderY = x.PnlSCounter.Top

                'interne Parameter
                SpaceY = CLng(0.015 * x.PnlCounter.Height)
                BorderX = CLng(0.02 * x.PnlCounter.Width)
                PnlHeight = x.PnlFilterD.Height
                PnlWidth = CLng(0.96 * x.PnlCounter.Width)
                ' Takes the top of the hidden service panel, as in mode 1.
                With x.PnlInternal
                    .BackColor = PRFrmMain.BackColor
                    .Width = CInt(0.93 * W)
                    .Left = CInt(0.04 * W)
                    .Top = BorderY
                    .BorderStyle = BorderStyle.Fixed3D
                    .Parent = x
                End With

                With x.LblInternal
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .BackColor = PRFrmMain.BackColor
                    .AutoSize = True
                    ' Caption index 21, where mode 1 uses 22, so the two modes can label the
                    ' internal panel differently.
                    .Text = PRFrmMain.ServiceLng(21)
                    .Left = CInt(0.0282 * W)
                    .Top = CInt(0.00675 * H)
                End With

                ' Rows edited only in mode 2 are shown. The standby-debug row stays hidden and is
                ' never laid out in this method.
                x.PnlDIntro.Visible = True
                x.PnlDSVersion.Visible = True
                x.PnlDTherapy.Visible = True
                x.PnlMC.Visible = True
                x.PnlPCancel.Visible = True
                x.PnlIStandbyD.Visible = False
                x.PnlSN.Visible = True
                x.PnlIStandby.Visible = True
                x.PnlIBlowerR.Visible = True
                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                        devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                        devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID,
                        devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALS20.ID
                        ' The device-name and menu rows are shown only for the thirteen-ID group;
                        ' other devices keep whatever visibility these two panels had.
                        x.PnlInternDauerDeviceName.Visible = True
                        x.PnlInternMenu.Visible = True

                End Select

                'interne Parameter-Geräte Intro
                BorderY = CLng(0.054 * H)
                ' The left column of the internal panel starts with the intro row. BorderY was
                ' reset to the caption inset just before.
                With x.PnlDIntro
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblDIntro
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(23)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.CboDIntro
                    .Visible = True
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .Items.Clear()
                    d = 0
                    ' Every internal combo is filled the same way: one entry per step from Min
                    ' while Min + d * VStep ≤ Max. A value of 0 shows DeviceLng(19), and others
                    ' show value / Convert and the unit. With Min 0, VStep 10, Max 30 and Convert
                    ' 10: DeviceLng(19), "1 <Unit>", "2 <Unit>", "3 <Unit>".
                    While (d * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) <= DevicePara(ParaNames.DisplayIntro).Max
                        If (d * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((d * DevicePara(ParaNames.DisplayIntro).VStep + DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).Convert & " " & DevicePara(ParaNames.DisplayIntro).Unit)
                        End If
                        d = d + 1
                    End While
                    ' Selects (Value - Min) / VStep. If the value lies outside Min..Max the index
                    ' falls outside the list, setting it raises an exception, and the outer Catch
                    ' ends the layout at that point.
                    .SelectedIndex = (DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep
                End With
                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                        devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                        devicedef.AcceptedDevices.POINT2ST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID,
                        devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID
                        ' Only the thirteen-ID group gets the device-name row as the second row of
                        ' the left column; for other devices the software-version row moves up
                        ' into that slot.
                        BorderY = BorderY + (PnlHeight + SpaceY)
                        With x.PnlInternDauerDeviceName
                            .Left = BorderX
                            .Top = BorderY
                            .Width = PnlWidth
                            .Height = PnlHeight
                            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        End With

                        With x.LblInternDauerDeviceName
                            .AutoSize = True
                            ' Row caption from resource index 58, with the default text as
                            ' fallback.
                            .Text = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 58, "Display time device name")
                            .Left = CInt(0.02 * PnlWidth)
                            .Top = CInt((PnlHeight - .Height) / 2)
                            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                        End With

                        With x.CboInternDauerDeviceName
                            .Visible = True
                            .Width = CInt(PnlWidth * 0.3)
                            .Left = CInt(0.65 * PnlWidth)
                            .Top = CInt((PnlHeight - .Height) / 2)
                            .Items.Clear()
                            d = 0
                            While (d * DevicePara(ParaNames.IntroDeviceNameTimeout).VStep + DevicePara(ParaNames.IntroDeviceNameTimeout).Min) <= DevicePara(ParaNames.IntroDeviceNameTimeout).Max
                                If (d * DevicePara(ParaNames.IntroDeviceNameTimeout).VStep + DevicePara(ParaNames.IntroDeviceNameTimeout).Min) = 0 Then
                                    .Items.Add(PRFrmMain.DeviceLng(19))
                                Else
                                    .Items.Add((d * DevicePara(ParaNames.IntroDeviceNameTimeout).VStep + DevicePara(ParaNames.IntroDeviceNameTimeout).Min) / DevicePara(ParaNames.IntroDeviceNameTimeout).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
                                End If
                                d = d + 1
                            End While
                            .SelectedIndex = (DevicePara(ParaNames.IntroDeviceNameTimeout).Value - DevicePara(ParaNames.IntroDeviceNameTimeout).Min) / DevicePara(ParaNames.IntroDeviceNameTimeout).VStep
                        End With
                End Select

                'interne Parameter-Geräte SoftwareVersion
                BorderY = BorderY + (PnlHeight + SpaceY)
                ' Software-version row, next slot of the left column.
                With x.PnlDSVersion
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With x.LblDSVersion
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(24)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                With x.CboDSVersion
                    .Visible = True
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .Items.Clear()
                    d = 0
                    While (d * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) <= DevicePara(ParaNames.DisplaySWVersion).Max
                        If (d * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((d * DevicePara(ParaNames.DisplaySWVersion).VStep + DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).Convert & " " & DevicePara(ParaNames.DisplaySWVersion).Unit)
                        End If
                        d = d + 1
                    End While
                    .SelectedIndex = (DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep
                End With

                'interne Parameter-Geräte Therapie
                BorderY = BorderY + (PnlHeight + SpaceY)
                ' Therapy display row, next slot of the left column.
                With x.PnlDTherapy
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblDTherapy
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(25)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.CboDTherapy
                    .Visible = True
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .Items.Clear()
                    d = 0
                    While (d * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) <= DevicePara(ParaNames.DisplayTherapy).Max
                        If (d * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((d * DevicePara(ParaNames.DisplayTherapy).VStep + DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).Convert & " " & DevicePara(ParaNames.DisplayTherapy).Unit)
                        End If
                        d = d + 1
                    End While
                    .SelectedIndex = (DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep
                End With
                x.PnlResistanceOscillation.Visible = False
                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                        devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                        devicedef.AcceptedDevices.POINT2ST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID,
                        devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID
                        ' The thirteen-ID group adds the menu row as the fifth and last row of the
                        ' left column.
                        BorderY = BorderY + (PnlHeight + SpaceY)
                        With x.PnlInternMenu
                            .Left = BorderX
                            .Top = BorderY
                            .Width = PnlWidth
                            .Height = PnlHeight
                            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            .Visible = True
                        End With
                        With x.ChkInternMenuActive
                            .AutoSize = True
                            .Text = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 52, "Disable Complete Menu")
                            .Left = CInt(0.02 * PnlWidth)
                            .Top = CInt((PnlHeight - .Height) / 2)
                            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                            ' Checked is taken straight from the MenuTypeChangeBlocked value
                            ' through implicit conversion.
                            .Checked = prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Value
                        End With

                        ' Switches to the right column for the rows that follow: BorderX becomes
                        ' PnlInternal.Width - BorderX - PnlWidth (930 - 9 - 432 = 489 in the
                        ' example), and BorderY restarts at the caption inset.
                        BorderX = x.PnlInternal.Width - BorderX - PnlWidth
                        BorderY = CLng(0.054 * H)
                    Case Else
                        ' Devices outside the thirteen-ID group keep the left column, and the
                        ' memory row becomes its fourth row.
                        BorderY = BorderY + (PnlHeight + SpaceY)
                End Select

                'interne Parameter-Geräte Maschinencode
                With x.PnlMC
                    ' For the thirteen-ID group this is the first right-column row; for other
                    ' devices it is the fourth left-column row.
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblMC
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(26)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.CboMC
                    .Visible = True
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .Items.Clear()
                    d = 0
                    While (d * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) <= DevicePara(ParaNames.EEPROMStorage).Max
                        If (d * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((d * DevicePara(ParaNames.EEPROMStorage).VStep + DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).Convert & " " & DevicePara(ParaNames.EEPROMStorage).Unit)
                        End If
                        d = d + 1
                    End While
                    .SelectedIndex = (DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep
                End With


                'interne Parameter-Geräte Parameter Abbruch
                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    ' For the thirteen-ID group the cancel row goes below the memory row in the
                    ' right column. Other devices start the right column here, so the left column
                    ' holds four rows and the right column four rows.
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                        devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                        devicedef.AcceptedDevices.POINT2ST20.ID,
                        devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID,
                        devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID
                        BorderY = BorderY + (PnlHeight + SpaceY)
                    Case Else
                        BorderX = x.PnlInternal.Width - BorderX - PnlWidth
                        BorderY = CLng(0.054 * H)
                End Select
                ' Both groups end with equal row counts per column (five and five, or four and
                ' four). The panel height computed from the left column's last row therefore also
                ' covers the right column.
                With x.PnlPCancel
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblPCancel
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(27)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.CboPCancel
                    .Visible = True
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .Items.Clear()
                    d = 0
                    While (d * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) <= DevicePara(ParaNames.DisplayParameter).Max
                        If (d * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) = 0 Then
                            .Items.Add(PRFrmMain.DeviceLng(19))
                        Else
                            .Items.Add((d * DevicePara(ParaNames.DisplayParameter).VStep + DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).Convert & " " & DevicePara(ParaNames.DisplayParameter).Unit)
                        End If
                        d = d + 1
                    End While
                    .SelectedIndex = (DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep
                End With

                'interne Parameter-Standby Zeit D
                BorderY = BorderY + (PnlHeight + SpaceY)
                ' The internal standby row follows in the right column, editable with its own
                ' delete button.
                With x.PnlIStandby
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblIStandby
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(4)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.TxtIStandby
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    x.LblTest.AutoSize = True
                    x.LblTest.Text = "9999999"
                    .Width = CInt(x.LblTest.Width * 1.1)
                    .Height = x.LblTest.Height
                    .Left = CInt(0.5 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                End With

                With x.LblIStandbyValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = CInt(0.5 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.BtnIStandby
                    .Visible = True
                    .Height = CInt(PnlHeight * 0.8)
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With

                'interne Parameter-Gesamtlaufzeit Verdichter
                BorderY = BorderY + (PnlHeight + SpaceY)
                ' The internal blower row comes next in the right column, in the same editable
                ' layout as the standby row.
                With x.PnlIBlowerR
                    .Width = CInt(PnlWidth)
                    .Height = CInt(PnlHeight)
                    .Left = BorderX
                    .Top = BorderY
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblIBlowerR
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(5)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.TxtIBlowerR
                    .Visible = True
                    .BorderStyle = BorderStyle.None
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    x.LblTest.AutoSize = True
                    x.LblTest.Text = "9999999"
                    .Width = CInt(x.LblTest.Width * 1.1)
                    .Height = x.LblTest.Height
                    .Left = CInt(0.5 * PnlWidth - .Width)
                    .Top = CInt((PnlHeight - .Height) / 2)
                End With

                With x.LblIBlowerRValue
                    .Visible = True
                    .AutoSize = True
                    .Text = " h"
                    .Left = CInt(0.5 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.BtnIBlowerR
                    .Visible = True
                    .Height = CInt(PnlHeight * 0.8)
                    .Width = CInt(PnlWidth * 0.3)
                    .Left = CInt(0.65 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = PRFrmMain.BackColor
                    .Text = PRFrmMain.ServiceLng(44)
                End With

                'interne Parameter-Seriennummer
                BorderY = BorderY + (PnlHeight + SpaceY)
                ' Serial-number row, the last row of the right column.
                With x.PnlSN
                    .Left = BorderX
                    .Top = BorderY
                    .Width = PnlWidth
                    .Height = PnlHeight
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.LblSN
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(29)
                    .Left = CInt(0.02 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.TxtSN
                    .Visible = True
                    .Width = CInt(PnlWidth * 0.2)
                    ' Both serial boxes take the height of the intro combo, so they match the
                    ' combo rows visually.
                    .Height = x.CboDIntro.Height
                    .Left = CInt(0.25 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                End With

                With x.LblController
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(46)
                    .Left = CInt(0.52 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With

                With x.TxtController
                    .Visible = True
                    .Width = CInt(PnlWidth * 0.2)
                    .Height = x.CboDIntro.Height
                    .Left = CInt(0.75 * PnlWidth)
                    .Top = CInt((PnlHeight - .Height) / 2)
                End With

                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                        devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                        devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID
                        ' The panel ends two gaps below the left column's last row: the menu row
                        ' for the thirteen-ID group, the memory row otherwise.
                        x.PnlInternal.Height = CInt(x.PnlInternMenu.Height + x.PnlInternMenu.Top + 2 * SpaceY)
                    Case Else
                        x.PnlInternal.Height = CInt(x.PnlMC.Height + x.PnlMC.Top + 2 * SpaceY)

                End Select

                With x.PnlButtons
                    .BorderStyle = BorderStyle.Fixed3D
                    .Width = CInt(W * 0.93)
                    .Height = CInt(H * 0.1)
                    ' Button bar one gap i below the internal panel.
                    .Top = i + x.PnlInternal.Top + x.PnlInternal.Height
                    .Left = CInt(W * 0.04)
                    .Parent = x
                End With

            End If

            ' Send and Reset are shown in every mode and are always the first two buttons laid out
            ' below.
            x.BtnSend.Visible = True
            x.BtnReset.Visible = True

            ' BtnADU is hidden in modes 0, 1 and 2. Endcheck is shown only in mode 2, except for
            ' one device ID of the thirteen-ID group.
            Select Case ServiceMode
                Case 0
                    x.BtnADU.Visible = False
                    x.BtnEndcheck.Visible = False
                Case 1
                    x.BtnADU.Visible = False
                    x.BtnEndcheck.Visible = False
                Case 2
                    x.BtnADU.Visible = False
                    If devicelog.DeviceModel.getInstance.CurrentDevice.ID.Equals(devicedef.AcceptedDevices.PRUEFENPOINT2.ID) Then
                        x.BtnEndcheck.Visible = False
                    Else
                        x.BtnEndcheck.Visible = True
                    End If
            End Select

            ' Calibration is shown only when the device does not use the CI protocol, has a
            ' software version from 2 up to below 5.251, is not the one excluded device ID, and
            ' the form is in mode 1 or 2.
            x.BtnCalibration.Visible = False
            If (Not devicelog.DeviceModel.getInstance.CurrentDevice.IsCIProtocoll) Then
                If (devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= 2 And devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion < Convert.ToSingle(5.251) And Not (devicelog.DeviceModel.getInstance.CurrentDevice.ID.Equals(devicedef.AcceptedDevices.POINT.ID))) Then
                    Select Case ServiceMode
                        Case 1, 2
                            x.BtnCalibration.Visible = True
                    End Select
                End If
            End If

            ' The sensor test button is shown only for the thirteen-ID group, and only in modes 1
            ' and 2.
            x.BtnSensortest.Visible = False
            Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                Case devicedef.AcceptedDevices.PRUEFENPOINT2.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                    devicedef.AcceptedDevices.POINT2AUTOCPAP.ID,
                    devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID,
                    devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID,
                    devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID
                    Select Case ServiceMode
                        Case 1, 2
                            x.BtnSensortest.Visible = True
                    End Select
            End Select


            ' Every bottom button is half the bar's height and vertically centred. Widths and left
            ' positions are set afterwards for the visible ones only.
            With x.BtnSend
                .BackColor = PRFrmMain.BackColor
                .Height = CInt(x.PnlButtons.Height / 2)
                .Text = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 9, "Send")
                .Top = CInt((x.PnlButtons.Height - .Height) / 2)
            End With

            With x.BtnReset
                .BackColor = PRFrmMain.BackColor
                .Height = CInt(x.PnlButtons.Height / 2)
                .Text = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 7, "Reset")
                .Top = CInt((x.PnlButtons.Height - .Height) / 2)
            End With

            With x.BtnADU
                .BackColor = PRFrmMain.BackColor
                .Height = CInt(x.PnlButtons.Height / 2)
                .Text = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 10, "ADU Test")
                .Top = CInt((x.PnlButtons.Height - .Height) / 2)
            End With

            With x.BtnCalibration
                .BackColor = PRFrmMain.BackColor
                .Height = CInt(x.PnlButtons.Height / 2)
                .Text = common.ResourceTools.getResourceString(PRFrmMain.ADULng, 22, "Calibration")
                .Top = CInt((x.PnlButtons.Height - .Height) / 2)
            End With

            With x.BtnSensortest
                .BackColor = PRFrmMain.BackColor
                .Height = CInt(x.PnlButtons.Height / 2)
                .Text = common.ResourceTools.getResourceString(PRFrmMain.ADULng, 47, "Sensortest")
                .Top = CInt((x.PnlButtons.Height - .Height) / 2)
            End With

            With x.BtnEndcheck
                .BackColor = PRFrmMain.BackColor
                .Height = CInt(x.PnlButtons.Height / 2)
                .Text = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 47, "Endcheck")
                .Top = CInt((x.PnlButtons.Height - .Height) / 2)
            End With

            ' Send and Reset come first, then the visible optional buttons in a fixed order.
            ' lstBtn and lstBtnNames refer to the same list object, so additions through either
            ' name affect both.
            Dim lstBtnNames As New System.Collections.Generic.List(Of Button)
            lstBtnNames.Add(x.BtnSend)
            lstBtnNames.Add(x.BtnReset)
            Dim lstBtn As System.Collections.Generic.List(Of Button)
            lstBtn = lstBtnNames
            If x.BtnADU.Visible Then lstBtn.Add(x.BtnADU)
            If x.BtnCalibration.Visible Then lstBtn.Add(x.BtnCalibration)
            If x.BtnSensortest.Visible Then lstBtn.Add(x.BtnSensortest)
            If x.BtnEndcheck.Visible Then lstBtn.Add(x.BtnEndcheck)

            Dim intBtnDim As Integer
            Dim intBtnLeft As Integer
            Dim intMaxWidth As Integer
            ' Finds the widest caption in pixels by measuring each text in its button's font on a
            ' Graphics object of the bar. The Graphics object is disposed right after the loop.
            Dim CntGrp As System.Drawing.Graphics = x.PnlButtons.CreateGraphics()
            Dim sizeF As SizeF
            intBtnDim = 0
            For Each btn As Button In lstBtn
                sizeF = CntGrp.MeasureString(btn.Text, btn.Font)
                intMaxWidth = CInt(sizeF.Width)
                If intBtnDim < intMaxWidth Then
                    intBtnDim = intMaxWidth
                End If
            Next
            CntGrp.Dispose()
            ' When the widest caption times the button count fills less than 80% of the bar, the
            ' common width grows to fill 80%. With a 930 bar, 3 buttons and a widest caption of
            ' 90: 270 < 744, so each button becomes 248 wide.
            If lstBtn.Count * intBtnDim < x.PnlButtons.Width * 0.8F Then
                intBtnDim = Convert.ToInt32(x.PnlButtons.Width * 0.8F / lstBtn.Count)
            End If

            ' The space left over is split into equal gaps, one more than the number of buttons.
            ' In the example (930 - 744) / 4 = 46.5, which Convert.ToInt32 rounds to the even 46.
            intBtnLeft = Convert.ToInt32((x.PnlButtons.Width - intBtnDim * lstBtn.Count) / (lstBtn.Count + 1))

            For Each btn As Button In lstBtn
                btn.Width = intBtnDim
                ' Each button starts after its leading gap and all earlier buttons with their
                ' gaps: 46, 340 and 634 in the example.
                btn.Left = intBtnLeft + lstBtn.IndexOf(btn) * (intBtnLeft + btn.Width)
            Next

            ' Mode 1 fills the read-only service and internal labels with one decimal and " h".
            ' Mode 2 writes the same values, without the unit, into the editable boxes.
            If ServiceMode = 1 Then
                x.LblSStandbyValue.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h"
                x.LblSBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h"
                x.LblIStandbyValue.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                x.LblIBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
            ElseIf ServiceMode = 2 Then
                x.TxtSStandby.Text = Format(DevicePara(ParaNames.StandByServiceTime).Value / DevicePara(ParaNames.StandByServiceTime).Convert, "0.0")
                x.TxtSBlowerR.Text = Format(DevicePara(ParaNames.BlowerServiceTime).Value / DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0")

                ' Each reselect runs only on a combo that has entries, since setting SelectedIndex
                ' on an empty list raises an exception.
                If x.CboDIntro.Items.Count > 0 Then x.CboDIntro.SelectedIndex = (DevicePara(ParaNames.DisplayIntro).Value - DevicePara(ParaNames.DisplayIntro).Min) / DevicePara(ParaNames.DisplayIntro).VStep
                If x.CboDSVersion.Items.Count > 0 Then x.CboDSVersion.SelectedIndex = (DevicePara(ParaNames.DisplaySWVersion).Value - DevicePara(ParaNames.DisplaySWVersion).Min) / DevicePara(ParaNames.DisplaySWVersion).VStep
                If x.CboDTherapy.Items.Count > 0 Then x.CboDTherapy.SelectedIndex = (DevicePara(ParaNames.DisplayTherapy).Value - DevicePara(ParaNames.DisplayTherapy).Min) / DevicePara(ParaNames.DisplayTherapy).VStep
                If x.CboMC.Items.Count > 0 Then x.CboMC.SelectedIndex = (DevicePara(ParaNames.EEPROMStorage).Value - DevicePara(ParaNames.EEPROMStorage).Min) / DevicePara(ParaNames.EEPROMStorage).VStep
                If x.CboPCancel.Items.Count > 0 Then x.CboPCancel.SelectedIndex = (DevicePara(ParaNames.DisplayParameter).Value - DevicePara(ParaNames.DisplayParameter).Min) / DevicePara(ParaNames.DisplayParameter).VStep
                If x.CboIStandbyD.Items.Count > 0 Then x.CboIStandbyD.SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep
                x.TxtIStandby.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0")
                x.TxtIBlowerR.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0")
                ' The serial number parameter carries two parts: the first 16 characters go into
                ' TxtSN and the last 16 into TxtController, each trimmed. A value of 16 characters
                ' or fewer appears whole in both boxes.
                x.TxtSN.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                x.TxtController.Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))
            End If

            ' The two upper panels and the button bar are shown in every mode, after all their
            ' sizes are final.
            x.PnlCounter.Visible = True
            x.PnlDTA.Visible = True
            x.PnlButtons.Visible = True

            ' For a data source of group SD_INIT the frame is rearranged by
            ' ChangeServiceFrameConstellationToINIT, given the gap i and the button gap from the
            ' layout above. Otherwise the alarm-parameter checkbox is cleared and hidden and the
            ' three alarm rows are shown.
            If devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_INIT Then
                ChangeServiceFrameConstellationToINIT(i, intBtnLeft)
            Else
                x.ChkChangeAlarmParas.Checked = False
                x.ChkChangeAlarmParas.Visible = False
                x.PnlActiveAlarm.Visible = True
                x.PnlAlarmPara.Visible = True
                x.PnlSlumber.Visible = True
            End If
            ' Set only when every step above has finished, because an exception jumps to the Catch
            ' before this line.
            x.IsInitialized = True

        Catch ex As Exception
            ' Any exception during layout is logged and not raised further. The form may be left
            ' partly laid out, and IsInitialized is not changed by this method in that case.
            log.ErrorFormat("error while design times and counters form: " & ex.ToString, ex.StackTrace)
        Finally
            ' Runs on both normal and failing exits, releasing the pen and string format created
            ' at the start.
            myPen.Dispose()
            drawFormat.Dispose()
        End Try

    End Sub
End Class
