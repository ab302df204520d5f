' Renders the therapy calendar section of a printed page and fills the pulse and oxygen statistics
' panels. printDocumentTherapiecalendar draws the page header and, for devices with recorded
' therapy data, a pressure scale, then hands the remaining area to getDataAndpaintTherapyCalendar.
' That method fills column panels with rows from the calendar view's list, starting at
' m_ThrapyRowCnt, until the area is full. For each row, calcPressureDistriOfThisDay builds that
' day's pressure bars. The fields m_ThrapyRowCnt, m_additionalDocumentCnt and
' m_printAdditionalTherapycalendarPage persist between page callbacks, so a calendar longer than
' one page continues on the next page.
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports System.Collections.Generic
Imports System.Linq
Imports ObdeRa.Tools
Imports ObdeRa.common
Imports ObdeRa.gui

Imports log4net
Imports System.Drawing

Partial Public Class Printer
    Partial Public Class Printsession

        ''' <summary>
        ''' When True every calendar entry is printed; when False only TherapyDays marked Selected
        ''' are printed, so ComplianceDays are then skipped entirely.
        ''' </summary>
        Dim m_printAllTherapyDays As Boolean
        ''' <summary>
        ''' Index into TherapyCalendarList where the next page's calendar loop starts; each call of
        ''' getDataAndpaintTherapyCalendar overwrites it with the index reached.
        ''' </summary>
        Dim m_ThrapyRowCnt As Integer
        ''' <summary>
        ''' Counter of documents still pending: raised by one when the calendar overflows the page,
        ''' lowered by one when the therapy protocol fits below the calendar on the same page.
        ''' </summary>
        Dim m_additionalDocumentCnt As Integer

        ''' <summary>
        ''' Fills four parallel panels with two rows per measure, a value row of size 7 and a
        ''' smaller row of size 5, so all four columns stay aligned. The left column holds the
        ''' heading, the next holds the average plus a blank, and the right columns hold minimum and
        ''' maximum with their dates. Missing Hashtable keys yield Nothing.
        ''' </summary>
        Private Sub paintPulseOxigeneData(ByVal leftSide As FlowLayoutPanel, ByVal leftSideData As FlowLayoutPanel, ByVal rightSide As FlowLayoutPanel, ByVal rightsideData As FlowLayoutPanel, ByVal statisticData As Hashtable)

            ' The blank label of size 5 keeps this column the same height as the date rows in the
            ' two right-hand columns.
            leftSide.Controls.Add(createIndicationLabel(m_FormMain.DataLng(33), 7))
            leftSide.Controls.Add(createIndicationLabel(" ", 5))
            Dim oxigeneAverage As String = statisticData.Item(StatisticEntries.OxigeneAverage)
            Dim oxigeneMinimum As String
            Dim oxigeneMinimumDate As String
            Dim oxigeneMaximum As String
            Dim oxigeneMaximumDate As String
            oxigeneMinimum = statisticData.Item(StatisticEntries.OxigeneMinimum)
            oxigeneMinimumDate = statisticData.Item(StatisticEntries.OxigeneMinimumDate)
            oxigeneMaximum = statisticData.Item(StatisticEntries.OxigeneMaximum)
            oxigeneMaximumDate = statisticData.Item(StatisticEntries.OxigeneMaximumDate)
            leftSideData.Controls.Add(createIndicationLabel(oxigeneAverage, 7))
            leftSideData.Controls.Add(createIndicationLabel(" ", 5))
            rightSide.Controls.Add(createIndicationLabel(oxigeneMinimum, 7))
            rightSide.Controls.Add(createIndicationLabel(oxigeneMinimumDate, 5))
            rightsideData.Controls.Add(createIndicationLabel(oxigeneMaximum, 7))
            rightsideData.Controls.Add(createIndicationLabel(oxigeneMaximumDate, 5))

            ' The pulse block repeats the oxygen layout exactly. Both blocks must add the same
            ' number of labels to each panel, or the rows drift out of line.
            leftSide.Controls.Add(createIndicationLabel(m_FormMain.DataLng(34), 7))
            leftSide.Controls.Add(createIndicationLabel(" ", 5))
            Dim pulseAverage As String = statisticData.Item(StatisticEntries.PulseAverage)
            Dim pulseMinimum As String
            Dim pulseMinimumDate As String
            Dim pulseMaximum As String
            Dim pulseMaximumDate As String
            pulseMinimum = statisticData.Item(StatisticEntries.PulseMinimum)
            pulseMinimumDate = statisticData.Item(StatisticEntries.PulseMinimumDate)
            pulseMaximum = statisticData.Item(StatisticEntries.PulseMaximum)
            pulseMaximumDate = statisticData.Item(StatisticEntries.PulseMaximumDate)
            leftSideData.Controls.Add(createIndicationLabel(pulseAverage, 7))
            leftSideData.Controls.Add(createIndicationLabel(" ", 5))
            rightSide.Controls.Add(createIndicationLabel(pulseMinimum, 7))
            rightSide.Controls.Add(createIndicationLabel(pulseMinimumDate, 5))
            rightsideData.Controls.Add(createIndicationLabel(pulseMaximum, 7))
            rightsideData.Controls.Add(createIndicationLabel(pulseMaximumDate, 5))

        End Sub

        ''' <summary>
        ''' Entry point for a therapy calendar page. All drawing is offset from m_ContentFrame.
        ''' Exceptions are logged and swallowed, so the page is still emitted, possibly incomplete.
        ''' </summary>
        Private Sub printDocumentTherapiecalendar(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Try
                log.DebugFormat(">begin print Therapycalendar")
                Dim y As Single = m_ContentFrame.Y + 15
                ' Draws a 25×25 icon with the title 27 units to its right; the underline sits at y
                ' + 27, just below the icon.
                e.Graphics.DrawImage(getImage(ImageCollection.PicTherpay), CSng(m_ContentFrame.X), y, 25, 25)
                e.Graphics.DrawString(m_FormMain.MnuLng(15), FontBig, Brushes.Black, CSng(m_ContentFrame.X + 27), CSng(y + 2))
                ' BlackPen is shared with other drawing code, so its width is widened only for
                ' this underline and restored right after.
                BlackPen.Width += 1
                e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), y + 27, CSng(m_ContentFrame.Right), CSng(y + 27))
                BlackPen.Width -= 1
                ' Resets y to a fixed offset of 60 below the frame top instead of continuing from
                ' the header line.
                y = m_ContentFrame.Y + 60

                ' The pressure scale section is drawn only for devices that record therapy data,
                ' or whose data source is PDB or SD_Device; otherwise the calendar heading moves
                ' up by 95 units.
                If DeviceModel.getInstance.CurrentDevice.CanTherapyDataRecording Or DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.PDB Or DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
                    e.Graphics.DrawString(m_FormMain.PrintLng(23), FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), y)
                    ' The start Y (frame Y + 83) equals y + 23 because y was just set to frame Y +
                    ' 60, so the line is horizontal.
                    e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), CSng(m_ContentFrame.Y + 83), CSng(m_ContentFrame.Right), y + 23)
                    y = y + 35
                    ''''' druckverlauf
                    Dim pressureScalaPanel As Panel = New Panel
                    ' The panel is never shown. It only gives paintPressureScala a size of the
                    ' full content width by 40 high, while the drawing goes to the print Graphics
                    ' at the given point.
                    pressureScalaPanel.Size = New Size(m_ContentFrame.Width, 40)
                    m_FormMain.m_therapyCalendarView.paintPressureScala(e.Graphics, pressureScalaPanel, New PointF(CSng(m_ContentFrame.X), y))
                    y = y + 60
                    '''''' ende
                End If
                e.Graphics.DrawString(m_FormMain.PrintLng(7), FontMiddle, Brushes.Black, CSng(m_ContentFrame.X), y)
                e.Graphics.DrawLine(BlackPen, CSng(m_ContentFrame.X), y + 23, CSng(m_ContentFrame.Right), y + 23)
                y = y + 35
                ' The calendar gets everything from the current y to the bottom of the frame.
                ' Example: frame Y = 100 and Height = 900 without the pressure section gives y =
                ' 195, so the height is 900 − 95 = 805; with the section y = 290 and the height is
                ' 710.
                Dim maxCalendarRegion As New Rectangle(m_ContentFrame.X, y, m_ContentFrame.Width, m_ContentFrame.Height - (y - m_ContentFrame.Y))

                getDataAndpaintTherapyCalendar(e, maxCalendarRegion)

                log.DebugFormat("<end printing Part of Therapycalendar ")
            Catch ex As Exception
                log.Error("error while print Therapycalendar ", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the calendar columns from TherapyCalendarList, starting at m_ThrapyRowCnt and
        ''' stopping at the first row that would overflow maxCalendarRegion. It then paints them
        ''' and, if space remains and no overflow occurred, prints the therapy protocol underneath.
        ''' </summary>
        Private Sub getDataAndpaintTherapyCalendar(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal maxCalendarRegion As Rectangle)
            Try
                ' EDS devices get two extra columns, AHI/AI and leakage. Without a current device
                ' both columns are left out.
                Dim isEDStherapyDevice As Boolean = False
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    If DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS Or DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS Then
                        isEDStherapyDevice = True
                    End If
                End If
                Dim dateColumn As New FlowLayoutPanel 'date
                Dim therapieTimeAndPressureRangeColumn As New FlowLayoutPanel
                Dim apneaHypopnea As New FlowLayoutPanel 'apneaHypopnea 
                Dim leackage As New FlowLayoutPanel 'leackage

                Dim curComplianceDay As ComplianceDay = Nothing
                Dim curTherapyDay As TherapyDay = Nothing
                Dim currentDate As DateTime
                Dim dayText = ""
                Dim usageText = ""

                ' Reset to "---" for every row, so days without a matching EDS entry show dashes.
                Dim apneaHypopneaStr As String = "---"
                Dim leackageStr As String = "---"
                Dim i As Integer
                Dim j As Integer = m_ThrapyRowCnt
                ' One entry per printed row, in the same order as the rows in the column panels;
                ' paintTherapyCalendar receives it with the columns.
                Dim pressureDistribution As New ArrayList

                dateColumn = initializeFlowLayoutPanel(dateColumn)
                therapieTimeAndPressureRangeColumn = initializeFlowLayoutPanel(therapieTimeAndPressureRangeColumn)
                ' Header labels use size 10, as do the data rows. The overflow check below
                ' measures dateColumn, which includes this header.
                dateColumn.Controls.Add(createIndicationLabel(m_FormMain.NightLng(2), 10))
                therapieTimeAndPressureRangeColumn.Controls.Add(createIndicationLabel(m_FormMain.NightLng(3), 10))
                If (isEDStherapyDevice = True) Then
                    apneaHypopnea = initializeFlowLayoutPanel(apneaHypopnea)
                    leackage = initializeFlowLayoutPanel(leackage)

                    ' The AHI title is the default, and also what is used when CurrentDevice is
                    ' Nothing.
                    Dim apneaHypopneaTit As String = ResourceTools.getResourceString(PRFrmMain.StatLng, 17, "AHI")
                    If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                        Select Case DeviceModel.getInstance.CurrentDevice.ID
                            ' Every listed device ID keeps the AHI title. Any other device gets
                            ' AHI only when IFlex is not −1, and the AI title from NightLng
                            ' otherwise.
                            Case AcceptedDevices.CARATETIAUTO.ID,
                                 AcceptedDevices.ICARATETIAUTO.ID,
                                 AcceptedDevices.TREND2AUTO.ID,
                                 AcceptedDevices.VECTORETAUTO.ID,
                                 AcceptedDevices.VECTORETIAUTO.ID,
                                 AcceptedDevices.VIVA4AUTO.ID,
                                 AcceptedDevices.POINT2AUTOCPAP.ID,
                                 AcceptedDevices.CARAAUTOCPAP.ID,
                                 AcceptedDevices.POINT2CPAP.ID,
                                 AcceptedDevices.CARACPAP.ID,
                                 AcceptedDevices.PRUEFENPOINT2.ID,
                                 AcceptedDevices.ATMOVITALAUTOCPAP.ID,
                                 AcceptedDevices.ATMOVITALCPAP.ID,
                                 AcceptedDevices.ATMOIVORYAUTO.ID,
                                 AcceptedDevices.POINT2ST20.ID,
                                 AcceptedDevices.ATMOVITALST20.ID,
                                 AcceptedDevices.ATMOVITALST25.ID,
                                 AcceptedDevices.POINT2S20.ID,
                                 AcceptedDevices.POINT2ST25.ID,
                                 AcceptedDevices.ATMOVITALS20.ID
                                apneaHypopneaTit = ResourceTools.getResourceString(PRFrmMain.StatLng, 17, "AHI")
                            Case Else
                                If Deklarationen.ParaNames.IFlex <> -1 Then
                                    apneaHypopneaTit = ResourceTools.getResourceString(PRFrmMain.StatLng, 17, "AHI")
                                Else
                                    apneaHypopneaTit = ResourceTools.getResourceString(PRFrmMain.NightLng, 23, "AI")
                                End If
                        End Select
                    End If
                    apneaHypopnea.Controls.Add(createIndicationLabel(apneaHypopneaTit, 10))
                    leackage.Controls.Add(createIndicationLabel(ResourceTools.getResourceString(PRFrmMain.DataLng, 25, "Leakage"), 10))
                End If

                ''''' NEU
                m_printAdditionalTherapycalendarPage = False
                ' Rows are consumed from where the previous page stopped. If m_ThrapyRowCnt is
                ' already at the list count, the loop does not run and only the header row is
                ' painted.
                For i = m_ThrapyRowCnt To m_FormMain.m_therapyCalendarView.TherapyCalendarList.Count - 1
                    Dim o As Object = m_FormMain.m_therapyCalendarView.TherapyCalendarList(i)
                    ' The list mixes TherapyDay and ComplianceDay objects; the variable for the
                    ' other type is cleared so later code can tell which kind the row is.
                    If TypeOf o Is TherapyDay Then
                        curTherapyDay = CType(o, TherapyDay)
                        curComplianceDay = Nothing
                        currentDate = curTherapyDay.Start
                        dayText = curTherapyDay.Start.ToString("dd.MM.yyyy")
                        ' Durations under a day are formatted by adding them to DateTime.MinValue.
                        ' For example, 7 h 35 min gives "07:35 h". A full day or more is capped at
                        ' "24:00 h", because HH:mm would wrap around.
                        If curTherapyDay.Duration.Days < 1 Then
                            Dim durationDate As DateTime = DateTime.MinValue
                            durationDate = durationDate.Add(curTherapyDay.Duration)
                            usageText = durationDate.ToString("HH:mm") + " h"
                        Else
                            usageText = "24:00 h"
                        End If
                    ElseIf TypeOf o Is ComplianceDay Then
                        curComplianceDay = CType(o, ComplianceDay)
                        curTherapyDay = Nothing
                        currentDate = curComplianceDay.Start
                        dayText = curComplianceDay.Start.ToString("dd.MM.yyyy")
                        If curComplianceDay.Duration.Days < 1 Then
                            Dim durationDate As DateTime = DateTime.MinValue
                            durationDate = durationDate.Add(curComplianceDay.Duration)
                            usageText = durationDate.ToString("HH:mm") + " h"
                        Else
                            usageText = "24:00 h"
                        End If
                    End If

                    If (isEDStherapyDevice = True) Then
                        apneaHypopneaStr = "---"
                        leackageStr = "---"
                        ' Linear search over the EDS days; the first entry whose start falls on
                        ' the same calendar date supplies both values.
                        Dim edsList As IList = m_FormMain.m_therapyCalendarView.getEDSDaysList()
                        For Each edsentry As EDS_Entry In edsList
                            If (edsentry.StartDate.Date.Equals(currentDate.Date) = True) Then
                                apneaHypopneaStr = edsentry.ApnoeHypopnoeIndexString
                                leackageStr = edsentry.LeckageInPercentString
                                Exit For
                            End If
                        Next
                    End If

                    ' Each date cell is its own left-to-right panel, so the selection icon sits
                    ' beside the date text inside the vertical date column.
                    Dim dayColumn As New FlowLayoutPanel
                    dayColumn = initializeFlowLayoutPanel(dayColumn)
                    dayColumn.FlowDirection = FlowDirection.LeftToRight
                    dayColumn.Controls.Add(createIndicationLabel(dayText, 9))
                    ' selectedImage
                    If curTherapyDay IsNot Nothing Then
                        ' show selected state
                        If curTherapyDay.Selected Then
                            ' The 11×12 icon shows the day's selection state. Compliance days get
                            ' no icon.
                            Dim pictureboxSelected As New PictureBox
                            pictureboxSelected.Size = New Size(11, 12)
                            pictureboxSelected.Image = getImage(ImageCollection.ImageSelect)
                            dayColumn.Controls.Add(pictureboxSelected)
                        Else
                            Dim pictureboxNOT_Selected As New PictureBox
                            pictureboxNOT_Selected.Size = New Size(11, 12)
                            pictureboxNOT_Selected.Image = getImage(ImageCollection.ImageNotSelect)
                            dayColumn.Controls.Add(pictureboxNOT_Selected)
                        End If
                    End If
                    Dim curTherapyDayIsSelect As Boolean = False
                    If curTherapyDay IsNot Nothing Then
                        If curTherapyDay.Selected Then
                            curTherapyDayIsSelect = True
                        End If
                    End If

                    ' The row is added to all columns first and tested afterwards; a row that does
                    ' not fit is taken off again below.
                    If (m_printAllTherapyDays = True Or curTherapyDayIsSelect = True) Then
                        therapieTimeAndPressureRangeColumn.Controls.Add(createIndicationLabel(usageText, 10))
                        dateColumn.Controls.Add(dayColumn)
                        If isEDStherapyDevice = True Then
                            apneaHypopnea.Controls.Add(createIndicationLabel(apneaHypopneaStr, 10))
                            leackage.Controls.Add(createIndicationLabel(leackageStr, 10))
                        End If

                        ' The date column's height after adding this row is compared with the
                        ' region minus a 70-unit reserve. When it no longer fits, the page is
                        ' marked as needing a continuation.
                        If ((maxCalendarRegion.Height - 70) < dateColumn.Height) Then
                            m_printAdditionalTherapycalendarPage = True
                            m_additionalDocumentCnt = m_additionalDocumentCnt + 1

                            ' Removes the just-added row from every column so the columns keep
                            ' equal row counts. The row is not lost: m_ThrapyRowCnt is set to this
                            ' index, so the next page starts with it.
                            dateColumn.Controls.RemoveAt(dateColumn.Controls.Count - 1)
                            therapieTimeAndPressureRangeColumn.Controls.RemoveAt(therapieTimeAndPressureRangeColumn.Controls.Count - 1)
                            If isEDStherapyDevice = True Then
                                apneaHypopnea.Controls.RemoveAt(apneaHypopnea.Controls.Count - 1)
                                leackage.Controls.RemoveAt(leackage.Controls.Count - 1)
                            End If
                            Exit For
                        End If

                        ' Only rows that stay on the page get a distribution entry, which keeps
                        ' pressureDistribution aligned with the column rows.
                        pressureDistribution.Add(calcPressureDistriOfThisDay(curTherapyDay, curComplianceDay))
                        j = j + 1
                    End If
                Next
                ' After the loop i is the list index of the day that did not fit, or the list
                ' count when all days were passed, and the next call starts its loop at this value.
                m_ThrapyRowCnt = i

                ' paintTherapyCalendar returns the y below the painted calendar; the 30-unit gap
                ' is added before any following document.
                Dim y As Single = paintTherapyCalendar(e, maxCalendarRegion, dateColumn, therapieTimeAndPressureRangeColumn, pressureDistribution, apneaHypopnea, leackage)
                y = y + 30

                ' The protocol is placed on this page only if the calendar ended here and more
                ' than 70 units remain after a further 30-unit margin. Example: Bottom 1000 and y
                ' 900 gives 1000 − 900 − 30 = 70, which is not enough.
                If m_printAdditionalTherapycalendarPage = False And ((m_ContentFrame.Bottom - y) - 30) > 70 Then 'min. 2 calendar row
                    If m_printSessionDocuments.Contains(Document.TherapieProtocol) Then
                        printDocumentTherapieProtocol(e, y)
                        ' Removing the protocol from the session list and lowering the pending
                        ' count stops it from being printed again on its own page.
                        m_printSessionDocuments.Remove(Document.TherapieProtocol)
                        m_additionalDocumentCnt = m_additionalDocumentCnt - 1
                    End If
                End If
            Catch ex As Exception
                log.Error("error while print Therapycalendar in Method getDataAndpaintTherapyCalendar", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Turns one day into a list of bars for the calendar. For a TherapyDay, each therapy's
        ''' pressure readings are merged into segments of roughly three minutes. For a
        ''' ComplianceDay, each usage interval becomes a bar in percent of a day. If both arguments
        ''' are Nothing the list is empty; after a logged exception the function returns Nothing.
        ''' </summary>
        Private Function calcPressureDistriOfThisDay(ByVal curTheraDay As TherapyDay, ByVal curCompDay As ComplianceDay) As ArrayList
            Try
                Dim pressureDistribution As New ArrayList
                ' Buffer of consecutive readings not yet emitted, plus the highest reading in it
                ' (mostPressureUsed), both reset after each emitted segment.
                Dim pressureLastBefor As New ArrayList
                Dim mostPressureUsed As Integer = 0
                If Not curTheraDay Is Nothing Then
                    ' The buffer is flushed at the end of each therapy, so no segment spans two
                    ' therapies.
                    For Each curTherapy As Therapy In curTheraDay.Therapies

                        For Each ent As TherapyDataEntry In curTherapy.PressureList
                            pressureLastBefor.Add(ent)
                            If mostPressureUsed < ent.Data Then
                                mostPressureUsed = ent.Data
                            End If
                            Dim firstOfSameValue As TherapyDataEntry = pressureLastBefor.Item(0)
                            Dim lastOfSameValue As TherapyDataEntry = pressureLastBefor.Item(pressureLastBefor.Count - 1)
                            ' Span from the first buffered start to the last buffered end.
                            ' Readings keep accumulating until this span reaches 180 seconds.
                            Dim therapyLengthofOnePressure As Double = lastOfSameValue.EndTime.Subtract(firstOfSameValue.StartTime).TotalSeconds
                            If therapyLengthofOnePressure >= 180 Then
                                Dim pressureValueSum As Integer = 0
                                ' RCI bilevel devices show the buffer's peak pressure; others show
                                ' the mean. The mean is stored in an Integer, so it is rounded.
                                ' Example: 8 and 9 give 8.5, which rounds to even, 8.
                                If (DeviceModel.getInstance.CurrentDevice.IsRCI_BILEVEL) Then
                                    pressureValueSum = mostPressureUsed
                                Else
                                    For Each pressureLastEntry As TherapyDataEntry In pressureLastBefor
                                        pressureValueSum = pressureValueSum + pressureLastEntry.Data
                                    Next
                                    pressureValueSum = pressureValueSum / pressureLastBefor.Count
                                End If
                                ' The emitted segment always starts at the first buffered start
                                ' and lasts exactly 3 minutes, whatever the actual span was.
                                Dim newEntry As TherapyDataEntry = New TherapyDataEntry(firstOfSameValue.StartTime,
                                                      EventType.PRESSURE, pressureValueSum)
                                newEntry.EndTime = newEntry.StartTime.AddMinutes(3)
                                generateNewPressurePaintEntry(newEntry, curTheraDay, pressureDistribution)
                                'restArbeitsarray
                                pressureLastBefor.Clear()

                                'ausgabe
                                mostPressureUsed = 0

                                'neuer Eintrag, wenn der alte Druck gleich bleibt und die neue Laufzeit länger als 3 min
                                If newEntry.EndTime.Ticks < lastOfSameValue.EndTime.Ticks Then
                                    ' Any time past those 3 minutes becomes a new segment carrying
                                    ' the last reading's value. Example: readings of 8 for 0–1 min
                                    ' and 9 for 1–5 min emit 0–3 min at 8, then the 3–5 min
                                    ' remainder at 9 is only 120 s, so it goes back into the
                                    ' buffer.
                                    Dim cntNewEntry As TherapyDataEntry = New TherapyDataEntry(newEntry.EndTime, EventType.PRESSURE, lastOfSameValue.Data)
                                    cntNewEntry.EndTime = lastOfSameValue.EndTime
                                    Dim newThyerapyDuration = cntNewEntry.EndTime.Subtract(cntNewEntry.StartTime).TotalSeconds
                                    ' A remainder of 3 minutes or more is emitted at its full
                                    ' length; a shorter one seeds the buffer, and its value
                                    ' becomes the new peak.
                                    If newThyerapyDuration >= 180 Then
                                        generateNewPressurePaintEntry(cntNewEntry, curTheraDay, pressureDistribution)
                                    Else
                                        pressureLastBefor.Add(cntNewEntry)
                                        mostPressureUsed = cntNewEntry.Data
                                    End If
                                End If
                            End If

                        Next
                        ' The tail left at the end of a therapy is emitted with its real end time,
                        ' so it can be shorter than 3 minutes.
                        If pressureLastBefor.Count > 0 Then
                            Dim firstOfSameValue As TherapyDataEntry = pressureLastBefor.Item(0)
                            Dim lastOfSameValue As TherapyDataEntry = pressureLastBefor.Item(pressureLastBefor.Count - 1)

                            Dim pressureValueSum As Integer = 0
                            If (DeviceModel.getInstance.CurrentDevice.IsRCI_BILEVEL) Then
                                pressureValueSum = mostPressureUsed
                            Else
                                For Each pressureLastEntry As TherapyDataEntry In pressureLastBefor
                                    pressureValueSum = pressureValueSum + pressureLastEntry.Data
                                Next
                                pressureValueSum = pressureValueSum / pressureLastBefor.Count
                            End If
                            Dim newEntry As TherapyDataEntry = New TherapyDataEntry(firstOfSameValue.StartTime,
                                                  EventType.PRESSURE, pressureValueSum)
                            newEntry.EndTime = lastOfSameValue.EndTime
                            generateNewPressurePaintEntry(newEntry, curTheraDay, pressureDistribution)
                        End If
                        'restArbeitsarray
                        pressureLastBefor.Clear()
                        'ausgabe
                        mostPressureUsed = 0

                    Next
                ElseIf Not curCompDay Is Nothing Then
                    ' Compliance days carry only on/off intervals, so each interval becomes one
                    ' bar in the device-usage colour without pressure values.
                    For Each complianceEntry As Compliance In curCompDay.Therapies
                        Dim newPressureEntry As New PressureEntry
                        ' Start and end are percentages of 24 hours measured from the day's start.
                        ' Example: a day starting at 12:00 with usage 18:00–02:00 gives 25 and
                        ' about 58.33.
                        newPressureEntry.Start = (complianceEntry.StartTime.Subtract(curCompDay.Start).TotalSeconds * 100) / (TimeSpan.FromDays(1).TotalSeconds)
                        newPressureEntry.Ende = (complianceEntry.EndTime.Subtract(curCompDay.Start).TotalSeconds * 100) / (TimeSpan.FromDays(1).TotalSeconds)
                        newPressureEntry.sbrush = New SolidBrush(ColorTranslator.FromOle(Deklarationen.COLOR_DEVICEUSAGE))
                        pressureDistribution.Add(newPressureEntry)
                    Next
                End If
                Return pressureDistribution
            Catch ex As Exception
                log.Error("error while calculating PressureDistribution in Method calcPressureDistriOfThisDay", ex)
            End Try
        End Function

    End Class
End Class
