' Draws the times-and-counters page of a print or preview onto the page's Graphics, working down
' the page with a running vertical cursor. The header comes first, then the sections in a fixed
' order: times, alarm clock, real-time clock, service times, menu and display settings. The
' current device ID, its data-source group and ServiceMode together decide which sections and rows
' appear. Four flow panels are reused for every section: rows are added as label/value pairs,
' passed to paintTextBlocks, then cleared before the next section. The times section also sets a
' flag that later decides whether the service-time section is drawn, and the page ends with
' writeDateAndSignature.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Drawing.Image


Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.common.ResourceTools

Partial Public Class Printer


  Partial Public Class Printsession

#Region " print/preview times and counters"

    ''' <summary>
    ''' Builds the whole page in one pass from the device's saved parameters. Each section is either
    ''' skipped or drawn in full, and each drawn section moves TopLineY down by a fixed amount, so
    ''' the order of the blocks below fixes the page layout. A numeric row shows Saved divided by
    ''' the parameter's convert factor, followed by a space and its unit.
    ''' </summary>
    Private Sub printDocumentTimesNCounters(ByVal e As System.Drawing.Printing.PrintPageEventArgs)


      ' Stays False only if the filter-cycle block reaches the blower-cycle row and the device is
      ' not in the eight-model sublist below. The service-time section near the end is drawn only
      ' while this is still False. If the times section is skipped, the flag keeps its False start
      ' value. In that case the data source is SD_INIT, and the service-time section requires a
      ' non-SD_INIT source, so it is not reached either.
      Dim BlowerNotSaved As Boolean = False
      ' Any exception ends the page where it happens. It is logged and rethrown, and
      ' writeDateAndSignature is skipped, so the caller does not treat a partly drawn page as
      ' complete.
      Try

        log.DebugFormat(">begin print TimesNCounters")

        ' TopLineY is the vertical cursor for the whole page. The header starts 15 units below the
        ' content frame's top, and every later section is placed relative to this running value.
        Dim TopLineY As Single = m_ContentFrame.Y + 15

        ' The icon is drawn 25 by 25 at the frame's left edge; the title text beside it starts at
        ' X + 27 so it clears the icon.
        e.Graphics.DrawImage(getImage(ImageCollection.PicTimesCounters), CSng(m_ContentFrame.X), TopLineY, 25, 25)

        e.Graphics.DrawString(m_FormMain.MnuLng(21), FontBig, Brushes.Black, CSng(m_ContentFrame.X + 27), TopLineY + 2)

        ' BlackPen is shared with the rest of the print session. It is widened only for this one
        ' heavy rule and narrowed straight back, so later lines and other pages keep the normal
        ' width.
        BlackPen.Width += 1
        'Top-Line (big)
        e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), TopLineY + 27, m_ContentFrame.Right, TopLineY + 27)
        BlackPen.Width -= 1

        ' Moves the cursor 45 below the header top: 2 of this sits under the heavy rule at +27,
        ' plus a gap before the first section heading.
        TopLineY += 45

        ' Four fresh panels are made for each call and reused by every section. Rows are added in
        ' label/value pairs: a label in panel 1 goes with a value in panel 4, and a label in panel
        ' 2 goes with a value in panel 3. The four are always passed to paintTextBlocks in the
        ' order 1, 4, 2, 3.
        Dim FlowPanel1 As FlowLayoutPanel = New FlowLayoutPanel
        FlowPanel1 = initializeFlowLayoutPanel(FlowPanel1)
        Dim FlowPanel2 As FlowLayoutPanel = New FlowLayoutPanel
        FlowPanel2 = initializeFlowLayoutPanel(FlowPanel2)
        Dim FlowPanel4 As FlowLayoutPanel = New FlowLayoutPanel
        FlowPanel4 = initializeFlowLayoutPanel(FlowPanel4)
        Dim FlowPanel3 As FlowLayoutPanel = New FlowLayoutPanel
        FlowPanel3 = initializeFlowLayoutPanel(FlowPanel3)

#Region "Times"

        ' The times section is skipped only when the data source is SD_INIT and ServiceMode is 0
        ' or below. Any other source, or SD_INIT with ServiceMode above 0, draws it.
        If ((ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID <> DeviceGroupId.SD_INIT) Or (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_INIT And ServiceMode > 0)) Then

          e.Graphics.DrawString(m_FormMain.ServiceLng(0), FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), TopLineY)
          'Top-Line (middle)
          e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), TopLineY + 23, m_ContentFrame.Right, TopLineY + 23)


          ' Every section heading follows the same pattern: text at the cursor, a rule 23 below
          ' it, then the cursor moves 35 down to where the rows begin.
          TopLineY += 35

