' Draws the therapy diagrams and the APC event section onto a print page through
' `PrintPageEventArgs`. Bar and curve data are clipped to a time window and scaled into a paint
' rectangle: time runs left to right and values run upward. The APC section prints a header, then
' the event rows, then the last event together with a two-column parameter overview, then the
' remaining events, and finally a legend. When the page runs out, `getDataAndpaintAPCEvents`
' stores its row index in `m_APCRowCnt`, sets `m_printAdditionalAPCPage`, counts one more document
' in `m_additionalDocumentCnt`, and returns. The next page's call then resumes at that row.
Imports System.Drawing.Printing
Imports ObdeRa.common ' für ResourceTools usw.
Imports ObdeRa.gui
Imports ObdeRa.devicelog

Partial Public Class Printer
    Partial Public Class Printsession
#Region "Member"
        ''' <summary>
        ''' Row index at which the next APC page resumes. Rows 0 to N-1 are the event list, row N is
        ''' the block with the last event and the overview, and higher rows are the remainder
        ''' events. Here N is the count of the event list.
        ''' </summary>
        Private m_APCRowCnt As Integer
#End Region

        ''' <summary>
        ''' Fills one full-height rectangle for each bar whose time range overlaps ROIrange. The x
        ''' edges are the overlap's start and end, scaled linearly across curPaintRegion. Any
        ''' exception ends painting of all remaining bars, because the single Try wraps every loop.
        ''' </summary>
        Public Sub paintBarDiagramData(ByVal e As PrintPageEventArgs, ByVal curPaintRegion As Rectangle, ByVal DiagramData As IList, ByVal ROIrange As TimeRange, ByVal BarViewKind As KindOfBarView)
            Try
                Dim curBorderKindList, SingleBorderKindList As IList
                Dim curBarData As FrmTherapyInformations.BarDiagramData
                Dim curRangeIntersection As TimeRange
                Dim curRangeIntersectionPaintRegionLeft, curRangeIntersectionPaintRegionRight As Single
                Dim curBrush As Brush
                Dim curRangeIntersectionTimeFrom, curRangeIntersectionTimeUntil As TimeSpan

                ' DiagramData is nested three levels deep. Each innermost element must be a
                ' BarDiagramData, or the loop variable conversion throws.
                For Each curBorderKindList In DiagramData
                    For Each SingleBorderKindList In curBorderKindList
                        For Each curBarData In SingleBorderKindList
                            curRangeIntersection = curBarData.TimeRange.intersectedRange(ROIrange)
                            ' Bars that lie outside the window, or only touch it, have a
                            ' zero-length intersection and are skipped.
                            If curRangeIntersection.Span.TotalSeconds > 0 Then
                                curRangeIntersectionTimeFrom = curRangeIntersection.TimeFrom.Subtract(ROIrange.TimeFrom)
                                curRangeIntersectionTimeUntil = curRangeIntersection.TimeUntil.Subtract(ROIrange.TimeFrom)

                                ' Example: ROIrange 10:00 to 12:00 (7200 s), region Left 100 and
                                ' Width 720, overlap 10:30 to 11:00. Then left = 100 +
                                ' 1800*720/7200 = 280 and right = 100 + 3600*0.1 = 460, so the
                                ' rectangle is 180 wide.
                                curRangeIntersectionPaintRegionLeft = curPaintRegion.Left + curRangeIntersectionTimeFrom.TotalSeconds * curPaintRegion.Width / ROIrange.Span.TotalSeconds
                                curRangeIntersectionPaintRegionRight = curPaintRegion.Left + curRangeIntersectionTimeUntil.TotalSeconds * curPaintRegion.Width / ROIrange.Span.TotalSeconds

                                Select Case BarViewKind
                                    Case KindOfBarView.DeviceState
                                        curBrush = FrmTherapyInformations.getDeviceStateBrush(curBarData.DataKind)
                                    Case KindOfBarView.Mode
                                        ' In Mode view, every bar must be a BarDiagramModeData, or
                                        ' this cast throws and the catch below ends the painting.
                                        curBrush = FrmTherapyInformations.getModeBrush(CType(curBarData, FrmTherapyInformations.BarDiagramModeData).Mode)
                                    Case Else
                                        curBrush = FrmTherapyInformations.getBrush(BarViewKind)
                                End Select
                                e.Graphics.FillRectangle(curBrush, New RectangleF(curRangeIntersectionPaintRegionLeft, curPaintRegion.Top, curRangeIntersectionPaintRegionRight - curRangeIntersectionPaintRegionLeft, curPaintRegion.Height))
                                ' The brush is disposed right after its single fill, so no brush
                                ' from the getters is kept across bars.
                                curBrush.Dispose()
                            End If
                        Next
                    Next
                Next
            Catch ex As Exception
                log.Error("error while painting BarDiagramData in Method: paintBarDiagramData ", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds polylines from consecutive data points and draws them with the pen for
        ''' curCurveViewKind, at double width. Each pair of points whose time span overlaps ROIrange
        ''' adds two vertices: the earlier value at the overlap's left x and the later value at its
        ''' right x. A new polyline begins at each Starting point and at the end of each inner list.
        ''' </summary>
        Public Sub paintCurveDiagramData(ByVal e As PrintPageEventArgs, ByVal curPaintRegion As Rectangle, ByVal DiagramData As IList, ByVal ROIrange As TimeRange, ByVal curValueRange As Margin, ByVal curCurveViewKind As KindOfCurveView)
            ' These two are never assigned, so both hold the default DateTime. The range built
            ' from them at the comparison below serves as the "no intersection" value.
            Dim emptyTimeFrom, emptyTimeUntil As DateTime
            Dim curCurvePoints As New ArrayList
            Dim firstData As Boolean
            Dim preDataPoint As FrmTherapyInformations.DataSet
            Dim curCurvePath As Pen
            Dim curDiagrampointArrayList As New ArrayList
            preDataPoint = Nothing
            Dim curValueRangeIntervall As TimeRange = Nothing
            firstData = False
            Dim curListOfCurveData As IList
            Dim curPointInfo As FrmTherapyInformations.DataSet
            Dim curRangeIntersection, actualValueRange As TimeRange
            Dim actualValueRangeTimeFrom, actualValueRangeTimeUntil As TimeSpan
            Dim actualValueRangePaintRegionLeft, actualValueRangePaintRegionRight As Single
            Dim actualValueRangePaintRegionTop, actualValueRangePaintRegionBottom As Single
            Dim normalizedValue As Single
            Dim curDiagram As PointF()
            Try
                For Each curListOfCurveData In DiagramData
                    For Each curPointInfo In curListOfCurveData
                        ' A Starting point closes the open segment and stores it as a PointF
                        ' array. Its first vertex pair can only come from the next point, because
                        ' preDataPoint is cleared here.
                        If curPointInfo.PointInfo = FrmTherapyInformations.PointInfo.Starting Then
                            ' start of new data
                            ' draw curve data which are collected in tha ArrayList
                            If curDiagrampointArrayList.Count > 0 Then
                                curCurvePoints.Add(curDiagrampointArrayList.ToArray(GetType(System.Drawing.PointF)))
                            End If
                            ' start a new one
                            curDiagrampointArrayList = New ArrayList
                            preDataPoint = Nothing
                        End If
                        If preDataPoint Is Nothing Then
                            ' The first point of a segment is only remembered. A line needs a
                            ' second point before anything is added.
                            preDataPoint = curPointInfo.Clone
                        Else
                            If curValueRangeIntervall Is Nothing Then
                                curValueRangeIntervall = New TimeRange(preDataPoint.TimeStamp, curPointInfo.TimeStamp)
                            Else
                                ' The same TimeRange object is reused for every pair after the
                                ' first, so only its bounds change per step.
                                curValueRangeIntervall.TimeFrom = preDataPoint.TimeStamp
                                curValueRangeIntervall.TimeUntil = curPointInfo.TimeStamp
                            End If
                            curRangeIntersection = curValueRangeIntervall.intersectedRange(ROIrange)
                            actualValueRange = New TimeRange(emptyTimeFrom, emptyTimeUntil)
                            ' A pair whose intersection equals the default-DateTime range is
                            ' treated as outside the window and adds no vertices.
                            If Not (curRangeIntersection = actualValueRange) Then
                                ' For Pressure curves only, the start of the first visible pair in
                                ' this call is stored in m_CurveDiagramDataStartDateTime. The
                                ' firstData flag keeps later pairs from overwriting it.
                                If Not firstData And curCurveViewKind = KindOfCurveView.Pressure Then
                                    m_CurveDiagramDataStartDateTime = curRangeIntersection.TimeFrom
                                    firstData = True
                                End If
                                actualValueRangeTimeFrom = curRangeIntersection.TimeFrom.Subtract(ROIrange.TimeFrom)
                                actualValueRangeTimeUntil = curRangeIntersection.TimeUntil.Subtract(ROIrange.TimeFrom)

                                ' The x mapping matches the bar diagram: seconds from the window
                                ' start, times Width, divided by the window length in seconds.
                                actualValueRangePaintRegionLeft = curPaintRegion.Left + actualValueRangeTimeFrom.TotalSeconds * curPaintRegion.Width / ROIrange.Span.TotalSeconds
                                actualValueRangePaintRegionRight = curPaintRegion.Left + actualValueRangeTimeUntil.TotalSeconds * curPaintRegion.Width / ROIrange.Span.TotalSeconds

                                ' the common approach would reverse the order of the values while enhancing at the ordinate
                                ' but due to the translation of the coordinate system for printing the record protocol
                                ' everything is OK whithout need to reverse the coordinate system before enhancing
                                ' the values i.e. with bar diagram, the other reversal ruins everything at the start.
                                normalizedValue = preDataPoint.Value - curValueRange.Min
                                ' y is measured up from Bottom, with curValueRange.Value as the
                                ' full value scale. Example: Min 0, Value 40, Height 200, Bottom
                                ' 500, and a point value of 10 give y = 500 - 10*200/40 = 450.
                                actualValueRangePaintRegionTop = curPaintRegion.Bottom - normalizedValue * curPaintRegion.Height / curValueRange.Value

                                normalizedValue = curPointInfo.Value - curValueRange.Min
                                actualValueRangePaintRegionBottom = curPaintRegion.Bottom - normalizedValue * curPaintRegion.Height / curValueRange.Value
                                ' Each visible pair adds two vertices. Consecutive pairs therefore
                                ' share x positions at their common timestamp.
                                curDiagrampointArrayList.Add(New PointF(actualValueRangePaintRegionLeft, actualValueRangePaintRegionTop))
                                curDiagrampointArrayList.Add(New PointF(actualValueRangePaintRegionRight, actualValueRangePaintRegionBottom))
                            End If
                            ' After the first point, the current point itself becomes the
                            ' predecessor without being cloned.
                            preDataPoint = curPointInfo
                        End If

                    Next
                    ' complete the last data block of the enum, if there was one
                    If curDiagrampointArrayList.Count > 0 Then
                        ' Flushes the segment still open at the end of each inner list. A new list
                        ' never continues a line from the previous one.
                        curCurvePoints.Add(curDiagrampointArrayList.ToArray(GetType(System.Drawing.PointF)))
                    End If
                    ' start a new one
                    curDiagrampointArrayList = New ArrayList
                    preDataPoint = Nothing
                Next

                ' Daten eingetragen jetzt zeichnen
                ' je Punkts ein Linie, Farbe entspricht der jeweiligen
                ' Kurve
                curCurvePath = FrmTherapyInformations.getPen(curCurveViewKind)
                ' Doubles the width of the pen object returned by getPen, then uses it for every
                ' polyline.
                curCurvePath.Width = curCurvePath.Width * 2
                For Each curDiagram In curCurvePoints
                    ' Single-vertex arrays are skipped, since DrawLines needs at least two points.
                    If curDiagram.GetLength(0) > 1 Then
                        e.Graphics.DrawLines(curCurvePath, curDiagram)
                    End If
                Next
            Catch ex As Exception
                log.Error("error while painting CurveDiagramData in Method: paintCurveDiagramData ", ex)
            End Try
        End Sub

#Region "APC"


        ''' <summary>
        ''' Prints the APC section header: an icon, the title text and a rule 27 units below the
        ''' cursor. It then passes a cursor 45 units further down to the event painter.
        ''' </summary>
        Private Sub printDocumentAPCEvents(ByVal e As PrintPageEventArgs)
            Try
                Dim PrintCursorY As Single = m_ContentFrame.Y + 15
                log.DebugFormat(">begin print APC-Events")
                e.Graphics.DrawImage(getImage(ImageCollection.PicAPC), m_ContentFrame.X, PrintCursorY, 25, 25)
                e.Graphics.DrawString(m_FormMain.MnuLng(40), FontBig, Brushes.Black, m_ContentFrame.X + 27, PrintCursorY + 2)
                ' BlackPen is shared, so its width is raised by one for this rule and restored
                ' right after.
                BlackPen.Width += 1
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, PrintCursorY + 27, m_ContentFrame.Right, PrintCursorY + 27)
                BlackPen.Width -= 1
                PrintCursorY += 45
                getDataAndpaintAPCEvents(e, PrintCursorY)
                log.DebugFormat("<end print  APC-Events")
            Catch ex As Exception
                log.Error("error while print  APC-Events ", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Paints the APC rows that fit on this page, starting from m_APCRowCnt. Each event row is
        ''' 20 high. Page content must end above Bottom - 30. Whenever the next part does not fit,
        ''' the method saves the row index, flags an additional page, and returns. The remainder
        ''' index is derived from the same counter, as traced below.
        ''' </summary>
        Private Sub getDataAndpaintAPCEvents(ByVal e As PrintPageEventArgs, ByVal PrintCursorY As Single)
            Dim curAPCEvent As APC_Entry
            Dim lastAPCEvent As APC_Entry
            Dim APC_OverviewParameterList As ArrayList
            Dim j, i As Integer
            Dim curposition As Integer
            Dim lastPintPageYposition As Single
            Dim APC_OverviewParameterListHalfCount As Int32
            Dim OverviewParameterRowPosition As Int32
            Dim curAPC_OverviewParameter As APC_OverviewParameter
            Dim curErrorEventCounter As Int32
            Dim NameHeadFlowControl As New FlowLayoutPanel
            Dim ValuesHeadFlowControl As New FlowLayoutPanel
            Dim NameBottomFlowControl As New FlowLayoutPanel
            Dim ValuesButtomFlowControl As New FlowLayoutPanel

            ' i counts rows across all pages. It starts from the value saved by the previous
            ' page's break.
            i = m_APCRowCnt
            lastPintPageYposition = m_ContentFrame.Bottom - 30
            Try
                PrintCursorY += 10
                Dim curListOfAPCEvents As New ArrayList
                Dim curAPCEventsRemainder As New ArrayList
                ' The flag is cleared on every call, so it is True only when this page ended
                ' early.
                m_printAdditionalAPCPage = False

                ' lastAPCEvent is not set anywhere else in this method. It keeps whatever this
                ' call leaves in it, and the code below checks it for Nothing.
                prepareAPCprintingData(curListOfAPCEvents, curAPCEventsRemainder, lastAPCEvent)

                ' if everything is OK
                If i <= (curListOfAPCEvents.Count - 1) Then
                    ' Each painted event advances i before the fit check. A page that fills right
                    ' after an event resumes at the following event.
                    For curposition = i To curListOfAPCEvents.Count - 1
                        curAPCEvent = CType(curListOfAPCEvents.Item(curposition), APC_Entry)
                        paintA_APCevent(e, curAPCEvent, PrintCursorY, Brushes.Gray)
                        PrintCursorY += 20
                        i += 1
                        ' The check follows painting, so the row that crosses the limit is still
                        ' printed on this page.
                        If lastPintPageYposition < PrintCursorY Then
                            m_printAdditionalAPCPage = True
                            m_additionalDocumentCnt += 1
                            m_APCRowCnt = i
                            Exit Sub
                        End If
                    Next
                End If

                ' the list has been completed to the end, then draw the last APC event and the parameterlist
                If i = curListOfAPCEvents.Count Then
                    ' print actual overview parameter list
                    APC_OverviewParameterList = getCurAPCparameterOverviewList()

                    ' Rounded up: 5 entries give 3 in the left column,
                    ' 7 entries give 4. The left column gets this many and the right column gets
                    ' the rest.
                    APC_OverviewParameterListHalfCount = (APC_OverviewParameterList.Count + 1) \ 2

                    ' are the last APC-Entry and the overviewlist completely reachable on the first page
                    If lastPintPageYposition < PrintCursorY + 30 + (20 * APC_OverviewParameterListHalfCount) + 10 Then
                        ' The whole block must fit, or it moves entirely to the next page with i
                        ' still equal to N. The block is 30 for the last event, 20 per overview
                        ' row of the longer left column, and 10 spacing.
                        m_printAdditionalAPCPage = True
                        m_additionalDocumentCnt += 1
                        m_APCRowCnt = i
                        Exit Sub
                    End If

                    ' The four panels hold label controls only as a layout source for
                    ' paintTextBlocks. Names and values of the first half go into the head pair,
                    ' the rest into the bottom pair.
                    NameHeadFlowControl = initializeFlowLayoutPanel(NameHeadFlowControl)
                    ValuesHeadFlowControl = initializeFlowLayoutPanel(ValuesHeadFlowControl)
                    NameBottomFlowControl = initializeFlowLayoutPanel(NameBottomFlowControl)
                    ValuesButtomFlowControl = initializeFlowLayoutPanel(ValuesButtomFlowControl)
                    Dim fontSize As Int32 = 8

                    For OverviewParameterRowPosition = 0 To APC_OverviewParameterListHalfCount - 1
                        curAPC_OverviewParameter = CType(APC_OverviewParameterList(OverviewParameterRowPosition), APC_OverviewParameter)
                        NameHeadFlowControl.Controls.Add(createIndicationLabel(APC_Entry.getTranslatedAPCName(curAPC_OverviewParameter.ID), fontSize))
                        ValuesHeadFlowControl.Controls.Add(createIndicationLabel(curAPC_OverviewParameter.valueText, fontSize))
                    Next

                    ' The second loop starts where the first stopped. With 5 parameters, indices 0
                    ' to 2 go to the head pair and 3 to 4 to the bottom pair.
                    For OverviewParameterRowPosition = APC_OverviewParameterListHalfCount To APC_OverviewParameterList.Count - 1
                        curAPC_OverviewParameter = CType(APC_OverviewParameterList(OverviewParameterRowPosition), APC_OverviewParameter)
                        NameBottomFlowControl.Controls.Add(createIndicationLabel(APC_Entry.getTranslatedAPCName(curAPC_OverviewParameter.ID), fontSize))
                        ValuesButtomFlowControl.Controls.Add(createIndicationLabel(curAPC_OverviewParameter.valueText, fontSize))
                    Next

                    ' print last APC Event
                    If Not lastAPCEvent Is Nothing Then paintA_APCevent(e, lastAPCEvent, PrintCursorY, Brushes.Black)
                    ' The last event is printed in black, unlike the gray rows. The overview
                    ' starts 30 below it.
                    PrintCursorY += 30

                    ' create checklist for values
                    m_ContentFrame.X += 30
                    ' m_ContentFrame is shared state. Its X is shifted 30 right only for this
                    ' call, and it must be restored right after, or every later drawing on the
                    ' page would be offset.
                    paintTextBlocks(e, NameHeadFlowControl, ValuesHeadFlowControl, _
                                       NameBottomFlowControl, ValuesButtomFlowControl, PrintCursorY)

                    m_ContentFrame.X -= 30
                    PrintCursorY += 20 * APC_OverviewParameterListHalfCount
                    PrintCursorY += 10
                    ' Moves i past the block row N, so the remainder starts at index 0 below.
                    i += 1
                End If

                ' info about APC-Events
                j = i - curListOfAPCEvents.Count - 1
                ' j = i - N - 1 maps the row counter into the remainder list. Example with N = 5
                ' and 3 remainder events: i = 6 gives j = 0. If the legend did not fit and i was
                ' saved as 9, the next page skips the list, the block and the remainder (j = 3),
                ' and prints only the legend.
                If j <= (curAPCEventsRemainder.Count - 1) Then
                    For curErrorEventCounter = j To (curAPCEventsRemainder.Count - 1)
                        curAPCEvent = CType(curAPCEventsRemainder.Item(curErrorEventCounter), APC_Entry)
                        paintA_APCevent(e, curAPCEvent, PrintCursorY, Brushes.Gray)
                        PrintCursorY += 20
                        i += 1
                        If lastPintPageYposition < PrintCursorY Then
                            m_printAdditionalAPCPage = True
                            m_additionalDocumentCnt += 1
                            m_APCRowCnt = i
                            Exit Sub
                        End If
                    Next
                End If

                ' To distinguish between the APC-Events list and the legend
                PrintCursorY += 45

                ' are the last and the legend reachable
                If lastPintPageYposition < PrintCursorY + 45 + 30 Then
                    ' The legend needs 45 for its header and 30 more for its first row. If that
                    ' space is missing, the page breaks with i past every event, so the next page
                    ' prints the legend alone.
                    m_printAdditionalAPCPage = True
                    m_additionalDocumentCnt += 1
                    m_APCRowCnt = i
                    Exit Sub
                End If

                ' print legend
                paintAPC_Legend(e, PrintCursorY)
            Catch ex As Exception
                ' Any exception ends this page's APC painting without setting the additional-page
                ' flag.
                log.Error("error while getting Data for TherapyProtocol in Method getDataAndpaintTherapyProtocol", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Prints one event row: an icon for the four known event kinds (other kinds get none), the
        ''' timestamp at X+30 and the text at X+180. printCursorY is Int32, so the Single cursor
        ''' passed in is converted when the call is made.
        ''' </summary>
        Private Sub paintA_APCevent(ByVal e As PrintPageEventArgs, ByVal aAPCEvent As APC_Entry, ByVal printCursorY As Int32, ByVal curBrush As Brush)
            Try
                Dim curPosX As Object
                Dim curStrToPrint As String
                ' curPosX is an Object, so the additions below and its use in DrawString are
                ' resolved at run time.
                curPosX = m_ContentFrame.X

                Select Case aAPCEvent.EventKind
                    Case APC_Entry.APC_EventKind.AlertEntry
                        e.Graphics.DrawImage(getImage(ImageCollection.PicAlert), m_ContentFrame.X, printCursorY, 16, 16)
                    Case APC_Entry.APC_EventKind.DeletedEntry
                        e.Graphics.DrawImage(getImage(ImageCollection.PicDelete), m_ContentFrame.X, printCursorY, 16, 16)
                    Case APC_Entry.APC_EventKind.ParameterEntry
                        e.Graphics.DrawImage(getImage(ImageCollection.PicParameter), m_ContentFrame.X, printCursorY, 16, 16)
                    Case APC_Entry.APC_EventKind.TimeChangeEntry
                        e.Graphics.DrawImage(getImage(ImageCollection.PicTime), m_ContentFrame.X, printCursorY, 16, 16)
                End Select


                curPosX += 30
                e.Graphics.DrawString(aAPCEvent.CurTimeStamp.ToString(), FontLittle, curBrush, curPosX, printCursorY)

                ' do we have a deletion entry
                If aAPCEvent.EventKind = APC_Entry.APC_EventKind.DeletedEntry Then
                    ' Deleted entries print their name plus a localized "counter reset" text from
                    ' resource 30 instead of a value.
                    curStrToPrint = aAPCEvent.CurNameStr + " " + ResourceTools.getResourceString(Deklarationen.PRFrmMain.PrintLng, 30, "counter reset")
                Else
                    curStrToPrint = aAPCEvent.CurNameStr + " " + aAPCEvent.ValueActualStr
                End If
                ' The description column sits 150 to the right of the timestamp, 180 from the
                ' frame's left edge.
                curPosX += 150
                e.Graphics.DrawString(curStrToPrint, FontLittle, curBrush, curPosX, printCursorY)
            Catch ex As Exception
                log.ErrorFormat("error in method paintA_APCevent " + ex.ToString(), ex.StackTrace)
            End Try
        End Sub

        ' first half of the list struggled in the left column
        ' the rest in the right column of the specified texarea
        Private Sub paintAPC_Legend(ByVal e As PrintPageEventArgs, ByVal printCursorY As Int32)
            ' Lays out the four legend entries as a 2x2 grid. The left column holds time change
            ' and alert, and the right column starts at half the frame width with parameter and
            ' deletion. Each entry is a checkbox at column X, its event icon at +30 and its label
            ' at +60.
            Dim curPosX As Single
            Dim APC_ConfiguredEventKind As Hashtable
            Dim curCheckedBox As Image
            Try

                e.Graphics.DrawString(m_FormMain.PrintLng(28), FontMiddle, Brushes.Black, m_ContentFrame.X + 27, printCursorY + 2)
                BlackPen.Width += 1
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, printCursorY + 27, m_ContentFrame.Right, printCursorY + 27)
                BlackPen.Width -= 1

                printCursorY += 45
                ' The checkbox state for each event kind is looked up in this Hashtable by
                ' APC_EventKind. A False entry shows the unchecked box, and anything else shows
                ' the checked one.
                APC_ConfiguredEventKind = DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_CheckedStates
                curPosX = m_ContentFrame.X
                If APC_ConfiguredEventKind.Item(APC_Entry.APC_EventKind.TimeChangeEntry) = False Then
                    curCheckedBox = getImage(ImageCollection.PicUnchecked)
                Else
                    curCheckedBox = getImage(ImageCollection.PicChecked)
                End If
                e.Graphics.DrawImage(curCheckedBox, curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawImage(getImage(ImageCollection.PicTime), curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawString(m_FormMain.PrintLng(29), FontLittle, Brushes.Black, curPosX, printCursorY)

                ' change printline
                printCursorY += 20
                ' Subtracting the two 30 steps returns X to the column start for the next row.
                curPosX -= 60

                If APC_ConfiguredEventKind.Item(APC_Entry.APC_EventKind.AlertEntry) = False Then
                    curCheckedBox = getImage(ImageCollection.PicUnchecked)
                Else
                    curCheckedBox = getImage(ImageCollection.PicChecked)
                End If
                e.Graphics.DrawImage(curCheckedBox, curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawImage(getImage(ImageCollection.PicAlert), curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawString(m_FormMain.PrintLng(31), FontLittle, Brushes.Black, curPosX, printCursorY)

                ' change printline
                printCursorY += 20
                curPosX = m_ContentFrame.X + m_ContentFrame.Width / 2
                ' Moving back up two rows (2 * 20) places the right column level with the first
                ' legend row.
                printCursorY -= 40

                If APC_ConfiguredEventKind.Item(APC_Entry.APC_EventKind.ParameterEntry) = False Then
                    curCheckedBox = getImage(ImageCollection.PicUnchecked)
                Else
                    curCheckedBox = getImage(ImageCollection.PicChecked)
                End If
                e.Graphics.DrawImage(curCheckedBox, curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawImage(getImage(ImageCollection.PicParameter), curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawString(m_FormMain.PrintLng(32), FontLittle, Brushes.Black, curPosX, printCursorY)

                ' change printline
                printCursorY += 20
                ' Returns to the right column's start X for its second row.
                curPosX -= 60

                If APC_ConfiguredEventKind.Item(APC_Entry.APC_EventKind.DeletedEntry) = False Then
                    curCheckedBox = getImage(ImageCollection.PicUnchecked)
                Else
                    curCheckedBox = getImage(ImageCollection.PicChecked)
                End If
                e.Graphics.DrawImage(curCheckedBox, curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawImage(getImage(ImageCollection.PicDelete), curPosX, printCursorY, 16, 16)
                curPosX += 30
                e.Graphics.DrawString(m_FormMain.PrintLng(30), FontLittle, Brushes.Black, curPosX, printCursorY)

            Catch ex As Exception
                log.ErrorFormat("error in method paintAPC_Legend " + ex.ToString(), ex.StackTrace)
            End Try
        End Sub


        ''' <summary>
        ''' Collects the valid overview parameters in the order given by
        ''' APC_OverviewParameter.CollectionArrangement, not in Hashtable order. An empty overview
        ''' gives an empty list, which makes the overview half count 0 in the caller.
        ''' </summary>
        Private Function getCurAPCparameterOverviewList() As ArrayList
            Dim curOverviewList As New ArrayList
            Dim APCOverviewParamList As Hashtable
            Dim curAPCOverviewParam As APC_OverviewParameter
            Dim curAPCParameterKey As APC_Entry_ID
            Try
                APCOverviewParamList = DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_ParameterOverview
                If APCOverviewParamList.Count <> 0 Then
                    ' The order of this key sequence sets the order of the printed columns: the
                    ' first half goes left and the rest goes right.
                    For Each curAPCParameterKey In APC_OverviewParameter.CollectionArrangement
                        curAPCOverviewParam = CType(DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_ParameterOverview(curAPCParameterKey), APC_OverviewParameter)
                        ' A key with no entry yields Nothing here, and the isValid call throws.
                        ' The catch then logs the error, and the entries collected so far are
                        ' still returned.
                        If curAPCOverviewParam.isValid Then curOverviewList.Add(curAPCOverviewParam)
                    Next
                End If
            Catch ex As Exception
                log.ErrorFormat("error in method getCurAPCparameterOverviewList " + ex.ToString(), ex.StackTrace)
            End Try
            ' The list is returned even after an exception, so callers never receive Nothing.
            Return curOverviewList
        End Function
#End Region

    End Class

End Class
