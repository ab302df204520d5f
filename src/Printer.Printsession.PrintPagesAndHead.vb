Imports log4net
Imports ObdeRa.common
Imports ObdeRa.therapy
Imports ObdeRa.gui
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports System.IO
Imports System.Windows.Forms
Imports System.Globalization.DateTimeFormatInfo
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Color

Partial Public Class Printer

    Partial Public Class Printsession

#Region "Member"

        ' Printing
        ''' <summary>
        ''' Replaced by a copy of the selection in the constructor.
        ''' </summary>
        Private m_printSessionDocuments As ArrayList = New ArrayList ' stores which docs have been printed

        ''' <summary>
        ''' Set while a document still has a continuation page; the PrintPage handler checks these
        ''' before taking the next document.
        ''' </summary>
        Private m_printAdditionalTherapycalendarPage As Boolean = False ' true if there is still one therapycalendar page left
        Private m_printAdditionalTherapyProtocolPage As Boolean = False ' true if there is still one therapy protocol page left
        Private m_printAdditionalEvaluationPage As Boolean = False ' true if there is still one evaluation page left
        Private m_printAdditionalAPCPage As Boolean = False ' true if there is still one alert and event page left

        Private BlackPen As New Drawing.Pen(Drawing.Color.Black)
        Private FontBig = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 16, FontStyle.Regular)
        Private FontMiddle = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 14, FontStyle.Regular)
        Private FontLittle = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 9, FontStyle.Regular)
        Private FontMicro = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 5, FontStyle.Regular)

#End Region

#Region "Constructor - Hnadels the basic prepering "
        ' Description: Handels the basic prepering of the Data and starts the printing process
        Public Sub New(ByVal curSelection As ArrayList, ByVal theImageCollection As Panel, ByVal thePrintDialog As PrintDialog, _
                       ByVal printAllTherapyDays As Boolean, ByVal curMainFrm As FrmMain, ByVal curADUFrm As FrmADU, ByVal cntOfAPCEvents As Integer)

            'assigning all local variables
            m_PrintDialog = thePrintDialog
            m_DocumentSelection = curSelection
            ' The session list is a copy because printed entries are removed from it page by page,
            ' while m_DocumentSelection must keep its full count for the page-count check in the
            ' PrintPage handler. Without the copy, printing would stop early.
            m_printSessionDocuments = DirectCast(m_DocumentSelection.Clone, ArrayList)
            m_ImageCollection = theImageCollection
            m_printAllTherapyDays = printAllTherapyDays
            m_PrintDoc = New System.Drawing.Printing.PrintDocument()
            m_FormMain = curMainFrm
            m_ADUForm = curADUFrm
            m_APCeventCount = cntOfAPCEvents

            'Get all the neccessary Data of the patient and print
            m_FormMain.PrepareTherapieInfoData()
            'Überprüfen ob 7 Seiten gedruckt werden, wenn das statistische Arbeitsblatt ausgedruckt werden will
            If m_printSessionDocuments.Contains(Document.Evaluation) Then
                ' Evaluation pages need the statistical data; if the user cancels because too many
                ' days are selected, nothing is printed.
                If prepareStatisticPrintingData() Then
                    printDocuments()
                Else
                    Printer.log.InfoFormat("Das Ausdrucken wurde vom Nutzer abgebrochen, weil zu viele Therapien ausgewählt waren und er die Auswahl eventuell noch einmal korrigieren möchte.")
                End If
            Else
                printDocuments()
            End If
        End Sub

#End Region

#Region "Prepare Statistic Printing"

        ' Überprüfen ob 7 Seiten gedruckt werden, wenn das statistische Arbeitsblatt ausgedruckt werden will
        Private Function prepareStatisticPrintingData() As Boolean
            ' On cancel, the main form switches to the therapy calendar so the user can change the
            ' day selection before printing again.
            If m_FormMain.CancelIfToMuchDaysSelected Then
                m_FormMain.ChangeFrameSelectionByEnum(MainViews.TherapyCalendar)
                Return False
            Else
                m_FormMain.PrepareStatisticalData()
            End If

            Return True
        End Function

#End Region


#Region "Printing"

        Private Sub printDocuments()
            'Printing
            Try
                ' The printer must be assigned before doPageSettings, which reads the paper sizes
                ' this printer offers.
                m_PrintDoc.PrinterSettings = m_PrintDialog.PrinterSettings
                doPageSettings()
                m_PrintDoc.Print()
            Catch ex As Exception
                ' Any failure while setting up or printing is shown and logged here, so the
                ' constructor does not throw.
                MsgBox(m_FormMain.PrintLng(14), , ProgName)
                Printer.log.ErrorFormat("Error in Method: printDocuments , " & ex.ToString, "PrinterModel.vb")
            End Try

        End Sub

        Private Sub doPageSettings()
            For Each ps As Printing.PaperSize In m_PrintDoc.PrinterSettings.PaperSizes
                ' Takes the first A4 size the printer lists; if it lists none, the printer's
                ' default paper size stays.
                If ps.Kind = Printing.PaperKind.A4 Then
                    m_PrintDoc.DefaultPageSettings.PaperSize = ps
                    Exit For
                End If
            Next

            m_PrintDoc.DefaultPageSettings.Landscape = False 'Quer oder Hochformat

            ' Margins are in hundredths of an inch: 59 is about 15 mm, 98 about 25 mm and 79 about
            ' 20 mm.
            m_PrintDoc.DefaultPageSettings.Margins.Top = 59
            m_PrintDoc.DefaultPageSettings.Margins.Bottom = 59
            m_PrintDoc.DefaultPageSettings.Margins.Left = 98
            m_PrintDoc.DefaultPageSettings.Margins.Right = 79
            ' Reset before Print because the PrintPage handler increments first, so the first page
            ' is numbered 1.
            m_curPrintingPageNumber = 0
        End Sub

        ''' <summary>
        ''' Called once per page. It prints the head, then one body, and decides whether another
        ''' page follows.
        ''' </summary>
        Private Sub m_PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_PrintDoc.PrintPage

            'increase the counter
            m_curPrintingPageNumber += 1

            setPageUnits(e.Graphics)

            'start the printing of the head
            If printHead(e, m_curPrintingPageNumber) = False Then
                Dim errorMessage As String = getResourceString(m_FormMain.IniLng, 4, "Error: ") 'Error: 
                errorMessage &= " " & getResourceString(m_FormMain.IniLng, 34, "One or more parameters are out of range. ") 'One or more parameters are out of range. 
                MsgBox(errorMessage, vbExclamation, Nothing)
            Else
                ' A pending continuation page takes priority over the next regular document, so a
                ' document's follow-up page comes directly after its first page.
                If m_printAdditionalEvaluationPage = True Then
                    'now start printing of the bodies
                    printAnalyseAndConclusion(e, m_ContentFrame.Y)
                ElseIf m_printAdditionalTherapycalendarPage = True Then
                    getDataAndpaintTherapyCalendar(e, m_ContentFrame)
                ElseIf m_printAdditionalTherapyProtocolPage = True Then
                    getDataAndpaintTherapyProtocol(e, m_ContentFrame.Top)
                ElseIf m_printAdditionalAPCPage = True Then
                    getDataAndpaintAPCEvents(e, m_ContentFrame.Y)
                Else
                    printRegularDocuments(e)
                End If

                ' More pages are requested while selected documents plus extra continuation pages
                ' exceed the pages printed so far. For example, 3 documents and 1 extra page give
                ' pages 1 to 4; after page 4, 4 > 4 is false and the job ends.
                If (m_DocumentSelection.Count + m_additionalDocumentCnt) > m_curPrintingPageNumber Then
                    e.HasMorePages = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Clears the page's transform so that one drawing unit is a hundredth of an inch, the unit of
        ''' PageBounds and MarginBounds that the whole layout uses. Windows' printer Graphics counts in
        ''' these units (PageUnit Display). Mono's printer Graphics (a PostScript page) reports the same
        ''' bounds and converts Display units for lines and shapes, but draws text as if one unit were
        ''' one point (1/72 inch). There both are put on points and the page is scaled by 72/100, so
        ''' text and shapes land where the layout puts them (fonts print at 72/100 of their size).
        ''' </summary>
        Private Sub setPageUnits(ByVal g As Graphics)
            g.ResetTransform()
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                g.PageUnit = GraphicsUnit.Point
                g.ScaleTransform(0.72F, 0.72F)
            End If
        End Sub

        'gets the first object from the m_DocumentSelection, prints it and removes it from the m_DocumentSelection
        Private Sub printRegularDocuments(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' Documents print in this fixed order, whatever order they were selected in. Each
            ' branch prints one page and removes its entry so the next page moves on.
            If m_printSessionDocuments.Contains(Document.Patientdata) Then
                printDocumentPatientData(e)
                m_printSessionDocuments.Remove(Document.Patientdata)
            ElseIf m_printSessionDocuments.Contains(Document.DeviceSettings) Then
                printDocumentDeviceSettings(e)
                m_printSessionDocuments.Remove(Document.DeviceSettings)
            ElseIf m_printSessionDocuments.Contains(Document.TimesNCounters) Then
                printDocumentTimesNCounters(e)
                m_printSessionDocuments.Remove(Document.TimesNCounters)
            ElseIf m_printSessionDocuments.Contains(Document.Evaluation) Then
                printDocumentEvaluation1(e)
                m_printSessionDocuments.Remove(Document.Evaluation)
            ElseIf m_printSessionDocuments.Contains(Document.TherapieCalendar) Then
                printDocumentTherapiecalendar(e)
                m_printSessionDocuments.Remove(Document.TherapieCalendar)
            ElseIf m_printSessionDocuments.Contains(Document.TherapieProtocol) Then
                printDocumentTherapieProtocol(e, m_ContentFrame.Top)
                m_printSessionDocuments.Remove(Document.TherapieProtocol)
            ElseIf m_printSessionDocuments.Contains(Document.DataNEvents) Then
                printDocumentDataNEvents(e)
                m_printSessionDocuments.Remove(Document.DataNEvents)
            ElseIf m_printSessionDocuments.Contains(Document.AlertsAndEvents) Then
                printDocumentAPCEvents(e)
                m_printSessionDocuments.Remove(Document.AlertsAndEvents)
            ElseIf m_printSessionDocuments.Contains(Document.TempPressureDistribution) Or m_printSessionDocuments.Contains(Document.PressEffect) _
            Or m_printSessionDocuments.Contains(Document.CentralApnoeOccurrence) Or m_printSessionDocuments.Contains(Document.ObstructiveApnoeOccurrence) _
            Or m_printSessionDocuments.Contains(Document.MergedApnoeOccurrence) Or m_printSessionDocuments.Contains(Document.HypopnoeOccurrence) _
            Or m_printSessionDocuments.Contains(Document.ObstructiveHypopnoeOccurrence) Or m_printSessionDocuments.Contains(Document.AirwayContractionOccurence) _
            Or m_printSessionDocuments.Contains(Document.DurationOfSnoring) Or m_printSessionDocuments.Contains(Document.HyperventilationOccurence) _
            Or m_printSessionDocuments.Contains(Document.AdjustmentphaseOccurence) Or m_printSessionDocuments.Contains(Document.LeakageOccurence) _
            Or m_printSessionDocuments.Contains(Document.CommonArtefactOccurence) Or m_printSessionDocuments.Contains(Document.MouthexpirationOccurence) _
            Or m_printSessionDocuments.Contains(Document.CPAPBasePressureOccurence) Then
                ' This branch removes nothing itself; it is taken again on every page as long as
                ' any diagram type stays in the session list.
                printNextDiagram(e, m_ContentFrame.Top)
            ElseIf m_printSessionDocuments.Contains(Document.ADU_test) Then
                printDocumentADUtest(e)
                m_printSessionDocuments.Remove(Document.ADU_test)
            End If
        End Sub

        ' Drucken des Kopfdaten
        Private Function printHead(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PageCount As Integer) As Boolean
            Dim pathWidth As Integer ' width of the first line of the file path
            ' Stays False unless the whole head is drawn; the PrintPage handler then shows an
            ' error and stops the job.
            Dim result As Boolean = False
            Dim PageMargin_TopLeft As Single ' PointX Ränder
            Dim PageMargin_TopRight As Single ' PointX Ränder
            Dim PageMargin_TopTop As Single ' PointY Ränder
            Dim PageMargin_TopBottom As Single ' PointY Ränder
            Dim PageWidth As Single '[hundredths of an inch.] Breite des Blatt 
            Dim PageHeight As Single ' Höhe des Blatt
            Dim center_x As Single ' Faktor 2 der Seitenbreite
            Dim center_y As Single ' Faktor 2 der Seitenhöhe

            Dim tempString As Object ' String for everything whitch needs to be printed
            Dim tempValue As Object ' Value for everything whitch needs to be printed
            Dim tempFont As Font
            Dim xDelta As Single ' Delta for X-values
            Dim PunktRange As Single ' Range for the whole head

            Try
                Try
                    'the colour is only orange!
                    Dim BlackPen As New Pen(ColorTranslator.FromOle(COLOR_COMPANY))
                    tempFont = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
                    Dim tempFontMicro As New Font(FontFamily.GenericSansSerif, 6, FontStyle.Regular)
                    Dim nightLineBrush As New SolidBrush(ColorTranslator.FromOle(COLOR_NIGHTLINES))

                    Dim tempFlLayP As FlowLayoutPanel

                    'size of the page in hundredths of an inch
                    PageWidth = e.PageBounds.Width '[hundredths of an inch.]
                    PageHeight = e.PageBounds.Height

                    center_x = PageWidth / 2
                    center_y = PageHeight / 2

                    'Borders of the page in which the information can be printed
                    PageMargin_TopLeft = e.MarginBounds.Left
                    PageMargin_TopRight = e.MarginBounds.Right
                    PageMargin_TopTop = e.MarginBounds.Top
                    PageMargin_TopBottom = e.MarginBounds.Bottom

                    e.Graphics.DrawImage(getImage(ImageCollection.ImagePrintTrendSet), PageMargin_TopLeft, PageMargin_TopTop, 100, 25)
                    e.Graphics.DrawImage(getImage(ImageCollection.ImagePrintQuateno), PageMargin_TopRight - 129, PageMargin_TopTop - 5, 129, 30)
                    e.Graphics.DrawLine(BlackPen, PageMargin_TopLeft, PageMargin_TopTop + 27, PageMargin_TopRight, PageMargin_TopTop + 27) 'Oberen Trennungsstrich

                    tempFlLayP = New FlowLayoutPanel
                    tempFlLayP = initializeFlowLayoutPanel(tempFlLayP)

                    'print the patient Data on the top left corner
                    tempFlLayP.Controls.Add(createIndicationLabel(m_FormMain.PrintLng(17), 8)) 'ID
                    ' Header rows start 7 below the separator line at top + 27, with each row 14
                    ' lower.
                    e.Graphics.DrawString(m_FormMain.PrintLng(17), tempFont, nightLineBrush, PageMargin_TopLeft, PageMargin_TopTop + 27 + 7)

                    tempFlLayP.Controls.Add(createIndicationLabel(m_FormMain.PatLng(0), 8)) 'ID
                    e.Graphics.DrawString(m_FormMain.PatLng(0), tempFont, nightLineBrush, PageMargin_TopLeft, PageMargin_TopTop + 27 + 14 + 7)

                    tempFlLayP.Controls.Add(createIndicationLabel(m_FormMain.PatLng(4), 8)) 'Birthday
                    e.Graphics.DrawString(m_FormMain.PatLng(4), tempFont, nightLineBrush, PageMargin_TopLeft, PageMargin_TopTop + 27 + 14 + 14 + 7)

                    'Get the size of the headline
                    m_ContentFrame.Y = 30 + 10 + PageMargin_TopTop + tempFlLayP.Height
                    m_ContentFrame.X = PageMargin_TopLeft

                    tempString = ""
                    ' The name prints as "Last, First" when at least one part is set. If only the
                    ' first name is set, it prints as ", First".
                    If Not prDeviceHandle.Patientpara(PatientNames.LastName).saved = "" Or Not prDeviceHandle.PatientPara(PatientNames.FirstName).saved = "" Then
                        tempString = prDeviceHandle.Patientpara(PatientNames.LastName).saved + ", " + prDeviceHandle.PatientPara(PatientNames.FirstName).saved
                    End If

                    ' The value column starts right after the widest label, taken from the panel
                    ' width.
                    e.Graphics.DrawString(tempString, tempFont, System.Drawing.Brushes.Black, PageMargin_TopLeft + tempFlLayP.Width, PageMargin_TopTop + 27 + 7)

                    tempValue = ""
                    tempValue = prDeviceHandle.Patientpara(PatientNames.ID).saved 'ID

                    e.Graphics.DrawString(tempValue, tempFont, System.Drawing.Brushes.Black, PageMargin_TopLeft + tempFlLayP.Width, PageMargin_TopTop + 27 + 14 + 7)

                    tempString = ""
                    If prDeviceHandle.PatientPara(PatientNames.Birthday).Saved <> 0 Then
                        ' The birthday is packed as year * 65536 + month * 256 + day. For example,
                        ' 131072783 = 2000 * 65536 + 3 * 256 + 15, which is 15 March 2000. A value
                        ' of 0 means no birthday and prints empty.
                        Dim year As Integer = prDeviceHandle.PatientPara(PatientNames.Birthday).Saved \ 65536
                        Dim month As Integer = (prDeviceHandle.PatientPara(PatientNames.Birthday).Saved \ 256) And 255
                        Dim day As Integer = (prDeviceHandle.PatientPara(PatientNames.Birthday).Saved And 255)
                        tempString = DateSerial(year, month, day)
                    End If

                    e.Graphics.DrawString(tempString, tempFont, System.Drawing.Brushes.Black, PageMargin_TopLeft + tempFlLayP.Width, PageMargin_TopTop + 27 + 14 + 14 + 7)

                    tempFlLayP.Controls.Clear()

                    'Print the device model and the run time in the top center of the page 
                    Dim model As String = ""
                    If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                        model = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceName
                    End If

                    tempFlLayP.Controls.Add(createIndicationLabel(model, 8))

                    ' The version shown is the software version, replaced by SalesVersion / 1000
                    ' (1234 gives "1.234") unless ParaNames.SalesVersion is -1. For an SD-INIT
                    ' data source, the SD-INIT text replaces both.
                    Dim runtime As String = ""
                    If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                        runtime = changeToAmericanDecimalSeparator(Format(devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion, "###0.000"))
                    End If
                    If Not ParaNames.SalesVersion = -1 Then
                        runtime = changeToAmericanDecimalSeparator(Format(prDeviceHandle.Devicepara(ParaNames.SalesVersion).saved / 1000, "###0.000"))
                    End If
                    If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing AndAlso devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_INIT Then
                        runtime = getResourceString(PRFrmMain.MnuLng, 43, "SD-INIT")  'SD-INIT
                    End If
                    tempFlLayP.Controls.Add(createIndicationLabel(runtime, 8))

                    'print the patients device data on the top right corner of the page
                    Dim controllerName As String = prDeviceHandle.Devicepara(ParaNames.SerialNumber).saved
                    ' Trimmed because the saved serial number may carry padding spaces, which
                    ' would shift the right-aligned column.
                    controllerName = controllerName.Trim
                    tempFlLayP.Controls.Add(createIndicationLabel(controllerName, 8))


                    e.Graphics.DrawString(model, tempFont, System.Drawing.Brushes.Black, PageMargin_TopRight - tempFlLayP.Width, PageMargin_TopTop + 27 + 7)
                    e.Graphics.DrawString(controllerName, tempFont, System.Drawing.Brushes.Black, PageMargin_TopRight - tempFlLayP.Width, PageMargin_TopTop + 27 + 14 + 7)
                    e.Graphics.DrawString(runtime, tempFont, System.Drawing.Brushes.Black, PageMargin_TopRight - tempFlLayP.Width, PageMargin_TopTop + 27 + 14 + 14 + 7) 'Laufzeit 


                    ' The width of the right-hand block is kept so the file and transfer labels
                    ' can be placed to its left.
                    tempValue = tempFlLayP.Width 'xNullWidth

                    'print the printing date and the current filename on the head of every page
                    tempFlLayP.Controls.Clear()
                    tempFlLayP.Controls.Add(createIndicationLabel(m_FormMain.DeviceLng(8), 8))  'Filename / Full path to data
                    tempFlLayP.Controls.Add(createIndicationLabel(m_FormMain.PatLng(27), 8))  'Day of last transfer
                    tempFlLayP.Controls.Add(createIndicationLabel(m_FormMain.PatLng(26), 8)) 'Time of last transfer

                    ' The labels were measured in a different order than they are drawn; only the
                    ' panel's total width is used, so the order does not matter.
                    e.Graphics.DrawString(m_FormMain.DeviceLng(8), tempFont, nightLineBrush, PageMargin_TopRight - tempValue - tempFlLayP.Width, PageMargin_TopTop + 27 + 7) 'Filename
                    e.Graphics.DrawString(m_FormMain.PatLng(26), tempFont, nightLineBrush, PageMargin_TopRight - tempValue - tempFlLayP.Width, PageMargin_TopTop + 27 + 14 + 7) 'Time of last transfer
                    e.Graphics.DrawString(m_FormMain.PatLng(27), tempFont, nightLineBrush, PageMargin_TopRight - tempValue - tempFlLayP.Width, PageMargin_TopTop + 27 + 14 + 14 + 7) 'Day of last transfer

                    'initialisiere Flowlayoutpanel
                    Dim tempFlLayP_PrintExportDateAndPagenumber As FlowLayoutPanel
                    tempFlLayP_PrintExportDateAndPagenumber = New FlowLayoutPanel
                    tempFlLayP_PrintExportDateAndPagenumber = initializeFlowLayoutPanel(tempFlLayP_PrintExportDateAndPagenumber)
                    tempFlLayP_PrintExportDateAndPagenumber.FlowDirection = FlowDirection.LeftToRight

                    Dim tempFlLayP_CurrentPageDate As FlowLayoutPanel
                    tempFlLayP_CurrentPageDate = New FlowLayoutPanel
                    tempFlLayP_CurrentPageDate = initializeFlowLayoutPanel(tempFlLayP_CurrentPageDate)
                    tempFlLayP_CurrentPageDate.FlowDirection = FlowDirection.LeftToRight

                    'Quadrat einfügen
                    Dim Quadrat As New PictureBox
                    Quadrat.Size = New Size(11, 12)
                    Quadrat.Image = getImage(ImageCollection.ImagePrintQuad)

                    'Quadrat(obere linke Seite) und Pfeil
                    tempFlLayP_PrintExportDateAndPagenumber.Controls.Add(Quadrat)
                    tempFlLayP_PrintExportDateAndPagenumber.Controls.Add(createIndicationLabel(Format(Now, "dd.MM.yyyy"), 8)) 'Export Datum

                    e.Graphics.DrawImage(getImage(ImageCollection.ImagePrintQuad), PageMargin_TopLeft, PageMargin_TopBottom - 10, 14, 14)
                    e.Graphics.DrawString(Format(Now, "dd.MM.yyyy"), tempFont, System.Drawing.Brushes.Black, PageMargin_TopLeft + 16, PageMargin_TopBottom - 10)

                    'Seiten Nr. und Schraubenmutter (obere rechte Seite)
                    tempFlLayP_CurrentPageDate.Controls.Add(Quadrat)
                    tempValue = m_FormMain.PrintLng(9) + " " + PageCount.ToString
                    tempFlLayP_CurrentPageDate.Controls.Add(createIndicationLabel(tempValue, 8)) 'Page
                    ' The page text starts 16 to the right of the circle icon drawn at the block's
                    ' left edge.
                    e.Graphics.DrawString(tempValue, tempFont, System.Drawing.Brushes.Black, PageMargin_TopRight - tempFlLayP_CurrentPageDate.Width + 16, PageMargin_TopBottom - 10)
                    e.Graphics.DrawImage(getImage(ImageCollection.ImagePrintCircle), PageMargin_TopRight - tempFlLayP_CurrentPageDate.Width, PageMargin_TopBottom - 10, 14, 14)

                    'set the width of the middle triangle
                    tempFlLayP.Controls.Clear()

                    tempFlLayP.FlowDirection = FlowDirection.LeftToRight
                    tempFlLayP.Controls.Add(Quadrat)

                    xDelta = tempFlLayP.Width 'Delta for X-values

                    ' PunktRange is the free width between the two footer blocks, less the square
                    ' and a 20-unit gap. For example, on A4 (827 wide) with these margins, 748 -
                    ' 98 - 70 - 60 - 11 - 20 = 489.
                    PunktRange = PageMargin_TopRight - PageMargin_TopLeft - tempFlLayP_CurrentPageDate.Width - tempFlLayP_PrintExportDateAndPagenumber.Width - xDelta - 20

                    ' Horizontal centre of that free range, used to centre the file path and
                    ' triangle.
                    center_x = PageMargin_TopLeft + tempFlLayP_PrintExportDateAndPagenumber.Width + (xDelta + PunktRange) / 2

                    Dim fileName As String

                    ' The data file path is printed only for offline data with a known path.
                    If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing AndAlso devicelog.DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.OFFLINE And DeviceFileData.RunningInstance.CurrentOfflinePath IsNot Nothing Then
                        fileName = DeviceFileData.RunningInstance.CurrentOfflinePath
                        tempFlLayP.Controls.Add(createIndicationLabel(fileName, 6))
                        ' The path is split at backslashes into lines that each fit within
                        ' PunktRange.
                        Dim samplesOfPath As ArrayList = getSplittedStrings(fileName, "\", PunktRange)

                        If samplesOfPath IsNot Nothing Then
                            'print the Path to the file two lines over the other as long as there is textspace available
                            Dim i As Integer
                            For i = 0 To samplesOfPath.Count - 1
                                tempFlLayP.Controls.Clear()
                                tempFlLayP.Controls.Add(createIndicationLabel(samplesOfPath(i), 6))
                                If i = 0 Then
                                    ' Only the first line's width positions the triangle.
                                    pathWidth = tempFlLayP.Width
                                End If

                                ' Each line is centred on center_x, shifted 8 right to make room
                                ' for the triangle, and drawn 10 lower than the line before.
                                e.Graphics.DrawString(samplesOfPath(i), tempFontMicro, System.Drawing.Brushes.Black, center_x - Convert.ToSingle(tempFlLayP.Width / 2) + 8, PageMargin_TopBottom - 10 + (i * 10))
                            Next
                        End If
                    End If

                    ' pathWidth stays 0 when no path is printed, so the triangle then sits 8 left
                    ' of center_x.
                    e.Graphics.DrawImage(getImage(ImageCollection.ImagePrintTriangle), center_x - Convert.ToSingle(pathWidth / 2) - 8, PageMargin_TopBottom - 10, 14, 14)

                    'Drucken des markierten Textfeld, die untere Grenze des Kopfes
                    e.Graphics.DrawLine(BlackPen, PageMargin_TopLeft, PageMargin_TopBottom - 22, PageMargin_TopRight, PageMargin_TopBottom - 22) 'Unteren Trennungsstrich

                    'Größe des Bodys bestimmen
                    m_ContentFrame.Height = PageMargin_TopBottom - 30 - m_ContentFrame.Y
                    m_ContentFrame.Width = PageMargin_TopRight - m_ContentFrame.X

                    BlackPen.Dispose()
                    tempFont.Dispose()
                    tempFontMicro.Dispose()
                    nightLineBrush.Dispose()

                    result = True

                Catch ex As Exception

                    Printer.log.ErrorFormat("Error in Method: printHead , " & ex.ToString, "PrinterModel.vb")

                End Try
            Catch printerEx As Printing.InvalidPrinterException
                Printer.log.ErrorFormat("Error in Method: printHead , " & printerEx.ToString, "PrinterModel.vb")
                MsgBox(m_FormMain.PrintLng(14), , ProgName)
            End Try

            Return result
        End Function


#End Region

    End Class

End Class