#Region "filter cycle"
          ' Calypso and Trendlife have no filter-cycle row. For them, BlowerNotSaved is set in the
          ' Else branch further down.
          If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.CALYPSO.ID And _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.TRENDLIFE.ID Then
            ' Row labels are built as a service string followed by a second service string in
            ' parentheses.
            Dim cycleLbl As String = m_FormMain.ServiceLng(1) & "(" & m_FormMain.ServiceLng(39) & ")"
            FlowPanel1.Controls.Add(createIndicationLabel(cycleLbl, 9))
            ' Convert.ToInt32 rounds half to even. A quotient of 99.5 becomes 100 and shows as a
            ' number, while 98.5 becomes 98 and falls into the "Off" branch below.
            Dim cycle As Integer = Convert.ToInt32(prDeviceHandle.devicePara(ParaNames.FilterCycle).Saved / prDeviceHandle.devicePara(ParaNames.FilterCycle).convert)
            Dim cycleText As String
            ' Any cycle under 100, including 0 and negative values, prints the localized "Off"
            ' instead of a number. For example, Saved 50 with convert 1 gives "Off", and Saved 500
            ' gives "500" followed by the unit.
            If cycle < 100 Then
              cycleText = ResourceTools.getResourceString(m_FormMain.DeviceLng, 19, "Off")
            Else
              cycleText = cycle.ToString + " " + prDeviceHandle.devicePara(ParaNames.FilterCycle).unit
            End If

            FlowPanel4.Controls.Add(createIndicationLabel(cycleText, 9))

            ' Blower-cycle rows are added only for the listed models, and only when their
            ' SoftwareVersion is below 2. Every other case goes to the Else branch and sets
            ' BlowerNotSaved.
            If (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.AUTOTREND.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVEL.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVELST20.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVELST25.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVELST33.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIAUTO.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIFLEX.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIS20.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIST20.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIAUTO.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIFLEX.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIS20.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIST20.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.FLEXTREND.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.MELODY.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.MONOLEVEL.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.PRISMA.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TREND_EVENT.ID Or _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VIVA.ID) And _
            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion < 2 Then
              Dim lbID As String = m_FormMain.ServiceLng(2) & "(" & m_FormMain.ServiceLng(40) & ")"
              FlowPanel1.Controls.Add(createIndicationLabel(lbID, 9))
              ' CStr prints the quotient without fixed decimals. Saved 30 with convert 1 gives "30
              ' ", and Saved 5 with convert 2 gives "2.5 "; the unit is appended on the next line.
              Dim BloCycle As String = CStr(prDeviceHandle.devicePara(ParaNames.BlowerCycle).Saved / prDeviceHandle.devicePara(ParaNames.BlowerCycle).convert) & " "
              Dim Blo As String = BloCycle + prDeviceHandle.devicePara(ParaNames.BlowerCycle).unit


              FlowPanel4.Controls.Add(createIndicationLabel(Blo, 9))


              ' The standby-cycle row is added only when ServiceMode is non-zero.
              If (ServiceMode <> 0) Then
                Dim lbID2 As String = m_FormMain.ServiceLng(28)
                ' FlexTrend's standby-cycle label is printed without the parenthesised suffix that
                ' every other model gets.
                If (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.FLEXTREND.ID) Then
                  lbID2 = lbID2 & "(" & m_FormMain.ServiceLng(40) & ")"
                End If
                FlowPanel1.Controls.Add(createIndicationLabel(lbID2, 9))
                Dim StandByCycle As String = CStr(prDeviceHandle.devicePara(ParaNames.StandByCycle).Saved / prDeviceHandle.devicePara(ParaNames.StandByCycle).convert) & " "
                Dim StandByBlo As String = StandByCycle + prDeviceHandle.devicePara(ParaNames.StandByCycle).unit


                FlowPanel4.Controls.Add(createIndicationLabel(StandByBlo, 9))
              End If

              ' These eight models still show the blower and standby cycle rows above. They also
              ' set BlowerNotSaved, which suppresses the service-time section later on.
              If (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VIVA.ID Or _
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.PRISMA.ID Or _
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.MELODY.ID Or _
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVELST33.ID Or _
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVELST25.ID Or _
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVELST20.ID Or _
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.BILEVEL.ID Or _
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.MONOLEVEL.ID) Then

                BlowerNotSaved = True

              End If
            Else
              ' Reached when the model is not in the blower-cycle list or its SoftwareVersion is 2
              ' or higher.
              BlowerNotSaved = True
            End If
          Else
            ' Reached for Calypso and Trendlife, so those two never get the service-time section.
            BlowerNotSaved = True
          End If
#End Region

