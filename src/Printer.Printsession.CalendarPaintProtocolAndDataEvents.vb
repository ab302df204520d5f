' Draws three parts of a printed report page with GDI+: a therapy calendar grid, a paginated
' therapy protocol table, and a rotated data-and-events diagram. The calendar takes WinForms
' panels of labels built by the caller, reads each panel's first control as the column header and
' removes it, then paints the remaining labels row by row. Its coloured bars come from
' PressureEntry objects that generateNewPressurePaintEntry builds from five-minute intervals. The
' protocol methods share m_ThrapyRowCnt, m_printAdditionalTherapyProtocolPage and
' m_additionalDocumentCnt, which record where the table stopped when a page fills up.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports log4net
Imports ObdeRa.devicelog

Imports GUIControlLibrary
Imports FormatLibrary
Imports GDILibrary


Imports Tools
Imports ObdeRa.devicedef

Partial Public Class Printer


    Partial Public Class Printsession

#Region "Variables"


        '' for Orientation Protocol


        '' for Data and Events
        Private m_CurveDiagramDataStartDateTime As Object


        ''fonts

#End Region
        ''' <summary>
        ''' Turns one five-minute interval into a bar entry whose Start and Ende are percentages of
        ''' a 24-hour span measured from the therapy day's start, with a solid brush picked from the
        ''' calendar view's colour list. The entry is appended to PressurePaintEntryList only when
        ''' no exception occurs first; on failure the error is logged and the list is left
        ''' unchanged.
        ''' </summary>
        Private Sub generateNewPressurePaintEntry(ByVal curFiveMinsInterval As TherapyDataEntry, _
                                                                                  ByVal curTheraDay As TherapyDay, _
                                                                                 ByRef PressurePaintEntryList As ArrayList)
            Try

                Dim PressurePaintEntry As New PressureEntry

                ' Seconds since the day start, scaled to 0..100 of one day: an interval starting 6
                ' hours after curTheraDay.Start gives 21600 * 100 / 86400 = 25. Times past a full
                ' day give values above 100.
                PressurePaintEntry.Start = curFiveMinsInterval.StartTime.Subtract(curTheraDay.Start).TotalSeconds * 100 / TimeSpan.FromDays(1).TotalSeconds
                PressurePaintEntry.Ende = curFiveMinsInterval.EndTime.Subtract(curTheraDay.Start).TotalSeconds * 100 / TimeSpan.FromDays(1).TotalSeconds
                '' colorselection for the brush
                Dim intervallentry As Single = System.Convert.ToInt32(curFiveMinsInterval.Data / 100)

                ''5=>1 ; 6=>2 
                If intervallentry < 4 Then intervallentry = 4
                ' Convert.ToInt32 rounds half to even, so Data 850 gives 8.5, which becomes 8;
                ' Data 1250 gives 12. The value is then clamped to 4..30.
                If intervallentry > 30 Then intervallentry = 30
                ' Shifting by 4 turns the clamped 4..30 range into colour indices 0..26, so Data
                ' 850 selects colour 4.
                intervallentry -= 4

                ' A colour list with fewer entries than the computed index falls back to its last
                ' colour rather than indexing out of range.
                If intervallentry > m_FormMain.m_therapyCalendarView.m_colorList.Count - 1 Then
                    PressurePaintEntry.sbrush = New SolidBrush(m_FormMain.m_therapyCalendarView.m_colorList(m_FormMain.m_therapyCalendarView.m_colorList.Count - 1))

                Else
                    PressurePaintEntry.sbrush = New SolidBrush(m_FormMain.m_therapyCalendarView.m_colorList(intervallentry))
                End If
                PressurePaintEntryList.Add(PressurePaintEntry)

            Catch ex As Exception
                log.Error("error while calculating PressurePaint Entry in Method generateNewPressurePaintEntry", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Paints the calendar table inside maxCalendarRegion and returns the Y just below the last
        ''' row of the last column painted: leakage when extra columns are shown, otherwise
        ''' duration. The first control of each column panel is removed as it is used as the header,
        ''' so the same panels cannot be passed in twice. If an exception is raised before the
        ''' result is assigned, 0 is returned.
        ''' </summary>
        Private Function paintTherapyCalendar(ByVal e As PrintPageEventArgs, _
                                                                  ByVal maxCalendarRegion As Rectangle, _
                                                               ByVal myFlowLayoutpanelDateColumn As FlowLayoutPanel, _
                                                                ByVal myFlowLayoutpanelDurationColumn As FlowLayoutPanel, _
                                                                 ByVal myPressureDistriList As ArrayList, _
                                                                 ByVal myFlowLayoutpanelAHIColumn As FlowLayoutPanel, _
                                                                 ByVal myFlowLayoutpanelLeakageColumn As FlowLayoutPanel) As Single

            Try
                Dim maxPrintCursorY As Single = 0

                Dim printImportantData As Boolean = False
                ' AHI and leakage columns are printed only when the current device uses the
                ' COS_EDS or THS_COS_EDS EEPROM save type; without a current device they are left
                ' out.
                If Not ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    If ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.COS_EDS _
                        Or ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.THS_COS_EDS Then
                        printImportantData = True
                    End If
                End If


                Dim myPrintCursorY As Single
                Dim myPrintCursorX As Single
                Dim myLabel As Label

                Dim maxHeight_Labels As Single
                Dim dayHeight As Single

                Dim durationWidth As Single
                Dim durationX As Single

                Dim durationStartX As Single

                Dim ahiWidth As Single
                Dim ahiX As Single

                Dim leakageWidth As Single
                Dim leakageX As Single

                Dim dayCornerLeft As Single
                Dim dayCornerRight As Single

                Dim myTextXCorr As Single
                Dim myTextYCorr As Single

                '' margin in der Darstellung um vorher dargestellte Inhalte
                myPrintCursorY = maxCalendarRegion.Top
                e.Graphics.DrawLine(BlackPen, maxCalendarRegion.Left, myPrintCursorY, maxCalendarRegion.Right, myPrintCursorY)

                ''first day column label
                myLabel = CType(myFlowLayoutpanelDateColumn.Controls(0), Label)
                ' Every row, header and data alike, uses this height: the header label height plus
                ' a 6-unit margin.
                dayHeight = myLabel.Height + 6 ''6 for margin
                dayCornerRight = myFlowLayoutpanelDateColumn.Width
                ' Removing the header label here means the later loop over this panel sees only
                ' data rows.
                myFlowLayoutpanelDateColumn.Controls.Remove(myLabel)
                ' Centres the header text horizontally within the date column and vertically
                ' within the row; the extra 3 nudges it down.
                myTextXCorr = (dayCornerRight - myLabel.Width) / 2
                myTextYCorr = (dayHeight - myLabel.Height) / 2
                e.Graphics.DrawString(myLabel.Text, FontLittle, Brushes.Black, maxCalendarRegion.Left + myTextXCorr, maxCalendarRegion.Top + myTextYCorr + 3)

                ''first duration column label
                maxHeight_Labels = dayHeight
                Dim myLabelDuration As Label = CType(myFlowLayoutpanelDurationColumn.Controls(0), Label)
                dayCornerLeft = myFlowLayoutpanelDurationColumn.Width
                myFlowLayoutpanelDurationColumn.Controls.Remove(myLabelDuration)
                durationX = (dayCornerLeft - myLabelDuration.Width) / 2
                ' Despite its name, durationWidth holds the vertical centring offset of the
                ' duration header, half of the spare row height.
                durationWidth = (maxHeight_Labels - myLabelDuration.Height) / 2
                ahiX = 0
                ahiWidth = 0
                leakageX = 0
                leakageWidth = 0
                durationStartX = 0

                If printImportantData = True Then

                    ''first AHI column label
                    Dim myLabelAHI As Label = CType(myFlowLayoutpanelAHIColumn.Controls(0), Label)
                    ahiWidth = myFlowLayoutpanelAHIColumn.Width
                    myFlowLayoutpanelAHIColumn.Controls.Remove(myLabelAHI)
                    Dim myTextXCorrAHI As Single = (ahiWidth - myLabelAHI.Width) / 2
                    Dim myTextYCorrAHI As Single = (maxHeight_Labels - myLabelAHI.Height) / 2

                    ''first LEAKAGE column label
                    Dim myLabelLeakage As Label = CType(myFlowLayoutpanelLeakageColumn.Controls(0), Label)
                    leakageWidth = myFlowLayoutpanelLeakageColumn.Width
                    myFlowLayoutpanelLeakageColumn.Controls.Remove(myLabelLeakage)
                    Dim myTextXCorrLeakage As Single = (leakageWidth - myLabelLeakage.Width) / 2
                    Dim myTextYCorrLeakage As Single = (maxHeight_Labels - myLabelLeakage.Height) / 2

                    ' Extra columns are stacked against the right edge: leakage, then AHI, then
                    ' duration. Example: Right 700, duration 80, AHI 50, leakage 60 give
                    ' durationStartX 510, ahiX 590 and leakageX 640.
                    durationStartX = maxCalendarRegion.Right - dayCornerLeft - ahiWidth - leakageWidth
                    e.Graphics.DrawString(myLabelDuration.Text, FontLittle, Brushes.Black, durationStartX + durationX, maxCalendarRegion.Top + durationWidth + 3)

                    ahiX = maxCalendarRegion.Right - ahiWidth - leakageWidth
                    e.Graphics.DrawString(myLabelAHI.Text, FontLittle, Brushes.Black, ahiX + myTextXCorrAHI, maxCalendarRegion.Top + myTextYCorrAHI + 3)

                    leakageX = maxCalendarRegion.Right - leakageWidth
                    e.Graphics.DrawString(myLabelLeakage.Text, FontLittle, Brushes.Black, leakageX + myTextXCorrLeakage, maxCalendarRegion.Top + myTextYCorrLeakage + 3)
                Else

                    ' Without the extra columns, the duration column sits flush against the right
                    ' edge of the region.
                    e.Graphics.DrawString(myLabelDuration.Text, FontLittle, Brushes.Black, maxCalendarRegion.Right - dayCornerLeft + durationX, maxCalendarRegion.Top + durationWidth + 3)
                End If
                ''caclulating Header cursor y RowEndPosY after painting the labels
                ''myTextYCorr or myTextXCorr insignificant
                myPrintCursorY += dayHeight
                e.Graphics.DrawLine(BlackPen, maxCalendarRegion.Left, myPrintCursorY, maxCalendarRegion.Right, myPrintCursorY)

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''store startpos from headline def
                Dim dataRowStartY As Single = myPrintCursorY

                Dim mySpacingStart As Single

                '' date data
                For Each flowpanel In myFlowLayoutpanelDateColumn.Controls
                    ' Each date row is expected to be a FlowLayoutPanel holding a label and an
                    ' optional picture; any other control type makes the cast throw and ends
                    ' painting.
                    Dim myFlowpanel As FlowLayoutPanel = CType(flowpanel, FlowLayoutPanel)


                    If myFlowpanel.Controls.Count > 0 And TypeOf (myFlowpanel.Controls(0)) Is Label Then
                        myLabel = CType(myFlowpanel.Controls(0), Label)
                        Dim labelEntrySize As Size = ObdeRa.gui.ViewUtils.getLabelSize(myLabel, myLabel.Text)
                        myTextYCorr = (dayHeight - labelEntrySize.Height) / 2
                        ' Data dates are left-aligned with a 3-unit margin and centred vertically
                        ' using the measured label size, not the control height.
                        e.Graphics.DrawString(myLabel.Text, FontLittle, Brushes.Black, maxCalendarRegion.Left + 3, myPrintCursorY + myTextYCorr)

                    End If
                    If myFlowpanel.Controls.Count > 1 Then

                        If TypeOf (myFlowpanel.Controls(1)) Is PictureBox Then
                            Dim pic As PictureBox = CType(myFlowpanel.Controls(1), PictureBox)
                            Dim mySpacingImageX As Single
                            Dim mySpacingImageY As Single
                            Dim imageWidth As Single
                            ' The icon is placed 6 units right of the label width. It is always
                            ' drawn 11 by 11, while its vertical centring uses the PictureBox
                            ' height.
                            mySpacingImageX = maxCalendarRegion.Left + myLabel.Width + 6  ''6 for margin 
                            mySpacingImageY = (dayHeight - pic.Height) / 2
                            imageWidth = 11
                            e.Graphics.DrawImage(pic.Image, mySpacingImageX, myPrintCursorY + mySpacingImageY, imageWidth, imageWidth)
                        End If
                    End If
                    ' Only the date loop draws the full-width row separators, so the other columns
                    ' line up only if they have the same number of rows.
                    myPrintCursorY += dayHeight
                    e.Graphics.DrawLine(BlackPen, maxCalendarRegion.Left, myPrintCursorY, maxCalendarRegion.Right, myPrintCursorY)
                Next
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                maxPrintCursorY = myPrintCursorY

                ' Each later column restarts at the first data row so its values line up with the
                ' date rows.
                myPrintCursorY = dataRowStartY

                ''duration data
                For Each flowpanelDuration In myFlowLayoutpanelDurationColumn.Controls
                    ' Unlike the date column, the duration panel holds its labels directly, not
                    ' nested panels.
                    Dim labelDuration As Label = CType(flowpanelDuration, Label)
                    mySpacingStart = (dayCornerLeft - labelDuration.Width) / 2
                    Dim myLabelDurationSize As Size = ObdeRa.gui.ViewUtils.getLabelSize(labelDuration, labelDuration.Text)
                    myTextYCorr = (dayHeight - myLabelDurationSize.Height) / 2

                    If printImportantData = True Then
                        e.Graphics.DrawString(labelDuration.Text, FontLittle, Brushes.Black, durationStartX + mySpacingStart, myPrintCursorY + myTextYCorr)
                    Else
                        ' Same horizontal position as the duration header drawn without extra
                        ' columns, so values stay under their header.
                        e.Graphics.DrawString(labelDuration.Text, FontLittle, Brushes.Black, maxCalendarRegion.Right - dayCornerLeft + mySpacingStart, myPrintCursorY + myTextYCorr)
                    End If
                    myPrintCursorY += dayHeight
                Next

                If printImportantData = True Then
                    ''ahi data
                    myPrintCursorY = dataRowStartY
                    ' AHI values use ahiX, the same left edge as the AHI header and the AHI
                    ' divider drawn below.
                    For Each flowpanelAHI In myFlowLayoutpanelAHIColumn.Controls
                        Dim labelAHI As Label = CType(flowpanelAHI, Label)
                        mySpacingStart = (ahiWidth - labelAHI.Width) / 2
                        Dim myLabelAHISize As Size = ObdeRa.gui.ViewUtils.getLabelSize(labelAHI, labelAHI.Text)
                        myTextYCorr = (dayHeight - myLabelAHISize.Height) / 2

                        e.Graphics.DrawString(labelAHI.Text, FontLittle, Brushes.Black, ahiX + mySpacingStart, myPrintCursorY + myTextYCorr)

                        myPrintCursorY += dayHeight
                    Next

                    ''leakage data
                    myPrintCursorY = dataRowStartY
                    ' Leakage values are centred in the rightmost column, which starts at
                    ' leakageX.
                    For Each flowpanelLeakage In myFlowLayoutpanelLeakageColumn.Controls
                        Dim labelLeakage As Label = CType(flowpanelLeakage, Label)
                        mySpacingStart = (leakageWidth - labelLeakage.Width) / 2
                        Dim myLabelLeakageSize As Size = ObdeRa.gui.ViewUtils.getLabelSize(labelLeakage, labelLeakage.Text)
                        myTextYCorr = (dayHeight - myLabelLeakageSize.Height) / 2

                        e.Graphics.DrawString(labelLeakage.Text, FontLittle, Brushes.Black, leakageX + mySpacingStart, myPrintCursorY + myTextYCorr)

                        myPrintCursorY += dayHeight
                    Next
                End If

                ''bottom line
                paintTherapyCalendar = myPrintCursorY

                ''vertical lines
                e.Graphics.DrawLine(BlackPen, maxCalendarRegion.Left, maxCalendarRegion.Top, maxCalendarRegion.Left, maxPrintCursorY)
                ' Vertical lines run down to maxPrintCursorY, the bottom of the date column, not
                ' to the returned value.
                Dim myTimeLine As Integer
                ' Left edge of the time axis, which is the right border of the date column.
                myTimeLine = maxCalendarRegion.Left + dayCornerRight
                e.Graphics.DrawLine(BlackPen, myTimeLine, maxCalendarRegion.Top, myTimeLine, maxPrintCursorY)
                Dim myDurationLine As Integer
                If printImportantData = True Then
                    ' With extra columns, the time axis ends at the duration column's left edge,
                    ' and the AHI and leakage columns get their own dividers.
                    myDurationLine = maxCalendarRegion.Right - dayCornerLeft - ahiWidth - leakageWidth
                    Dim myAHILine As Single = maxCalendarRegion.Right - ahiWidth - leakageWidth
                    e.Graphics.DrawLine(BlackPen, myAHILine, maxCalendarRegion.Top, myAHILine, maxPrintCursorY)
                    Dim myLEAKAGELine As Single = maxCalendarRegion.Right - leakageWidth
                    e.Graphics.DrawLine(BlackPen, myLEAKAGELine, maxCalendarRegion.Top, myLEAKAGELine, maxPrintCursorY)
                Else
                    myDurationLine = maxCalendarRegion.Right - dayCornerLeft
                End If

                e.Graphics.DrawLine(BlackPen, myDurationLine, maxCalendarRegion.Top, myDurationLine, maxPrintCursorY)
                e.Graphics.DrawLine(BlackPen, maxCalendarRegion.Right, maxCalendarRegion.Top, maxCalendarRegion.Right, maxPrintCursorY)

                Dim mytimeframeWidth As Integer
                Dim sizeOfLineTimerangeLabels As Single

                ''painting of the timerange label
                Dim executingInteger As Integer
                Dim timeIntervall As Double
                Dim consideredHour As Integer
                Dim myRowCursorY As Single
                Dim startCursY As Single

                ''calculating timerange of the calendar
                mytimeframeWidth = CInt(myDurationLine - myTimeLine)
                ' Width of one hour on the axis: a 480-unit timeframe gives 20 units per hour.
                timeIntervall = mytimeframeWidth / 24
                ' Hour ticks start at 90% of the header height, below the hour numbers drawn at
                ' 25%, so the numbers sit above their ticks.
                myRowCursorY = maxCalendarRegion.Top + dayHeight * 0.9
                startCursY = maxCalendarRegion.Top + dayHeight * 0.25

                ''painting of the Stunden Lines on the Calendar
                For executingInteger = 1 To 23
                    Dim consideredWidth As Single
                    ' Only the 23 inner hour lines are drawn; the axis ends at hours 0 and 24 are
                    ' the date and duration column borders already drawn.
                    consideredWidth = CInt(myTimeLine + Math.Round(executingInteger * timeIntervall))
                    '' timeRangelines
                    e.Graphics.DrawLine(BlackPen, consideredWidth, myRowCursorY, consideredWidth, maxPrintCursorY)

                    ''painting timerange label //indicate protocol hour
                    If executingInteger < 12 Then
                        consideredHour = 12 + executingInteger
                    Else
                        consideredHour = executingInteger - 12
                    End If
                    ' The label width is measured with a size-9 indication label so the hour
                    ' number can be centred on its line.
                    sizeOfLineTimerangeLabels = createIndicationLabel(consideredHour.ToString, 9).Width
                    Dim labelTimerAnge_size As New Size(0, 0)
                    labelTimerAnge_size = New Size(sizeOfLineTimerangeLabels, 0)

                    e.Graphics.DrawString(consideredHour.ToString, FontLittle, Brushes.Black, consideredWidth - labelTimerAnge_size.Width / 2, startCursY)


                Next

                ' Top of the first data row, where the first day's bars go.
                Dim CurCursorY As Single = maxCalendarRegion.Top + dayHeight

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'painting the pressure distribution entries
                For Each myPressureItemList In myPressureDistriList
                    ' Each inner list is one day row, taken in the same order as the date rows.
                    ' The row cursor advances even when a list is empty, which keeps later days
                    ' aligned.
                    Dim curList As ArrayList = CType(myPressureItemList, ArrayList)

                    For Each myPressureEntry As PressureEntry In curList
                        ''calculating the outerRect for the brush rendering
                        Dim EntryStartX As Single = myTimeLine + mytimeframeWidth * myPressureEntry.Start / 100
                        ' Bars are 60% of the row height, centred vertically in the row.
                        Dim barHeight As Single = (dayHeight * 0.6)
                        Dim barTopY As Single = CurCursorY + Math.Round((dayHeight - barHeight) / 2)
                        Dim barWidth As Single = myTimeLine + mytimeframeWidth * myPressureEntry.Ende / 100 - EntryStartX


                        Dim rectSize = New System.Drawing.RectangleF(EntryStartX, barTopY, barWidth, barHeight)

                        ' A solid brush takes precedence over a hatch brush; an entry with neither
                        ' is skipped.
                        If (Not myPressureEntry.sbrush Is Nothing) Then
                            e.Graphics.FillRectangle(myPressureEntry.sbrush, rectSize)
                        Else
                            If (Not myPressureEntry.hbrush Is Nothing) Then
                                e.Graphics.FillRectangle(myPressureEntry.hbrush, rectSize)
                            End If

                        End If
                    Next
                    CurCursorY += dayHeight
                Next


            Catch ex As Exception
                log.Error("error while print Therapycalendar in Method paintTherapyCalendar", ex)
            End Try

        End Function

        ''' <summary>
        ''' Prints the protocol heading with a rule 23 units below it, then starts the table 35
        ''' units below the heading's top. m_ThrapyRowCnt is reset first, so the table always begins
        ''' at the first record.
        ''' </summary>
        Private Sub printDocumentTherapieProtocol(ByVal e As PrintPageEventArgs, ByVal startCursorY As Single)
            Try

                e.Graphics.DrawString(m_FormMain.PrintLng(8), FontMiddle, Brushes.Black, m_ContentFrame.X, startCursorY)
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, startCursorY + 23, m_ContentFrame.Right, startCursorY + 23)
                startCursorY += 35

                m_ThrapyRowCnt = 0
                getDataAndpaintTherapyProtocol(e, startCursorY)

            Catch ex As Exception
                log.Error("error, while printing Document of TherapieProtocol in Mehtod: printDocumentTherapieProtocol", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds four label columns (date, from, until, duration), each with a header, from the
        ''' sorted compliance records starting at m_ThrapyRowCnt. It stops at the first row that no
        ''' longer fits, then hands the columns to paintTableAndText. The index of the first
        ''' unprinted row is saved back to m_ThrapyRowCnt.
        ''' </summary>
        Private Sub getDataAndpaintTherapyProtocol(ByVal e As PrintPageEventArgs, ByVal PrintCursorY As Single)

            Dim Date_Col As New FlowLayoutPanel
            Dim Time_Col As New FlowLayoutPanel

            Dim Until_Col As New FlowLayoutPanel
            Dim Duration_Col As New FlowLayoutPanel

            Dim ComplianceDataDate As String = ""

            Dim ComplianceDataTime As String = ""

            Dim ComplianceTimeEnd As String = ""
            Dim ComplianceDataHours As String = ""
            Dim cntTheraprotocolRows As Integer = Me.m_ThrapyRowCnt
            Dim maxTheraprotocolRows As Integer
            Dim remainingContentOfPageHeight As Single

            ' Space left for the table, keeping 30 units free at the bottom: bottom 1000 and
            ' cursor 200 leave 770.
            remainingContentOfPageHeight = m_ContentFrame.Bottom - PrintCursorY - 30


            Try
                Date_Col = Me.initializeFlowLayoutPanel(Date_Col)
                Time_Col = Me.initializeFlowLayoutPanel(Time_Col)
                Until_Col = Me.initializeFlowLayoutPanel(Until_Col)
                Duration_Col = Me.initializeFlowLayoutPanel(Duration_Col)

                ' Header labels use size 10 and data rows size 9, so the header row can be taller.
                Date_Col.Controls.Add(createIndicationLabel(m_FormMain.NightLng(2), 10))  ''date
                Time_Col.Controls.Add(createIndicationLabel(m_FormMain.NightLng(17), 10))   '' from
                Until_Col.Controls.Add(createIndicationLabel(m_FormMain.NightLng(18), 10)) '' until
                Duration_Col.Controls.Add(createIndicationLabel(m_FormMain.NightLng(3), 10))  '' dauer

                ' Cleared on every call, so it ends up set only if this page overflows.
                Me.m_printAdditionalTherapyProtocolPage = False

                Dim therapyAntiasthmaticData As ComplianceTherapyDataListSorter

                Dim myTherapyAntiAsthmaticData As IList = ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.ComplianceTherapyData
                therapyAntiasthmaticData = New ComplianceTherapyDataListSorter(myTherapyAntiAsthmaticData)
                ' Sorting by start time keeps record indices in a fixed order, so a saved row
                ' index points to the same record each time.
                therapyAntiasthmaticData.sortByStart()



                Dim i As Integer
                ' Resumes at the saved row; a count at or past the end leaves only the headers.
                For i = m_ThrapyRowCnt To therapyAntiasthmaticData.Data.Count - 1

                    ComplianceDataDate = ""
                    ComplianceDataTime = ""
                    ComplianceTimeEnd = ""
                    ComplianceDataHours = ""

                    Dim index As Integer = i


                    Dim complianceData As Compliance

                    complianceData = therapyAntiasthmaticData.Data.Item(index)

                    ComplianceDataDate = devicelog.ComplianceTherapyDataFormater.getDayString(complianceData)
                    ComplianceDataHours = ComplianceTherapyDataFormater.getDurationHourString(complianceData)
                    ComplianceDataTime = devicelog.ComplianceTherapyDataFormater.getFromTimeString(complianceData)
                    ComplianceTimeEnd = devicelog.ComplianceTherapyDataFormater.getUntilTimeString(complianceData)


                    Date_Col.Controls.Add(createIndicationLabel(ComplianceDataDate, 9))  ''date
                    Time_Col.Controls.Add(createIndicationLabel(ComplianceDataTime, 9))   '' from 
                    Until_Col.Controls.Add(createIndicationLabel(ComplianceTimeEnd, 9)) '' until
                    Duration_Col.Controls.Add(createIndicationLabel(ComplianceDataHours, 9))  '' dauer

                    ' The fit test runs after the row is added, so it reads the column height with
                    ' that row included.
                    If remainingContentOfPageHeight < Date_Col.Height Then
                        m_printAdditionalTherapyProtocolPage = True
                        Me.m_additionalDocumentCnt += 1

                        ' The overflowing row is removed from all four columns, keeping their
                        ' lengths equal. Because it is not counted, it becomes the first row of
                        ' the next page.
                        Date_Col.Controls.RemoveAt(Date_Col.Controls.Count - 1)
                        Time_Col.Controls.RemoveAt(Time_Col.Controls.Count - 1)
                        Until_Col.Controls.RemoveAt(Until_Col.Controls.Count - 1)
                        Duration_Col.Controls.RemoveAt(Duration_Col.Controls.Count - 1)

                        Exit For
                    Else
                        ' Counts only rows that stay on this page; this becomes the resume index.
                        cntTheraprotocolRows += 1
                    End If

                Next
                '' anzahl der gedruckten Reihen der nächsten Seite mitgeben:
                m_ThrapyRowCnt = cntTheraprotocolRows
                paintTableAndText(e, Date_Col, Time_Col, Until_Col, Duration_Col, PrintCursorY, False)

            Catch ex As Exception
                log.Error("error while getting Data for TherapyProtocol in Method getDataAndpaintTherapyProtocol", ex)
            End Try

        End Sub


        ''' <summary>
        ''' Prints the data-and-events heading with an icon and a thicker rule, then draws the
        ''' diagram in a coordinate system rotated a quarter turn. After that it prints the curve
        ''' start time below the heading when one is set.
        ''' </summary>
        Private Sub printDocumentDataNEvents(ByVal e As PrintPageEventArgs)
            Try

                Dim startY As Single

                startY = m_ContentFrame.Y + 15
                log.DebugFormat(">begin print DataNEvents")

                e.Graphics.DrawImage(getImage(ImageCollection.PicDataEvents), m_ContentFrame.X, startY, 25, 25)
                e.Graphics.DrawString(m_FormMain.MnuLng(19), FontBig, Brushes.Black, m_ContentFrame.X + 27, startY + 2)

                ' BlackPen is shared with the other painting methods, so its width is raised only
                ' for this rule and restored immediately.
                BlackPen.Width += 1
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, startY + 27, m_ContentFrame.Right, startY + 27)
                BlackPen.Width -= 1
                ' The advanced startY is used only for the start-time text printed after the
                ' diagram.
                startY += 45
                ' part 2 print PSG
                Dim myDrawArea As New Rectangle(0, 0, m_ContentFrame.Height - 60, m_ContentFrame.Width)

                setPageUnits(e.Graphics)
                ' Moving the origin to the content frame's bottom-left corner and rotating by -90
                ' degrees makes X run up the page. This is why the draw area is given the frame's
                ' height (less 60) as its width and the frame's width as its height.
                e.Graphics.TranslateTransform(m_ContentFrame.Left, m_ContentFrame.Bottom)
                e.Graphics.RotateTransform(-90)
                e.Graphics.DrawRectangle(Pens.Black, myDrawArea)

                ' getDataAndPaintPSG receives the rotated graphics and the area outline just
                ' drawn.
                getDataAndPaintPSG(e, myDrawArea)
                ' The field is typed Object and printed through ToString, so its text depends on
                ' the runtime type it holds; when it is Nothing, no time is printed.
                If (Not m_CurveDiagramDataStartDateTime Is Nothing) Then
                    Dim timestring As String
                    timestring = m_CurveDiagramDataStartDateTime.ToString

                    setPageUnits(e.Graphics)
                    e.Graphics.DrawString(timestring, FontLittle, Brushes.Black, m_ContentFrame.Left, startY)

                End If

                log.DebugFormat("<end print DataNEvents ")
            Catch ex As Exception
                log.Error("error while print DataNEvents ", ex)
            End Try
        End Sub

    End Class

End Class
