' Lays out printed report pages from chart images, an ADU test result and label-based text blocks
' and tables, all drawn onto the Graphics of a PrintPageEventArgs inside the shared content frame
' m_ContentFrame. printNextDiagram takes pending chart documents from m_printSessionDocuments one
' at a time in a fixed order, hands each to printDocumentStatisticDiagrams and removes it, so two
' charts share a page: one in the upper half, one in the lower half. prepareAPCprintingData
' independently selects the checked APC events around the selected one, capped by m_APCeventCount.
' paintTextBlocks and paintTableAndText position the labels of four FlowLayoutPanels side by side;
' initializeFlowLayoutPanel and createIndicationLabel build such panels and labels. BlackPen and
' m_additionalDocumentCnt are shared state also touched here.
Imports System.Drawing.Printing
Imports ObdeRa.gui

Imports ObdeRa.common


Imports log4net
Imports ObdeRa.devicelog
Imports ObdeRa.common.esmail.commands


Partial Public Class Printer

    Partial Public Class Printsession

        ''' <summary>
        ''' Chooses the cap used in prepareAPCprintingData: 0 gives 24 events, 1 gives 50, 2 gives
        ''' no cap (-1); any other value leaves the cap at its default of 0.
        ''' </summary>
        Private m_APCeventCount As Integer
        ''' <summary>
        ''' Supplies the drift values, the pressure unit text and the diagram drawing for the ADU
        ''' test page; while it is Nothing only the page header is printed.
        ''' </summary>
        Private m_ADUForm As FrmADU

        ' this variable saves the number of additional Documents, if more than one document is printed bevor the selected APC Event on the previous Page

        'configuration of all Pens and Brushed


        ''' <summary>
        ''' This Function ensures, that only that APC Events are printed, which are checked in DiagramView
        ''' </summary>
        ''' <param name="printEventsBeforeSelectedEvent"></param>
        ''' <param name="printEventsAfterSelectedEvent"></param>
        ''' <param name="selectedAPCevent"></param>
        ''' <remarks></remarks>
        Private Sub prepareAPCprintingData(ByRef printEventsBeforeSelectedEvent As Object,
                                           ByRef printEventsAfterSelectedEvent As Object,
                                           ByRef selectedAPCevent As Object)
            ' Results go out through the ByRef arguments: in the capped case the events before the
            ' selection are appended to the caller's object through a late-bound add, while the
            ' after list is replaced; in the uncapped case both references are replaced by the
            ' full filtered lists.
            Try
                Dim APCEventList As ArrayList = DeviceModel.getInstance().CurrentDevice.DeviceLogs.APC_EntryList
                Dim selectedAPCeventIndex As Integer = DeviceModel.getInstance().CurrentDevice.DeviceLogs.SelectedAPC_Index

                Dim eventCheckedTable As Hashtable = DeviceModel.getInstance().CurrentDevice.DeviceLogs.APC_CheckedStates

                Dim maxAPCeventsToPrint As Integer

                ' An index of -1 means nothing is selected; the method returns without touching
                ' any of the three ByRef arguments.
                If (selectedAPCeventIndex = -1) Then
                    Return
                End If
                selectedAPCevent = APCEventList(selectedAPCeventIndex)

                Dim selectedAPCeventReached As Boolean = False  ' true if 'selected APCevent' is reached, sobsequent APC entrys are printed

                Dim aPCEventListBeforSelected As New ArrayList
                Dim aPCEventListAftereSelected As New ArrayList

                ' Skips DATfileSaved entries and entries whose EventKind is marked False in the
                ' checked table, then sorts the rest by position relative to the selected entry.
                ' Example: list [A, B, S, C] with S at index 2 gives before [A, B] and after [C].
                For Each APCeventEntry As APC_Entry In APCEventList
                    If (APCeventEntry.CurAPC_ID <> APC_Entry_ID.DATfileSaved) Then
                        If (Not (eventCheckedTable(APCeventEntry.EventKind) = False)) Then

                            ' IndexOf compares against the selected index, so the selected entry
                            ' itself goes into neither list and only flips the flag.
                            If (APCEventList.IndexOf(APCeventEntry) <> selectedAPCeventIndex) Then
                                If (selectedAPCeventReached = False) Then
                                    aPCEventListBeforSelected.Add(APCeventEntry)

                                Else
                                    aPCEventListAftereSelected.Add(APCeventEntry)
                                End If

                            Else
                                selectedAPCeventReached = True
                            End If
                        End If
                    End If

                Next


                Select Case m_APCeventCount
                    Case 0
                        maxAPCeventsToPrint = 24
                    Case 1
                        maxAPCeventsToPrint = 50
                    Case 2
                        maxAPCeventsToPrint = -1
                End Select


                Dim APCEventsBeforSelected_CheckeCount As New ArrayList
                Dim APCEventsAfterSelectedEvent_CheckeCount As New ArrayList

                ' Walks outward from the selected event, alternately taking the nearest remaining
                ' earlier event and the nearest remaining later one, until the cap is reached.
                ' Example: cap 24, 30 earlier and 5 later events: i = 0..4 adds pairs (10), then
                ' only earlier ones are left and i = 18 reaches 24, giving 19 earlier and 5 later
                ' events.
                If (maxAPCeventsToPrint <> -1) Then
                    Dim checkedEventCount As Object = 0
                    ' The inclusive upper bound is never what stops the loop early; the count
                    ' checks after each add end it as soon as the cap is hit, even between the
                    ' before and after halves of one step.
                    For i As Integer = 0 To maxAPCeventsToPrint
                        If (aPCEventListBeforSelected.Count - 1 >= i) Then
                            APCEventsBeforSelected_CheckeCount.Add(aPCEventListBeforSelected(aPCEventListBeforSelected.Count - 1 - i))
                            checkedEventCount += 1
                        End If
                        If (checkedEventCount >= maxAPCeventsToPrint) Then
                            Exit For
                        End If

                        If (aPCEventListAftereSelected.Count - 1 >= i) Then
                            APCEventsAfterSelectedEvent_CheckeCount.Add(aPCEventListAftereSelected(i))
                            checkedEventCount += 1
                        End If
                        If (checkedEventCount >= maxAPCeventsToPrint) Then
                            Exit For
                        End If
                    Next

                    ' Earlier events were collected nearest-first, so they are appended in reverse
                    ' to restore list order.
                    For i As Integer = APCEventsBeforSelected_CheckeCount.Count - 1 To 0 Step -1
                        printEventsBeforeSelectedEvent.add(APCEventsBeforSelected_CheckeCount(i))
                    Next

                    printEventsAfterSelectedEvent = APCEventsAfterSelectedEvent_CheckeCount

                Else
                    printEventsBeforeSelectedEvent = aPCEventListBeforSelected
                    printEventsAfterSelectedEvent = aPCEventListAftereSelected
                End If

            Catch ex As Exception
                ' The exception is logged and swallowed, so the ByRef outputs may be partly filled
                ' when the caller continues.
                log.ErrorFormat("error in method prepareAPCprintingData " & ex.ToString(), ex.StackTrace)
            End Try

        End Sub

        ''' <summary>
        ''' Prepares a Image for printing and draws it in the PrintPageEventArgs 
        ''' </summary>
        ''' <param name="e">is arguments of the Printing Event</param>
        ''' <param name="FrmStatisticChartKind">the kind of Diagram to print (in KindOfDocument Helper Object)</param>
        ''' <param name="YPosition">where the Printing Position is on the Page to print in</param>
        ''' <param name="IsNewDiagramOnOldPage">true if the Diagram is printed at the top of the Page</param>
        ''' <remarks>called by Printer.vb : printNextDiagram Method</remarks>
        Private Sub printDocumentStatisticDiagrams(ByVal e As PrintPageEventArgs, ByVal FrmStatisticChartKind As [Enum], ByVal YPosition As Single, ByVal IsNewDiagramOnOldPage As Boolean)
            Try
                log.DebugFormat(">begin print statistical Diagram ")
                ' Fetches the chart image for the requested kind from the statistic view; if it
                ' comes back Nothing, the area stays blank but the counter below is still updated.
                Dim ChartImage As Image = m_FormMain.m_statisticView.getChartsImage(FrmStatisticChartKind)

                'ReSizing of the Chart
                Dim FormHeight As Single = m_ContentFrame.Height / 2 - 20 - 10
                ' Each chart is half the content height minus 30 and starts 20 below YPosition, so
                ' two fit on one page. Example: content height 1000 gives 470; the top chart spans
                ' Top+20 to Top+490 and the lower one (YPosition Top+500) spans Top+520 to
                ' Top+990.
                Dim myRect As New RectangleF(CSng(m_ContentFrame.Left), YPosition + 20, CSng(m_ContentFrame.Width), FormHeight)

                ' draw Image
                If ChartImage IsNot Nothing Then
                    ' DrawImage scales the image to fill the rectangle, so the chart is stretched
                    ' to the frame width and the computed height.
                    e.Graphics.DrawImage(ChartImage, myRect)
                End If

                ' Only a chart placed at the top of the page lowers the shared
                ' m_additionalDocumentCnt.
                If (IsNewDiagramOnOldPage) Then
                    m_additionalDocumentCnt -= 1
                End If

            Catch ex As Exception
                log.Error("error while printing an Statistic Diagram in Method: printDocumentStatisticDiagrams ", ex)
            End Try
        End Sub

        ''' <summary>
        ''' it tries to find the next Diagram to print, if a Diagram can be found, it is printed by caling the Method:  printDocumentStatisticDiagrams
        ''' </summary>
        ''' <param name="e">PrintPageEventArgs contains data about the current printing process</param>
        ''' <param name="YPosition">the y-Position on the Page to print (is changing with each recursive call of the Method)</param>
        ''' <remarks>called by Printer.vb Method: printOutLogData1</remarks>
        Public Sub printNextDiagram(ByVal e As PrintPageEventArgs, ByVal YPosition As Single)
            Try

                Dim IsNewDiagramOnOldPage As Boolean
                ' A YPosition equal to the content frame top marks the upper half of a page; this
                ' flag both drives the counter in printDocumentStatisticDiagrams and triggers the
                ' second chart below.
                If (YPosition = m_ContentFrame.Top) Then
                    IsNewDiagramOnOldPage = True

                Else
                    IsNewDiagramOnOldPage = False
                End If

                ' The branches give a fixed priority order; each call prints only the first chart
                ' document still pending and removes it, so repeated calls work through the whole
                ' list. If none is pending, nothing is drawn.
                If (m_printSessionDocuments.Contains(Document.TempPressureDistribution)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.PressureDistribution, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.TempPressureDistribution)

                ElseIf (m_printSessionDocuments.Contains(Document.PressEffect)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.EffectOfTherapy, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.PressEffect)

                ElseIf (m_printSessionDocuments.Contains(Document.CentralApnoeOccurrence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.OccurrenceCentralApnoe, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.CentralApnoeOccurrence)

                ElseIf (m_printSessionDocuments.Contains(Document.ObstructiveApnoeOccurrence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.OccurrenceObstructiveApnoe, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.ObstructiveApnoeOccurrence)

                ElseIf (m_printSessionDocuments.Contains(Document.MergedApnoeOccurrence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.OccurrenceMergedApnoe, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.MergedApnoeOccurrence)

                ElseIf (m_printSessionDocuments.Contains(Document.HypopnoeOccurrence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.OccurrenceHypopnoe, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.HypopnoeOccurrence)

                ElseIf (m_printSessionDocuments.Contains(Document.ObstructiveHypopnoeOccurrence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.OccurrenceObstructiveHypopnoe, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.ObstructiveHypopnoeOccurrence)

                ElseIf (m_printSessionDocuments.Contains(Document.AirwayContractionOccurence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.OccurenceAirwayContraction, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.AirwayContractionOccurence)

                ElseIf (m_printSessionDocuments.Contains(Document.DurationOfSnoring)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.SnoringDuration, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.DurationOfSnoring)

                ElseIf (m_printSessionDocuments.Contains(Document.HyperventilationOccurence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.Hyperventilation, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.HyperventilationOccurence)

                ElseIf (m_printSessionDocuments.Contains(Document.AdjustmentphaseOccurence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.AdjustmentPhase, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.AdjustmentphaseOccurence)

                ElseIf (m_printSessionDocuments.Contains(Document.LeakageOccurence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.Leakage, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.LeakageOccurence)

                ElseIf (m_printSessionDocuments.Contains(Document.CommonArtefactOccurence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.CommonArtefact, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.CommonArtefactOccurence)

                ElseIf (m_printSessionDocuments.Contains(Document.MouthexpirationOccurence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.MouthExpiration, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.MouthexpirationOccurence)

                ElseIf (m_printSessionDocuments.Contains(Document.CPAPBasePressureOccurence)) Then
                    printDocumentStatisticDiagrams(e, gui.FrmTherapyStatistic.ChartKind.CPAPBasePressure, YPosition, IsNewDiagramOnOldPage)
                    m_printSessionDocuments.Remove(Document.CPAPBasePressureOccurence)

                End If

                ' The nested call gets the vertical midpoint, which differs from Top for a
                ' positive frame height, so it fills the lower half and does not recurse again.
                ' Example: Top 50, height 1000 gives 550.
                If (IsNewDiagramOnOldPage) Then 'if the Diagram was printed at the top of the Page, continue in the lower half

                    Dim nextYPosition As Single = m_ContentFrame.Top + (m_ContentFrame.Height / 2)

                    printNextDiagram(e, nextYPosition)

                End If

            Catch ex As Exception
                log.Error("error, while tried to print next Diagram in Method:  printNextDiagram", ex)
            End Try
        End Sub


        Private Sub printDocumentADUtest(ByVal e As PrintPageEventArgs)
            Try
                log.DebugFormat(">begin print ADUtest")

                ' Header title from the first ADU language string, offset 27 right and 2 down
                ' inside the frame.
                e.Graphics.DrawString(m_FormMain.ADULng(0), FontBig, Brushes.Black, m_ContentFrame.X + 27, m_ContentFrame.Y + 2)

                ' BlackPen is shared with the other drawing methods, so it is widened by one only
                ' for this header rule at Y+27 and then set back.
                BlackPen.Width = BlackPen.Width + 1
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, m_ContentFrame.Y + 27, m_ContentFrame.Right, m_ContentFrame.Y + 27)
                BlackPen.Width = BlackPen.Width - 1

                'End Print Common Parts

                Dim YPosLeftButtom As Single = m_ContentFrame.Y + 60

                ' Resource string 7 of the ADU language table, with "Max Drift:" as the fallback
                ' text.
                Dim indicationAmount As String = ResourceTools.getResourceString(m_FormMain.ADULng, 7, "Max Drift:")


                If m_ADUForm IsNot Nothing Then
                    ' Builds "label min/ max unit" from the ADU form's drift values and prints it
                    ' 60 below the frame top.
                    Dim APCText As String = indicationAmount & " " & m_ADUForm.ADUDriftValues.minDriftValue.ToString & "/ " & m_ADUForm.ADUDriftValues.maxDriftValue.ToString _
                     & " " & m_ADUForm.PressureUnitText

                    e.Graphics.DrawString(APCText, FontLittle, Brushes.Black, m_ContentFrame.X, YPosLeftButtom)
                End If

                YPosLeftButtom += 60

                ' The diagram height is 60% of the content width and the left inset is 30% of the
                ' frame's X offset. Example: X 100, width 700 gives inset 30, rectangle X 130,
                ' width 670 (right edge still at 800) and height 420.
                Dim DiagramHight As Integer = Convert.ToInt32(m_ContentFrame.Width * 0.6)
                Dim BeginInset As Integer = Convert.ToInt32(m_ContentFrame.X * 0.3)

                Dim ADUDiagramSize As Rectangle = New Rectangle(m_ContentFrame.X + BeginInset, CInt(YPosLeftButtom), m_ContentFrame.Width - BeginInset, DiagramHight)

                If m_ADUForm IsNot Nothing Then
                    ' The ADU form draws its own diagram into the given Graphics and rectangle;
                    ' True is passed for this printed output.
                    m_ADUForm.drawDiagram(e.Graphics, ADUDiagramSize, True)

                End If


                log.DebugFormat("<end print ADUtest ")

            Catch ex As Exception
                log.Error("error while print ADUtest ", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Draws four FlowLayoutPanels as columns: left labels at the frame X, left data right
        ''' after the left panel's width, right labels at the position chosen by
        ''' getTextBlockPositionRight, right data after the right panel's width. Each row's y is the
        ''' control's child index times 20 plus PaintHeight, so rows are spaced 20 apart whatever
        ''' the font.
        ''' </summary>
        Public Sub paintTextBlocks(ByVal e As PrintPageEventArgs, ByVal leftSide As FlowLayoutPanel, ByVal leftSideData As FlowLayoutPanel, ByVal rightSide As FlowLayoutPanel, ByVal rightsideData As FlowLayoutPanel, ByVal PaintHeight As Integer)
            'draws the textblocks inclusive its information on e.graphics
            Try

                Dim leftSideXPoint As Object

                leftSideXPoint = m_ContentFrame.X


                For Each textblock As Control In leftSide.Controls
                    'paint left table

                    e.Graphics.DrawString(textblock.Text, textblock.Font, Brushes.Black, CSng(leftSideXPoint), leftSide.Controls.GetChildIndex(textblock) * 20 + PaintHeight)

                Next

                leftSideXPoint += leftSide.Width

                For Each textblock As Control In leftSideData.Controls
                    'paint left data table

                    e.Graphics.DrawString(textblock.Text, textblock.Font, Brushes.Black, CSng(leftSideXPoint), leftSideData.Controls.GetChildIndex(textblock) * 20 + PaintHeight)
                Next

                ' Receives an absolute x (frame X plus both left widths), not a width, despite the
                ' parameter name.
                Dim rightSideXPoint As Object = getTextBlockPositionRight(leftSideXPoint + leftSideData.Width)

                For Each textblock As Control In rightSide.Controls
                    'paint right table 

                    e.Graphics.DrawString(textblock.Text, textblock.Font, Brushes.Black, CSng(rightSideXPoint), rightSide.Controls.GetChildIndex(textblock) * 20 + PaintHeight)
                Next

                rightSideXPoint += rightSide.Width

                For Each textblock As Control In rightsideData.Controls
                    e.Graphics.DrawString(textblock.Text, textblock.Font, Brushes.Black, CSng(rightSideXPoint), rightsideData.Controls.GetChildIndex(textblock) * 20 + PaintHeight)
                Next


            Catch ex As Exception
                log.Error("error in Method: paintTextBlocks  , in File PrinterModel.vb", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Draws a four-column table: each column is as wide as its panel but at least a quarter of
        ''' the content width, text is centred in its column, vertical lines mark the column edges
        ''' and horizontal lines follow the row heights of the leftSide labels. Every control must
        ''' be a Label; otherwise the cast throws, is logged, and the table stays half drawn.
        ''' </summary>
        Public Sub paintTableAndText(ByVal e As PrintPageEventArgs, ByVal leftSide As FlowLayoutPanel, ByVal leftSideData As FlowLayoutPanel, ByVal rightSide As FlowLayoutPanel, ByVal rightsideData As FlowLayoutPanel, ByVal TablePosY As Integer, ByVal isEvaluationTable As Boolean)

            Try

                Dim yDistanceTextBlockData As Single = 0

                Dim xTextPosition As Single

                Dim offsetText As Single
                ' Minimum column width. Example: content width 800 gives 200.
                Dim tableWidthMin As Single = Math.Round(m_ContentFrame.Width / 4)
                For Each item As Label In leftSide.Controls
                    If (leftSide.Width > tableWidthMin) Then
                        ' Centres the label in its column. Example: column width 200 and label
                        ' width 60 give an offset of 70.
                        offsetText = (leftSide.Width / 2) - (item.Width / 2)
                    Else
                        offsetText = (tableWidthMin / 2) - (item.Width / 2)
                    End If
                    e.Graphics.DrawString(item.Text, item.Font, Brushes.Black, m_ContentFrame.X + offsetText, yDistanceTextBlockData + TablePosY)
                    ' Rows stack by each label's own height, so the vertical extent of a column is
                    ' the sum of its label heights.
                    yDistanceTextBlockData += item.Height

                Next

                ' Left border, as tall as the left label column; every vertical line below gets
                ' the height of the column just drawn.
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.Left, TablePosY, m_ContentFrame.Left, yDistanceTextBlockData + TablePosY)

                'paint left table data

                yDistanceTextBlockData = 0
                ' Each column start is the previous column's end, using the same
                ' at-least-a-quarter width rule as for centring.
                If (leftSide.Width > tableWidthMin) Then
                    xTextPosition = m_ContentFrame.X + leftSide.Width 'end of first table
                Else
                    xTextPosition = m_ContentFrame.X + tableWidthMin 'end of first table
                End If

                For Each item As Label In leftSideData.Controls
                    If (leftSideData.Width > tableWidthMin) Then
                        offsetText = (leftSideData.Width / 2) - (item.Width / 2)
                    Else
                        offsetText = (tableWidthMin / 2) - (item.Width / 2)
                    End If
                    e.Graphics.DrawString(item.Text, item.Font, Brushes.Black, xTextPosition + offsetText, yDistanceTextBlockData + TablePosY)
                    yDistanceTextBlockData += item.Height
                Next

                e.Graphics.DrawLine(BlackPen, xTextPosition, TablePosY, xTextPosition, yDistanceTextBlockData + TablePosY)

                yDistanceTextBlockData = 0

                If (leftSideData.Width > tableWidthMin) Then
                    xTextPosition += leftSideData.Width
                Else
                    xTextPosition += tableWidthMin
                End If

                For Each item As Label In rightSide.Controls
                    If (rightSide.Width > tableWidthMin) Then
                        offsetText = (rightSide.Width / 2) - (item.Width / 2)
                    Else
                        offsetText = (tableWidthMin / 2) - (item.Width / 2)
                    End If
                    e.Graphics.DrawString(item.Text, item.Font, Brushes.Black, xTextPosition + offsetText, yDistanceTextBlockData + TablePosY)
                    yDistanceTextBlockData += item.Height
                Next

                e.Graphics.DrawLine(BlackPen, xTextPosition, TablePosY, xTextPosition, yDistanceTextBlockData + TablePosY)

                'first table end
                yDistanceTextBlockData = 0

                If (rightSide.Width > tableWidthMin) Then
                    xTextPosition += rightSide.Width
                Else
                    xTextPosition += tableWidthMin
                End If

                For Each item As Label In rightsideData.Controls
                    If (rightsideData.Width > tableWidthMin) Then
                        offsetText = (rightsideData.Width / 2) - (item.Width / 2)
                    Else
                        offsetText = (tableWidthMin / 2) - (item.Width / 2)
                    End If
                    e.Graphics.DrawString(item.Text, item.Font, Brushes.Black, xTextPosition + offsetText, yDistanceTextBlockData + TablePosY)
                    yDistanceTextBlockData += item.Height
                Next

                ' The right edge of the last column and the outer right border both use the height
                ' of the right data column.
                e.Graphics.DrawLine(BlackPen, xTextPosition, TablePosY, xTextPosition, yDistanceTextBlockData + TablePosY)

                If (rightsideData.Width > tableWidthMin) Then
                    xTextPosition += rightsideData.Width
                Else
                    xTextPosition += tableWidthMin
                End If

                e.Graphics.DrawLine(BlackPen, xTextPosition, TablePosY, xTextPosition, yDistanceTextBlockData + TablePosY)

                ' Top border across the full table width found above.
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.Left, TablePosY, xTextPosition, TablePosY)

                'draw horizontal Lines
                yDistanceTextBlockData = 0
                Dim horizontalLines As Single = 0
                ' One horizontal line at the bottom of each leftSide row. For an evaluation table
                ' only rows 1, 3, 5, and so on get a line, since the counter is checked for
                ' evenness before it is incremented.
                For Each item As Label In leftSide.Controls

                    yDistanceTextBlockData += item.Height
                    If (isEvaluationTable) Then
                        If horizontalLines Mod 2 = 0 Then
                            e.Graphics.DrawLine(BlackPen, m_ContentFrame.Left, yDistanceTextBlockData + TablePosY, xTextPosition, yDistanceTextBlockData + TablePosY)
                        End If
                    Else
                        e.Graphics.DrawLine(BlackPen, m_ContentFrame.Left, yDistanceTextBlockData + TablePosY, xTextPosition, yDistanceTextBlockData + TablePosY)
                    End If
                    horizontalLines += 1

                Next

            Catch ex As Exception
                log.Error("error in Method: paintTableAndText  , in File PrinterModel.vb  ", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Makes the panel auto-size to its content and stack controls top-down on white, adds it
        ''' to a new Panel as its parent, and returns the same instance it was given.
        ''' </summary>
        Private Function initializeFlowLayoutPanel(ByVal layoutpanel As System.Windows.Forms.FlowLayoutPanel) As FlowLayoutPanel
            'initializes the layoutpanel
            layoutpanel.AutoSize = True
            layoutpanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            layoutpanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
            layoutpanel.BackColor = Color.White

            Dim tempPanel As New Panel
            tempPanel.Controls.Add(layoutpanel)

            Return layoutpanel
        End Function

        ''' <summary>
        ''' Returns an auto-sized label in the generic sans-serif font at the given size, parented
        ''' to a new Panel; if any step throws, the blank label created before the Try is returned
        ''' instead.
        ''' </summary>
        Private Function createIndicationLabel(ByVal text As String, ByVal FontSize As Single) As System.Windows.Forms.Label
            'creates a TextBox with the specified properties
            Dim label As New System.Windows.Forms.Label
            Try


                Dim panel As New System.Windows.Forms.Panel
                Dim tempLabel As New System.Windows.Forms.Label

                tempLabel.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, FontSize, System.Drawing.FontStyle.Regular)
                panel.Controls.Add(tempLabel)
                tempLabel.AutoSize = True
                tempLabel.Text = text

                label = tempLabel

            Catch ex As Exception
                log.ErrorFormat("Error in Method: createNewIndicatinLabel , " & ex.ToString(), "PrinterModel.vb")

            End Try

            Return label

        End Function

        ''' <summary>
        ''' Places the right text block at the content frame's middle unless the left blocks reach
        ''' past it, in which case 20 units after them. Example: middle 400 and 350 give 400; 420
        ''' gives 440.
        ''' </summary>
        Private Function getTextBlockPositionRight(ByVal leftBlocksWidth As Integer) As Single
            If (leftBlocksWidth + 20 > ContentFrameMiddleX) Then
                Return leftBlocksWidth + 20
            Else
                Return ContentFrameMiddleX
            End If

        End Function

    End Class

End Class