#Region "filter time"
          ' Calypso and Trendlife put their filter and standby time rows into panels 1 and 4, next
          ' to where other models have their cycle rows. Every other model uses panels 2 and 3 for
          ' these rows.
          If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CALYPSO.ID Or _
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TRENDLIFE.ID Then
            'CALYPSO

            FlowPanel1.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(3), 9))
            ' The "###0.0" format always gives one decimal and at least one integer digit. A
            ' quotient of 1234.56 prints as "1234.6", and 0.04 prints as "0.0".
            Dim StandByTime As String = Format(prDeviceHandle.devicePara(ParaNames.FilterTime).Saved / prDeviceHandle.devicePara(ParaNames.FilterTime).convert, "###0.0") & " "
            Dim StandByTi As String = StandByTime + prDeviceHandle.devicePara(ParaNames.FilterTime).unit

            FlowPanel4.Controls.Add(createIndicationLabel(StandByTi, 9))
            FlowPanel1.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(4), 9))
            Dim Time As String = Format(prDeviceHandle.devicePara(ParaNames.StandByTime).Saved / prDeviceHandle.devicePara(ParaNames.StandByTime).convert, "###0.0") & " "
            Dim Ti As String = Time + prDeviceHandle.devicePara(ParaNames.StandByTime).unit


            FlowPanel4.Controls.Add(createIndicationLabel(Ti, 9))

          Else
            ' For SD_INIT sources, other than Calypso and Trendlife, no filter or standby time
            ' rows are added, so that section shows only the cycle rows.
            If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID <> DeviceGroupId.SD_INIT Then
              FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(3), 9))
              Dim StandByTime As String = Format(prDeviceHandle.devicePara(ParaNames.FilterTime).Saved / prDeviceHandle.devicePara(ParaNames.FilterTime).convert, "###0.0") & " "
              Dim StandByTi As String = StandByTime + prDeviceHandle.devicePara(ParaNames.FilterTime).unit


              FlowPanel3.Controls.Add(createIndicationLabel(StandByTi, 9))


              ' The five models listed here show the standby time only in ServiceMode 2. Every
              ' other model shows it whenever this block runs.
              If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETAUTO.ID And
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETFLEX.ID And
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETS20.ID And
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETST20.ID And
                  ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETST30.ID Then

                FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(4), 9))
                Dim Time As String = Format(prDeviceHandle.devicePara(ParaNames.StandByTime).Saved / prDeviceHandle.devicePara(ParaNames.StandByTime).convert, "###0.0") & " "
                Dim Ti As String = Time + prDeviceHandle.devicePara(ParaNames.StandByTime).unit


                FlowPanel3.Controls.Add(createIndicationLabel(Ti, 9))

              Else

                If (ServiceMode = 2) Then
                  FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(4), 9))
                  Dim Time As String = Format(prDeviceHandle.devicePara(ParaNames.StandByTime).Saved / prDeviceHandle.devicePara(ParaNames.StandByTime).convert, "###0.0") & " "
                  Dim Ti As String = Time + prDeviceHandle.devicePara(ParaNames.StandByTime).unit


                  FlowPanel3.Controls.Add(createIndicationLabel(Ti, 9))
                End If
              End If
            End If
          End If
#End Region

          ' Blower and therapy time rows are added for non-SD_INIT sources, below the filter and
          ' standby rows in panels 2 and 3.
          If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID <> DeviceGroupId.SD_INIT Then
            FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(5), 9))
            Dim Blow As String = Format(prDeviceHandle.devicePara(ParaNames.BlowerTime).Saved / prDeviceHandle.devicePara(ParaNames.BlowerTime).convert, "###0.0") & " "
            Dim Blower As String = Blow + prDeviceHandle.devicePara(ParaNames.BlowerTime).unit


            FlowPanel3.Controls.Add(createIndicationLabel(Blower, 9))

            FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(6), 9))
            Dim Therap As String = Format(prDeviceHandle.devicePara(ParaNames.TherapyTime).Saved / prDeviceHandle.devicePara(ParaNames.TherapyTime).convert, "###0.0") & " "
            Dim Therapy As String = Therap + prDeviceHandle.devicePara(ParaNames.TherapyTime).unit


            FlowPanel3.Controls.Add(createIndicationLabel(Therapy, 9))
          End If

#Region "paint flow panels"


          ' All rows collected for the times section are drawn here in one call, at the cursor
          ' just below the section heading.
          paintTextBlocks(e, FlowPanel1, FlowPanel4, FlowPanel2, FlowPanel3, TopLineY)


#End Region


          ' The times section always moves the cursor a fixed 113, however many rows were actually
          ' added.
          TopLineY += 113

        End If

#End Region

        ' Clearing here stops the times rows from being drawn a second time with the alarm-clock
        ' rows, since the same panels are handed to paintTextBlocks again.
        FlowPanel1.Controls.Clear()
        FlowPanel2.Controls.Clear()
        FlowPanel3.Controls.Clear()
        FlowPanel4.Controls.Clear()

