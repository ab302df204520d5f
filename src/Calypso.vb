' Adapts its base device class to one device. It sets frame and timing defaults and lays out the
' counters form and the patient form from their current sizes. It also converts between the raw
' parameter block sent over the serial port and the DevicePara entries. Data read from the device
' goes through WriteDeviceParameters into DevicePara, and from there into the forms through
' DesignView and WriteValuesOfView. Sending runs the other way: WriteParaSend or
' WriteServiceParaSend copy the last raw block kept in DeviceParameterData into ParaSend and patch
' in only parameters marked Changed, then SendParameters writes ParaSend, reads the block back,
' decodes it and compares it with a snapshot. A raw block must have been read into
' DeviceParameterData before any send, and ServiceMode (0 patient, 1 or 2 service) steers both the
' layouts and which service fields may be written.
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.devicelog

''' <summary>
''' Every member overrides a base-class member. The state it works on (DevicePara, PatientPara,
''' ParaSend, DeviceParameterData, ServiceMode, the form instances and the shared Brush) is not
''' declared in this class, so changes here affect every other reader of that state.
''' </summary>
Public Class Calypso
   Inherits MonoLevel

   'Konstruktor (Paramter-Defaults setzen)
   Public Sub New()
      ' Besides its own settings, the constructor writes shared values through Deklarationen.
      ' WaitTime and the TimerNow switch on the times-and-counters form therefore change for the
      ' whole program as soon as this object is created.
      ShowAll = True
      ' SendParameters reads back Bound + 1 bytes, and WriteDeviceParameters indexes the raw block
      ' up to byte 95. The frame bound and the decoder offsets have to be changed together.
      Bound = Deklarationen.EnumBounds.Bound95 '32 + 3 + 60    ' 3 Kopfbytes PPS, 60 Nutzdaten
      ' New Object(1, 0) creates a two-dimensional array with two rows (indexes 0 and 1) and one
      ' column, and replaces whatever real-time array Device held before.
      Device.RealTimeData = New Object(1, 0) {}
      Deklarationen.WaitTime = 2500
      ' Only the Enabled flag of TimerNow is switched off here; nothing else about the timer is
      ' changed by this class.
      Deklarationen.PRFrmTimesCounters.TimerNow.Enabled = False
   End Sub

   ''' <summary>
   ''' Adds nothing to the base view creation: it calls the base method and discards its result, so
   ''' the function itself returns Nothing.
   ''' </summary>
   Public Overrides Function CreateViews() As Object
      MyBase.CreateViews()
   End Function

   Public Overrides Sub DefViewIndex()
      Try
         ' Fixed view positions for this device: patient 0, settings 1, data and events 2, times
         ' and counters 3. The Try reports a failing setter only when Debugvar is on.
         ViewPatient = 0
         ViewSettings = 1
         ViewDataEvents = 2
         ViewTimesCounters = 3
      Catch ex As Exception
         If Debugvar Then ErrorMessage("DefViewIndex, " & ex.ToString(), "BiLevel.vb")
      End Try
   End Sub

   Public Overrides Function DefStructPara() As Object

      ' The name collection must be built and filled before any ParaNames index is used below,
      ' because every DevicePara entry is addressed through those indexes.
      ParaNames = New ParaNameCollection
      ParaNames.ParaNamesCalypso()

      ParaNames.initializeCalypsoParameter()

      ' Firmware newer than 1.1 gets a fixed default PIN. A device reporting 1.1 or older keeps
      ' the default set by the initialise call above. For example, SoftwareVersion 1.2 sets Def
      ' and 1.1 does not. Only Def is changed, not Value.
      Dim cutOffFW As Single = 1.1F
      If DeviceModel.getInstance().CurrentDevice.SoftwareVersion > cutOffFW Then
         Device.DevicePara(ParaNames.PinCode).Def = "4711"
      End If

   End Function

   ''' <summary>
   ''' Positions every control of the times-and-counters form as fractions of the form's Width and
   ''' Height, so a new size needs a new call. It stacks four counter rows (filter, standby, blower,
   ''' therapy) inside PnlCounter. Below them it places either a two-button bar for patients or, in
   ''' service modes, a panel of internal counters and a wider button bar. In ServiceMode 1 it also
   ''' adds a serial-number entry panel when the stored serial fails validation. Values are read
   ''' from DevicePara as they are now; WriteValuesOfView later refreshes only the texts.
   ''' </summary>
   Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters) As Object

      Dim pnCounter As Pen
      Dim Form As StringFormat
      Dim W, H As Long

      'Start GraphicBox - Counter+Button
      pnCounter = New Pen(Color.DarkGoldenrod)
      Form = New StringFormat
      Try
         Form.FormatFlags = StringFormatFlags.DisplayFormatControl
         Fonts = FontNormal
         ' Brush is shared state. The old brush is disposed before a new black one replaces it, so
         ' each layout pass releases the previous GDI brush.
         If Brush IsNot Nothing Then Brush.Dispose()
         Brush = New SolidBrush(Color.Black)

         ' W and H are Long, and products such as W * 0.45 are Double. Assigning them to the
         ' Integer control properties rounds to the nearest pixel, with ties going to the even
         ' number. For a 1000 by 1000 form, PnlCounter becomes 450 wide and 300 high, at Top 30
         ' and Left 40.
         W = Frm.Width
         H = Frm.Height

         'Panel CounterTimes
         With Frm.PnlCounter
            .BorderStyle = BorderStyle.Fixed3D
            .Width = W * 0.45
            .Height = H * 0.3
            .Top = H * 0.03
            .Left = W * 0.04
            .Parent = Frm
         End With

         With Frm.LblCounter
            .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            .BackColor = PRFrmMain.BackColor
            .AutoSize = True
            .Text = PRFrmMain.ServiceLng(0)

            .Left = 0.0282 * W
            .Top = 0.00675 * H

         End With

         Dim H_Panel As Long
         Dim H_DistanceConst As Long
         Dim H_Distance As Long
         Dim W_DistAfterPnl As Long
         Dim W_PnlValueLbl As Long
         Dim H_DistBetween As Long

         ' The four rows share the panel height left over after a top offset of 5.4% of the form
         ' height and five small gaps. With H = 1000 the panel is 300 high, H_DistanceConst = 4.5
         ' → 4, H_DistBetween = 54 and H_Panel = (300 - 20 - 54) / 4 = 56.5 → 56. The rows then
         ' start at 54, 114, 174 and 234, and the last one ends at 290.
         H_DistanceConst = 0.015 * Frm.PnlCounter.Height
         W_DistAfterPnl = 0.02 * Frm.PnlCounter.Width
         H_DistBetween = 0.054 * H
         W_PnlValueLbl = 0.96 * Frm.PnlCounter.Width
         H_Panel = (Frm.PnlCounter.Height - 5 * H_DistanceConst - H_DistBetween) / 4

         'INSIDE Panel Counter: ----------------------------------------------------------------------

         'PnlFilterD
         Frm.PnlFilterD.Visible = False
         ' These three panels stay hidden. PnlFilterD still matters because its designer height is
         ' reused as the row height of the service panels further down.
         Frm.PnlBlowerD.Visible = False
         Frm.PnlStandByD.Visible = False
         'PnlFilterAge
         With Frm.PnlFilterAge
            .Left = W_DistAfterPnl
            .Top = H_DistBetween
            .Width = W_PnlValueLbl
            .Height = H_Panel
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         ' Text is set before Top, so the AutoSize label already has its final height when it is
         ' centred with (H_Panel - .Height) / 2. Every label and value in the rows below uses the
         ' same order.
         With Frm.LblFilterAge
            .AutoSize = True
            .Text = PRFrmMain.ServiceLng(3)

            .Left = 0.02 * W_PnlValueLbl
            .Top = (H_Panel - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'TxtFilterAge
         If ServiceMode = 1 Or ServiceMode = 2 Then '-------------service---------------
            ' The filter row tests for service modes 1 and 2, while the three rows below test
            ' ServiceMode = 0 instead. For the values 0, 1 and 2, both tests split the same way.
            Frm.TxtFilterAge.Visible = False
            With Frm.LblFilterAgeValue
               .AutoSize = True
               ' Counters are shown in hours as Value divided by the parameter's Convert factor,
               ' with one decimal. If Convert were 10, a Value of 1234 would read 123.4 h.
               .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
               ' The value is right-aligned: its left edge is 45% of the row width minus its own
               ' autosized width, so its right edge lands at 45%. That leaves 65% to 95% free for
               ' the delete button. In patient mode the edge moves to 75%, because no button is
               ' shown there.
               .Left = 0.45 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With

            'Btn Delete at Service:
            With Frm.BtnFADelete
               .Visible = True
               ' Delete buttons are 80% of the row height and centred in it, and 30% of the row
               ' width starting at 65%. The same geometry is repeated for each of the other
               ' counter rows.
               .Height = H_Panel * 0.8
               .Width = W_PnlValueLbl * 0.3
               .Left = W_PnlValueLbl * 0.65
               .Top = (H_Panel - .Height) / 2
               .BackColor = PRFrmMain.BackColor
               .Text = PRFrmMain.ServiceLng(44)

            End With
         Else ' --------------patient---------------
            'LblFilterAgeValue:
            Frm.TxtFilterAge.Visible = False
            With Frm.LblFilterAgeValue
               .AutoSize = True
               .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
               .Left = 0.75 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With

            'Btn Delete not visible
            With Frm.BtnFADelete
               .Visible = False
            End With
         End If


         ' -------------PnlStandby--------------------------------------
         H_Distance = H_DistBetween + H_Panel + H_DistanceConst

         'PnlStandby
         With Frm.PnlStandby
            ' Each following row starts one row height plus one H_DistanceConst below the previous
            ' one. With the numbers above that is 54 + 56 + 4 = 114.
            .Left = W_DistAfterPnl
            .Top = H_Distance
            .Width = W_PnlValueLbl
            .Height = H_Panel
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'LblStandby 
         With Frm.LblStandby
            .AutoSize = True
            .Text = PRFrmMain.ServiceLng(4)

            .Left = 0.02 * W_PnlValueLbl
            .Top = (H_Panel - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'TxtStandby
         If ServiceMode = 0 Then             '--------------patient----------------
            Frm.TxtStandby.Visible = False
            With Frm.LblStandbyValue
               .AutoSize = True
               .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
               .Left = 0.75 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With
            'Btn Delete not visible
            With Frm.BtnSBDelete
               .Visible = False
            End With
         Else                                '----------- service -------------------
            ' In service mode the value label is made visible explicitly. AutoSize is set before
            ' the text, so the label's width is measured in time for the right alignment at 45%.
            Frm.TxtStandby.Visible = False
            Frm.LblStandbyValue.AutoSize = True
            Frm.LblStandbyValue.Visible = True
            With Frm.LblStandbyValue
               .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
               .Left = 0.45 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With

            'Btn Delete at Service visible
            With Frm.BtnSBDelete
               .Visible = True
               .Height = H_Panel * 0.8
               .Width = W_PnlValueLbl * 0.3
               .Left = 0.65 * W_PnlValueLbl
               .Top = (H_Panel - .Height) / 2
               .BackColor = PRFrmMain.BackColor
               .Text = PRFrmMain.ServiceLng(44)

            End With
         End If

         'PnlBlowerR-----------------------------------------------------------
         H_Distance = H_Distance + H_Panel + H_DistanceConst

         'PnlBlowerR
         With Frm.PnlBlowerR
            ' The blower row is the third row. H_Distance was advanced once more just above, and
            ' width, height and colour match the rows before it.
            .Left = W_DistAfterPnl
            .Top = H_Distance
            .Width = W_PnlValueLbl
            .Height = H_Panel
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'LblBlowerR
         With Frm.LblBlowerR
            .AutoSize = True
            .Text = PRFrmMain.ServiceLng(5)

            .Left = 0.02 * W_PnlValueLbl
            .Top = (H_Panel - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'TxtBlowerR
         If ServiceMode = 0 Then '-----------patient------------------
            Frm.TxtBlowerR.Visible = False
            With Frm.LblBlowerRValue
               .AutoSize = True
               .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
               .Left = 0.75 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With
            'Btn Delete not visible
            With Frm.BtnBlowerRDelete
               .Visible = False
            End With
         Else '-------------service-------------------------------------
            Frm.TxtBlowerR.Visible = False
            With Frm.LblBlowerRValue
               .AutoSize = True
               .Visible = True
               .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
               .Left = 0.45 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With
            'Btn Delete at Service visible
            With Frm.BtnBlowerRDelete
               .Visible = True
               .Height = H_Panel * 0.8
               .Width = W_PnlValueLbl * 0.3
               .Left = 0.65 * W_PnlValueLbl
               .Top = (H_Panel - .Height) / 2
               .BackColor = PRFrmMain.BackColor
               .Text = PRFrmMain.ServiceLng(44)
            End With
         End If

         'PnlTherapy - Therapy duration-------------------------------------------------
         H_Distance = H_Distance + H_Panel + H_DistanceConst

         'PnlTherapy
         With Frm.PnlTherapy

            .Left = W_DistAfterPnl
            .Top = H_Distance
            .Width = W_PnlValueLbl
            .Height = H_Panel
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'LblTherapy
         With Frm.LblTherapy
            .AutoSize = True
            .Text = PRFrmMain.ServiceLng(6)

            .Left = 0.02 * W_PnlValueLbl
            .Top = (H_Panel - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'TxtTherapy
         If ServiceMode = 0 Then             '--------------patient--------------
            Frm.TxtTherapy.Visible = False
            With Frm.LblTherapyValue
               .AutoSize = True
               .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
               .Left = 0.75 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With
            'Btn Delete not visible
            With Frm.BtnTherapyDelete
               .Visible = False
            End With
         Else ' --------------service-----------------------------------
            Frm.TxtTherapy.Visible = False
            With Frm.LblTherapyValue
               .AutoSize = True
               .Visible = True
               .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
               .Left = 0.45 * W_PnlValueLbl - .Width
               .Top = (H_Panel - .Height) / 2
               .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               .ForeColor = Color.Black
            End With
            'Btn Delete at Service visible
            With Frm.BtnTherapyDelete
               .Visible = True
               .Height = H_Panel * 0.8
               .Width = W_PnlValueLbl * 0.3
               .Left = 0.65 * W_PnlValueLbl
               .Top = (H_Panel - .Height) / 2
               .BackColor = PRFrmMain.BackColor
               .Text = PRFrmMain.ServiceLng(44)
            End With
         End If


#Region "Hidden Panels_Alarm/Counter"
         'Alarm und SCounter verstecken
         Frm.PnlDTA.Visible = False
         ' The alarm and DTA panels are hidden in every mode for this device.
         Frm.PnlAlarm.Visible = False
#End Region

         ' Patient mode shows no service counters or internal panel, and the button bar sits 3% of
         ' the form height below PnlCounter. With H = 1000, PnlCounter at 30 with height 300 puts
         ' the bar at 360.
         If ServiceMode = 0 Then
            Frm.PnlSCounter.Visible = False
            Frm.PnlInternal.Visible = False

#Region "ButtonsPnl: Patient: Send/Reset"
            With Frm.PnlButtons
               .BorderStyle = BorderStyle.Fixed3D
               .Width = W * 0.93
               .Height = H * 0.1
               .Top = H * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
               .Left = W * 0.04
               .Parent = Frm
            End With

            'In Increasing Counter both buttons remain
            Frm.BtnSend.Visible = True
            ' Only Send and Reset are shown. Each is 20% of the bar wide, placed at 20% and 60% of
            ' its width, half the bar high and centred vertically.
            Frm.BtnReset.Visible = True
            Frm.BtnADU.Visible = False
            Frm.BtnEndcheck.Visible = False
            With Frm.BtnSend
               .BackColor = PRFrmMain.BackColor
               .Height = Frm.PnlButtons.Height / 2
               .Width = Frm.PnlButtons.Width * 0.2
               .Text = PRFrmMain.ServiceLng(9)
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
#End Region
         Else ' service
            ' Service modes add PnlInternal directly below PnlCounter, with the same 3% gap. Its
            ' row height is taken from the hidden PnlFilterD, not from the H_Panel computed above,
            ' so it follows that control's designer height.
            Frm.PnlInternal.Visible = True

            H_Distance = H * 0.03 + Frm.PnlCounter.Top + Frm.PnlCounter.Height
            H_DistanceConst = 0.015 * Frm.PnlCounter.Height
            W_DistAfterPnl = 0.02 * Frm.PnlCounter.Width
            ' H_Panel is overwritten here and stays in effect for the serial-number panel further
            ' down as well.
            H_Panel = Frm.PnlFilterD.Height
            W_PnlValueLbl = 0.96 * Frm.PnlCounter.Width

            With Frm.PnlInternal
               .BackColor = PRFrmMain.BackColor
               .Width = 0.93 * W
               .Left = 0.04 * W
               .Top = H_Distance
               .BorderStyle = BorderStyle.Fixed3D
               .Parent = Frm
            End With

            With Frm.LblInternal
               .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
               .BackColor = PRFrmMain.BackColor
               .AutoSize = True
               .Text = PRFrmMain.ServiceLng(22)
               .Left = 0.0282 * W
               .Top = 0.00675 * H
            End With

            Frm.PnlDIntro.Visible = False
            Frm.PnlDSVersion.Visible = False
            Frm.PnlDTherapy.Visible = False
            Frm.PnlMC.Visible = False
            Frm.PnlPCancel.Visible = False
            Frm.PnlIStandbyD.Visible = False
            Frm.PnlSN.Visible = False

            ' Both internal counters are shown in every service mode. Only their widths and the
            ' presence of the delete button differ between mode 1 and the other service mode.
            Frm.PnlIStandby.Visible = True
            Frm.PnlIBlowerR.Visible = True

            ' In ServiceMode 1 there are two read-only internal counters side by side, each 96% of
            ' the PnlCounter width. For W = 1000 the rows are 432 wide. Standby starts at 9 and
            ' blower at 930 - 9 - 432 = 489, so both keep the same 9-pixel outer margin inside the
            ' 930-wide PnlInternal.
            If ServiceMode = 1 Then
               H_Distance = 0.054 * H


               With Frm.PnlIStandby
                  .Left = W_DistAfterPnl
                  .Top = H_Distance
                  .Width = W_PnlValueLbl
                  .Height = H_Panel
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               'LblStandby 
               With Frm.LblIStandby
                  .AutoSize = True
                  .Text = PRFrmMain.ServiceLng(4)

                  .Left = 0.02 * W_PnlValueLbl
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               With Frm.LblIStandbyValue
                  .AutoSize = True
                  .Visible = True
                  ' The internal counters come from StandByRealTime and BlowerRealTime, which
                  ' WriteDeviceParameters decodes from raw bytes 12-13 and 14-15.
                  .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                  .Left = 0.75 * W_PnlValueLbl - .Width
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                  .ForeColor = Color.Black
               End With

               'TxtStandby
               Frm.TxtIStandby.Visible = False
               Frm.BtnIStandby.Visible = False


               With Frm.PnlIBlowerR
                  .Width = W_PnlValueLbl
                  .Height = H_Panel

                  .Left = Frm.PnlInternal.Width - W_DistAfterPnl - W_PnlValueLbl
                  .Top = H_Distance
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               With Frm.LblIBlowerR
                  .AutoSize = True
                  .Text = PRFrmMain.ServiceLng(5)

                  .Left = 0.02 * W_PnlValueLbl
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               With Frm.LblIBlowerRValue
                  .AutoSize = True
                  .Visible = True
                  .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                  .Left = 0.75 * W_PnlValueLbl - .Width
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                  .ForeColor = Color.Black

               End With

               Frm.TxtIBlowerR.Visible = False
               Frm.BtnIBlowerR.Visible = False
               Frm.BtnSCDelete.Visible = False

               'End Segment InternalCounter
               Frm.PnlInternal.Height = CInt(Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + (2 * H_DistanceConst)) ' Must be the same Distance to its Lower Border as to Patientpanel
            Else

               ' In the other service mode both rows shrink to 70%, and the blower row moves left
               ' to leave room for a shared delete button. For W = 1000 the rows are 302 wide and
               ' blower Left = 930 - 9 - 518.4 → 403, so the row ends at 705. BtnSCDelete then
               ' starts at CInt(705 + 86.4) = 791 and is 930 - 791 - 30.24 → 109 wide.
               H_Distance = 0.054 * H

               With Frm.PnlIStandby
                  .Left = W_DistAfterPnl
                  .Top = H_Distance
                  .Width = (W_PnlValueLbl * 0.7)
                  .Height = H_Panel
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               'LblStandby 
               With Frm.LblIStandby
                  .AutoSize = True
                  .Text = PRFrmMain.ServiceLng(4)

                  .Left = 0.02 * W_PnlValueLbl
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               'LblStandbyValue
               With Frm.LblIStandbyValue
                  .AutoSize = True
                  .Visible = True
                  .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
                  ' Values are right-aligned at 55% of the full row width, which still lies inside
                  ' the 70%-wide row panel.
                  .Left = 0.55 * W_PnlValueLbl - .Width
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                  .ForeColor = Color.Black
               End With

               'TxtStandby
               Frm.TxtIStandby.Visible = False
               Frm.BtnIStandby.Visible = False


               With Frm.PnlIBlowerR
                  .Width = (W_PnlValueLbl * 0.7)
                  .Height = H_Panel

                  .Left = Frm.PnlInternal.Width - W_DistAfterPnl - (1.2 * W_PnlValueLbl)
                  .Top = H_Distance
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               With Frm.LblIBlowerR
                  .AutoSize = True
                  .Text = PRFrmMain.ServiceLng(5)

                  .Left = 0.02 * W_PnlValueLbl
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               With Frm.LblIBlowerRValue
                  .AutoSize = True
                  .Visible = True
                  .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
                  .Left = 0.55 * W_PnlValueLbl - .Width
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                  .ForeColor = Color.Black
               End With

               Frm.TxtIBlowerR.Visible = False
               Frm.BtnIBlowerR.Visible = False

               'End Segment InternalCounter
               Frm.PnlInternal.Height = CInt(Frm.PnlIBlowerR.Height + Frm.PnlIBlowerR.Top + (2 * H_DistanceConst)) ' Must be the same Distance to its Lower Border as to Patientpanel

               With Frm.BtnSCDelete
                  .Text = PRFrmMain.ServiceLng(44)
                  .Height = H_Panel * 0.8
                  .Left = CInt(Frm.PnlIBlowerR.Left + Frm.PnlIBlowerR.Width + (0.2 * W_PnlValueLbl))
                  .Width = Frm.PnlInternal.Width - .Left - (0.07 * W_PnlValueLbl)
                  .Top = H_Distance + (H_Panel - .Height) / 2
                  .BackColor = PRFrmMain.BackColor
                  .Visible = True
                  ' Parent is set last. Left and Top are already computed in PnlInternal
                  ' coordinates, and Top adds H_Distance because the button shares the row's
                  ' vertical position without being inside the row panel.
                  .Parent = Frm.PnlInternal
               End With
            End If

#Region "ButtonsPnl: Service for Reset/Endcheck"
            ' PnlInternal's height was set just above from the bottom of its lowest row plus two
            ' H_DistanceConst, and the bar is placed relative to it. ServiceMode 1 uses three
            ' slots at 10%, 40% and 70%. BtnADU gets a slot and a caption but stays hidden, as
            ' does BtnEndcheck.
            If ServiceMode = 1 Then
               With Frm.PnlButtons
                  .BorderStyle = BorderStyle.Fixed3D
                  .Width = W * 0.93
                  .Height = H * 0.1
                  .Top = H * 0.03 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                  .Left = W * 0.04
                  .Parent = Frm
               End With

               'In Increasing Counter both buttons remain
               Frm.BtnSend.Visible = True
               Frm.BtnReset.Visible = True

               Frm.BtnADU.Visible = False
               Frm.BtnEndcheck.Visible = False
               With Frm.BtnSend
                  .BackColor = PRFrmMain.BackColor
                  .Height = Frm.PnlButtons.Height / 2
                  .Width = Frm.PnlButtons.Width * 0.2
                  .Text = PRFrmMain.ServiceLng(9)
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
            Else
               ' The other service mode uses four 20%-wide slots at 4%, 28%, 52% and 76%, with 4%
               ' gaps between them. BtnEndcheck fills the last slot, while BtnADU stays hidden in
               ' the third. This bar sits 4% of the form height below PnlInternal instead of 3%.
               With Frm.PnlButtons
                  .BorderStyle = BorderStyle.Fixed3D
                  .Width = W * 0.93
                  .Height = H * 0.1
                  .Top = H * 0.04 + Frm.PnlInternal.Top + Frm.PnlInternal.Height
                  .Left = W * 0.04
                  .Parent = Frm
               End With

               'In Increasing Counter both buttons remain
               Frm.BtnSend.Visible = True
               Frm.BtnReset.Visible = True

               Frm.BtnADU.Visible = False
               Frm.BtnEndcheck.Visible = True
               With Frm.BtnSend
                  .BackColor = PRFrmMain.BackColor
                  .Height = Frm.PnlButtons.Height / 2
                  .Width = Frm.PnlButtons.Width * 0.2
                  .Text = PRFrmMain.ServiceLng(9)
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
#End Region
         End If

#Region "PnlSerial Patient: Service"
         ' The serial-number entry appears only in ServiceMode 1, and only when the trimmed first
         ' 16 characters of the stored serial fail isSerialNumberValid. In every other case the
         ' panel is hidden. WriteServiceParaSend checks this visibility before writing a serial in
         ' that mode.
         If ServiceMode = 1 Then
            Dim serialNumberValid As Boolean = False
            Dim SerialN As String = Trim(Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))
            serialNumberValid = devicedef.RCIParameterDefinition.isSerialNumberValid(SerialN)


            If Not serialNumberValid Then
               With Frm.PnlSNSerivce
                  .BorderStyle = BorderStyle.Fixed3D
                  .Width = W * 0.45
                  .Height = H * 0.1
                  ' The panel is placed 3% of the form height below the button bar, so the bar's
                  ' position must already be final at this point.
                  .Top = H * 0.03 + Frm.PnlButtons.Top + Frm.PnlButtons.Height
                  .Left = W * 0.04
                  .Parent = Frm
               End With

               With Frm.LblSNService
                  .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                  .BackColor = PRFrmMain.BackColor
                  .AutoSize = True
                  .Text = PRFrmMain.ServiceLng(29)

                  .Left = 0.0282 * W
                  .Top = 0.0005 * H
               End With

               ' The spacing values are recomputed from PnlCounter. H_Panel keeps the PnlFilterD
               ' height taken in the service branch above, which is always run before this point
               ' because ServiceMode is 1 here.
               H_DistanceConst = 0.015 * Frm.PnlCounter.Height
               W_DistAfterPnl = 0.02 * Frm.PnlCounter.Width
               H_Distance = 0.04 * H
               W_PnlValueLbl = 0.96 * Frm.PnlCounter.Width
               With Frm.PnlServicePnl
                  .Left = W_DistAfterPnl
                  .Top = H_Distance
                  .Width = W_PnlValueLbl
                  .Height = H_Panel
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                  .Visible = True
               End With

               'LblSNPnl
               With Frm.LblSNPnl
                  .AutoSize = True
                  .Text = PRFrmMain.ServiceLng(29)
                  .Left = 0.02 * W_PnlValueLbl
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
               End With

               'TxtSNPnl
               With Frm.TxtSNPnl
                  .AutoSize = True
                  .Text = ""
                  .Width = CInt(W_PnlValueLbl * 0.2)
                  ' The text box starts 1.1 label widths after the label's own left offset, so it
                  ' follows the autosized label whatever the length of the caption.
                  .Left = CInt(0.02 * W_PnlValueLbl + (1.1 * Frm.LblSNPnl.Width))
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                  ' The text is first cleared and then filled with the trimmed first 16 characters
                  ' of the stored serial.
                  .Text = Trim(Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))
               End With

               With Frm.BtnSNPnl
                  .Text = PRFrmMain.BtnLng(0)
                  .Height = H_Panel * 0.8
                  .Width = W_PnlValueLbl * 0.3
                  .Left = 0.65 * W_PnlValueLbl
                  .Top = (H_Panel - .Height) / 2
                  .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
               End With

               Frm.PnlSNSerivce.Visible = True

            Else
               Frm.PnlSNSerivce.Visible = False
            End If
         Else
            Frm.PnlSNSerivce.Visible = False

         End If
#End Region

         Frm.PnlCounter.Visible = True
         Frm.PnlButtons.Visible = True

         ' IsInitialized is set only when the whole layout ran without an exception. A failure
         ' jumps to the Catch and leaves the flag as it was.
         Frm.IsInitialized = True

      Catch ex As Exception
         ' Errors are shown only when Debugvar is set; otherwise the form stays partly laid out
         ' with no message.
         If Debugvar Then ErrorMessage("DesignView(FrmTimesCounters), " & ex.ToString(), "AutoTREND")
      End Try
   End Function

   ''' <summary>
   ''' Lays out the patient form from its current size. The patient panel gets two columns of label
   ''' and input rows filled from PatientPara, plus a comment box and two buttons. Below it go a
   ''' display panel and a character panel with device status rows filled from DevicePara. The
   ''' patient panel's height is recomputed from its content before the lower panels are sized to
   ''' the remaining height. The pressure scale inside PnlBlower is built only while
   ''' Frm.IsInitialized is False, which this method sets at its end, so later calls keep the
   ''' existing scale panels.
   ''' </summary>
   Public Overrides Function DesignView(ByVal Frm As FrmPatient) As Object

      Dim pnPatient As Pen
      Dim Form As StringFormat
      Dim Left, Top, W, H, W_Lbl As Long
      Dim i As Integer

      'Start GraphicBox - PatientData
      pnPatient = New Pen(Color.DarkGoldenrod)
      Form = New StringFormat
      Try
         Form.FormatFlags = StringFormatFlags.DisplayFormatControl
         Fonts = FontNormal
         If Brush IsNot Nothing Then Brush.Dispose()
         Brush = New SolidBrush(Color.Black)

         W = Frm.Width
         H = Frm.Height

         'Panel PnlPatient
         With Frm.PnlPatient
            .BorderStyle = BorderStyle.Fixed3D
            .Width = W * 0.94
            .Height = H * 0.45
            .Top = H * 0.03
            .Left = W * 0.04
            .Parent = Frm
         End With

         'FontHead
         With Frm.LblPatient
            .Font = FontHead
            .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            .BackColor = PRFrmMain.BackColor
            .AutoSize = True
            .Text = PRFrmMain.MnuLng(17)

            .Left = 0.03 * Frm.PnlPatient.Width
            .Top = 0.015 * Frm.PnlPatient.Height
         End With

#Region "Left Column PnlPatient"
         Dim LH As Long 'LabelHeight
         Dim LW As Long 'Labelwidth
         Dim Ltop As Long 'Panel Top coord for new designs
         Dim pnlLeft As Long 'Panel Left margin
         Dim pnHDist As Long 'Panel Dist height

         ' Row metrics for both columns: each row is 10% of the panel height, and each column is
         ' about 45.9% of the panel width. For a 940-wide panel LW = 431, the left column starts
         ' at 9 and the right column at 0.5312765957446809 × 940 → 499, leaving a 59-pixel gap.
         LH = 0.1 * Frm.PnlPatient.Height
         LW = 0.9174468085106382 * Frm.PnlPatient.Width / 2
         pnlLeft = 0.01 * Frm.PnlPatient.Width       'Dist Panel width

         ' The first row starts at 12% of the panel height, below the LblPatient heading, and each
         ' following row adds LH plus pnHDist. For a 450-high panel LH is 45 and pnHDist is 4.5 →
         ' 4, so the rows start at 54, 103, 152 and so on.
         Ltop = 0.12 * Frm.PnlPatient.Height
         pnHDist = 0.01 * Frm.PnlPatient.Height

         'PatID
         With Frm.PnlPatID
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblPatID                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblPatID.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(0)
         End With

         With Frm.TxtPatID
            ' Every input box is 90% of the row height and 60% of the column width, starting at
            ' 37% of it, so the inputs line up down the column. The two sex buttons split that
            ' same 60% into halves.
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtPatID.Height) / 2
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.ID).Value
         End With

         'LName
         Ltop = Ltop + LH + pnHDist

         With Frm.PnlLName
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblLName                                  'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblLName.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(1)
         End With

         With Frm.TxtLName
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtLName.Height) / 2
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.LastName).Value
         End With


         'First Name
         Ltop = Ltop + LH + pnHDist

         With Frm.PnlFName
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblFName                                  'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblFName.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(2)
         End With

         With Frm.TxtFName
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtFName.Height) / 2
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.FirstName).Value
         End With

         'Sex
         Ltop = Ltop + LH + pnHDist

         With Frm.PnlSex
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblSex                                   'Label with Radiobuttons to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblSex.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(3)
         End With


         With Frm.RBtnMale
            .Height = LH * 0.9
            .Width = LW * 0.6 / 2
            .Left = 0.37 * LW
            .Top = (LH - Frm.RBtnMale.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.RBtnFemale
            .Height = LH * 0.9
            .Width = LW * 0.6 / 2
            .Left = 0.67 * LW
            .Top = (LH - Frm.RBtnFemale.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         Frm.RBtnMale.ForeColor = Color.Black
         Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
         Frm.RBtnFemale.ForeColor = Color.Black
         Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)


         ' PatientPara(PatientNames.Sex) holds 1 for male and 2 for female. Any other value leaves both
         ' buttons unchecked.
         If PatientPara(PatientNames.Sex).Value = 1 Then

            Frm.RBtnMale.Checked = True
         ElseIf PatientPara(PatientNames.Sex).Value = 2 Then

            Frm.RBtnFemale.Checked = True
         Else
            Frm.RBtnMale.Checked = False
            Frm.RBtnFemale.Checked = False
         End If

         'Birthday
         Ltop = Ltop + LH + pnHDist

         With Frm.PnlBirthday

            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblBirthday                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblBirthday.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(4)
         End With

         With Frm.TxtBirthday
            .Height = LH * 0.9
            .Width = Frm.PnlBirthday.Width * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtBirthday.Height) / 2
            .ForeColor = Color.Black
            ' A zero birthday leaves the box as it was. Otherwise the value is packed as year ×
            ' 65536 + month × 256 + day. Integer division by 65536 gives the year, (Value \ 256)
            ' And 255 gives the month, and Value And 255 gives the day. DateSerial builds the
            ' date, which is converted to text on assignment.
            If PatientPara(PatientNames.Birthday).Value <> 0 Then
               .Text = DateSerial((PatientPara(PatientNames.Birthday).Value \ 65536), ((PatientPara(PatientNames.Birthday).Value \ 256) And 255), (PatientPara(PatientNames.Birthday).Value And 255))
            End If
         End With

         'Street
         Ltop = Ltop + LH + pnHDist
         With Frm.PnlStreet                               'Panel with Streetname
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblStreet                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblStreet.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(5)
         End With

         With Frm.TxtStreet
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtStreet.Height) / 2
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.Street).Value
         End With


         'City
         Ltop = Ltop + LH + pnHDist

         With Frm.PnlCity                     'Panel with Cityname
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblCity                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblCity.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(6)
         End With

         With Frm.TxtCity
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * Frm.PnlCity.Width
            .Top = (LH - Frm.TxtCity.Height) / 2
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.City).Value
         End With

         'Zip Code
         Ltop = Ltop + LH + pnHDist

         With Frm.PnlZipCode                                 'Panel with ZIP Code
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblZipCode                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblZipCode.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(7)
         End With

         With Frm.TxtZipCode
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtZipCode.Height) / 2
            .ForeColor = Color.Black

            .Text = PatientPara(PatientNames.Zip).Value
         End With

         'Phone
         Ltop = Ltop + LH + pnHDist
         With Frm.PnlPhone                                      'Panel with Phone
            .Left = pnlLeft
            .Top = Ltop
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblPhone                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblPhone.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(8)
         End With

         With Frm.TxtPhone
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtPhone.Height) / 2
            .ForeColor = Color.Black

            .Text = PatientPara(PatientNames.Phone).Value
         End With
