' Shows the current device's compliance and therapy sessions as a scrollable four-column table
' (date, from, until, duration), with four summary values beside it and, for the COS_EDS save
' types, a table of leakage, AHI and usage averages. prepareDataList takes the data from the
' DeviceModel singleton's current device, prepareViewLogistics works out the rows, columns and
' scroll range from it, and the paint methods draw into off-screen bitmaps that are then copied to
' the panels through CreateGraphics. createView must run before paintTherapyView, because painting
' reads m_lineCount, m_upperDataIndex and m_ColumnWidth as prepareViewLogistics left them.
' DeviceModel events and language changes rebuild the view, and handlers called off the UI thread
' re-post themselves with BeginInvoke. Closing a form that was not shown modally only hides it, so
' the same instance keeps its buffers and listeners.
Imports System.Reflection
Imports log4net
Imports System.ComponentModel


Namespace gui

Partial Public Class FrmTherapyProtocol
    Inherits Form


    ''' <summary>
    ''' Logger for this class
    ''' </summary>
    Private Shared ReadOnly Log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    Private Const xOffset As Integer = 2
    ''' <summary>
    ''' Gap in pixels between rows. It is added to m_lineHeight at every row step, so an 18-pixel
    ''' row gives a step of 20 pixels.
    ''' </summary>
    Private Const yOffset As Integer = 2

    ''' <summary>
    ''' Panel fill colour as an ARGB integer, set in the constructor and turned back into a Color
    ''' with Color.FromArgb for the row and statistics backgrounds.
    ''' </summary>
    Private COLOR_PANEL As Integer
    ''' <summary>
    ''' Width of each of the four protocol columns: the panel width less the three 2-pixel
    ''' separators, divided by four.
    ''' </summary>
    Private m_ColumnWidth As Integer
    ''' <summary>
    ''' Number of rows actually drawn: the smaller of the rows that fit and the number of entries,
    ''' or zero when there are no entries.
    ''' </summary>
    Private m_lineCount As Integer
    ''' <summary>
    ''' Row height in pixels, fixed in the constructor from the label font. Every vertical position
    ''' in both tables is a multiple of it plus the 2-pixel gap.
    ''' </summary>
    Private m_lineHeight As Integer

    ''' <summary>
    ''' Index in the sorted entry list of the entry drawn in the top row. It follows the scroll bar,
    ''' and prepareViewLogistics clamps it so that the drawn rows stay inside the list.
    ''' </summary>
    Private m_upperDataIndex As Integer
    ''' <summary>
    ''' Top of the caption row. The shown code only ever sets it to 0.
    ''' </summary>
    Private m_upperDataCaptionPos As Integer
    ''' <summary>
    ''' Top of the first data row, one row height plus the gap below the caption: 0 + 18 + 2 = 20
    ''' with an 18-pixel row.
    ''' </summary>
    Private m_upperDataPos As Integer
    ''' <summary>
    ''' Off-screen bitmap for the protocol panel. It is created at the panel's size on the first
    ''' paint and dropped on resize and dispose, so the paint steps draw into a buffer of the
    ''' current size.
    ''' </summary>
    Private m_imageBuffer As Bitmap
    ''' <summary>
    ''' The last complete EDS table without the mouse hint. It is copied back to the panel to erase
    ''' the hint.
    ''' </summary>
    Private m_EDSimageBuffer As Bitmap
    ''' <summary>
    ''' Area of the AHI column over the data rows where moving the mouse shows the hint.
    ''' paintEDSTable fills it in.
    ''' </summary>
    Private m_AHImouseHintRegion As Rectangle
    ''' <summary>
    ''' Entries shown in the protocol table, as taken from the device logs by prepareDataList.
    ''' </summary>
    Private m_complianceTherapyList As IList
    ''' <summary>
    ''' Averages keyed by EDS_Entry.AverageEnum. A key whose value is Nothing gets no row.
    ''' </summary>
    Private m_EDS_AverageTable As Hashtable

#Region " label translation "

    ''' <summary>
    ''' These captions are filled by getCurrentResourceStrings from the language resources, with
    ''' English fallbacks, and are read again on every language change.
    ''' </summary>
    Private m_captionLabel As String
    Private m_usageRangeLabel As String
    Private m_therapyDaysLabel As String
    Private m_allUsageLabel As String
    Private m_averageUsageLabel As String
    Private m_dateLabel As String
    Private m_fromLabel As String
    Private m_untilLabel As String
    Private m_durationLabel As String
    Private m_dayString As String
    Private m_LeakageString As String
    Private m_UsageString As String
    Private m_WeekString As String
    Private m_MonthString As String
    Private m_HalfYearString As String
    Private m_YearString As String
#End Region


    ''' <summary>
    ''' Builds "first - last (n Days)" for the recording period. The start is the first compliance
    ''' day when there is one, otherwise the first therapy day. The end is the last therapy day when
    ''' there is one, otherwise the last compliance day. It is empty with no current device or no
    ''' data; on an exception the error is logged and the getter falls through, returning Nothing.
    ''' </summary>
    Public ReadOnly Property TimeRangeOfUsage() As String
        Get
            Dim sb As New Text.StringBuilder("", 50)

            Try

                If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Return sb.ToString
                End If

                If devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.HasComplianceOrTherapyData Then
                    Dim dlogs As devicelog.DeviceLogs = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs

                    ' Therapy days come through getTherapyDaysList so that the list matches the
                    ' device's data source.
                    Dim therapyDaysList As IList = getTherapyDaysList()
                    Dim cDay As devicelog.ComplianceDay
                    Dim tDay As devicelog.TherapyDay
                    Dim ts As TimeSpan

                    ' Item 0 of each list is taken as the earliest day and the last item as the
                    ' latest, so both lists are expected in time order.
                    If (dlogs.ComplianceDaysList.Count > 0) And (therapyDaysList.Count > 0) Then
                        cDay = CType(dlogs.ComplianceDaysList.Item(0), devicelog.ComplianceDay)
                        tDay = CType(therapyDaysList.Item(therapyDaysList.Count - 1), devicelog.TherapyDay)

                        ts = tDay.Start.Subtract(cDay.Start)
                        sb.Append(cDay.Start.ToString("dd.MM.yyyy"))
                        sb.Append(" - ")
                        sb.Append(tDay.Start.ToString("dd.MM.yyyy"))
                        sb.Append(" (")

                    ElseIf (dlogs.ComplianceDaysList.Count > 0) And (therapyDaysList.Count <= 0) Then
                        Dim cDayLast As devicelog.ComplianceDay

                        cDay = CType(dlogs.ComplianceDaysList.Item(0), devicelog.ComplianceDay)
                        cDayLast = CType((dlogs.ComplianceDaysList.Item(dlogs.ComplianceDaysList.Count - 1)), devicelog.ComplianceDay)

                        ts = cDayLast.Start.Subtract(cDay.Start)
                        sb.Append(cDay.Start.ToString("dd.MM.yyyy"))
                        sb.Append(" - ")
                        sb.Append(cDayLast.Start.ToString("dd.MM.yyyy"))
                        sb.Append(" (")
                    ElseIf (dlogs.ComplianceDaysList.Count <= 0) And (therapyDaysList.Count > 0) Then
                        Dim tDayLast As devicelog.TherapyDay

                        tDay = CType(therapyDaysList.Item(0), devicelog.TherapyDay)
                        tDayLast = CType(therapyDaysList.Item(therapyDaysList.Count - 1), devicelog.TherapyDay)

                        ts = tDayLast.Start.Subtract(tDay.Start)
                        sb.Append(tDay.Start.ToString("dd.MM.yyyy"))
                        sb.Append(" - ")
                        sb.Append(tDayLast.Start.ToString("dd.MM.yyyy"))
                        sb.Append(" (")

                    End If

                    ' One day is added so that both end days count: two starts exactly one day
                    ' apart make a span of 2 days.
                    Dim tsOneDay As New TimeSpan(1, 0, 0, 0, 0)
                    ts = ts.Add(tsOneDay)

                    dlogs = Nothing


                    ' Example: the first start is at 08:00 and the last is 2 days and 14 hours
                    ' later. Adding one day gives 3 days 14 hours, and Ceiling(TotalDays) = 4
                    ' gives "(4 Days)". A span under one full day falls through to "1 Day".
                    If ts.Days > 0 Then
                        sb.Append(Math.Ceiling(ts.TotalDays))
                        sb.Append(" ")
                        ' The singular label is used only when the rounded count is exactly 1.
                        sb.Append(IIf(Math.Ceiling(ts.TotalDays) = 1, m_dayString, m_daysLabel))
                    Else
                        sb.Append("1 ")
                        sb.Append(m_dayString)
                    End If
                    sb.Append(")")
                End If

                Return sb.ToString()

            Catch ex As Exception
                Log.Error("error while getting property: range of usage", ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Builds "n Days (p %)": n is the number of days with data, and p is n as a share of the
    ''' inclusive span from the first to the last day. It takes its end points the same way as
    ''' TimeRangeOfUsage, returns an empty string with no device or data, and returns Nothing after
    ''' a logged exception.
    ''' </summary>
    Public ReadOnly Property UsedTherapyDays() As String
        Get
            Dim sb As New Text.StringBuilder("", 50)

            Try
                If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Return sb.ToString
                End If

                If devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.HasComplianceOrTherapyData Then
                    Dim dlogs As devicelog.DeviceLogs = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs

                    Dim therapyDaysList As IList = getTherapyDaysList()
                    Dim cDay As devicelog.ComplianceDay
                    Dim cLastDay As devicelog.ComplianceDay
                    Dim tDay As devicelog.TherapyDay
                    Dim tLastDay As devicelog.TherapyDay
                    Dim ts As TimeSpan
                    Dim countDays As Integer

                    If (dlogs.ComplianceDaysList.Count > 0) And (therapyDaysList.Count > 0) Then
                        cDay = CType(dlogs.ComplianceDaysList.Item(0), devicelog.ComplianceDay)
                        cLastDay = CType(dlogs.ComplianceDaysList.Item(dlogs.ComplianceDaysList.Count - 1), devicelog.ComplianceDay)
                        tDay = CType(therapyDaysList.Item(0), devicelog.TherapyDay)
                        tLastDay = CType(therapyDaysList.Item(therapyDaysList.Count - 1), devicelog.TherapyDay)

                        ' The span runs from the first compliance day to the last therapy day.
                        ts = tLastDay.Start.Subtract(cDay.Start)
                        ' The days with data are the entries of both lists added together.
                        countDays = therapyDaysList.Count + dlogs.ComplianceDaysList.Count

                        ' When the last compliance day and the first therapy day have the same
                        ' start, that day is in both lists, so it is counted only once.
                        If cLastDay.Start = tDay.Start Then
                            countDays -= 1
                        End If

                    ElseIf (dlogs.ComplianceDaysList.Count > 0) And (therapyDaysList.Count <= 0) Then
                        Dim cDayLast As devicelog.ComplianceDay
                        cDay = CType(dlogs.ComplianceDaysList.Item(0), devicelog.ComplianceDay)
                        cDayLast = CType(dlogs.ComplianceDaysList.Item(dlogs.ComplianceDaysList.Count - 1), devicelog.ComplianceDay)

                        ts = cDayLast.Start.Subtract(cDay.Start)
                        countDays = dlogs.ComplianceDaysList.Count
                    ElseIf (dlogs.ComplianceDaysList.Count <= 0) And (therapyDaysList.Count > 0) Then
                        Dim tDayLast As devicelog.TherapyDay
                        tDay = CType(therapyDaysList.Item(0), devicelog.TherapyDay)
                        tDayLast = CType(therapyDaysList.Item(therapyDaysList.Count - 1), devicelog.TherapyDay)

                        ts = tDayLast.Start.Subtract(tDay.Start)
                        countDays = therapyDaysList.Count
                    End If

                    ' Adding one day makes the span inclusive, the same as in TimeRangeOfUsage.
                    Dim tsOneDay As New TimeSpan(1, 0, 0, 0, 0)
                    ts = ts.Add(tsOneDay)

                    dlogs = Nothing

                    sb.Append(countDays)
                    sb.Append(" ")

                    sb.Append(IIf(countDays = 1, m_dayString, m_daysLabel))
                    sb.Append(" (")

                    If ts.Days > 0 Then
                        ' Example: 4 compliance days and 3 therapy days over a span of 9 days plus
                        ' one gives 7 * 100 / 10 = 70, shown as "7 Days (70 %)". Math.Round rounds
                        ' a .5 result to the even number, so 62.5 becomes 62.
                        sb.Append((Math.Round(countDays * 100 / Math.Ceiling(ts.TotalDays))).ToString())
                        sb.Append(" %")
                    Else
                        ' A span under one day counts as full use.
                        sb.Append("100 %")
                    End If

                    sb.Append(")")
                End If

                Return sb.ToString()

            Catch ex As Exception
                Log.Error("error while getting property: used therapy days", ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Total usage time as "hh:mm h". For example, 125 hours 7 minutes gives "125:07 h", and 3
    ''' hours 5 minutes gives "03:05 h". It is empty with no device or data, and Nothing after a
    ''' logged exception.
    ''' </summary>
    Public ReadOnly Property DurationOfUsage() As String
        Get
            Dim sb As String = ""

            Try
                If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Return sb
                End If

                If devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.HasComplianceOrTherapyData Then
                    Dim ts As TimeSpan = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.TherapyUsage
                    ' TotalHours is floored rather than taking Hours, so totals of more than 24
                    ' hours keep all their hours and the minutes come only from ts.Minutes.
                    Dim hours As Double = Math.Floor(ts.TotalHours)

                    sb = hours.ToString("00") & ":" & ts.Minutes.ToString("d2") & " h"

                End If

                Return sb

            Catch ex As Exception
                Log.Error("error while getting property: duration of usage", ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Average daily usage as "HH:mm h", read from the statistic model of the current device's
    ''' logs.
    ''' </summary>
    Public ReadOnly Property AverageDayUsage() As String
        Get
            Dim sb As New Text.StringBuilder("", 50)

            Try
                If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Return sb.ToString
                End If

                If devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.HasComplianceOrTherapyData Then
                    Dim stats As devicelog.TherapyStatistics = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel

                    ' The TimeSpan is added to DateTime.MinValue only so it can be formatted with
                    ' "HH:mm": 6 hours 30 minutes gives "06:30 h".
                    sb.Append(System.DateTime.MinValue.Add(stats.TherapyUsagePerDay).ToString("HH:mm") & " h")
                    stats = Nothing

                End If

                Return sb.ToString

            Catch ex As Exception
                Log.Error("error while getting property: average day usage", ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Plural day caption used by the usage properties, set together with the other captions.
    ''' </summary>
    Private m_daysLabel As String

#Region "real behaviour"

    ''' <summary>
    ''' registers the listeners at the DeviceModel
    ''' </summary>
    Private Sub registerListener()
        ' Each of the two handlers checks InvokeRequired and re-posts itself to the UI thread when
        ' needed.
        AddHandler devicelog.DeviceModel.getInstance.NextComplianceTherapyInterpreted, AddressOf OnNextComplianceTherapyInterpreted
        AddHandler devicelog.DeviceModel.getInstance.ComplianceTherapyDelete, AddressOf OnComplianceTherapyDeleted
    End Sub

    ''' <summary>
    ''' event raised from DeviceModel while therapy data were deleted.
    ''' </summary>
    Private Sub OnComplianceTherapyDeleted()

        Try

            ' Drawing and control access have to run on the UI thread. InvokeRequired on the panel
            ' tells whether this call is already there.
            If Not pnlProtocol.InvokeRequired Then

                ' The list is reloaded first so that the layout counts come from the data left
                ' after the deletion.
                prepareDataList()
                prepareViewLogistics()

                ' The index is reset directly and the table and statistics are repainted here,
                ' because setting Value to 0 raises ValueChanged only when it was not 0 already.
                m_upperDataIndex = 0
                vscrollProt.Value = 0
                paintTherapyView()
                paintStatistics()

            Else
                ' The same method is queued on the UI thread, and the calling thread returns at
                ' once without waiting.
                Dim render As New devicelog.ComplianceTherapyDeleteDelegate(AddressOf OnComplianceTherapyDeleted)
                BeginInvoke(render)
            End If


        Catch ex As Exception
            Log.ErrorFormat("error while catched ComplianceTherapyDeleted event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Reads every caption from the language resources, with the English text as fallback. It is
    ''' called from the constructor and on a language change, before any paint uses the captions.
    ''' </summary>
    Private Sub getCurrentResourceStrings()
        m_captionLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 10, "Protocol")
        m_usageRangeLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 11, "Recording Period")
        m_therapyDaysLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 12, "Therapy Days")
        m_allUsageLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 8, "Complete Using Time")
        m_averageUsageLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 9, "Average Using Time per Day")
        m_dateLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 2, "Date") 'Datum
        m_fromLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 17, "From") 'Von
        m_untilLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 18, "Till") 'Bis
        m_durationLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 3, "Duration")
        m_dayString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 14, "Day")
        m_daysLabel = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 13, "Days")

        ' The leakage caption comes from the DataLng table, while the others come from NightLng.
        m_LeakageString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 25, "Leakage") 'Leakage
        m_UsageString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 19, "Usage")
        m_WeekString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 20, "Week")
        ' The month and half-year captions carry their counts ("1 Month", "6 Months") because the
        ' EDS table shows them as they are.
        m_MonthString = "1 " & common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 16, "Month")
        m_HalfYearString = "6 " & common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 15, "Months")
        m_YearString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 21, "Year")
    End Sub

    ''' <summary>
    ''' creates the whole view and populates the Data
    ''' </summary>
    Private Sub createView()
        ' The order matters: the layout needs the list count from prepareDataList. The protocol
        ' table itself is not painted here; callers follow with paintTherapyView, or the panel's
        ' Paint event does it.
        prepareDataList()
        prepareViewLogistics()
        paintStatistics()
    End Sub

    ''' <summary>
    ''' Called from the Shown handler. It loads the data and layout, then brings the form to the
    ''' front.
    ''' </summary>
    Public Sub showView()
        createView()
        Me.Activate()
        Me.Show()
    End Sub

    ''' <summary>
    ''' retrieves compliance therapy data af the actual device from DeviceModel
    ''' </summary>
    Private Sub prepareDataList()
        Try
            ' With no current device, the previous list and average table are kept as they are.
            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
            Else
                m_complianceTherapyList = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.ComplianceTherapyData
                m_EDS_AverageTable = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.EDS_AverageTable
            End If
        Catch ex As Exception
            Log.Error("error, while trying to get Compliance Therapylist in Method: prepareDataList " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' retrieves therapy days off-line 
    ''' </summary>
    Private Function getTherapyDaysList() As IList

        ' An empty list instead of Nothing lets the usage properties read Count without a null
        ' check.
        If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
            Dim devInfo As devicedef.BreathDevice = devicelog.DeviceModel.getInstance.CurrentDevice

            ' PDB and SD_Device sources read the persistent therapy-day list; all other sources
            ' use getTherapyDaysList. Both calls pass True.
            If (devInfo.DataSource.ID = devicedef.DeviceGroupId.PDB) Or (devInfo.DataSource.ID = devicedef.DeviceGroupId.SD_Device) Then
                Return devInfo.DeviceLogs.getPersistentTherapyDaysList(True)
            Else
                Return devInfo.DeviceLogs.getTherapyDaysList(True)
            End If
        Else
            Return New ArrayList
        End If

    End Function

    ''' <summary>
    ''' calculates borders, width, height and others
    ''' </summary>
    Private Sub prepareViewLogistics()
        Dim lineSize As Integer
        Dim numberOfPossibleLines As Integer

        ' The EDS table is shown only for the COS_EDS and THS_COS_EDS save types. With no device,
        ' its visibility is left unchanged.
        If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
            If (devicelog.DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.COS_EDS) _
            Or (devicelog.DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.THS_COS_EDS) Then
                PnlEDSholder.Visible = True
            Else : PnlEDSholder.Visible = False
            End If
        End If

        ' Without a list, the earlier layout values stay in force.
        If m_complianceTherapyList Is Nothing Then
            Return
        End If

        lineSize = m_complianceTherapyList.Count

        m_upperDataCaptionPos = 0 'Panel verschiebung nach oben, / Toolbar

        m_upperDataPos = m_upperDataCaptionPos + m_lineHeight + yOffset

        ' Example: a 200-pixel panel with 18-pixel rows gives (200 - 20) \ 20 = 9 rows.
        numberOfPossibleLines = (pnlProtocol.Height - m_upperDataPos) \ (m_lineHeight + yOffset)

        ' IIf returns Object, so the result is converted with CInt. With 30 entries and room for 9
        ' rows this is 9; with no entries it is 0.
        m_lineCount = CInt(IIf(lineSize > 0, _
                               IIf(numberOfPossibleLines <= lineSize, _
                                   numberOfPossibleLines, _
                                   lineSize), _
                               0))

        ' The scroll bar appears only when the entries do not all fit. With 30 entries and 9 rows,
        ' Maximum is 29 and LargeChange is 9, so the highest value a user can reach is 29 - 9 + 1
        ' = 21, which is the last valid top index.
        If numberOfPossibleLines < lineSize Then
            vscrollProt.Minimum = 0
            vscrollProt.Maximum = lineSize - 1
            vscrollProt.LargeChange = numberOfPossibleLines
            vscrollProt.Visible = True
        Else
            vscrollProt.Visible = False
        End If

        ' After the list shrinks or the panel grows, the top index is pulled back so the last page
        ' is full. 30 entries and 9 rows allow at most 21; with no entries it goes to 0.
        If m_upperDataIndex > lineSize - m_lineCount Then
            m_upperDataIndex = lineSize - m_lineCount
            ' Setting Value raises ValueChanged, which stores the same index and repaints the
            ' table.
            vscrollProt.Value = m_upperDataIndex
        End If

        ' Example: a 406-pixel panel gives (406 - 6) / 4 = 100 pixels per column. CInt rounds a
        ' half to the even number.
        m_ColumnWidth = CInt((pnlProtocol.Width - 6) / 4)
    End Sub

    ''' <summary>
    ''' paints the whole therapy view
    ''' </summary>
    Private Sub paintTherapyView()
        ' Nothing is drawn while the form is hidden; showing the form raises Paint, which calls
        ' this method again.
        If Not Me.Visible Then
            Return
        End If

        ' The buffer takes the panel's size when it is created. The SizeChanged handler drops it
        ' so that the next paint makes one of the new size.
        If m_imageBuffer Is Nothing Then
            m_imageBuffer = New Bitmap(pnlProtocol.Width, pnlProtocol.Height)
        End If

        ' First the caption, then the background and empty rows to wipe out the previous page,
        ' then the row texts on top.
        paintTableCaption()
        paintEmptyRows()
        updateDataView()

        Dim gfx As System.Drawing.Graphics = Nothing

        Try
            ' The whole buffer is copied to the panel in one step, so the panel never shows a
            ' half-drawn table.
            gfx = pnlProtocol.CreateGraphics
            gfx.DrawImageUnscaled(m_imageBuffer, 0, 0)
        Catch ex As Exception
            Log.ErrorFormat("error while paint therapy view, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not gfx Is Nothing Then gfx.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Draws the EDS table (caption column, leakage, AHI or AI, and usage) into a new bitmap,
    ''' resizes its holder to the number of rows, shows the result on PnlEDS and keeps it for the
    ''' mouse hint.
    ''' </summary>
    Private Sub paintEDSTable()

        If Not Me.Visible Then
            Return
        End If

        If Not PnlEDSholder.Visible Then
            Return
        End If

        Dim gfx As System.Drawing.Graphics = Nothing
        Dim gfxBuffer As Graphics = Nothing
        Dim CaptionFont As New Font(PnlEDS.Font, FontStyle.Bold)
        Dim NrmFont As Font = PnlEDS.Font
        Dim GridPen As New Pen(PnlEDS.BackColor, 2)
        Dim ColumnWidth, columnLeftPos, RowTop As Single

        Try
            ' Starts at 1 for the caption row, and each average that is not Nothing adds one row.
            Dim LineCount As Integer = 1
            For Each Key As devicelog.EDS_Entry.AverageEnum In m_EDS_AverageTable.Keys
                Dim MyEDS_Entry As devicelog.EDS_Entry = CType(m_EDS_AverageTable.Item(Key), devicelog.EDS_Entry)
                If Not MyEDS_Entry Is Nothing Then LineCount += 1
            Next

            ' Example: three averages make 4 rows, so the holder becomes 4 * (18 + 2) = 80 pixels
            ' plus the spacer's height.
            PnlEDSholder.Height = (LineCount * (m_lineHeight + 2)) + pnlSpacer3.Height

            ' A new bitmap on every call, sized to the panel after the holder has been resized.
            Dim gfxBackBuffer As Bitmap = New Bitmap(PnlEDS.Width, PnlEDS.Height)

            Dim LeckageStringwidth As Size = ViewUtils.getTextSize(m_LeakageString, CaptionFont)

            ' "AHI" is the default, and it also applies when there is no current device.
            Dim AHIString As String = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 17, "AHI") 'AHI
            If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                    Case devicedef.AcceptedDevices.CARATETIAUTO.ID, devicedef.AcceptedDevices.ICARATETIAUTO.ID, devicedef.AcceptedDevices.TREND2AUTO.ID, devicedef.AcceptedDevices.VECTORETAUTO.ID, _
                    devicedef.AcceptedDevices.VECTORETIAUTO.ID, devicedef.AcceptedDevices.VIVA4AUTO.ID, devicedef.AcceptedDevices.ATMOIVORYAUTO.ID
                        AHIString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 17, "AHI") 'AHI (Names Parameters)
                    Case Else
                        ' For devices not in the list above, the caption is "AHI" when
                        ' Deklarationen.ParaNames.IFlex is not -1, and "AI" only when it is -1.
                        If Not Deklarationen.ParaNames.IFlex = -1 Then
                            AHIString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 17, "AHI") 'AHI (Names Parameters)
                        Else
                            AHIString = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 23, "AI") 'AI
                        End If

                End Select
            End If

            Dim AHIStringwidth As Size = ViewUtils.getTextSize(AHIString, CaptionFont)
            Dim UsageStringwidth As Size = ViewUtils.getTextSize(m_UsageString, CaptionFont)

            gfxBuffer = Graphics.FromImage(gfxBackBuffer)

            ' Deklarationen.Brush is shared. Its colour is set before each use and set back to
            ' black after the red AHI text.
            Deklarationen.Brush.Color = Color.White
            gfxBuffer.FillRectangle(Deklarationen.Brush, New RectangleF(0, 0, PnlEDS.Width, PnlEDS.Height))


            ' Four columns with three 2-pixel separators, the same as the protocol table: a width
            ' of 406 gives 100.
            ColumnWidth = CSng(((PnlEDS.Width) - 6) / 4)

            Dim lineIndex As Integer

            columnLeftPos = 0
            For lineIndex = 1 To 3
                ' Vertical grid lines at k * (ColumnWidth + 2) - 2: with 100 this gives 100, 202
                ' and 304.
                columnLeftPos = (lineIndex * (ColumnWidth + 2)) - 2
                gfxBuffer.DrawLine(GridPen, columnLeftPos, 0, columnLeftPos, PnlEDS.Height)
            Next

            RowTop = 0

            For lineIndex = 1 To LineCount - 1
                ' Horizontal lines lie just above each data row: 18, 38 and 58 for 18-pixel rows.
                RowTop = ((lineIndex * (m_lineHeight + 2)) - 2)
                gfxBuffer.DrawLine(GridPen, PnlEDS.Left, RowTop, PnlEDS.Right, RowTop)
            Next

            ' The caption text is centred vertically in the first row.
            RowTop = (m_lineHeight - LeckageStringwidth.Height) / 2
            Deklarationen.Brush.Color = Color.Black

            columnLeftPos = ColumnWidth + 2

            gfxBuffer.DrawString(m_LeakageString, CaptionFont, Deklarationen.Brush, columnLeftPos + ((ColumnWidth - LeckageStringwidth.Width) / 2), RowTop)

            columnLeftPos += (ColumnWidth + 2)
            gfxBuffer.DrawString(AHIString, CaptionFont, Deklarationen.Brush, columnLeftPos + ((ColumnWidth - AHIStringwidth.Width) / 2), RowTop)

            columnLeftPos += (ColumnWidth + 2)
            gfxBuffer.DrawString(m_UsageString, CaptionFont, Deklarationen.Brush, columnLeftPos + ((ColumnWidth - UsageStringwidth.Width) / 2), RowTop)

            ' Reset to 1 so that the first data row is placed just below the caption row.
            LineCount = 1

            ' Rows follow the declared order of AverageEnum, not the Hashtable's key order, and
            ' averages that are Nothing leave no gap.
            For Each Key As devicelog.EDS_Entry.AverageEnum In [Enum].GetValues(GetType(devicelog.EDS_Entry.AverageEnum))

                Dim MyEDS_Entry As devicelog.EDS_Entry = CType(m_EDS_AverageTable.Item(Key), devicelog.EDS_Entry)

                If Not MyEDS_Entry Is Nothing Then

                    Dim MyEDS_CaptionString As String = ""
                    Select Case Key
                        Case devicelog.EDS_Entry.AverageEnum.Day
                            MyEDS_CaptionString = m_dayString
                        Case devicelog.EDS_Entry.AverageEnum.Week
                            MyEDS_CaptionString = m_WeekString
                        Case devicelog.EDS_Entry.AverageEnum.Month
                            MyEDS_CaptionString = m_MonthString
                        Case devicelog.EDS_Entry.AverageEnum.HalfYear
                            MyEDS_CaptionString = m_HalfYearString
                        Case devicelog.EDS_Entry.AverageEnum.Year
                            MyEDS_CaptionString = m_YearString

                    End Select
                    Dim Stringwidth As Size = ViewUtils.getTextSize(MyEDS_CaptionString, NrmFont)


                    ' Row top plus a centring offset: with 18-pixel rows and 13-pixel text, row 2
                    ' starts at 2 * 20 + 2.5 = 42.5.
                    RowTop = (((LineCount) * (m_lineHeight + 2)) + ((m_lineHeight - Stringwidth.Height) / 2))
                    gfxBuffer.DrawString(MyEDS_CaptionString, NrmFont, Deklarationen.Brush, ((ColumnWidth - Stringwidth.Width) / 2), RowTop)

                    columnLeftPos = ColumnWidth + 2
                    Dim mystring As String = MyEDS_Entry.LeckageInPercentString
                    Stringwidth = ViewUtils.getTextSize(mystring, NrmFont)

                    gfxBuffer.DrawString(mystring, NrmFont, Deklarationen.Brush, columnLeftPos + ((ColumnWidth - Stringwidth.Width) / 2), RowTop)
                    columnLeftPos += (ColumnWidth + 2)

                    mystring = MyEDS_Entry.ApnoeHypopnoeIndexString

                    Stringwidth = ViewUtils.getTextSize(mystring, NrmFont)

                    ' AHI values are drawn in red only when the event filter is not TenSeconds and
                    ' the limits menu item is visible. PnlEDS_MouseMove uses the same test to
                    ' decide whether to show the hint.
                    If (Not devicelog.DeviceLogs.EventFilterMode = devicelog.EnumEventTimeFilter.TenSeconds) And (Deklarationen.PRFrmMain.MnuLimits.Visible) Then
                        Deklarationen.Brush.Color = Color.Red
                    End If

                    gfxBuffer.DrawString(mystring, NrmFont, Deklarationen.Brush, columnLeftPos + ((ColumnWidth - Stringwidth.Width) / 2), RowTop)
                    Deklarationen.Brush.Color = Color.Black

                    ' The hint area starts at the Day row's AHI cell: its left edge is the AHI
                    ' column and its top is the first data row.
                    If Key = devicelog.EDS_Entry.AverageEnum.Day Then
                        m_AHImouseHintRegion.X = CInt(columnLeftPos)
                        m_AHImouseHintRegion.Y = m_lineHeight + 2
                    End If

                    ' Width and height are set again on every row, so after the loop the height
                    ' covers all the data rows drawn: three rows of 20 pixels give 60.
                    m_AHImouseHintRegion.Width = CInt(ColumnWidth)
                    m_AHImouseHintRegion.Height = LineCount * (m_lineHeight + 2)

                    columnLeftPos += (ColumnWidth + 2)

                    mystring = MyEDS_Entry.AverageUsageHoursString

                    Stringwidth = ViewUtils.getTextSize(mystring, NrmFont)
                    gfxBuffer.DrawString(mystring, NrmFont, Deklarationen.Brush, columnLeftPos + ((ColumnWidth - Stringwidth.Width) / 2), RowTop)

                    LineCount += 1

                End If

            Next

            ' The finished table is shown in one copy and kept as m_EDSimageBuffer. The previous
            ' buffer is disposed first.
            gfx = PnlEDS.CreateGraphics
            gfx.DrawImageUnscaled(gfxBackBuffer, 0, 0)
            If Not m_EDSimageBuffer Is Nothing Then m_EDSimageBuffer.Dispose()
            m_EDSimageBuffer = gfxBackBuffer

        Catch ex As Exception
            Log.ErrorFormat("error while paint EDS table in method paintEDSTable , error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            ' NrmFont is the panel's own font, so only the objects created in this method are
            ' disposed.
            If Not gfx Is Nothing Then gfx.Dispose()
            If Not gfxBuffer Is Nothing Then gfxBuffer.Dispose()
            If Not GridPen Is Nothing Then GridPen.Dispose()
            If Not CaptionFont Is Nothing Then CaptionFont.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' paints the table head
    ''' </summary>
    Private Sub paintTableCaption()
        Dim gfx As System.Drawing.Graphics = Nothing
        Dim CaptionFont As New Font(pnlProtocol.Font, FontStyle.Bold)
        Dim brush As New SolidBrush(Color.Black)
        Dim GridPen As New Pen(pnlProtocol.BackColor, 2)
        Dim lastColumnLeft As Single
        Dim lastRowTop As Single
        Dim DateStringwidth As Size
        Dim FromStringwidth As Size
        Dim UntilStringwidth As Size
        Dim DurationStringwidth As Size
        Dim headerTextDeltaY As Single

        Try

            If m_imageBuffer Is Nothing Then
                Return
            End If

            lastColumnLeft = pnlProtocol.Left

            DateStringwidth = ViewUtils.getLabelSize(pnlProtocol, m_dateLabel)
            FromStringwidth = ViewUtils.getLabelSize(pnlProtocol, m_fromLabel)
            UntilStringwidth = ViewUtils.getLabelSize(pnlProtocol, m_untilLabel)
            DurationStringwidth = ViewUtils.getLabelSize(pnlProtocol, m_durationLabel)

            gfx = Graphics.FromImage(m_imageBuffer)
            lastRowTop = 0
            brush.Color = Color.White
            ' Only the caption row's height is cleared. The rows below belong to paintEmptyRows.
            gfx.FillRectangle(brush, New RectangleF(0, 0, pnlProtocol.Width, m_lineHeight))

            ' Separators are 2 pixels wide and sit right after each of the first three columns,
            ' matching the 2-pixel step added after each column.
            For i As Integer = 0 To 2
                lastColumnLeft += m_ColumnWidth
                gfx.DrawLine(GridPen, lastColumnLeft, lastRowTop, lastColumnLeft, lastRowTop + m_lineHeight)
                lastColumnLeft += 2
            Next

            lastColumnLeft = pnlProtocol.Left

            ' Vertical offset that centres the label text in the caption row, taken from the date
            ' label's height.
            headerTextDeltaY = CSng(((m_lineHeight - DateStringwidth.Height) / 2))

            lastRowTop = m_upperDataCaptionPos + headerTextDeltaY

            brush.Color = Color.Black
            ' Each label's x is its column's left edge plus half of the space its text leaves
            ' free, so the text sits centred.
            gfx.DrawString(m_dateLabel, CaptionFont, brush, CSng(((m_ColumnWidth - DateStringwidth.Width) / 2)), lastRowTop)

            lastColumnLeft += (m_ColumnWidth + 2)
            gfx.DrawString(m_fromLabel, CaptionFont, brush, lastColumnLeft + CSng(((m_ColumnWidth - FromStringwidth.Width) / 2)), lastRowTop)

            lastColumnLeft += (m_ColumnWidth + 2)
            gfx.DrawString(m_untilLabel, CaptionFont, brush, lastColumnLeft + CSng(((m_ColumnWidth - UntilStringwidth.Width) / 2)), lastRowTop)

            lastColumnLeft += (m_ColumnWidth + 2)
            gfx.DrawString(m_durationLabel, CaptionFont, brush, lastColumnLeft + CSng(((m_ColumnWidth - DurationStringwidth.Width) / 2)), lastRowTop)

        Catch ex As Exception
            Log.ErrorFormat("error while paint table caption, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not gfx Is Nothing Then gfx.Dispose()
            If Not brush Is Nothing Then brush.Dispose()
            If Not GridPen Is Nothing Then GridPen.Dispose()
            If Not CaptionFont Is Nothing Then CaptionFont.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' overpaints the old values in new spaces
    ''' </summary>
    Private Sub paintEmptyRows()
        ' Clears the data area of m_imageBuffer and draws m_lineCount blank rows, each with its
        ' separators, ready for updateDataView to write on.
        Dim gfx As System.Drawing.Graphics = Nothing
        Dim brush As New SolidBrush(Color.Black)
        Dim GridPen As New Pen(pnlProtocol.BackColor, 2)
        Dim lastColumnLeft As Integer
        Dim lastRowTop As Integer

        Try

            If m_imageBuffer Is Nothing Then
                Return
            End If

            gfx = Graphics.FromImage(m_imageBuffer)

            lastRowTop = m_upperDataPos

            'Hintergrund einfärben

            brush.Color = pnlProtocol.BackColor
            ' The whole area under the caption gets the panel background first. This removes rows
            ' left from a longer earlier page, and the gaps between rows keep that colour.
            gfx.FillRectangle(brush, New RectangleF(0, m_upperDataPos, pnlProtocol.Width, pnlProtocol.Height - m_upperDataPos))

            For line As Integer = 0 To m_lineCount - 1
                lastColumnLeft = pnlProtocol.Left
                brush.Color = Color.FromArgb(Me.COLOR_PANEL)
                ' Each row is filled with the program's panel colour across the full panel width.
                gfx.FillRectangle(brush, lastColumnLeft, lastRowTop, pnlProtocol.Width, m_lineHeight) 'Zeilen einfärben

                For i As Integer = 0 To 2
                    lastColumnLeft += m_ColumnWidth
                    gfx.DrawLine(GridPen, lastColumnLeft, lastRowTop, lastColumnLeft, lastRowTop + m_lineHeight)
                    lastColumnLeft += 2
                Next
                ' The next row starts one row height plus the 2-pixel gap lower.
                lastRowTop += (m_lineHeight + yOffset)
            Next

        Catch ex As Exception
            Log.ErrorFormat("error while paint empty rows, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not gfx Is Nothing Then gfx.Dispose()
            If Not brush Is Nothing Then brush.Dispose()
            If Not GridPen Is Nothing Then GridPen.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' updates data view only 
    ''' </summary>
    Private Sub updateDataView()
        ' Writes the texts of the visible entries into the rows that paintEmptyRows prepared. It
        ' returns without drawing when there is no buffer, no device or no data.
        Dim gfx As System.Drawing.Graphics = Nothing
        Dim brush As New SolidBrush(Color.Black)
        Dim lastColumnLeft As Single
        Dim lastRowTop As Single
        Dim DateStringwidth As Size
        Dim FromStringwidth As Size
        Dim DurationStringwidth As Size
        Dim deltaYtoCenter As Single

        Try

            If m_imageBuffer Is Nothing Then
                Return
            End If

            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                Return
            End If

            If Not devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.HasComplianceOrTherapyData Then
                Return
            End If

            gfx = System.Drawing.Graphics.FromImage(m_imageBuffer)
            ' Widths are measured from sample strings in the same formats, so every cell in a
            ' column starts at the same x instead of being centred on its own text.
            DateStringwidth = ViewUtils.getLabelSize(pnlProtocol, DateTime.Now.ToString("dd.MM.yyyy"))
            FromStringwidth = ViewUtils.getLabelSize(pnlProtocol, DateTime.Now.ToString("HH:mm"))
            DurationStringwidth = ViewUtils.getLabelSize(pnlProtocol, DateTime.Now.ToString("HH:mm") & " h")

            deltaYtoCenter = CSng(((m_lineHeight - DateStringwidth.Height) / 2))

            lastRowTop = m_upperDataPos

            Dim sorter As New devicelog.ComplianceTherapyDataListSorter(m_complianceTherapyList)

            ' Entries are ordered by start before rows are picked, so the rows show the sessions
            ' in start order beginning at m_upperDataIndex.
            sorter.sortByStart()

            Dim data As devicelog.Compliance

            Dim wkstring As String
            Dim wkFrom As String
            Dim wkUntil As String
            Dim wkDuration As String


            For i As Integer = 0 To m_lineCount - 1
                ' Row i shows entry i + m_upperDataIndex. With a top index of 21 and 9 rows,
                ' entries 21 to 29 of 30 are shown.
                data = CType(sorter.Data.Item(i + m_upperDataIndex), devicelog.Compliance)

                wkstring = devicelog.ComplianceTherapyDataFormater.getDayString(data)
                wkDuration = devicelog.ComplianceTherapyDataFormater.getDurationHourString(data)
                wkFrom = devicelog.ComplianceTherapyDataFormater.getFromTimeString(data)
                wkUntil = devicelog.ComplianceTherapyDataFormater.getUntilTimeString(data)

                lastColumnLeft = pnlProtocol.Left

                gfx.DrawString(wkstring, pnlProtocol.Font, brush, lastColumnLeft + CSng(((m_ColumnWidth / 2) - (DateStringwidth.Width / 2))), lastRowTop + deltaYtoCenter)
                lastColumnLeft += (m_ColumnWidth + 2)
                gfx.DrawString(wkFrom, pnlProtocol.Font, brush, lastColumnLeft + CSng(((m_ColumnWidth / 2) - (FromStringwidth.Width / 2))), lastRowTop + deltaYtoCenter)
                lastColumnLeft += (m_ColumnWidth + 2)
                ' The until column reuses the width measured for the from column, since both are
                ' times in the same format.
                gfx.DrawString(wkUntil, pnlProtocol.Font, brush, lastColumnLeft + CSng(((m_ColumnWidth / 2) - (FromStringwidth.Width / 2))), lastRowTop + deltaYtoCenter)
                lastColumnLeft += (m_ColumnWidth + 2)
                gfx.DrawString(wkDuration, pnlProtocol.Font, brush, lastColumnLeft + CSng(((m_ColumnWidth / 2) - (DurationStringwidth.Width / 2))), lastRowTop + deltaYtoCenter)

                lastRowTop += m_lineHeight + yOffset

            Next

        Catch ex As Exception
            Log.ErrorFormat("error while update view, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not gfx Is Nothing Then gfx.Dispose()
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' updates the statistic fields
    ''' </summary>
    Private Sub paintStatistics()
        ' Draws the four summary panels straight onto the screen (recording period, therapy days,
        ' total usage and average per day). Each panel shows its label on the left and its value
        ' right-aligned.
        Dim gfx As System.Drawing.Graphics = Nothing
        Dim range As Size
        Dim brush As New SolidBrush(Color.Black)
        Dim lastCellLeft As Single
        Dim lastCellTop As Single
        Dim cellWidth As Single
        Dim cellHeight As Single
        Dim deltaYtoCenter As Single

        Try

            ' The brush is disposed here because this return skips the inner Finally blocks that
            ' would otherwise dispose it.
            If Not Me.Visible Then
                brush.Dispose()
                Return
            End If

            ' The centring offset from the recording-period panel is used for all four panels.
            range = ViewUtils.getLabelSize(pnlUsageRange, m_usageRangeLabel)
            deltaYtoCenter = CSng(((pnlUsageRange.Height - range.Height) / 2))
            lastCellTop = 0
            cellWidth = pnlUsageRange.Width
            cellHeight = pnlUsageRange.Height

            ' Each panel has its own Try, so a failure in one value still lets the others draw.
            Try
                gfx = pnlUsageRange.CreateGraphics
                brush.Color = Color.FromArgb(Me.COLOR_PANEL)
                gfx.FillRectangle(brush, New RectangleF(0, 0, cellWidth, cellHeight))
                brush.Color = Color.Black
                gfx.DrawString(m_usageRangeLabel, pnlProtocol.Font, brush, 2, deltaYtoCenter)
                Dim wkSize As Size = ViewUtils.getLabelSize(pnlUsageRange, TimeRangeOfUsage)
                ' The value is right-aligned: its x is the panel width minus the text width minus
                ' 2.
                gfx.DrawString(TimeRangeOfUsage, pnlProtocol.Font, brush, pnlUsageRange.Width - (wkSize.Width + 2), deltaYtoCenter)
            Catch ex As Exception
                Log.ErrorFormat("error while paint statistics, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            Finally
                If Not gfx Is Nothing Then
                    gfx.Dispose()
                    gfx = Nothing
                End If

            End Try

            Try
                gfx = pnlTherapyDays.CreateGraphics

                brush.Color = Color.FromArgb(Me.COLOR_PANEL)
                gfx.FillRectangle(brush, New RectangleF(0, 0, cellWidth, cellHeight))
                brush.Color = Color.Black
                gfx.DrawString(m_therapyDaysLabel, pnlProtocol.Font, brush, 2, deltaYtoCenter)
                gfx.DrawString(UsedTherapyDays, pnlProtocol.Font, brush, pnlUsageRange.Width - (ViewUtils.getLabelSize(pnlTherapyDays, UsedTherapyDays).Width + 2), deltaYtoCenter)
            Catch ex As Exception
                Log.ErrorFormat("error while paint statistics, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            Finally
                If Not gfx Is Nothing Then
                    gfx.Dispose()
                    gfx = Nothing
                End If

            End Try

            Try
                gfx = pnlAllUsage.CreateGraphics
                brush.Color = Color.FromArgb(Me.COLOR_PANEL)
                gfx.FillRectangle(brush, New RectangleF(0, 0, cellWidth, cellHeight))
                brush.Color = Color.Black
                gfx.DrawString(m_allUsageLabel, pnlProtocol.Font, brush, 2, deltaYtoCenter)
                gfx.DrawString(DurationOfUsage, pnlProtocol.Font, brush, pnlUsageRange.Width - (ViewUtils.getLabelSize(pnlAllUsage, DurationOfUsage).Width + 2), deltaYtoCenter)
            Catch ex As Exception
                Log.ErrorFormat("error while paint statistics, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            Finally
                If Not gfx Is Nothing Then
                    gfx.Dispose()
                    gfx = Nothing
                End If

            End Try

            Try
                gfx = pnlAverageUsage.CreateGraphics
                brush.Color = Color.FromArgb(Me.COLOR_PANEL)
                gfx.FillRectangle(brush, New RectangleF(0, 0, cellWidth, cellHeight))
                brush.Color = Color.Black
                gfx.DrawString(m_averageUsageLabel, pnlProtocol.Font, brush, 2, deltaYtoCenter)
                gfx.DrawString(AverageDayUsage, pnlProtocol.Font, brush, pnlUsageRange.Width - (ViewUtils.getLabelSize(pnlAverageUsage, AverageDayUsage).Width + 2), deltaYtoCenter)
            Catch ex As Exception
                Log.ErrorFormat("error while paint statistics, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            Finally
                If Not gfx Is Nothing Then
                    gfx.Dispose()
                    gfx = Nothing
                End If
                ' The brush is shared by all four blocks, so it is disposed only after the last
                ' one.
                If Not brush Is Nothing Then brush.Dispose()
            End Try
        Catch ex As Exception
            Log.ErrorFormat("error while paint statistics, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "listeners"

    ''' <summary>
    ''' Die Methode dient dazu sich als Listener zum Frm_Main hinzuzufügen, um so das Event Sprachwechsel
    ''' auffangen zu können
    ''' </summary>
    Public Sub registerLanguageChangeListener(ByRef mainForm As FrmMain)
        ' A Nothing form is ignored. Otherwise the form's LanguageChanged event is wired to
        ' OnLanguageChanged.
        If Not mainForm Is Nothing Then
            AddHandler mainForm.LanguageChanged, AddressOf OnLanguageChanged
        End If
    End Sub


    ''' <summary>
    ''' Delegate zum auffangen des Sprachwechsels und neu Laden der Daten
    ''' </summary>
    Private Sub OnLanguageChanged()
        ' The strings are loaded first, so that createView and the two table paints use the new
        ' language.
        getCurrentResourceStrings()
        createView()
        paintTherapyView()
        paintEDSTable()
    End Sub

#End Region


    ''' <summary>
    ''' The components must exist before the row height is measured on pnlProtocol, and the captions
    ''' are loaded before any paint can use them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' The row height is 1.4 times the height of a date label: a 13-pixel label gives 18.
        m_lineHeight = ViewUtils.getLabelSize(pnlProtocol, Date.Now.ToString("dd.MM.yyyy")).Height * 1.4
        ' The rows and the totals are filled with the program's panel colour, taken as an ARGB value.
        COLOR_PANEL = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL).ToArgb()

        getCurrentResourceStrings()
    End Sub

    Private Sub FrmTherapyProtocol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The DeviceModel listeners are added once the form loads.
        registerListener()

    End Sub

    ''' <summary>
    ''' Handles DeviceModel's NextComplianceTherapyInterpreted event by reloading the data and
    ''' redrawing both tables on the UI thread.
    ''' </summary>
    Private Sub OnNextComplianceTherapyInterpreted()

        Try

            ' A hidden form ignores the event. When it is shown, Shown calls showView, which loads
            ' the data again.
            If Not Me.Visible Then
                Return
            End If

            If Not Me.pnlProtocol.InvokeRequired Then

                createView()
                paintTherapyView()
                paintEDSTable()

            Else
                ' Re-posts this handler to the UI thread without waiting for it.
                Dim render As New devicelog.ComplianceTherapyInterpretedDelegate(AddressOf OnNextComplianceTherapyInterpreted)
                Me.BeginInvoke(render)
            End If


        Catch ex As Exception
            Log.ErrorFormat("Error in method OnComplianceTherapyInterpreted " & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub FrmTherapyProtocol_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Showing the form always reloads the data and layout.
        Me.showView()
    End Sub

    Private Sub FrmTherapyProtocol_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the protocol bitmap when the form is disposed.
        If Not m_imageBuffer Is Nothing Then
            m_imageBuffer.Dispose()
            m_imageBuffer = Nothing
        End If
    End Sub

    Private Sub FrmTherapyProtocol_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Closing is cancelled and the form hidden, so the same instance is reused with its
        ' buffers and DeviceModel handlers. Escape goes through here as well. A modal dialog
        ' is kept by its Close anyway (and under Mono a hidden modal dialog leaves its owner
        ' disabled), so only a form shown without ShowDialog is hidden here.
        If Me.Modal Then Return
        e.Cancel = True
        Me.Hide()
    End Sub

    Private Sub pnlProtocol_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlProtocol.MouseMove
        ' Focus follows the mouse so that the panel receives MouseWheel events.
        If pnlProtocol.CanFocus Then pnlProtocol.Focus()
    End Sub

    Private Sub pnlProtocol_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlProtocol.MouseWheel

        If vscrollProt.Visible Then
            ' A negative Delta is a turn toward the user, which scrolls down one entry. A positive
            ' Delta scrolls up one entry.
            If e.Delta < 0 Then
                ' With a Maximum of 29 and 9 rows, the last step down is taken from 20 to 21, the
                ' same limit as the clamp in prepareViewLogistics.
                If (vscrollProt.Value + m_lineCount) <= vscrollProt.Maximum Then vscrollProt.Value += 1
            Else
                If vscrollProt.Value > vscrollProt.Minimum Then vscrollProt.Value -= 1
            End If
        End If

    End Sub

    Private Sub pnlProtocol_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlProtocol.Paint
        ' Repaints from the buffer pipeline, so exposed areas of the panel are drawn again.
        paintTherapyView()
    End Sub

    Private Sub PnlEDS_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlEDS.Paint
        Call paintEDSTable()

    End Sub

    Private Sub PnlEDS_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlEDS.SizeChanged
        ' A new size means a new bitmap size and column width, so the table is redrawn.
        Call paintEDSTable()
    End Sub

    Private Sub pnlProtocol_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlProtocol.SizeChanged
        ' The old buffer is dropped so that paintTherapyView creates one of the new size.
        If Not m_imageBuffer Is Nothing Then
            m_imageBuffer.Dispose()
            m_imageBuffer = Nothing
        End If

        MyBase.OnSizeChanged(e)
        ' The layout is worked out again for the new height and width before repainting.
        createView()
        paintTherapyView()

    End Sub

    Private Sub vscrollProt_ValueChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles vscrollProt.ValueChanged
        ' The scroll position becomes the index of the first row shown, and the rows are redrawn
        ' from it.
        m_upperDataIndex = vscrollProt.Value
        paintTherapyView()
    End Sub

    Private Sub FrmTherapyProtocol_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' The window title is set from the resource caption whenever the form is shown or hidden.
        Me.Text = m_captionLabel
    End Sub

    Private Sub pnlAllUsage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlAllUsage.Paint
        ' Each statistics panel's Paint event redraws all four panels.
        paintStatistics()
    End Sub

    Private Sub pnlAverageUsage_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlAverageUsage.Paint
        paintStatistics()
    End Sub

    Private Sub pnlTherapyDays_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTherapyDays.Paint
        paintStatistics()
    End Sub

    Private Sub pnlUsageRange_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlUsageRange.Paint
        paintStatistics()
    End Sub

    Private Sub FrmTherapyProtocol_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Close goes through the Closing handler, which hides a non-modal form instead of
            ' closing it.
            Me.Close()
        End If
    End Sub

    Private Sub PnlEDS_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlEDS.MouseMove
        If PnlEDS.CanFocus Then PnlEDS.Focus()

        ' The hint is shown only under the same condition that draws the AHI values in red.
        If (Not devicelog.DeviceLogs.EventFilterMode = devicelog.EnumEventTimeFilter.TenSeconds) And (Deklarationen.PRFrmMain.MnuLimits.Visible) Then
            Call paintMouseHint()
        End If

    End Sub

    Private Sub PnlEDS_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlEDS.MouseLeave
        Dim gfx As Graphics

        ' Once the mouse leaves, the table is copied back without the hint. Nothing happens before
        ' the first EDS paint.
        If PnlEDS.CanFocus Then
            PnlEDS.Focus()
            If m_EDSimageBuffer Is Nothing Then
                Return
            End If
            gfx = PnlEDS.CreateGraphics
            gfx.DrawImageUnscaled(m_EDSimageBuffer, 0, 0)
            gfx.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Shows a boxed note with its bottom-right corner at the mouse while the pointer is inside the
    ''' AHI area, and otherwise shows the plain table.
    ''' </summary>
    Private Sub paintMouseHint()
        Dim gfx As Graphics = Nothing
        Dim brush As New SolidBrush(Color.White)
        Dim Pen As New Pen(ColorTranslator.FromOle(Deklarationen.COLOR_RED))

        ' Screen coordinates are turned into PnlEDS client coordinates to match the hint area.
        Dim mousepos As Point = MousePosition
        mousepos = PnlEDS.PointToClient(mousepos)

        Try

            If m_EDSimageBuffer Is Nothing Then
                Return
            End If


            gfx = PnlEDS.CreateGraphics
            ' The clean table is drawn first, which also erases a hint drawn at an earlier mouse
            ' position.
            gfx.DrawImageUnscaled(m_EDSimageBuffer, 0, 0)

            ' Outside the AHI column, only the clean table stays on screen.
            If (mousepos.X < m_AHImouseHintRegion.Left) Or (mousepos.X > m_AHImouseHintRegion.Right) Then
                Return
            End If

            ' The vertical test has the top of the first data row as its upper limit and
            ' PnlEDS.Bottom as its lower limit.
            If (mousepos.Y < m_AHImouseHintRegion.Top) Or (mousepos.Y > PnlEDS.Bottom) Then
                Return
            End If

            Dim mystring As String = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 22, "Calculated for events longer than 10 seconds.") ' "Für Ereignisse länger als 10 Sekunden ermittelt."
            Dim stringsize As Size = ViewUtils.getTextSize(mystring, PnlEDS.Font)

            ' The box is 20% wider and 50% taller than the text: text of 200 by 14 pixels gives a
            ' box of 240 by 21.
            Dim mysize = New Size(CInt(stringsize.Width + (stringsize.Width * 0.2)), CInt(stringsize.Height + stringsize.Height * 0.5))

            gfx.FillRectangle(brush, mousepos.X - mysize.Width, mousepos.Y - mysize.Height, mysize.Width, mysize.Height)
            gfx.DrawRectangle(Pen, mousepos.X - mysize.Width, mousepos.Y - mysize.Height, mysize.Width, mysize.Height)

            brush.Color = ColorTranslator.FromOle(Deklarationen.COLOR_RED)

            ' The text is centred in the box. With the sizes above it starts 20 pixels from the
            ' box's left edge and 3.5 pixels (rounded by CInt) from its top.
            Dim stringlefttop As Integer = CInt(mousepos.Y - mysize.Height + (mysize.Height - stringsize.Height) / 2)
            Dim strleft As Integer = CInt(mousepos.X - mysize.Width + (mysize.Width - stringsize.Width) / 2)

            gfx.DrawString(mystring, PnlEDS.Font, brush, strleft, stringlefttop)

        Catch ex As Exception
            Log.ErrorFormat("error while paint hint window in Therapiecalendar protocol, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not gfx Is Nothing Then gfx.Dispose()
            If Not Pen Is Nothing Then Pen.Dispose()
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub

End Class
End Namespace