#Region "Alarm Clock"

        ' Calypso and Trendlife get no alarm-clock section at all.
        If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.CALYPSO.ID And
          ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.TRENDLIFE.ID Then
          ' The localized "Alarm Clock" text is used both as the section heading and later as the
          ' label of the on/off row.
          Dim AClock As String = ResourceTools.getResourceString(m_FormMain.ServiceLng, 48, "Alarm Clock")
          e.Graphics.DrawString(AClock, FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), TopLineY)
          'Top-Line (middle)
          e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), TopLineY + 23, m_ContentFrame.Right, TopLineY + 23)

          ' For SD_INIT sources, the section instead shows whether the "change alarm parameters"
          ' box on the times form is ticked. It draws the ticked or unticked image and the caption
          ' starting halfway across the frame.
          If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_INIT Then
            ' ychange is used as a horizontal position. It starts at half the frame's right edge
            ' for the 16 by 16 image, then moves 30 further right for the caption.
            Dim ychange As Single = m_ContentFrame.Right / 2
            Dim pic As Image
            If prFrmTimesCounters.ChkChangeAlarmParas.Checked Then
              pic = getImage(ImageCollection.PicChecked)
            Else
              pic = getImage(ImageCollection.PicUnchecked)
            End If
            e.Graphics.DrawImage(pic, ychange, TopLineY, 16, 16)
            ychange += 30
            e.Graphics.DrawString(ResourceTools.getResourceString(PRFrmMain.ServiceLng, 61, "Change Alarm Parameters"), FontLittle, Brushes.Black, ychange, TopLineY)
            ' With the box unticked, the alarm rows are skipped below. The 60 added here, plus the
            ' 35 that follows, is the only space this section takes up.
            If prFrmTimesCounters.ChkChangeAlarmParas.Checked = False Then TopLineY += 60
          End If

          TopLineY += 35

          ' Alarm rows are drawn for any non-SD_INIT source, or for SD_INIT when the change-alarm
          ' box on the form is ticked.
          If ((ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID <> DeviceGroupId.SD_INIT) Or _
              (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_INIT And prFrmTimesCounters.ChkChangeAlarmParas.Checked)) Then

            ' Only these models get the extra "alarm clock function" row, which tells whether the
            ' alarm clock can be adjusted.
            If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETAUTO.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETFLEX.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETS20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TREND2AUTO.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TREND2FLEX.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TREND2S20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TREND2ST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIAUTO.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIFLEX.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIS20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIAUTO.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIS20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIFLEX.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VIVA4AUTO.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VIVA4FLEX.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.PRISMA4S20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.MELODY4ST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ICARATETIAUTO.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ICARATETIS20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ICARATETIST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TREND2ST30.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.MELODY4ST30.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ICARATETIST30.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETIST30.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VECTORETST30.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARATETIST30.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2AUTOCPAP.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2CPAP.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARACPAP.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CARAAUTOCPAP.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.PRUEFENPOINT2.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOIVORYAUTO.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOIVORYFLEX.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOIVORYS20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOIVORYST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOIVORYST30.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALAUTOCPAP.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALCPAP.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2ST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALS20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALST20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.ATMOVITALST25.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2S20.ID Or
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.POINT2ST25.ID Then
              Dim AClockL As String = ResourceTools.getResourceString(m_FormMain.ServiceLng, 55, "Alarm Clock function")
              FlowPanel1.Controls.Add(createIndicationLabel(AClockL, 9))
              Dim [on] As String = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 53, "adjustable")
              Dim off As String = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 54, "not adjustable")
              ' A saved value of exactly 0 prints "adjustable". Any other value prints "not
              ' adjustable".
              If prDeviceHandle.devicePara(ParaNames.AlarmClock).saved = 0 Then
                FlowPanel4.Controls.Add(createIndicationLabel([on], 9))
              Else
                FlowPanel4.Controls.Add(createIndicationLabel(off, 9))
              End If
            End If

            ' This on/off label row is added for every model that reaches this point, after the
            ' optional adjustable row.
            FlowPanel1.Controls.Add(createIndicationLabel(AClock, 9))


            Dim ACl As String = ResourceTools.getResourceString(m_FormMain.DeviceLng, 19, "Off")
            Dim AclOn As String = ResourceTools.getResourceString(m_FormMain.DeviceLng, 18, "On")
            Dim AcClock As String
            ' Only a saved state of exactly 1 counts as "On". Any other value, including 0, prints
            ' the "Off" text, which is reused below for a zero snooze time.
            If prDeviceHandle.devicePara(ParaNames.AlarmClockState).saved = 1 Then
              AcClock = AclOn
            Else
              AcClock = ACl

            End If

            FlowPanel4.Controls.Add(createIndicationLabel(AcClock, 9))

            FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.PrintLng(21), 9))

            Dim m As String = ""
            ' The saved minute may come as a String, which is used as is. Otherwise it is
            ' formatted with two digits, so 5 becomes "05".
            If TypeOf prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Saved Is String Then
              m = prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Saved
            Else
              m = Format(prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Saved, "00")
            End If
            ' The hour is printed as is, with no padding, so hour 7 and minute 5 give "7:05".
            Dim h As String = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Saved) & ":" & m


            FlowPanel3.Controls.Add(createIndicationLabel(h, 9))


            FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(37), 9))

            ' Assigning the Double quotient to an Integer rounds half to even. 2.5 becomes 2 and
            ' 3.5 becomes 4.
            Dim Slumber As Integer = prDeviceHandle.devicePara(ParaNames.AlarmClockSlumber).Saved / prDeviceHandle.devicePara(ParaNames.AlarmClockSlumber).convert

            Dim Slum As String = ""

            ' A snooze time of 0 or less prints the "Off" text instead of a number with its unit.
            If Slumber > 0 Then
              Slum = Slumber & " "
              Slum += prDeviceHandle.devicePara(ParaNames.AlarmClockSlumber).unit
            Else
              Slum = ACl
            End If

            FlowPanel3.Controls.Add(createIndicationLabel(Slum, 9))

            ' The alarm section's rows in all four panels are drawn together at the cursor, and
            ' the cursor then moves a fixed 104.
            paintTextBlocks(e, FlowPanel1, FlowPanel4, FlowPanel2, FlowPanel3, TopLineY)


            TopLineY += 104

          End If

        End If

        'Real Time Clock

        If ServiceMode >= 1 And ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID <> DeviceGroupId.SD_INIT Then

          ' The real-time-clock section needs ServiceMode 1 or higher and a non-SD_INIT source. It
          ' starts by clearing out the alarm-clock rows still held in the panels.
          FlowPanel1.Controls.Clear()
          FlowPanel2.Controls.Clear()
          FlowPanel3.Controls.Clear()
          FlowPanel4.Controls.Clear()

          ' Heading and rule follow the same 23/35 spacing as the other sections.
          e.Graphics.DrawString(m_FormMain.ServiceLng(22), FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), TopLineY)
          'Top-Line (middle)
          e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), TopLineY + 23, m_ContentFrame.Right, TopLineY + 23)

          TopLineY += 35

          FlowPanel1.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(5), 9))
          Dim RealTi As String = Format(prDeviceHandle.devicePara(ParaNames.BlowerRealTime).Saved / prDeviceHandle.devicePara(ParaNames.BlowerRealTime).convert, "###0.0") & " "
          Dim RealTime As String = RealTi + prDeviceHandle.devicePara(ParaNames.BlowerRealTime).unit


          FlowPanel4.Controls.Add(createIndicationLabel(RealTime, 9))
          ' These five models show the standby real time only in ServiceMode 2, matching the
          ' standby-time rule in the times section. Every other model always shows it.
          If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETAUTO.ID And _
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETFLEX.ID And _
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETS20.ID And _
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETST20.ID And _
              ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> AcceptedDevices.VECTORETST30.ID Then
            FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(4), 9))
            Dim StandByRealTi As String = Format(prDeviceHandle.devicePara(ParaNames.StandByRealTime).Saved / prDeviceHandle.devicePara(ParaNames.StandByRealTime).convert, "###0.0") & " "
            Dim StandByRealTime As String = StandByRealTi + prDeviceHandle.devicePara(ParaNames.StandByRealTime).unit

            FlowPanel3.Controls.Add(createIndicationLabel(StandByRealTime, 9))
          Else
            If (ServiceMode = 2) Then
              FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(4), 9))
              Dim StandByRealTi As String = Format(prDeviceHandle.devicePara(ParaNames.StandByRealTime).Saved / prDeviceHandle.devicePara(ParaNames.StandByRealTime).convert, "###0.0") & " "
              Dim StandByRealTime As String = StandByRealTi + prDeviceHandle.devicePara(ParaNames.StandByRealTime).unit

              FlowPanel3.Controls.Add(createIndicationLabel(StandByRealTime, 9))
            End If
          End If

          ' The blower real time goes in panels 1 and 4 and the standby real time in panels 2 and
          ' 3, so both appear in a single painted block.
          paintTextBlocks(e, FlowPanel1, FlowPanel4, FlowPanel2, FlowPanel3, TopLineY)

          ' The cursor moves a fixed 47 after this block.
          TopLineY += 47


          FlowPanel1.Controls.Clear()
          FlowPanel2.Controls.Clear()
          FlowPanel3.Controls.Clear()
          FlowPanel4.Controls.Clear()

          ' The service-time block appears only for models whose blower-cycle row was reached and
          ' which are outside the eight-model sublist. It also needs the ServiceMode and
          ' data-source condition of the enclosing section.
          If BlowerNotSaved = False Then

            e.Graphics.DrawString(m_FormMain.ServiceLng(45), FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), TopLineY)
            'Top-Line (middle)
            e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), TopLineY + 23, m_ContentFrame.Right, TopLineY + 23)

            TopLineY += 35
            ' The standby service time is added to panels 2 and 3 before the blower service time
            ' goes into panels 1 and 4. The order of adding does not change the layout, because
            ' each panel pair is drawn as its own column group.
            FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(4), 9))
            Dim SerSt As String = Format(prDeviceHandle.devicePara(ParaNames.StandByServiceTime).Saved / prDeviceHandle.devicePara(ParaNames.StandByServiceTime).convert, "###0.0") & " "
            Dim SerStand As String = SerSt + prDeviceHandle.devicePara(ParaNames.StandByServiceTime).unit


            FlowPanel3.Controls.Add(createIndicationLabel(SerStand, 9))

            FlowPanel1.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(5), 9))
            Dim SerBl As String = Format(prDeviceHandle.devicePara(ParaNames.BlowerServiceTime).Saved / prDeviceHandle.devicePara(ParaNames.BlowerServiceTime).convert, "###0.0") & " "
            Dim SerBlow As String = SerBl + prDeviceHandle.devicePara(ParaNames.BlowerServiceTime).unit


            FlowPanel4.Controls.Add(createIndicationLabel(SerBlow, 9))

            ' The cursor moves a fixed 47 after this block, the same as for the real-time block.
            paintTextBlocks(e, FlowPanel1, FlowPanel4, FlowPanel2, FlowPanel3, TopLineY)

            TopLineY += 47

          End If

        End If