#End Region

#Region "Right Column PnlPatient"
         ' The right column starts at the same Top as the PatID row and uses the same row height
         ' and gap, so the rows of both columns line up.
         Top = Frm.PnlPatID.Top
         'Weight
         Left = 0.5312765957446809 * Frm.PnlPatient.Width
         With Frm.PnlWeight                                      'Panel with Weight
            .Left = Left
            .Top = Top
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblWeight                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblWeight.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(9)

         End With

         With Frm.TxtWeight
            .Height = LH * 0.9
            .Width = LW * 0.2
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtWeight.Height) / 2
            .ForeColor = Color.Black
         End With

         'WeightUnit
         With Frm.LblWeightUnit
            .AutoSize = True
            .Left = 0.58 * LW
            .Top = (LH - Frm.LblWeightUnit.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.RBtnKg
            .Height = LH * 0.9
            .Width = LW * 0.15
            .Left = 0.68 * LW
            .Top = (LH - Frm.RBtnKg.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.RBtnLb
            .Height = LH * 0.9
            .Width = LW * 0.15
            .Left = 0.83 * LW
            .Top = (LH - Frm.RBtnLb.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         ' UnitWeight 0 selects kilograms and any other value selects pounds; the unit label text
         ' follows the radio buttons.
         If UnitWeight = 0 Then
            Frm.RBtnKg.Checked = True
            Frm.RBtnLb.Checked = False
            Frm.LblWeightUnit.Text = "kg"
         Else
            Frm.RBtnKg.Checked = False
            Frm.RBtnLb.Checked = True
            Frm.LblWeightUnit.Text = "lb"
         End If

         'Height
         Top = Top + LH + pnHDist

         With Frm.PnlHeight                                   'Panel with Height
            .Left = Left
            .Top = Top
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblHeight                                  'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblHeight.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(10)
         End With

         With Frm.TxtHeight
            .Height = LH * 0.9
            .Width = LW * 0.2
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtHeight.Height) / 2
            .ForeColor = Color.Black
         End With


         With Frm.LblHeightUnit
            .AutoSize = True
            .Left = 0.58 * LW
            .Top = (LH - Frm.LblHeightUnit.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)

         End With

         With Frm.RBtnCm
            .Height = LH * 0.9
            .Width = LW * 0.15
            .Left = 0.68 * LW
            .Top = (LH - Frm.RBtnCm.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.RBtnIn
            .Height = LH * 0.9
            .Width = LW * 0.15
            .Left = 0.83 * LW
            .Top = (LH - Frm.RBtnIn.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         If UnitHeight = 0 Then
            Frm.RBtnCm.Checked = True
            Frm.RBtnIn.Checked = False
            Frm.LblHeightUnit.Text = "cm"
         Else
            Frm.RBtnCm.Checked = False
            Frm.RBtnIn.Checked = True
            Frm.LblHeightUnit.Text = "in"
         End If


         ' A zero weight leaves the box empty. Otherwise Value / Convert is the kilogram figure,
         ' multiplied by 2.204623 for pounds. If that figure were 80, the box would show 80.0 in
         ' kilograms or 176.4 in pounds.
         If PatientPara(PatientNames.Weight).Value <> 0 Then
            If UnitWeight = 1 Then
               Frm.TxtWeight.Text = Format(2.204623 * PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
            Else
               Frm.TxtWeight.Text = Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
            End If
         End If

         ' For centimetres the height is shown as the raw value, without Convert. For inches it is
         ' multiplied by 0.393701 and rounded to a whole number: 180 becomes 70.87 → 71.
         If PatientPara(PatientNames.Height).Value <> 0 Then
            If UnitHeight = 1 Then
               Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
            Else
               Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
            End If

         End If

         'BMI
         Top = Top + LH + pnHDist

         With Frm.PnlBMI
            .Left = Left
            .Top = Top
            .Width = LW * 0.4
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblBMI                                  'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblBMI.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(11)
         End With

         'Zusätzliches Label für BMI Value:
         With Frm.LblBMIValue
            .AutoSize = True
            .Left = 0.04 * LW + Frm.LblBMI.Width
            .Top = (LH - Frm.LblBMIValue.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)

         End With

         'Blood pressure:
         With Frm.PnlBP                                    'Panel with blood pressure
            ' BMI takes the first 40% of the column, and blood pressure starts at 42% with 58%
            ' width. Together they end at the column's right edge, with a 2% gap between them.
            .Left = Left + (0.42 * LW)
            .Top = Top
            .Width = LW * 0.58
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblBP                                  'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblBP.Height) / 2

            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(12)
         End With

         'min
         With Frm.TxtMin
            ' Within the blood-pressure panel, TxtMax (systolic) sits at 60%, the slash at 75% and
            ' TxtMin (diastolic) at 80%, so the pair reads systolic / diastolic. Zero values leave
            ' the boxes as they were.
            .Height = LH * 0.9
            .Width = Frm.PnlBP.Width * 0.15
            .Left = 0.8 * Frm.PnlBP.Width
            .Top = (LH - Frm.TxtMin.Height) / 2
            .ForeColor = Color.Black
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
               .Text = PatientPara(PatientNames.BPdias).Value
            End If
         End With

         'slash
         With Frm.LblSlash
            .AutoSize = True
            .Text = "/"
            .Left = 0.75 * Frm.PnlBP.Width
            .Top = (LH - Frm.LblSlash.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         'Max
         With Frm.TxtMax
            .Height = LH * 0.9
            .Width = Frm.PnlBP.Width * 0.15
            .Left = 0.6 * Frm.PnlBP.Width
            .Top = (LH - Frm.TxtMax.Height) / 2
            .ForeColor = Color.Black
            If PatientPara(PatientNames.BPsys).Value <> 0 Then
               .Text = PatientPara(PatientNames.BPsys).Value
            End If
         End With

         'BMI Calculation:
         If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
            ' BMI is computed only when both boxes hold text and the stored height is non-zero,
            ' which keeps the division away from zero. It always works from the stored values
            ' through Convert, whatever units are displayed. If Weight / Convert is 80 and Height
            ' / Convert is 1.8, the result is 80 / 3.24 = 24.69 → 24.7.
            If PatientPara(PatientNames.Height).Value <> 0 Then

               Dim kg As Single = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
               Dim m As Single = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert
               Frm.LblBMIValue.Text = Format(kg / (m ^ 2), "0.0")
            End If
         End If

         'PnlInsurance
         Top = Top + LH + pnHDist
         With Frm.PnlInsurance
            .Left = Left
            .Top = Top
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblInsurance                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblInsurance.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(13)
         End With

         With Frm.TxtInsurance
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtInsurance.Height) / 2
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.Insurance).Value
         End With

         'GP
         Top = Top + LH + pnHDist

         With Frm.PnlGP                                     'Panel with GP
            .Left = Left
            .Top = Top
            .Width = LW
            .Height = LH
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblGP                               'Label with Textbox to the right
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (LH - Frm.LblGP.Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(14)
         End With

         With Frm.TxtGP
            .Height = LH * 0.9
            .Width = LW * 0.6
            .Left = 0.37 * LW
            .Top = (LH - Frm.TxtGP.Height) / 2
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.Physician).Value
         End With
#End Region

#Region "Comment in pnl"
         'Label Comment
         'CommentTextbox
         Top = Top + LH + pnHDist

         ' The comment label is offset by Left plus the heading's own left margin, so it lines up
         ' with the right column the same way the heading does.
         With Frm.LblComment                          'Comment Label in PnlPatient
            .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            .BackColor = PRFrmMain.BackColor
            .AutoSize = True
            .Text = PRFrmMain.PatLng(15)
            .Left = Left + Frm.LblPatient.Left
            .Top = Top + (0.02 * Frm.PnlPatient.Height)

         End With

         With Frm.TxtComment                         'Comment Text box in PnlPatient
            .ForeColor = Color.Black
            .Text = PatientPara(PatientNames.Comment).Value
         End With
         ' The comment box spans three rows and the two gaps between them, in the right column and
         ' at the full column width.
         Top = Top + LH + pnHDist
         With Frm.TxtComment
            .Height = (3 * LH) + (2 * pnHDist)
            .Width = LW
            .Left = Left
            .Top = Top
            .Multiline = True
         End With


         'Buttons
         Top = Top + Frm.TxtComment.Height + (2 * pnHDist)

         ' LblTest is used only to measure. Both captions are set in turn and the larger autosized
         ' width is kept, so both buttons get the same width: 2.5 times the wider caption.
         Frm.LblTest.Text = PRFrmMain.PatLng(18)
         W_Lbl = Frm.LblTest.Width
         Frm.LblTest.Text = PRFrmMain.PatLng(37)

         If W_Lbl < Frm.LblTest.Width Then
            W_Lbl = Frm.LblTest.Width
         End If

         With Frm.BtnReset
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(37)

            Frm.BtnReset.Width = 2.5 * W_Lbl
            Frm.BtnAccept.Width = 2.5 * W_Lbl
            Frm.BtnReset.Height = LH
            Frm.BtnAccept.Height = LH
            Frm.BtnReset.Top = Top
            Frm.BtnAccept.Top = Top
            ' Accept is right-aligned with the comment box. Reset starts two button widths to its
            ' left, which leaves one button width free between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - (2 * Frm.BtnAccept.Width)
         End With

#End Region

         ' The patient panel is resized to end below the buttons, with a bottom margin equal to
         ' the heading's top margin. The lower panels are sized from this height, so this line
         ' must come before them.
         Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

         'Start Panels UnderPnlPatient

         'PnlDisplay------------------------------------------------------------------------------------

         With Frm.PnlDisplay
            .BorderStyle = BorderStyle.Fixed3D
            .Width = W * 0.6
            ' PnlDisplay fills what is left of 90% of the form height after the patient panel, and
            ' sits 3% of the form height below it. PnlCharacter has the same height and top and
            ' starts at 68% of the form width. The display spans 4% to 64% and the character panel
            ' 68% to 98%.
            .Height = (H * 0.9) - Frm.PnlPatient.Height
            .Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + (0.03 * H)
            .Left = W * 0.04
            .Parent = Frm
         End With

         'PnlcharacterData
         With Frm.PnlCharacter
            .BorderStyle = BorderStyle.Fixed3D
            .Width = W * 0.3
            .Height = Frm.PnlDisplay.Height
            .Top = Frm.PnlDisplay.Top
            .Left = W * 0.08 + W * 0.6
            .Parent = Frm
         End With

         'LblDisplay------------------------------------------------------------------------------------

         With Frm.LblDisplay
            .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            .BackColor = PRFrmMain.BackColor
            .AutoSize = True
            .Text = PRFrmMain.PatLng(28)

            .Left = Frm.LblPatient.Left
            .Top = Frm.LblPatient.Top
         End With

         'LblCharact------------------------------------------------------------------------------------
         With Frm.LblCharacter
            .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            .BackColor = PRFrmMain.BackColor
            .AutoSize = True
            .Text = PRFrmMain.PatLng(21)

            .Left = Frm.LblPatient.Left
            .Top = Frm.LblPatient.Top
         End With

#Region "RightColumn in PnlDisplay"
         '----------------------------------------------------------------------------------------
         Dim RowHeight As Long
         Dim RowGap As Long

         ' The display rows reuse the patient panel's left margin and the PatID row's top as their
         ' first offset, so their first row sits at the same height as the patient rows' first
         ' row.
         Left = 0.01 * Frm.PnlPatient.Width
         Top = Frm.PnlPatID.Top
         ' One sixth of the height below the first row is split 95 to 5 between row height and
         ' gap. For 240 pixels each slot is 40, giving RowHeight 38 and RowGap 2.
         ' PnlBlower spans three rows and two gaps, 118 pixels.
         RowHeight = 0.95 * ((Frm.PnlDisplay.Height - Top) / 6)
         RowGap = 0.05 * ((Frm.PnlDisplay.Height - Top) / 6)  ' Distance to mid line is DistanceConst/2

         'PnlBlower
         With Frm.PnlBlower
            .Left = Left
            .Top = Top
            .Width = LW
            .Height = RowHeight * 3 + RowGap * 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)

         End With

         With Frm.PicBlower
            .Width = RowHeight / 2.5
            .Height = RowHeight / 2.5
            .Left = 0.05 * LW
            .Top = (RowHeight - .Height) / 2
         End With

         With Frm.LblBlower
            .AutoSize = True
            .Left = 0.1 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(30)
         End With

         ' A temporary label measures the height of the on/off caption in FontNormal. If 70% of a
         ' row is too low for the caption, the button grows to 71% of the row and its top is fixed
         ' at 7.5% of the row. Otherwise it is 70% high and centred. With RowHeight 38 and a
         ' 20-pixel caption, 26.6 ≥ 20, so the button is 27 high at top 6.
         Dim LBtn As New Label
         LBtn.AutoSize = True
         LBtn.Font = FontNormal
         LBtn.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

         If 0.7 * RowHeight < LBtn.Height Then
            Frm.BtnOnoff.Height = 0.71 * RowHeight
            Frm.BtnOnoff.Top = (0.15 * RowHeight / 2)
         Else
            Frm.BtnOnoff.Height = 0.7 * RowHeight
            Frm.BtnOnoff.Top = ((RowHeight - Frm.BtnOnoff.Height) / 2)
         End If

         Frm.BtnOnoff.Width = 0.3 * LW
         ' The on/off button is 30% of the column wide and right-aligned at 98% of it.
         Frm.BtnOnoff.Left = (0.98 * LW) - Frm.BtnOnoff.Width
         Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

         Top = Top + RowGap + RowHeight
         'Pressure
         With Frm.LblPressure
            .AutoSize = True
            .Left = 0.1 * LW
            ' The pressure caption sits near the bottom of the three-row blower panel: its top is
            ' three row heights minus 1.1 label heights.
            .Top = (RowHeight * 3) - (1.1 * Frm.LblPressure.Height)
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)

         End With

         With Frm.LblPressureUnit
            .AutoSize = True
            .Left = 0.4 * LW
            .Top = Frm.LblPressure.Top
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = "hPa"
         End With
#End Region

#Region "PressureFormBars"
         '-------------------PressureFormBars------------------------------------------------------------
         Dim PressBarsWidth As Integer 'Width PressureBars
         Dim CounterWidth As Integer 'Width of one Counting Pressure-Unit on PressureBar

         ' The bars use 70% of the column, divided into 39 units. For LW = 431, PressBarsWidth =
         ' 302, CounterWidth = Math.Round(7.74) = 8 and Left_Offset = 24. Then 24 / 28 rounds to
         ' 1, which is raised to the minimum of 2 for SmallBarWidth, and StandardBarWidth is 1.
         PressBarsWidth = Math.Round(0.7 * LW)

         CounterWidth = Math.Round(PressBarsWidth / 39, 0)
         Dim Left_Offset As Integer = 3 * CounterWidth

         Dim SmallBarWidth As Integer = Math.Round(Left_Offset / 28)
         If SmallBarWidth < 2 Then
            SmallBarWidth = 2
         End If
         Dim StandardBarWidth As Integer = Math.Round(SmallBarWidth / 2, 0)
         Dim NextBarPlace As New Integer
         NextBarPlace = 0                             'Distance from the left to next PressureBar, reset for new Draw


         'First Only Background Colored Bars
         If Not Frm.IsInitialized Then
            'Draw BackgroundColorPnl
            Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            ' The scale is built only on the first layout of the form; later calls skip this whole
            ' block and keep the existing bars and their colours.
            Frm.PnlBack.Top = 1.3 * RowHeight
            Frm.PnlBack.Height = RowHeight           'PressBarsHeight
            ' PnlBack holds 36 bars of CounterWidth plus the separators between them. With 8, 2
            ' and 1 that is 288 + 38 + 18 = 344 pixels, and PnlColor has the same width.
            Frm.PnlBack.Width = CounterWidth * 36 + SmallBarWidth * 19 + StandardBarWidth * 18
            Frm.PnlBack.Left = 0.1 * LW

            Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PnlColor.Top = 0
            Frm.PnlColor.Height = 0.1 * RowHeight
            Frm.PnlColor.Width = CounterWidth * 36 + SmallBarWidth * 19 + StandardBarWidth * 18
            Frm.PnlColor.Left = 0
            Frm.PnlColor.Parent = Frm.PnlBack

            ' Panels of an earlier scale are removed from their parent, last first, before the
            ' arrays are replaced, so no earlier bars stay among the parent's controls.
            If Not PnlPressureBack Is Nothing Then
               If PnlPressureBack.Count > 0 Then
                  For i = PnlPressureBack.Count - 1 To 0 Step -1
                     Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                  Next
               End If
            End If
            PnlPressureBack = New PnlArray(Frm)
            ' There are 35 separators. Even indexes get StandardBarWidth and odd ones
            ' SmallBarWidth, and each starts after all earlier bars and separators. With 8, 2 and
            ' 1, index 0 is at 10 (width 1), index 1 at 19 (width 2) and index 2 at 29.
            For i = 0 To 34
               PnlPressureBack.AddNewPanel()
               Frm.PnlColor.Controls.Add(PnlPressureBack(i))
               PnlPressureBack(i).Top = 0
               PnlPressureBack(i).Height = RowHeight
               PnlPressureBack(i).Left = SmallBarWidth + CounterWidth + i * CounterWidth + NextBarPlace
               If (i Mod 2) = 0 Then
                  PnlPressureBack(i).Width = StandardBarWidth
                  NextBarPlace = NextBarPlace + StandardBarWidth
               Else
                  PnlPressureBack(i).Width = SmallBarWidth
                  NextBarPlace = NextBarPlace + SmallBarWidth
               End If
               PnlPressureBack(i).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            Next

            If Not PnlPressureBar Is Nothing Then
               If PnlPressureBar.Count > 0 Then
                  For i = PnlPressureBar.Count - 1 To 0 Step -1
                     Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                  Next
               End If
            End If
            PnlPressureBar = New PnlArray(Frm)
            NextBarPlace = 0
            ' There are 36 bars of CounterWidth. NextBarPlace grows before Left is computed, so
            ' with 8, 2 and 1 the bars start at 2, 11 and 21, exactly filling the spaces around
            ' the separators at 10 and 19. The last bar starts at 280 + 54 = 334 and ends inside
            ' the 344-pixel PnlBack.
            For i = 0 To 35
               PnlPressureBar.AddNewPanel()
               Frm.PnlBack.Controls.Add(PnlPressureBar(i))
               PnlPressureBar(i).Top = 0.15 * RowHeight
               PnlPressureBar(i).Height = 0.8 * RowHeight
               PnlPressureBar(i).Width = CounterWidth
               If (i Mod 2) = 0 Then
                  NextBarPlace = NextBarPlace + SmallBarWidth
               Else
                  NextBarPlace = NextBarPlace + StandardBarWidth
               End If
               PnlPressureBar(i).Left = i * CounterWidth + NextBarPlace
               PnlPressureBar(i).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Next

            ' The scale captions 0, 9 and 18 are centred horizontally on the left edge, the middle
            ' and the right edge of PnlBack. All three take their vertical position from
            ' LblFirstPress's height.
            Frm.LblFirstPress.Text = "0"
            Frm.LblMiddlePress.Text = "9"
            Frm.LblEndPress.Text = "18"

            Frm.LblFirstPress.Top = RowHeight * 1.4 - Frm.LblFirstPress.Height
            Frm.LblMiddlePress.Top = RowHeight * 1.4 - Frm.LblFirstPress.Height
            Frm.LblEndPress.Top = RowHeight * 1.4 - Frm.LblFirstPress.Height

            Frm.LblFirstPress.Left = 0.1 * LW - (Frm.LblFirstPress.Width * 0.5)
            Frm.LblMiddlePress.Left = 0.1 * LW + (0.5 * Frm.PnlBack.Width) - (Frm.LblMiddlePress.Width * 0.5)
            Frm.LblEndPress.Left = 0.1 * LW + Frm.PnlBack.Width - (Frm.LblEndPress.Width * 0.5)
         End If
#End Region

#Region "Therapy in pnl"
         '------------------------therapy---------------------------------------
         Top = Frm.PnlPatID.Top

         With Frm.PnlTherapy
            ' The status rows on the right start one Left margin after PnlBlower. Their width is
            ' the display width minus three margins and one column width, so the right margin
            ' equals the left one.
            .Left = 2 * Left + Frm.PnlBlower.Width
            .Top = Frm.PnlPatID.Top
            .Width = Frm.PnlDisplay.Width - (3 * Left + LW)
            .Height = RowHeight * 1
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.PicTherapy
            .Width = RowHeight / 2.5
            .Height = RowHeight / 2.5
            .Left = 0.05 * LW
            .Top = (RowHeight - .Height) / 2
         End With

         With Frm.LblTherapy
            .AutoSize = True
            .Left = 0.1 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(30)

         End With

         Frm.PnlTherapy.Visible = True

#End Region

#Region "Softstart in pnl"
         '------------------------Softstart-----------------------------------
         Top = Top + RowGap + RowHeight

         ' Each status row sits one RowHeight plus RowGap below the previous one. With 38 and 2,
         ' the therapy, softstart, leakage and automatic rows start 40 pixels apart.
         With Frm.PnlSoftstart
            .Left = 2 * Left + Frm.PnlBlower.Width
            .Top = Top
            .Width = Frm.PnlDisplay.Width - (3 * Left + LW)
            .Height = RowHeight * 1
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.PicSoftstart
            .Width = RowHeight / 2.5
            .Height = RowHeight / 2.5
            .Left = 0.05 * LW
            .Top = (RowHeight - .Height) / 2
         End With

         With Frm.LblSoftstart
            .AutoSize = True
            .Left = 0.1 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(31)

         End With

         Frm.PnlSoftstart.Visible = True

#End Region

#Region "Leakage in Pnl"
         '-----------------leakage-----------------------------------------
         Top = Top + RowGap + RowHeight

         With Frm.PnlLeakage
            .Left = 2 * Left + Frm.PnlBlower.Width
            .Top = Top
            .Width = Frm.PnlDisplay.Width - (3 * Left + LW)
            .Height = RowHeight * 1
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.PicLeakage
            .Width = RowHeight / 2.5
            .Height = RowHeight / 2.5
            .Left = 0.05 * LW
            .Top = (RowHeight - .Height) / 2
         End With

         With Frm.LblLeakage
            .AutoSize = True
            .Left = 0.1 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.DataLng(25)

         End With

         Frm.PnlLeakage.Visible = True
#End Region

#Region "Automatic in Pnl"
         '-----------------automatic-----------------------------------------
         Top = Top + RowGap + RowHeight

         With Frm.PnlAutomatic
            .Left = 2 * Left + Frm.PnlBlower.Width
            .Top = Top
            .Width = Frm.PnlDisplay.Width - (3 * Left + LW)
            .Height = RowHeight * 1
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.PicAutomatic
            .Width = RowHeight / 2.5
            .Height = RowHeight / 2.5
            .Left = 0.05 * LW
            .Top = (RowHeight - .Height) / 2
         End With

         With Frm.LblAutomatic
            .AutoSize = True
            .Left = 0.1 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(39)

         End With

         Frm.PnlAutomatic.Visible = True

#End Region

         'PnlUnderPatID

         Left = 0.01 * Frm.PnlPatient.Width
         Top = Frm.PnlPatID.Top
#Region "Mode in pnl"

         'Mode
         With Frm.PnlMode
            .Left = Left
            .Top = Top
            .Width = LW * 0.65
            .Height = RowHeight
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblMode
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(22)
         End With

         With Frm.LblModeValue
            .AutoSize = True
            .Left = 0.45 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The mode caption comes from the DeviceMode entry for the stored Mode value.
            ' WriteDeviceParameters always stores 0 there after a read.
            .Text = devicedef.DeviceMode.getMode(DevicePara(ParaNames.Mode).Value).DisplayValue
         End With

         Frm.PnlMaxPressure.Visible = False
#End Region

#Region "StartPressure in pnl"
         Top = Top + RowGap + RowHeight
         'Start Pressure
         With Frm.PnlStartPressure
            .Left = Left
            .Top = Top
            .Width = LW * 0.65
            .Height = RowHeight
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblStartPressure
            .AutoSize = True
            .Text = PRFrmMain.DeviceLng(7) ' Start Pressure 
            .Left = 0.02 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With


         With Frm.LblStartPressureValue
            .AutoSize = True
            .Left = 0.45 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Start pressure is Value / Convert followed by the unit, with no fixed format, so an
            ' exact quotient shows no decimal. If Convert were 10, a Value of 80 would show 8 and
            ' 85 would show 8.5.
            .Text = DevicePara(ParaNames.PressureInsp).Value / DevicePara(ParaNames.PressureInsp).Convert & " " & DevicePara(ParaNames.PressureInsp).Unit
         End With

         Frm.PnlMinPressure.Visible = False
#End Region

#Region "Serialnumber in pnl"
         'SerialNumber
         Top = Top + RowGap + RowHeight
         With Frm.PnlSN
            .Left = Left
            .Top = Top
            .Width = LW * 0.65
            .Height = RowHeight
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblSN
            .AutoSize = True
            .Left = 0.02 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            .Text = PRFrmMain.PatLng(26)
         End With

         With Frm.LblSNValue
            .AutoSize = True
            .Left = 0.45 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Only the first 16 characters of the serial are shown. WriteDeviceParameters stores
            ' eight characters in this parameter.
            .Text = Microsoft.VisualBasic.Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16)
         End With

#End Region

#Region "Software version in pnl"

         Top = Top + RowGap + RowHeight
         'SoftwareVersion
         With Frm.PnlSVersion
            .Left = Left
            .Top = Top
            .Width = LW * 0.65
            .Height = RowHeight
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblSVersion
            .AutoSize = True
            .Text = PRFrmMain.PatLng(27)
            .Left = 0.02 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
         End With

         With Frm.LblSVersionValue
            .AutoSize = True
            .Left = 0.45 * LW
            .Top = (RowHeight - .Height) / 2
            .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version is split into its integer part and three digits for the fraction times
            ' 1000, so 1.05 shows as 1.050 and 2.125 as 2.125.
            .Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
         End With
#End Region

         Frm.PnlCharacter.Visible = True
         Frm.PnlDisplay.Visible = True
         Frm.PnlPatient.Visible = True

         Frm.IsInitialized = True
      Catch ex As Exception
         If Debugvar Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString(), "AutoTREND")
      End Try
   End Function

   ''' <summary>
   ''' Decodes the raw parameter block read from the device into DevicePara, then copies every Value
   ''' into Saved, so the decoded state becomes the baseline for later change tracking. Offsets are
   ''' fixed. The four counters are at 0-7 and two internal counters at 12-15, as 16-bit values. A
   ''' flag byte is at 16, single-byte settings at 17, 18 and 22, the PIN at 52-55, the serial at
   ''' 56-63 and the intro text at 64-95.
   ''' </summary>
   Public Overrides Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte) As Object
      Dim bits(7) As Byte
      Dim charact As String
      Dim flagByte As Byte
      Try
         Dim PostDataCount As Integer

         ' Counters are two bytes, high byte first: bytes 0x01 and 0x2C give 1 × 256 + 44 = 300.
         DevicePara(ParaNames.FilterTime).Value = ParameterRawData(1) + (ParameterRawData(0) * 256)
         DevicePara(ParaNames.BlowerTime).Value = ParameterRawData(3) + (ParameterRawData(2) * 256)
         DevicePara(ParaNames.StandByTime).Value = ParameterRawData(5) + (ParameterRawData(4) * 256)
         DevicePara(ParaNames.TherapyTime).Value = ParameterRawData(7) + (ParameterRawData(6) * 256)

         DevicePara(ParaNames.StandByRealTime).Value = ParameterRawData(13) + (ParameterRawData(12) * 256)
         DevicePara(ParaNames.BlowerRealTime).Value = ParameterRawData(15) + (ParameterRawData(14) * 256)

         ' Byte 16 is a flag byte. The loop splits it into bits(0) = bit 0 up to bits(7) =
         ' bit 7. For 0x31 = 49, bits 0, 4 and 5 are set, so AutoState, BlowerState and
         ' SoftStartState all become 1.
         flagByte = ParameterRawData(16)

         For PostDataCount = 0 To 7
            bits(PostDataCount) = flagByte Mod 2
            flagByte = flagByte \ 2
         Next

         ' Only bits 0, 4 and 5 of the flag byte are stored. WriteParaSend later copies the whole
         ' raw byte back as ParaSend(0), so the other bits go back to the device as they were
         ' read.
         DevicePara(ParaNames.AutoState).Value = bits(0)
         DevicePara(ParaNames.BlowerState).Value = bits(4)
         DevicePara(ParaNames.SoftStartState).Value = bits(5)

         ' These three bytes are stored unscaled; the views divide them by Convert when showing
         ' them.
         DevicePara(ParaNames.PressureInsp).Value = ParameterRawData(17)
         DevicePara(ParaNames.SoftStartTime).Value = ParameterRawData(18)
         DevicePara(ParaNames.PressureExsp).Value = ParameterRawData(22)

         flagByte = ParameterRawData(51)
         For PostDataCount = 0 To 7
            bits(PostDataCount) = flagByte Mod 2
            flagByte = flagByte \ 2
         Next

         ' Mode is set to 0 whatever the block contains.
         DevicePara(ParaNames.Mode).Value = 0


         ' The PIN is four single characters from bytes 52-55, each byte turned into a character
         ' with Chr. WriteParaSend writes them back to the same positions.
         DevicePara(ParaNames.PinCode).Value = Chr(ParameterRawData(52)) & Chr(ParameterRawData(53)) & Chr(ParameterRawData(54)) & Chr(ParameterRawData(55))


         ' The serial number is rebuilt from the eight bytes 56-63 without trimming. The views
         ' trim it when they show it.
         DevicePara(ParaNames.SerialNumber).Value = ""
         For PostDataCount = 56 To 63
            DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & Chr(ParameterRawData(PostDataCount))
         Next

         ' The intro text is the 32 bytes 64-95. The byte values listed below are replaced by
         ' other character codes, and every other byte is taken through Chr unchanged. A raw block
         ' shorter than 96 bytes throws at the first missing index; the fields decoded up to that
         ' point keep their new values, and Saved is not updated.
         DevicePara(ParaNames.IntroText).Value = ""
         For PostDataCount = 64 To 95
            Select Case ParameterRawData(PostDataCount)
               Case 132 : charact = Chr(228)
               Case 142 : charact = Chr(196)
               Case 129 : charact = Chr(252)
               Case 154 : charact = Chr(220)
               Case 148 : charact = Chr(246)
               Case 153 : charact = Chr(214)
               Case 224 : charact = Chr(223)
               Case Else : charact = Chr(ParameterRawData(PostDataCount))
            End Select
            DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & charact

         Next

         DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value
         For PostDataCount = 0 To UBound(DevicePara)
            DevicePara(PostDataCount).Saved = DevicePara(PostDataCount).Value
         Next

      Catch ex As Exception
         If Debugvar Then ErrorMessage("WriteDeviceParameters, " & ex.ToString(), "AutoTREND.vb")
      End Try

   End Function

   ''' <summary>
   ''' Redraws the settings graphic chosen by PRFrmSettings.SelectedCurveIndex. Axis captions are
   ''' drawn on the panel's Graphics and grid lines on PicDrawCanvas's image. Index 1 draws a
   ''' pressure scale, and index 3 a pressure scale plus a time axis. Indexes 2 and 4 only set the
   ''' caption and clear both surfaces.
   ''' </summary>
   Public Overrides Sub UpdateSettingsGraphicDisplay()

      Dim Draw As Graphics
      Dim StrFont As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
      Dim PenD As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
      Dim TmpX, TmpY As Single
      Dim TmpIndex As Integer
      Dim AbstandX As Integer
      Dim MaxFactor As Integer
      Dim MinFactor As Integer
      Dim BitmapIndex As Integer


      Try
         ' The font created above is disposed straight away, and StrFont then refers to the shared
         ' FontNormal. That is why the Finally block does not dispose it.
         StrFont.Dispose()
         StrFont = FontNormal

         With PRFrmSettings
            BitmapIndex = .SelectedCurveIndex

            Select Case BitmapIndex
               Case 1
                  .LblGraphic.Text = .LblPressure.Text

               Case 2
                  .LblGraphic.Text = .LblRespiration.Text
               Case 3
                  .LblGraphic.Text = .LblSoftstart.Text
               Case 4
                  .LblGraphic.Text = .LblMaskAlarm.Text
            End Select


            ' Without a canvas image there is nothing to draw on, so the method returns before
            ' clearing anything. Finally still runs, with Draw still Nothing.
            If .PicDrawCanvas.Image Is Nothing Then
               Exit Sub
            End If

            Draw = Graphics.FromImage(.PicDrawCanvas.Image)
            ' The panel Graphics is recreated on every call and the previous one is disposed. Both
            ' surfaces are then cleared before drawing.
            If Not .GraPnlGraphic Is Nothing Then .GraPnlGraphic.Dispose()
            .GraPnlGraphic = .PnlGraphic.CreateGraphics()
            .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
            Draw.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

            'Draw the Line here
            MaxFactor = CInt(DevicePara(ParaNames.PressureInsp).Max / DevicePara(ParaNames.PressureInsp).Convert)
            ' MaxFactor is the highest settable pressure in display units and sets the number of
            ' vertical steps. With PicHeight 200 and a maximum of 20, StepY is 10, and the
            ' captions run from 20 at PicTop down to 0 at the bottom. AbstandX becomes 5 when
            ' MaxFactor is a multiple of 5 and 3 otherwise.
            If MaxFactor Mod 5 = 0 Then
               AbstandX = 5
            ElseIf MaxFactor Mod 3 = 0 Then
               AbstandX = 3
            Else
               AbstandX = 3
            End If

            MinFactor = CInt(DevicePara(ParaNames.PressureInsp).Min / DevicePara(ParaNames.PressureInsp).Convert)


            Select Case BitmapIndex
               Case 1
                  'Draw Pressurecurve
                  .StepY = .PicHeight / MaxFactor
                  .StepX = .PicWidth / 6
                  TmpX = 0
                  TmpY = .LblGraphic.Top + .LblGraphic.Height
                  .LblTest.Text = "hPa"
                  Brush.Color = Color.Black
                  .GraPnlGraphic.DrawString(.LblTest.Text, StrFont, Brush, TmpX, TmpY)

                  TmpX = .PicLeft
                  TmpY = .PicTop
                  PenD.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                  ' Captions are drawn left of PicLeft and centred on their line. Grid lines go
                  ' onto the image in its own coordinates, hence TmpY - PicTop. The first and last
                  ' steps are skipped because they fall on the image's top and bottom edges.
                  For TmpIndex = 0 To MaxFactor
                     .LblTest.Text = MaxFactor - TmpIndex
                     TmpY = .PicTop + TmpIndex * .StepY
                     .GraPnlGraphic.DrawString(.LblTest.Text, StrFont, Brush, TmpX - .LblTest.Width, TmpY - (.LblTest.Height / 2))
                     If Not (TmpIndex = 0) And Not (TmpIndex = MaxFactor) Then
                        Draw.DrawLine(PenD, 0, TmpY - .PicTop, .PicWidth, TmpY - .PicTop)
                     End If
                  Next

                  ' The pressure case keeps PicAux1's image as VerBitmap1, and the softstart case
                  ' below keeps PicAux4's image as HorBitmap2.
                  .VerBitmap1 = .PicAux1.Image
               Case 2
               Case 3
                  'Draw Softstart curve
                  .StepY = .PicHeight / MaxFactor
                  .StepX = .PicWidth / 10
                  TmpX = 0
                  TmpY = .LblGraphic.Top + .LblGraphic.Height
                  .LblTest.Text = "hPa"
                  Brush.Color = Color.Black
                  .GraPnlGraphic.DrawString(.LblTest.Text, StrFont, Brush, TmpX, TmpY)

                  TmpX = .PicLeft
                  TmpY = .PicTop
                  PenD.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                  For TmpIndex = 0 To MaxFactor
                     .LblTest.Text = MaxFactor - TmpIndex
                     TmpY = .PicTop + TmpIndex * .StepY
                     .GraPnlGraphic.DrawString(.LblTest.Text, StrFont, Brush, TmpX - .LblTest.Width, TmpY - (.LblTest.Height / 2))
                     If Not (TmpIndex = 0) And Not (TmpIndex = MaxFactor) Then
                        Draw.DrawLine(PenD, 0, TmpY - .PicTop, .PicWidth, TmpY - .PicTop)
                     End If
                  Next

                  'Make the separating line thicker
                  PenD.Color = Color.Black
                  ' A black line marks the minimum settable pressure. With MaxFactor 20, MinFactor
                  ' 4 and StepY 10, it is drawn at y = 160, level with the caption 4.
                  Draw.DrawLine(PenD, 0, .StepY * (MaxFactor - MinFactor), .PicWidth, .StepY * (MaxFactor - MinFactor))

                  TmpX = .PicLeft
                  TmpY = .PicTop + .PicHeight
                  Brush.Color = Color.Black
                  .LblTest.Text = "min."
                  .GraPnlGraphic.DrawString(.LblTest.Text, StrFont, Brush, TmpX + .PicWidth - .LblTest.Width, TmpY)

                  For TmpIndex = 1 To 9
                     TmpX = .PicLeft + TmpIndex * .StepX
                     If TmpIndex >= 5 And TmpIndex <= 8 Then
                        .LblTest.Text = ((TmpIndex - 5) * 10)
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, StrFont, Brush, TmpX - (.LblTest.Width / 2), TmpY)
                     End If
                     If TmpIndex = 5 Then
                        PenD.Color = Color.Black
                     Else
                        PenD.Color = ColorTranslator.FromOle(COLOR_FONT)
                     End If


                     'Drawline
                     Draw.DrawLine(PenD, TmpX - .PicLeft, 0, TmpX - .PicLeft, .PicHeight)
                  Next

                  .HorBitmap2 = .PicAux4.Image
               Case 4
            End Select

            ' Afterwards no bitmap is selected, the auxiliary pictures and PnlAux2 are hidden, and
            ' the canvas is invalidated so it repaints with the new image content.
            .SelectedBitmapIndex = 0
            .PicAux1.Visible = False
            .PicAux2.Visible = False
            .PicAux3.Visible = False
            .PicAux4.Visible = False
            .PicAux5.Visible = False
            .PnlAux2.Visible = False
            .PicDrawCanvas.Invalidate()
         End With
      Catch ex As Exception
         If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString(), "Calypso.vb")
      Finally
         If Not Draw Is Nothing Then Draw.Dispose()
         PenD.Dispose()
      End Try
   End Sub


   'Kritischer bereich da read und write auf der seriellen Schnittstelle 
   Public Overrides Sub SendParametersClicked()
      ' Sends the settings parameters, not the service ones, and then refreshes the settings view
      ' from the values SendParameters decoded from the read-back.
      Try
         Call SendParameters(False, False)
         Call WriteValuesOfView(PRFrmSettings)
      Catch ex As Exception
         log.Error("error in Mehtod SendParametersClicked", ex)
      End Try
   End Sub


   ''' <summary>
   ''' In this service variant, SendParameters builds ParaSend with WriteServiceParaSend and
   ''' confirms only parameters of form 1. It returns True after the refresh; after an exception it
   ''' logs and returns the default False.
   ''' </summary>
   Public Overrides Function SendServiceParametersClicked() As Boolean
      Try
         Call SendParameters(False, True)
         Call WriteValuesOfView(PRFrmTimesCounters)
         Return True
      Catch ex As Exception
         log.Error("error in Method SendServiceParametersClicked", ex)
      End Try
   End Function


   ''' <summary>
   ''' Writes ParaSend to the device and verifies the result by reading the whole block back. With
   ''' Clock False it first rebuilds ParaSend from DeviceParameterData, as settings (Form 0) or
   ''' service (Form 1) data. With Clock True it sends ParaSend as it stands, reports the return
   ''' code and stops without reading back. Fixed pauses of 3.5 and 5 seconds block the calling
   ''' thread.
   ''' </summary>
   Public Overrides Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
      Dim serialNumberConfirmed As Boolean = False
      Dim modeConfirmed As Boolean = False
      Dim ErrorSendPara As Boolean
      Dim i As Long
      Dim ReturnCode As Long
      Dim Form As Integer
      Try
         ErrorSendPara = False
         'Daten für Datendefinition
         If Not Clock Then
            Call IniParaSend(79) 'Laden der Distanzen zwischen den Daten; Datendefinition
            If Not TimesCounters Then
               Call WriteParaSend() 'Laden der Parameter die geschickt werden müssen
               Form = 0
            Else
               Call WriteServiceParaSend()
               Form = 1
            End If
         End If

         ' This snapshot of every Value is needed because WriteDeviceParameters, further down,
         ' overwrites DevicePara with the read-back. The loop at the end compares against this
         ' copy.
         Dim para(UBound(Device.DevicePara)) As Object
         For i = 0 To UBound(Device.DevicePara)
            para(i) = Device.DevicePara(i).Value
         Next

         System.Threading.Thread.Sleep(3500)
         ' The write uses command 0x41 with the ParaSend buffer, and its return code decides the
         ' messages below.
         ReturnCode = DeviceModel.getInstance().PortCommunication.WriteData(&H41, ParaSend)

         ' For a clock send, code 16 gets its own message and any other non-zero code gets the
         ' general send error. In both cases no read-back follows.
         If Clock And ReturnCode = 16 Then
            MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
         End If
         If Clock And Not ReturnCode = 0 And Not ReturnCode = 16 Then
            MsgBox(PRFrmMain.IniLng(4) & CStr(ReturnCode) & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            ErrorSendPara = True
         End If
         If Clock Then
            Exit Sub
         End If

         ' A failed write is reported and flagged. The read-back below still runs, but the flag
         ' makes the method return before any parameter is confirmed.
         If Not Clock And Not ReturnCode = 0 Then
            MsgBox(PRFrmMain.IniLng(4) & CStr(ReturnCode) & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            ErrorSendPara = True
         End If

         System.Threading.Thread.Sleep(5000)


         ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters"))

         'CheckParameters using ReturnCode of Function ReadData
         'Read Parameter gets additional bytes out of reading, only length for Para needed
         If Not DeviceModel.getInstance().PortCommunication.ReadData(CommandTypes.READ_DEVICEPARAMETER, Bound + 1) = 0 Then
            If Not ErrorSendPara Then
               MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If
            ErrorSendPara = True
         End If
         If ErrorSendPara Then Exit Sub
         'Reading the unchanged (if error ) or new data... 
         'Global old-Data to readout new, check which flags were changed and if they are correctly taken over
         ' Form all on 0=FormPatient, 1=FormSettings, 2=FormTimesCounters

         DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
         ' The read-back becomes the new DeviceParameterData, so the next WriteParaSend or
         ' WriteServiceParaSend starts from the device's current block.
         Call WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data) 'read the new Para data and save in Device.DevicePara(x)
         ' A failed plausibility check is only reported; the comparison below still runs.
         If Not PlausibilityPara() Then
            MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
         End If
         ' Only parameters marked Changed that belong to the form being sent are checked, and an
         ' equal read-back value clears the flag. FilterTime never takes that path, so a changed
         ' FilterTime is handled like a mismatch. A mismatching intro text is still accepted when
         ' the read-back is empty or contains a fixed marker text. Any other mismatch keeps the
         ' flag set and leads to message 1080.
         For i = 0 To UBound(para)
            If Device.DevicePara(i).Changed = ParaChangedState.Changed And Device.DevicePara(i).Form = Form Then
               If Device.DevicePara(i).Value = para(i) And Not i = ParaNames.FilterTime Then
                  ' serialNumberConfirmed and modeConfirmed record that the serial number or the mode was
                  ' confirmed. Both are passed to updateCurrentDeviceData.
                  If i = ParaNames.SerialNumber Then
                     serialNumberConfirmed = True
                  End If
                  If i = ParaNames.Mode Then
                     modeConfirmed = True
                  End If
                  Device.DevicePara(i).Changed = ParaChangedState.NotChanged
               Else
                  If i = ParaNames.IntroText Then
                     If Not StrComp(Left(CStr(Device.DevicePara(i).Value), 1), "", CompareMethod.Text) = 0 Then
                        If InStr(Device.DevicePara(i).Value, "SydaRia", CompareMethod.Text) = 0 Then
                           ErrorSendPara = True
                           Device.DevicePara(i).Changed = ParaChangedState.Changed
                        Else
                           Device.DevicePara(i).Changed = ParaChangedState.NotChanged
                        End If
                     Else
                        Device.DevicePara(i).Changed = ParaChangedState.NotChanged
                     End If
                  Else
                     ErrorSendPara = True
                     Device.DevicePara(i).Changed = ParaChangedState.Changed
                  End If
               End If
            End If
         Next
         If ErrorSendPara Then
            MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
         End If

         ' Runs after every completed comparison, including after message 1080, and passes the two
         ' confirmations found in the loop.
         PRFrmMain.updateCurrentDeviceData(serialNumberConfirmed, modeConfirmed)
      Catch ex As Exception
         log.Error("error in Method SendParameters", ex)
      End Try
   End Sub


   ''' <summary>
   ''' Requests a short real-time sample. Data is reset to a one-byte array and the input buffer is
   ''' cleared, so no earlier reply is read. Command 0x70 is then written, and LoadBlock(0, 4)
   ''' collects the answer. Return codes 0 and 0x64 both count as success and copy Data into
   ''' CurrentValuesShort; any other code, or an exception, returns False.
   ''' </summary>
   Public Overrides Function GetShortRealtimeData() As Boolean
      Dim ReturnCode As Long
      Try
         System.Threading.Thread.Sleep(100)
         Dim tmpRealtimeDataShort(0) As Byte
         DeviceModel.getInstance().PortCommunication.Data = tmpRealtimeDataShort
         DeviceModel.getInstance().PortCommunication.ClearInputBuffer()
         Dim Command(0) As Byte
         Command(0) = &H70

         DeviceModel.getInstance().PortCommunication.write(Command)
         ReturnCode = DeviceModel.getInstance().PortCommunication.LoadBlock(0, 4)              'Device answer with adress code 80, number of bytes to immediatly read for the header
         If ReturnCode = 0 Or ReturnCode = &H64 Then
            GetShortRealtimeData = True
            ' ReDim only empties the array; the next line replaces it with the received Data.
            ReDim CurrentValuesShort(0)
            CurrentValuesShort = DeviceModel.getInstance().PortCommunication.Data
         Else
            GetShortRealtimeData = False
         End If
      Catch ex As Exception
         If Debugvar Then ErrorMessage("GetShortRealTimeData, " & ex.ToString(), "BiLevel.vb")
      End Try
   End Function

   ''' <summary>
   ''' write the Para Data
   ''' </summary>
   Public Overrides Function WriteParaSend() As Object
      Dim I As Long
      Dim j As Integer
      Dim para As String
      Dim Break As Boolean
      Try
         ' ParaSend starts at raw byte 16 of the last block read, so ParaSend(k) is raw byte k +
         ' 16. ParaSend(0) is the flag byte; 1, 2 and 6 are raw bytes 17, 18 and 22; 35 is raw
         ' byte 51; 36-39 are the PIN at 52-55; and 48-79 are the intro text at 64-95. Unchanged
         ' parameters are therefore sent back exactly as they were read.
         For I = 0 To UBound(ParaSend)
            ParaSend(I) = DeviceParameterData(I + 16)                                  'Assuming Header  is still Byte 0-15
         Next
         If Device.DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then
            ' The old bit is taken out and the new value Or-ed in. For example, flag byte 49 with
            ' AutoState 0 gives j = 1 and a result of 48.
            j = ParaSend(0) And 1
            ParaSend(0) = (ParaSend(0) - j) Or (1 * Device.DevicePara(ParaNames.AutoState).Value)        'to activate r/w Flags only
         End If
         If Device.DevicePara(ParaNames.SoftStartState).Changed = ParaChangedState.Changed Then
            ' The same is done for bit 5: 49 with SoftStartState 0 gives j = 32 and a result of
            ' 17. BlowerState (bit 4) is not written here.
            j = ParaSend(0) And 32
            ParaSend(0) = (ParaSend(0) - j) Or (32 * Device.DevicePara(ParaNames.SoftStartState).Value)        'to activate r/w Flags only
         End If
         If Device.DevicePara(ParaNames.PressureInsp).Changed = ParaChangedState.Changed Then
            ParaSend(1) = Device.DevicePara(ParaNames.PressureInsp).Value
         End If

         If Device.DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then
            ParaSend(2) = Device.DevicePara(ParaNames.SoftStartTime).Value
         End If

         If Device.DevicePara(ParaNames.PressureExsp).Changed = ParaChangedState.Changed Then
            ParaSend(6) = Device.DevicePara(ParaNames.PressureExsp).Value
         End If
         If Device.DevicePara(ParaNames.Mode).Changed = ParaChangedState.Changed Then
            ' Each of the three DeviceMode values tested clears bits 5-6 of ParaSend(35) and sets
            ' them to 00, 01 or 10. A Mode value matching none of them leaves the byte as it was
            ' read.
            j = ParaSend(35) And &H60 'Bit 5,6 of Byte35; 3 Mode: 00,01,10
            If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
               ParaSend(35) = ParaSend(35) - j
            End If
            If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value Then
               ParaSend(35) = (ParaSend(35) - j) Or &H20
            End If
            If Device.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
               ParaSend(35) = (ParaSend(35) - j) Or &H40
            End If
         End If

         ' A PIN shorter than four characters (or none) is padded with zero bytes.
         If Device.DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Then
            ' Only the first four characters are sent, each as its character code through Asc.
            para = CStr(Device.DevicePara(ParaNames.PinCode).Value).PadRight(4, Chr(0))
            ParaSend(36) = Asc(Mid(para, 1, 1))
            ParaSend(37) = Asc(Mid(para, 2, 1))
            ParaSend(38) = Asc(Mid(para, 3, 1))
            ParaSend(39) = Asc(Mid(para, 4, 1))

         End If

         If Device.DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
            para = Device.DevicePara(ParaNames.IntroText).Value
            Break = True
            ' The loop strips leading spaces only to learn whether any non-space character exists;
            ' para is then reloaded from the parameter. An empty or all-space text leaves Break
            ' True. It is then replaced by a 32-character pattern of two NUL characters, each
            ' followed by 15 spaces.
            For I = 0 To Len(para) - 1
               If Not StrComp(Left(para, 1), " ", CompareMethod.Text) = 0 Then
                  Break = False
                  Exit For
               End If
               para = Right(para, para.Length - 1)
            Next
            para = Device.DevicePara(ParaNames.IntroText).Value
            If Break Then para = vbNullChar & "               " & vbNullChar & "               "

            ' Bytes 48 to 79 take characters 1 to 32 of para; a shorter text is padded with zeros.
            para = para.PadRight(32, Chr(0))
            For I = 48 To 79
               ' Each of the 32 characters is converted with DeviceTextCode. The loop covers only
               ' 32 positions, so characters after the 32nd are not sent.
               ParaSend(I) = DeviceTextCode(Mid(para, I - 47, 1))
            Next
         End If
         ' Saved is brought up to date for every parameter at send time. The Changed flags stay
         ' set until SendParameters confirms them.
         For I = 0 To UBound(Device.DevicePara)
            Device.DevicePara(I).Saved = Device.DevicePara(I).Value
         Next
      Catch ex As Exception
         If Debugvar Then ErrorMessage("WriteParaSend, " & ex.ToString(), "Calypso.vb")
      End Try

   End Function

   ''' <summary>
   ''' Builds ParaSend for the times-and-counters form from the same raw window as WriteParaSend. In
   ''' patient mode (ServiceMode 0) nothing is patched, so the block goes back exactly as it was
   ''' read. Service modes can flag counter changes through bits of ParaSend(12) and write a changed
   ''' serial number. Unlike WriteParaSend, it does not update Saved.
   ''' </summary>
   Public Overrides Function WriteServiceParaSend() As Object
      Dim I As Long

      Dim index As Integer
      Dim para As String

      Try
         For I = 0 To UBound(ParaSend)
            ParaSend(I) = DeviceParameterData(I + 16)                                  'Assuming Header  is still Byte 0-15
         Next

         If ServiceMode >= 1 Then
            index = ParaNames.FilterTime
            ' The counters live in raw bytes 0-7, in front of the ParaSend window, so their
            ' values cannot be written here. A change to any of the four is signalled by bit 6
            ' (64) of ParaSend(12), which is raw byte 28. The bit is combined with Or, so the
            ' other bits of the copied byte stay as they are.
            If Device.DevicePara(index).Changed = ParaChangedState.Changed Or
               Device.DevicePara(ParaNames.BlowerTime).Changed = ParaChangedState.Changed Or
               Device.DevicePara(ParaNames.StandByTime).Changed = ParaChangedState.Changed Or
               Device.DevicePara(ParaNames.TherapyTime).Changed = ParaChangedState.Changed Then
               ParaSend(12) = ParaSend(12) Or 64
            End If

            ' DesignView shows PnlSNSerivce only in ServiceMode 1 when the stored serial is
            ' invalid, so in mode 1 a serial is written only from that entry panel. The serial
            ' fills ParaSend(40) to ParaSend(47), which are raw bytes 56-63, padded with spaces.
            ' For example, AB12 is sent as A, B, 1, 2 and four spaces, and characters after the
            ' eighth are dropped.
            If PRFrmTimesCounters.PnlSNSerivce.Visible Then
               index = ParaNames.SerialNumber
               If Device.DevicePara(index).Changed = ParaChangedState.Changed Then
                  I = 40
                  para = Device.DevicePara(index).Value
                  Do While I < 48
                     If Len(para) > 0 Then
                        ParaSend(I) = Asc(Left(para, 1))
                        para = Mid(para, 2)
                     Else
                        ParaSend(I) = Asc(" ")
                     End If
                     I += 1
                  Loop

               End If
            End If

            ' Service mode 2 can also signal a StandByRealTime change through bit 7 (128) of
            ' ParaSend(12), again with Or. It writes a changed serial number whether or not
            ' the panel is shown.
            If ServiceMode = 2 Then
               index = ParaNames.StandByRealTime
               If Device.DevicePara(index).Changed = ParaChangedState.Changed Then
                  ParaSend(12) = ParaSend(12) Or 128
               End If
               index = ParaNames.SerialNumber
               If Device.DevicePara(index).Changed = ParaChangedState.Changed Then
                  I = 40
                  para = Device.DevicePara(index).Value
                  Do While I < 48
                     If Len(para) > 0 Then
                        ParaSend(I) = Asc(Left(para, 1))
                        para = Mid(para, 2)
                     Else
                        ParaSend(I) = Asc(" ")
                     End If
                     I += 1
                  Loop

               End If
            End If
         End If

      Catch ex As Exception
         If Debugvar Then ErrorMessage("WriteSerivceParaSend, " & ex.ToString(), "Calypso.vb")
      End Try

   End Function

   ''' <summary>
   ''' Sends the settings parameters and then refreshes both the settings view and the patient view
   ''' through PRDeviceHandle.
   ''' </summary>
   Public Overrides Sub SendParametersClickedDuringReal()
      Try
         Call SendParameters(False, False)
         PRDeviceHandle.WriteValuesOfView(PRFrmSettings)
         PRDeviceHandle.WriteValuesofView(PRFrmPatient)
      Catch ex As Exception
         log.Error("error, in Method SendParametersClickedDuringReal", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Returns False only when the user cancels the first question; every other path, including an
   ''' exception, returns True. It finds unsaved patient data, an unsaved patient file and changed
   ''' device parameters. While Online, it offers to send settings and service parameters on their
   ''' own views and to accept patient data. It then offers to save the patient file when no
   ''' real-time transfer is running.
   ''' </summary>
   Public Overrides Function IsAllChangesSaved() As Boolean
      Dim PatDataChanged As Boolean
      Dim PatFileSave As Boolean
      Dim ServiceParaChanged As Boolean
      Dim ParaPostChanged As Boolean

      Dim i As Long
      Dim sender As Object
      Dim e As System.EventArgs

      Dim Ans As Long
      Try
         PatFileSave = False
         PatDataChanged = False
         ParaPostChanged = False
         ServiceParaChanged = False
         IsAllChangesSaved = True
         'Changes yet saved?
         For i = 0 To UBound(PatientPara)
            If PatientPara(i).Changed = ParaChangedState.Changed Then
               PatDataChanged = True
            End If
         Next

         ' PatDataSave False means the patient file needs saving; this prompt is offered even when
         ' offline.
         If Not PatDataSave Then
            PatFileSave = True
         End If

         'check if all changes are saved on PageUnloading
         For i = 0 To UBound(Device.DevicePara)
            ' BlowerState is skipped. Because And binds tighter than Or, indexes 2, 4 to 7 and 9
            ' to 10 count as service parameters, and every other changed index counts as a
            ' settings parameter. For example, index 5 is service, while 3 and 8 are settings.
            If Not i = ParaNames.BlowerState Then
               If Device.DevicePara(i).Changed = ParaChangedState.Changed Then
                  If i = 2 Or i > 3 And i < 8 Or i > 8 And i < 11 Then
                     ServiceParaChanged = True
                  Else
                     ParaPostChanged = True
                  End If
               End If
            End If

         Next

         'if Realtime Running
         If Online Then
            'save Parameter 
            If PatFileSave Or PatDataChanged Or ParaPostChanged Or ServiceParaChanged Then

               'Msgbox to Save or not
               Ans = MsgBox(PRFrmMain.IniLng(50) & vbCrLf & PRFrmMain.IniLng(51), MsgBoxStyle.ApplicationModal + MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, ProgName)
               ' Yes offers each send in turn on its own view. No returns True at once and skips
               ' every remaining prompt, including the file save. Cancel returns False.
               Select Case Ans
                  Case MsgBoxResult.Yes

                     If ParaPostChanged Then
                        Call SelectView(MainViews.ParameterSettings)
                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                           Call SendParametersClicked()
                        End If
                     End If

                     If ServiceParaChanged Then
                        Call SelectView(MainViews.TimesAndCounters)
                        If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                           Call SendServiceParametersClicked()
                        End If
                     End If

                  Case MsgBoxResult.No

                     IsAllChangesSaved = True
                     Exit Function

                  Case MsgBoxResult.Cancel
                     IsAllChangesSaved = False 'Schließt Form wenn true
                     Exit Function
               End Select
            End If

            ' Accepting the patient data here also sets PatFileSave, which brings up the save-file
            ' prompt below.
            If PatDataChanged Then
               Call SelectView(MainViews.Patient)
               If MsgBox(PRFrmMain.IniLng(54) & vbCrLf & PRFrmMain.IniLng(55), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                  Call AcceptPatientDataClicked()
                  PatFileSave = True
               End If
            End If
         End If 'realtime running

         If PatFileSave Then
            If MsgBox(PRFrmMain.IniLng(56) & vbCrLf & PRFrmMain.IniLng(57), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
               Call SelectView(MainViews.Patient)
               ' The file is saved only while no real-time transfer is running, through Save As
               ' when no file is open yet. The handlers receive Nothing for sender and e.
               If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                  If Not FileOpened Then
                     Call PRFrmMain.MnuSaveAs_Click(sender, e)
                  Else
                     Call PRFrmMain.MnuSave_Click(sender, e)
                  End If
               Else
                  MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)
               End If
            End If
         End If


      Catch ex As Exception
         If Debugvar Then ErrorMessage("IsAllChangesSaved, " & ex.ToString(), "Calypso")
      End Try
   End Function

   Public Overrides Function CheckDevicePower() As Integer
      ' Always returns 2 for this device.
      CheckDevicePower = 2
   End Function

   ''' <summary>
   ''' Fills the settings view from DevicePara. The combo lists are built only while the form is not
   ''' yet initialised; on later calls only the selections and texts are set.
   ''' </summary>
   Public Overrides Function WriteValuesOfView(ByVal Frm As FrmSettings) As Object
      Try
         Dim index As Integer
         Dim strIntroText1 As String
         Dim StrIntroText2 As String

         If Not Frm.IsInitialized Then 'Folgende Parameter müssen einmalig initialisiert werden

            With Frm.CboMode
               .Items.Clear()
               .Items.Add("MonoLevel")
            End With

            With Frm.CboIntroText
               .Items.Clear()
               ' Eighteen numbered entries are followed by one more from DeviceLng. That entry
               ' sits at index 18 and is the one selected further down.
               For index = 1 To 18
                  .Items.Add("Intro" & index)
               Next
               .Items.Add(PRFrmMain.DeviceLng(32))
            End With

            With Frm.CboSTime
               .Items.Clear()
               index = 0
               ' Lists every value from Min to Max in VStep steps, each shown as value / Convert
               ' plus the unit. With Min 0, Max 30, VStep 5 and Convert 1, the list holds seven
               ' entries, 0 to 30. The selection below uses the same (Value - Min) / VStep
               ' mapping, so Value 15 selects index 3.
               Do While (index * DevicePara(ParaNames.SoftStartTime).VStep) + DevicePara(ParaNames.SoftStartTime).Min <= DevicePara(ParaNames.SoftStartTime).Max
                  .Items.Add(((index * DevicePara(ParaNames.SoftStartTime).VStep) + DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).Convert & " " & DevicePara(ParaNames.SoftStartTime).Unit)
                  index += 1
               Loop
            End With

            With Frm.CboPress1
               .Items.Clear()
               index = 0
               Do While (index * DevicePara(ParaNames.PressureInsp).VStep) + DevicePara(ParaNames.PressureInsp).Min <= DevicePara(ParaNames.PressureInsp).Max
                  .Items.Add(Format((index * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).Convert, "0.0") & " " & DevicePara(ParaNames.PressureInsp).Unit)
                  index += 1
               Loop
            End With
         End If

         With Frm.CboMode
            .ForeColor = Color.Black
            ' The mode list has a single entry, so only Mode 0 can be selected. Any other value
            ' makes the SelectedIndex setter throw, and the Catch then skips the rest of the
            ' method.
            .SelectedIndex = DevicePara(ParaNames.Mode).Value
         End With

         With Frm.LblAutomatic
            .ForeColor = Color.Black
         End With
         With Frm.LblAutomaticValue
            .AutoSize = True
            If DevicePara(ParaNames.AutoState).Value = 1 Then
               .Text = PRFrmMain.DeviceLng(18)
            Else
               .Text = PRFrmMain.DeviceLng(19)
            End If
            .ForeColor = Color.Black
         End With

         With Frm.TxtPINCode
            .Text = DevicePara(ParaNames.PinCode).Value
            .ForeColor = Color.Black
         End With

         ' The two text boxes are filled between setIntroTextBoxesToIdle(True) and
         ' setIntroTextBoxesToIdle(False). A text longer than 16 characters is split into
         ' characters 1-16 and 17-32, each with trailing spaces trimmed. For example, a
         ' 20-character text puts 16 characters in the first box and 4 in the second.
         Frm.setIntroTextBoxesToIdle(True)
         If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
            strIntroText1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
            strIntroText1 = strIntroText1.TrimEnd(New Char() {" "c})
            Frm.TxtIntro1.Text = strIntroText1
            StrIntroText2 = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
            StrIntroText2 = StrIntroText2.TrimEnd(New Char() {" "c})
            Frm.TxtIntro2.Text = StrIntroText2

         ElseIf Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
            strIntroText1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
            strIntroText1 = strIntroText1.TrimEnd(New Char() {" "c})
            Frm.TxtIntro1.Text = strIntroText1
            Frm.TxtIntro2.Text = ""
         Else
            Frm.TxtIntro1.Text = ""
            Frm.TxtIntro2.Text = ""
         End If

         Frm.TxtIntro1.ForeColor = Color.Black
         Frm.TxtIntro2.ForeColor = Color.Black
         Frm.setIntroTextBoxesToIdle(False)
         Frm.CboIntroText.ForeColor = Color.Black
         Frm.CboIntroText.SelectedIndex = 18


         With Frm.CboSTime
            .ForeColor = Color.Black
            .SelectedIndex = (DevicePara(ParaNames.SoftStartTime).Value - DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).VStep
         End With

         With Frm.CboPress1
            .ForeColor = Color.Black
            .SelectedIndex = (DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep

         End With
      Catch ex As Exception
         If Debugvar Then ErrorMessage("WriteValuesOfView(FrmSettings), " & ex.ToString(), "MonoLevel")
      End Try
   End Function

   ''' <summary>
   ''' Refreshes only the value texts of the times-and-counters form, in the same hours format as
   ''' DesignView; positions are not recalculated. The serial box is refreshed only under the
   ''' condition that makes DesignView show its panel: ServiceMode 1 with an invalid serial. Errors
   ''' here are reported whether or not Debugvar is set.
   ''' </summary>
   Public Overrides Function WriteValuesOfView(ByVal Frm As FrmTimesCounters) As Object
      Try
         If ServiceMode = 1 Or ServiceMode = 2 Then '--------service---------------
            With Frm.LblFilterAgeValue
               .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         Else ' --------------patient---------------
            With Frm.LblFilterAgeValue
               .Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         End If
         If ServiceMode = 0 Then             '--------------patient----------------
            Frm.TxtStandby.Visible = False
            With Frm.LblStandbyValue
               .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         Else                                '----------- service -------------------
            With Frm.LblStandbyValue
               .Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         End If
         If ServiceMode = 0 Then '-----------patient------------------
            With Frm.LblBlowerRValue
               .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         Else '-------------service-------------------------------------
            With Frm.LblBlowerRValue
               .Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         End If
         If ServiceMode = 0 Then             '--------------patient--------------
            With Frm.LblTherapyValue
               .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         Else ' --------------service-----------------------------------
            With Frm.LblTherapyValue
               .Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         End If
         ' The internal counters are refreshed only in service modes 1 and 2, so patient mode
         ' leaves those labels untouched.
         If ServiceMode = 1 Then
            With Frm.LblIStandbyValue
               .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
            With Frm.LblIBlowerRValue
               .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         ElseIf ServiceMode = 2 Then
            With Frm.LblIStandbyValue
               .Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
            With Frm.LblIBlowerRValue
               .Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
               .ForeColor = Color.Black
            End With
         End If
         If ServiceMode = 1 Then

            Dim serialNumberValid As Boolean = False
            Dim SerialN As String = Trim(Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))
            serialNumberValid = devicedef.RCIParameterDefinition.isSerialNumberValid(SerialN)

            If Not serialNumberValid Then
               With Frm.TxtSNPnl
                  .Text = Trim(Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16))
               End With
            End If
         End If
      Catch ex As Exception
         ErrorMessage("WriteValuesOfView(FrmTimesCounters), " & ex.ToString(), "AutoTREND")
      End Try
   End Function

End Class