#End Region


#Region "Menu"
        ' The menu section exists only for these models, and only in ServiceMode 1.
        Select Case ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID

          Case AcceptedDevices.POINT2AUTOCPAP.ID, _
            AcceptedDevices.CARAAUTOCPAP.ID, _
            AcceptedDevices.POINT2CPAP.ID, _
            AcceptedDevices.CARACPAP.ID, _
            AcceptedDevices.PRUEFENPOINT2.ID, _
            AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
            AcceptedDevices.ATMOVITALCPAP.ID, _
            AcceptedDevices.POINT2ST20.ID, _
            AcceptedDevices.ATMOVITALST20.ID, _
            AcceptedDevices.ATMOVITALST25.ID, _
            AcceptedDevices.POINT2S20.ID, _
            AcceptedDevices.POINT2ST25.ID, _
            AcceptedDevices.ATMOVITALS20.ID

            If ServiceMode = 1 Then

              ' The panels are cleared again here, since they may still hold real-time or
              ' service-time rows.
              FlowPanel1.Controls.Clear()
              FlowPanel2.Controls.Clear()
              FlowPanel3.Controls.Clear()
              FlowPanel4.Controls.Clear()


              Dim MenuLng As String = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 51, "Menu")
              e.Graphics.DrawString(MenuLng, FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), TopLineY)
              'Top-Line (middle)
              e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), TopLineY + 23, m_ContentFrame.Right, TopLineY + 23)

              TopLineY += 35

              Dim MenDi As String = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 52, "Disable Complete Menu")
              FlowPanel1.Controls.Add(createIndicationLabel(MenDi, 9))

              Dim MenuDi As String = String.Empty

              ' This row reads the parameter's Value, while the rows above read Saved. A Value of
              ' 0 prints "Off" and any other value prints "On".
              If prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Value = 0 Then
                MenuDi = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")
              Else
                MenuDi = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")
              End If

              FlowPanel4.Controls.Add(createIndicationLabel(MenuDi, 9))
              paintTextBlocks(e, FlowPanel1, FlowPanel4, FlowPanel2, FlowPanel3, TopLineY)

              ' The cursor moves 47 only when the menu block was drawn. Other models and modes
              ' leave the cursor unchanged.
              TopLineY += 47
            End If
        End Select

#End Region

        ' Clearing here makes sure the display-settings block below starts with empty panels,
        ' whichever earlier sections ran.
        FlowPanel1.Controls.Clear()
        FlowPanel2.Controls.Clear()
        FlowPanel3.Controls.Clear()
        FlowPanel4.Controls.Clear()

#Region "Service Mode 2"
        ' The display-settings block is drawn only in ServiceMode 2 and only for the listed
        ' models. Any other model draws nothing here and goes straight to the signature.
        If ServiceMode = 2 Then
          Select Case ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID

            Case AcceptedDevices.AUTOTREND.ID, _
              AcceptedDevices.FLEXTREND.ID, _
              AcceptedDevices.CARATETIAUTO.ID, _
              AcceptedDevices.CARATETIFLEX.ID, _
              AcceptedDevices.CARATETIS20.ID, _
              AcceptedDevices.CARATETIST20.ID, _
              AcceptedDevices.VECTORETAUTO.ID, _
              AcceptedDevices.VECTORETFLEX.ID, _
              AcceptedDevices.VECTORETIAUTO.ID, _
              AcceptedDevices.VECTORETIFLEX.ID, _
              AcceptedDevices.VECTORETIS20.ID, _
              AcceptedDevices.VECTORETIST20.ID, _
              AcceptedDevices.VECTORETS20.ID, _
              AcceptedDevices.VECTORETST20.ID, _
              AcceptedDevices.TREND2AUTO.ID, _
              AcceptedDevices.TREND2FLEX.ID, _
              AcceptedDevices.TREND2S20.ID, _
              AcceptedDevices.TREND2ST20.ID, _
              AcceptedDevices.VIVA4AUTO.ID, _
              AcceptedDevices.VIVA4FLEX.ID, _
              AcceptedDevices.MELODY4ST20.ID, _
              AcceptedDevices.PRISMA4S20.ID, _
              AcceptedDevices.ICARATETIAUTO.ID, _
              AcceptedDevices.ICARATETIS20.ID, _
              AcceptedDevices.ICARATETIST20.ID, _
              AcceptedDevices.TREND2ST30.ID, _
              AcceptedDevices.MELODY4ST30.ID, _
              AcceptedDevices.ICARATETIST30.ID, _
              AcceptedDevices.VECTORETIST30.ID, _
              AcceptedDevices.VECTORETST30.ID, _
              AcceptedDevices.CARATETIST30.ID, _
              AcceptedDevices.POINT2AUTOCPAP.ID, _
              AcceptedDevices.CARAAUTOCPAP.ID, _
              AcceptedDevices.POINT2CPAP.ID, _
              AcceptedDevices.CARACPAP.ID, _
              AcceptedDevices.PRUEFENPOINT2.ID, _
              AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
              AcceptedDevices.ATMOVITALCPAP.ID, _
              AcceptedDevices.ATMOIVORYAUTO.ID, _
              AcceptedDevices.ATMOIVORYFLEX.ID, _
              AcceptedDevices.ATMOIVORYS20.ID, _
              AcceptedDevices.ATMOIVORYST20.ID, _
              AcceptedDevices.ATMOIVORYST30.ID, _
              AcceptedDevices.POINT2ST20.ID, _
              AcceptedDevices.ATMOVITALST20.ID, _
              AcceptedDevices.ATMOVITALST25.ID, _
              AcceptedDevices.POINT2S20.ID, _
              AcceptedDevices.POINT2ST25.ID, _
              AcceptedDevices.ATMOVITALS20.ID

              ' Heading and rule use the same 23/35 spacing as the other sections.
              e.Graphics.DrawString(m_FormMain.ServiceLng(21), FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), TopLineY)
              'Top-Line (middle)
              e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), TopLineY + 23, m_ContentFrame.Right, TopLineY + 23)

              TopLineY += 35

              FlowPanel1.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(23), 9))
              ' Display values use CStr, so whole quotients print without decimals: Saved 3 with
              ' convert 1 gives "3 ".
              Dim DispInt As String = CStr(prDeviceHandle.devicePara(ParaNames.DisplayIntro).Saved / prDeviceHandle.devicePara(ParaNames.DisplayIntro).convert) & " "
              Dim DisplayInt As String = DispInt + prDeviceHandle.devicePara(ParaNames.DisplayIntro).unit


              FlowPanel4.Controls.Add(createIndicationLabel(DisplayInt, 9))

              ' The device-name display time row is added only for this subset of the model list,
              ' placed between the intro row and the software-version row.
              Select Case ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID
                Case AcceptedDevices.POINT2AUTOCPAP.ID, _
                  AcceptedDevices.CARAAUTOCPAP.ID, _
                  AcceptedDevices.POINT2CPAP.ID, _
                  AcceptedDevices.CARACPAP.ID, _
                  AcceptedDevices.PRUEFENPOINT2.ID, _
                  AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                  AcceptedDevices.ATMOVITALCPAP.ID, _
                  AcceptedDevices.POINT2ST20.ID, _
                  AcceptedDevices.ATMOVITALST20.ID, _
                  AcceptedDevices.ATMOVITALS20.ID, _
                  AcceptedDevices.POINT2S20.ID, _
                  AcceptedDevices.POINT2ST25.ID, _
                  AcceptedDevices.ATMOVITALST25.ID

                  FlowPanel1.Controls.Add(createIndicationLabel(ResourceTools.getResourceString(PRFrmMain.ServiceLng, 58, "Display time device name"), 9))

                  Dim intro As String = CStr(prDeviceHandle.devicePara(ParaNames.IntroDeviceNameTimeout).Saved / prDeviceHandle.devicePara(ParaNames.IntroDeviceNameTimeout).convert) & " "

                  Dim IntroTimeout As String = intro + prDeviceHandle.devicePara(ParaNames.IntroDeviceNameTimeout).unit

                  FlowPanel4.Controls.Add(createIndicationLabel(IntroTimeout, 9))
              End Select

              FlowPanel1.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(24), 9))
              Dim softver As String = CStr(prDeviceHandle.devicePara(ParaNames.DisplaySWVersion).Saved / prDeviceHandle.devicePara(ParaNames.DisplaySWVersion).convert) & " "
              Dim SwVersion As String = softver + prDeviceHandle.devicePara(ParaNames.DisplaySWVersion).unit


              FlowPanel4.Controls.Add(createIndicationLabel(SwVersion, 9))

              FlowPanel1.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(25), 9))
              Dim DispT As String = CStr(prDeviceHandle.devicePara(ParaNames.DisplayTherapy).Saved / prDeviceHandle.devicePara(ParaNames.DisplayTherapy).convert) & " "
              Dim DisplTherap As String = DispT + prDeviceHandle.devicePara(ParaNames.DisplayTherapy).unit


              FlowPanel4.Controls.Add(createIndicationLabel(DisplTherap, 9))

              ' The same subset also gets the "disable complete menu" row in this block. In
              ' ServiceMode 1 that row appears in the menu section instead, because ServiceMode
              ' cannot be both 1 and 2.
              Select Case ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID
                Case AcceptedDevices.POINT2AUTOCPAP.ID, _
                  AcceptedDevices.CARAAUTOCPAP.ID, _
                  AcceptedDevices.POINT2CPAP.ID, _
                  AcceptedDevices.CARACPAP.ID, _
                  AcceptedDevices.PRUEFENPOINT2.ID, _
                  AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                  AcceptedDevices.ATMOVITALCPAP.ID, _
                  AcceptedDevices.POINT2ST20.ID, _
                  AcceptedDevices.ATMOVITALST20.ID, _
                  AcceptedDevices.ATMOVITALS20.ID, _
                  AcceptedDevices.POINT2S20.ID, _
                  AcceptedDevices.POINT2ST25.ID, _
                  AcceptedDevices.ATMOVITALST25.ID

                  Dim MenDi As String = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 52, "Disable Complete Menu")
                  FlowPanel1.Controls.Add(createIndicationLabel(MenDi, 9))

                  Dim MenuDi As String = String.Empty

                  ' As in the menu section, this reads Value rather than Saved: 0 prints "Off" and
                  ' any other value prints "On".
                  If prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Value = 0 Then
                    MenuDi = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")
                  Else
                    MenuDi = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")
                  End If

                  FlowPanel4.Controls.Add(createIndicationLabel(MenuDi, 9))
              End Select
              FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(26), 9))

              ' The storage and display-parameter rows go into panels 2 and 3. They are formatted
              ' with an empty format string rather than the one-decimal pattern used for the time
              ' rows.
              Dim EstSt As String = Format(prDeviceHandle.devicePara(ParaNames.EEPROMStorage).Saved / prDeviceHandle.devicePara(ParaNames.EEPROMStorage).convert, "") & " "
              Dim EEPStorage As String = EstSt + prDeviceHandle.devicePara(ParaNames.EEPROMStorage).unit


              FlowPanel3.Controls.Add(createIndicationLabel(EEPStorage, 9))

              FlowPanel2.Controls.Add(createIndicationLabel(m_FormMain.ServiceLng(27), 9))
              Dim DispPara As String = Format(prDeviceHandle.devicePara(ParaNames.DisplayParameter).Saved / prDeviceHandle.devicePara(ParaNames.DisplayParameter).convert, "") & " "
              Dim DisPara As String = DispPara + prDeviceHandle.devicePara(ParaNames.DisplayParameter).unit


              FlowPanel3.Controls.Add(createIndicationLabel(DisPara, 9))

              ' This last block is painted without moving the cursor afterwards, since nothing
              ' else is placed on the page by TopLineY after it.
              paintTextBlocks(e, FlowPanel1, FlowPanel4, FlowPanel2, FlowPanel3, TopLineY)

          End Select
        End If

#End Region

        ' Reached only when every section above finished without an exception, so the signature is
        ' added only to a page that was drawn completely.
        writeDateAndSignature(e)

        log.DebugFormat("<end print TimesNCounters ")


      Catch ex As Exception
        ' The exception is rethrown, so the caller does not see a normal return for a page that
        ' was only partly drawn.
        log.Error("error while print TimesNCounters ", ex)
        Throw
      End Try

    End Sub

#End Region



  End Class


End Class
