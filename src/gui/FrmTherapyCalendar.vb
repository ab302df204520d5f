' Draws a scrollable therapy calendar with one row per day. Each row has a 24-hour band labelled
' from 12 through 0 back to 12, holding pressure-coloured bars for therapy days and grey intervals
' for compliance days, plus date and duration columns and, for EDS-type devices, AHI and leakage
' columns. Device-model events and the display radio buttons rebuild m_complianceTherapyList
' through prepareDataList. prepareViewLogistics then recomputes row count and scroll range, and
' paintTherapyView renders scale, rows and data into the off-screen m_imageBuffer before copying
' it to pnlTherapy in one call. Event handlers called off the UI thread re-post themselves with
' BeginInvoke, and m_hasToPaint (set by showView, cleared on Deactivate) gates all drawing and
' filter-panel layout.
Imports System.Drawing.Graphics
Imports System.Drawing.Bitmap
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ObdeRa.devicelog
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.view
Imports ObdeRa.gui.Deklarationen
Imports log4net
Imports ObdeRa.config

Namespace gui
''' <summary>
''' The fields below hold layout measurements written by paintTherapyScala and prepareViewLogistics
''' and read by every later paint, hit test and scroll calculation. They are only meaningful after
''' both have run in the current pass, so any new drawing or mouse code has to keep that order.
''' </summary>
Public Class FrmTherapyCalendar

    ''' <summary>
    ''' One logger shared by all instances, named after the declaring type.
    ''' </summary>
    Shared ReadOnly log As ILog = _
    LogManager.getLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Horizontal margin in pixels. It pads every info column on both sides (added twice to
    ''' m_InfoColumnWidth), separates the first column from the panel edge and also serves as a
    ''' vertical margin in the mouse hint box.
    ''' </summary>
    Private Const xOFFSET As Integer = 10
    ''' <summary>
    ''' Gap between rows.
    ''' </summary>
    Private Const yOFFSET As Integer = 5
    Private Const xCOLDIST As Integer = 5

    ''' <summary>
    ''' OLE colour integers built with RGB and converted with ColorTranslator.FromOle at each use.
    ''' BACKGROUND fills each row band; GRID draws the hour lines, the thick bars at both ends of
    ''' the band and the date and duration texts in updateDataView.
    ''' </summary>
    Public Shared COLOR_NIGHTLINES_BACKGROUND As Integer = RGB(180, 180, 170)
    Public Shared COLOR_NIGHTLINES_GRID As Integer = RGB(100, 100, 100)

    ''' <summary>
    ''' Clamp range for the pressure step in paintDiscretePressureBar. After clamping, the step is
    ''' shifted so that MIN maps to index 0 of m_colorList: 4 gives index 0 and 30 gives index 26,
    ''' which is exactly the last entry of the 27-colour table.
    ''' </summary>
    Public Const MIN_PRESSURE_SCALA As Integer = 4
    Public Const MAX_PRESSURE_SCALA As Integer = 30

    ''' <summary>
    ''' Grey used for compliance-day intervals in updateDataView and for the device-usage sample box
    ''' in the legend.
    ''' </summary>
    Private COLOR_DEVICEUSAGE As Integer = RGB(140, 140, 140)
    ''' <summary>
    ''' Used for the mouse-hint cursor line, the hint frame and the hint text.
    ''' </summary>
    Private COLOR_RED As Integer = RGB(150, 0, 0)

    ''' <summary>
    ''' Preset for marking therapy days. markTherapyDays counts TherapyDay entries in list order and
    ''' marks the first 14, 30 or 60, or all of them. NoOne and NotSpezified leave every day
    ''' unmarked. NotSpezified is also what UpdateTherapyDaysSelectionControls uses when the current
    ''' marks match no preset, so that all buttons are unchecked.
    ''' </summary>
    Public Enum TherapySelectionCount
        NotSpezified = 0
        NoOne = 1
        LastForteen = 2
        LastThirty = 3
        LastSixty = 4
        all = 5
    End Enum

    ''' <summary>
    ''' Width of each side column (date, duration and, for EDS devices, AHI and leakage).
    ''' paintTherapyScala recomputes it on every paint as the widest header or sample text plus 2 *
    ''' xOFFSET, so it follows language changes.
    ''' </summary>
    Private m_InfoColumnWidth As Single
    ''' <summary>
    ''' Pixels per hour of the 24-hour band. Minutes map to pixels at m_hourWidth / 60, which every
    ''' bar, hint and hit test uses.
    ''' </summary>
    Private m_hourWidth As Single
    ''' <summary>
    ''' Rows visible at once: the smaller of the rows that fit and the rows in the list, and 0 for
    ''' an empty list. Mouse code does nothing while it is 0.
    ''' </summary>
    Private m_lineCount As Integer
    ''' <summary>
    ''' Row height, set once in the constructor; the row pitch is this plus yOFFSET.
    ''' </summary>
    Private m_lineHeight As Single
    ''' <summary>
    ''' Index in m_complianceTherapyList of the topmost visible row. It follows vscrollTherapy.Value
    ''' and is reset to 0 or clamped by prepareViewLogistics.
    ''' </summary>
    Private m_upperDataIndex As Integer
    ''' <summary>
    ''' Y of the hour-label line, and the Y of the first data row, both derived from the date label
    ''' height in prepareViewLogistics.
    ''' </summary>
    Private m_upperTherapyScalaPos As Integer
    Private m_upperTherapyDataPos As Single

    ''' <summary>
    ''' Off-screen bitmap the size of pnlTherapy. It is created on demand in paintTherapyView, and
    ''' disposed and set to Nothing on resize and on dispose so the next paint re-creates it at the
    ''' current size.
    ''' </summary>
    Private m_imageBuffer As Bitmap = Nothing

    ''' <summary>
    ''' Rows in display order, index 0 at the top. It mixes TherapyDay rows, ComplianceDay rows and
    ''' empty ComplianceDay placeholders for days without data; every consumer tests the element
    ''' type before casting.
    ''' </summary>
    Private m_complianceTherapyList As System.Collections.IList
    ''' <summary>
    ''' Last preset chosen through a selection radio button. The interpretation handlers reapply it
    ''' after a rebuild so that the marks stay in line with the checked button.
    ''' </summary>
    Private m_CurTherapyDaySelection As TherapySelectionCount
    ''' <summary>
    ''' One colour per pressure step, in scale order. It is filled by initPressureColors or
    ''' initST30PressureColors depending on the device.
    ''' </summary>
    Public m_colorList As System.Collections.IList

    ''' <summary>
    ''' Localised texts. getCurrentResourceStrings fills them on construction and on language
    ''' change, paintTherapyScala and paintPressureScala draw or measure some of them, and
    ''' layoutFilterView copies the rest onto the controls.
    ''' </summary>
    Private m_dateString As String
    Private m_usageString As String
    Private m_LeckageString As String
    Private m_deviceUsageString As String
    Private m_pressureString As String
    Private m_SelectionLabelText As String
    Private m_DisplayLabelText As String
    Private m_selectAllString As String
    Private m_select14DaysString As String
    Private m_select30DaysString As String
    Private m_select60DaysString As String
    Private m_selectNoDayString As String
    Private m_DisplayAllDaysString As String
    Private m_DisplayOnlyTherapyDaysString As String
    Private m_allUsageString As String
    Private m_averageUsagePerDayString As String
    Private m_protocollBtnString As String

    ''' <summary>
    ''' Protocol dialog opened by both protocol buttons. It is closed when this form deactivates and
    ''' disposed with it.
    ''' </summary>
    Public m_protocolView As FrmTherapyProtocol

    ''' <summary>
    ''' Paint gate: paintTherapyView and layoutFilterView return at once while it is False. showView
    ''' sets it and Deactivate clears it, so an inactive form skips the expensive redraw.
    ''' </summary>
    Private m_hasToPaint As Boolean

    ''' <summary>
    ''' Result of a mouse hit test: the time under the cursor, the pressure found at that time, and
    ''' the interval that contains it. paintMouseHint turns it into hint text.
    ''' </summary>
    Private Class PresentableTherapyInformations
        ''' <summary>
        ''' -1 means no pressure entry covered the time. paintMouseHint compares against -1 to
        ''' choose between pressure text and interval-only text.
        ''' </summary>
        Private m_pressure As Single = -1
        Public Property Pressure() As Single
            Get
                Return m_pressure
            End Get
            Set(ByVal value As Single)
                m_pressure = value
            End Set
        End Property

        Private m_time As Date
        Public Property Time() As Date
            Get
                Return m_time
            End Get
            Set(ByVal value As Date)
                m_time = value
            End Set
        End Property

        ''' <summary>
        ''' Stays Nothing when no therapy or compliance interval contains the time, and
        ''' paintMouseHint then draws no range.
        ''' </summary>
        Private m_range As TimeRange
        Public Property Range() As TimeRange
            Get
                Return m_range
            End Get
            Set(ByVal value As TimeRange)
                m_range = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Gets a ArrayList reference to the TherapyCalenderList 
    ''' which is the main List for Therapy Visualisation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Date:  27.08.2008 
    ''' </remarks>
    ''' 
    Public ReadOnly Property TherapyCalendarList() As ArrayList
        Get
            ' Returns the list held by the form, not a copy. The list is only cleared and
            ' refilled, never replaced, so the reference stays valid across rebuilds.
            Return m_complianceTherapyList
        End Get
    End Property

    ''' <summary>
    ''' Gets a ArrayList reference to the TherapyColorList 
    '''  which is used for defineing pressure colors 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Date:  27.08.2008 
    ''' </remarks>
    ''' 
    Public ReadOnly Property TherapyColorList() As ArrayList
        Get
            ' The same list object is cleared and refilled by the colour-table methods, so its
            ' contents depend on the device seen by the last initColorSchema.
            Return m_colorList
        End Get
    End Property

    ''' <summary>
    ''' Tells prepareDataList whether to clear the rows and rebuild them (every reason except
    ''' NextTherapyInterpreted) or to merge new days into the existing rows.
    ''' </summary>
    Public Enum PreparingReason
        DataDeleting = 0
        TherapyFiltered = 1
        TherapyInterpreted = 2
        NextTherapyInterpreted = 3
        CreateView = 4
    End Enum

    '; Konstruktor
    ''' <summary>
    ''' Creates a new instance of the FrmTherapyCalendar class
    ''' </summary>
    Public Sub New(ByVal selectAllTherapies As Boolean, _
                   ByVal selectAllUnusedTherapies As Boolean)
        ' InitializeComponent has to run first because label measuring, the radio buttons and the
        ' list setup below all use the designer controls.
        MyBase.New()

        InitializeComponent()

        ' Row height is 1.6 times the height of a sample date in the panel font, which leaves
        ' space above and below the text. Example: a 16-pixel label gives 25.6, or a pitch of 30.6
        ' with yOFFSET.
        Dim labelDimension As Size = ViewUtils.getLabelSize(pnlTherapy, Date.Now.ToString("dd.MM.yyyy"))
        m_lineHeight = labelDimension.Height * 1.6
        ' Both lists are created once here. Later code only clears and refills them, so references
        ' handed out through the properties stay current.
        m_complianceTherapyList = New ArrayList
        m_colorList = New ArrayList

        RdBtn14Days.Select()

        ' Only the second flag affects the display mode: True selects the all-days button (gap
        ' rows shown) and False selects therapy days only.
        initOptions(selectAllTherapies, selectAllUnusedTherapies)
        ' Default colour table, so m_colorList is never empty. initColorSchema may replace it once
        ' a device is known.
        initPressureColors()

        ' Texts have to be loaded before the first layoutFilterView or paint, which read these
        ' fields.
        getCurrentResourceStrings()
        ' Subscribes this instance to the DeviceModel singleton events; each handler switches to
        ' the UI thread on its own.
        registerListener()

        m_protocolView = New FrmTherapyProtocol

    End Sub

#Region "registerListeners"

    Private Sub registerListener()

        ' The interpretation, deletion and filter events can be raised by worker code. Each target
        ' method checks InvokeRequired before touching controls.
        AddHandler DeviceModel.getInstance().FirstComplianceTherapyInterpreted, AddressOf OnComplianceTherapyInterpreted
        AddHandler DeviceModel.getInstance().NextComplianceTherapyInterpreted, AddressOf OnNextComplianceTherapyInterpreted
        AddHandler DeviceModel.getInstance().ComplianceTherapyDelete, AddressOf OnComplianceTherapyDeleted
        AddHandler DeviceModel.getInstance().TherapyTimeFilterChanged, AddressOf OnTherapyFiltered

    End Sub
#End Region

#Region "raised Events"

    ''' <summary>
    ''' Deletion rebuilds the rows from scratch and scrolls back to the top, because the old top
    ''' index may not exist in the shorter list.
    ''' </summary>
    Private Sub OnComplianceTherapyDeleted()

        ' InvokeRequired is True when the call arrives on a thread other than the one that created
        ' the panel. In that case the same method is queued on the UI thread with BeginInvoke and
        ' this call returns without waiting.
        If (Not pnlTherapy.InvokeRequired) Then

            log.InfoFormat(">> event 'ComplianceTherapyDeleted' was catched ")

            Call prepareDataList(PreparingReason.DataDeleting)
            Call prepareViewLogistics()

            ' Reset after prepareViewLogistics so the new scroll range is already in place.
            ' Setting Value raises ValueChanged when it changes, and that handler also repaints.
            m_upperDataIndex = 0
            vscrollTherapy.Value = 0

            paintTherapyView()
            layoutFilterView()

        Else
            Dim aDelegate As New ComplianceTherapyDeleteDelegate(AddressOf OnComplianceTherapyDeleted)
            Me.BeginInvoke(aDelegate)
        End If

    End Sub

    ''' <summary>
    ''' Only texts change, so the rows and vertical geometry are reused. The repaint still
    ''' re-measures column and hour widths in paintTherapyScala, because the new header texts can
    ''' have a different width.
    ''' </summary>
    Private Sub OnLanguageChanged()

        If (Not pnlTherapy.InvokeRequired) Then

            log.InfoFormat(">> event 'LanguageChanged' was catched ")

            getCurrentResourceStrings()
            paintTherapyView()
            layoutFilterView()

        Else
            Dim aDelegate As New LanguageChangedDelegate(AddressOf OnLanguageChanged)
            Me.BeginInvoke(aDelegate)
        End If

    End Sub

    ''' <summary>
    ''' The scroll position is kept. prepareViewLogistics pulls m_upperDataIndex back if the
    ''' filtered list no longer reaches that far.
    ''' </summary>
    Private Sub OnTherapyFiltered()

        If (Not pnlUpper.InvokeRequired) Then

            log.InfoFormat(">> event 'OnTherapyFiltered' was catched ")
            Call prepareDataList(PreparingReason.TherapyFiltered)
            Call prepareViewLogistics()

            paintTherapyView()
            layoutFilterView()

        Else
            Dim aDelegate As New TherapyFilterDelegate(AddressOf OnTherapyFiltered)
            Me.BeginInvoke(aDelegate)
        End If

    End Sub

    ''' <summary>
    ''' After a full rebuild, markTherapyDays reapplies the remembered preset so the Selected flags
    ''' match the checked radio button and the device logs receive a selection event.
    ''' </summary>
    Private Sub OnComplianceTherapyInterpreted()

        If (Not pnlUpper.InvokeRequired) Then

            log.InfoFormat(">> event 'ComplianceTherapyInterpreted' was catched ")

            Call prepareDataList(PreparingReason.TherapyInterpreted)
            Call prepareViewLogistics()
            Call markTherapyDays(m_CurTherapyDaySelection)

            paintTherapyView()
            layoutFilterView()

        Else
            Dim aDelegate As New ComplianceTherapyInterpretedDelegate(AddressOf OnComplianceTherapyInterpreted)
            Me.BeginInvoke(aDelegate)
        End If

    End Sub

    ''' <summary>
    ''' Merge path: prepareDataList keeps the existing rows, adds the days it receives, and the
    ''' preset is reapplied over the whole list.
    ''' </summary>
    Private Sub OnNextComplianceTherapyInterpreted()

        If (Not pnlUpper.InvokeRequired) Then

            log.InfoFormat(">> event 'NextComplianceTherapyInterpreted' was catched ")

            Call prepareDataList(PreparingReason.NextTherapyInterpreted)
            Call prepareViewLogistics()
            Call markTherapyDays(m_CurTherapyDaySelection)

            paintTherapyView()
            layoutFilterView()

        Else
            Dim aDelegate As New NextComplianceTherapyInterpretedDelegate(AddressOf OnNextComplianceTherapyInterpreted)
            Me.BeginInvoke(aDelegate)
        End If

    End Sub

#End Region

#Region "load and building methods"
    ''' <summary>
    ''' Pure lookup with no drawing. Callers refresh the controls afterwards through
    ''' layoutFilterView and paintTherapyView.
    ''' </summary>
    Private Sub getCurrentResourceStrings()

        m_dateString = ResourceTools.getResourceString(PRFrmMain.NightLng, 2, "Date")
        m_usageString = ResourceTools.getResourceString(PRFrmMain.NightLng, 3, "Duration")
        m_LeckageString = ResourceTools.getResourceString(PRFrmMain.DataLng, 25, "Leakage")
        m_deviceUsageString = ResourceTools.getResourceString(PRFrmMain.NightLng, 0)
        m_pressureString = ResourceTools.getResourceString(PRFrmMain.PatLng, 34)

        m_SelectionLabelText = ResourceTools.getResourceString(PRFrmMain.NightLng, 31, "Selection")
        m_DisplayLabelText = ResourceTools.getResourceString(PRFrmMain.NightLng, 32, "Display")

        m_selectAllString = ResourceTools.getResourceString(PRFrmMain.NightLng, 27, "All Days selected")
        m_select14DaysString = ResourceTools.getResourceString( _
                PRFrmMain.NightLng, 24, "Last 14 Days selected")
        m_select30DaysString = ResourceTools.getResourceString(PRFrmMain.NightLng, 25, "Last 30 Days selected")
        m_select60DaysString = ResourceTools.getResourceString(PRFrmMain.NightLng, 26, "Last 60 Days selected")
        m_selectNoDayString = ResourceTools.getResourceString(PRFrmMain.NightLng, 28, "No Selection")
        m_DisplayAllDaysString = ResourceTools.getResourceString(PRFrmMain.NightLng, 29, "All Days")

        m_DisplayOnlyTherapyDaysString = ResourceTools.getResourceString(PRFrmMain.NightLng, 30, "Only Therapy Days")

        m_allUsageString = ResourceTools.getResourceString(PRFrmMain.NightLng, 8)
        m_averageUsagePerDayString = ResourceTools.getResourceString(PRFrmMain.NightLng, 9)

        m_protocollBtnString = ResourceTools.getResourceString(PRFrmMain.NightLng, 10, "Compliance Overview")

    End Sub
    ''' <summary>
    ''' Entry i is the colour for pressure step MIN_PRESSURE_SCALA + i in the calendar bars, and for
    ''' the i-th step from the device minimum in the legend, so the order of the Add calls is the
    ''' scale. The list is cleared first so repeated calls replace rather than append. Any exception
    ''' is only logged.
    ''' </summary>
    Private Sub initPressureColors()
        Try
            m_colorList.Clear()
            ' neue Farben für die Skala der Drucktherapie

            m_colorList.Add(Color.FromArgb(255, 0, 255))
            m_colorList.Add(Color.FromArgb(171, 0, 255))

            m_colorList.Add(Color.FromArgb(0, 0, 150))
            m_colorList.Add(Color.FromArgb(0, 74, 224))
            m_colorList.Add(Color.FromArgb(0, 170, 255))
            m_colorList.Add(Color.FromArgb(0, 255, 255))
            m_colorList.Add(Color.FromArgb(0, 195, 160))
            m_colorList.Add(Color.FromArgb(0, 100, 16))
            m_colorList.Add(Color.FromArgb(0, 180, 0))
            m_colorList.Add(Color.FromArgb(120, 255, 0))
            m_colorList.Add(Color.FromArgb(255, 255, 0))
            m_colorList.Add(Color.FromArgb(255, 192, 0))
            m_colorList.Add(Color.FromArgb(255, 128, 0))
            m_colorList.Add(Color.FromArgb(255, 0, 0))
            m_colorList.Add(Color.FromArgb(150, 18, 5))

            m_colorList.Add(Color.FromArgb(90, 10, 10))

            m_colorList.Add(Color.FromArgb(64, 0, 64))

            m_colorList.Add(Color.FromArgb(185, 255, 185))
            m_colorList.Add(Color.FromArgb(177, 240, 183))

            m_colorList.Add(Color.FromArgb(167, 220, 182))
            m_colorList.Add(Color.FromArgb(157, 202, 181))
            m_colorList.Add(Color.FromArgb(145, 181, 179))
            m_colorList.Add(Color.FromArgb(136, 163, 178))
            m_colorList.Add(Color.FromArgb(126, 145, 176))
            m_colorList.Add(Color.FromArgb(117, 127, 170))
            m_colorList.Add(Color.FromArgb(104, 104, 174))

            m_colorList.Add(Color.FromArgb(110, 95, 160))
            m_colorList.Add(Color.FromArgb(96, 80, 135))
            m_colorList.Add(Color.FromArgb(91, 66, 112))
            m_colorList.Add(Color.FromArgb(87, 54, 90))
            m_colorList.Add(Color.FromArgb(83, 39, 65))
            m_colorList.Add(Color.FromArgb(78, 25, 42))
            m_colorList.Add(Color.FromArgb(74, 12, 20))
            m_colorList.Add(Color.FromArgb(70, 0, 0))
        Catch ex As Exception
            log.ErrorFormat( _
            "error in method initPressureColors" + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Alternative table with 27 entries, one for each clamped step from 4 to 30 in
    ''' paintDiscretePressureBar. It is cleared first like the default table.
    ''' </summary>
    Private Sub initST30PressureColors()
        Try
            m_colorList.Clear()
            ' neue Farben für die Skala der Drucktherapie
            m_colorList.Add(Color.FromArgb(0, 0, 106))
            m_colorList.Add(Color.FromArgb(0, 0, 183))
            m_colorList.Add(Color.FromArgb(0, 42, 255))
            m_colorList.Add(Color.FromArgb(0, 85, 255))
            m_colorList.Add(Color.FromArgb(0, 127, 255))
            m_colorList.Add(Color.FromArgb(0, 170, 255))
            m_colorList.Add(Color.FromArgb(0, 212, 255))
            m_colorList.Add(Color.FromArgb(0, 255, 255))
            m_colorList.Add(Color.FromArgb(96, 253, 174))
            m_colorList.Add(Color.FromArgb(146, 255, 0))
            m_colorList.Add(Color.FromArgb(109, 255, 0))
            m_colorList.Add(Color.FromArgb(65, 236, 0))
            m_colorList.Add(Color.FromArgb(31, 206, 0))
            m_colorList.Add(Color.FromArgb(0, 155, 0))
            m_colorList.Add(Color.FromArgb(0, 105, 0))
            m_colorList.Add(Color.FromArgb(0, 85, 0))
            m_colorList.Add(Color.FromArgb(0, 64, 0))
            m_colorList.Add(Color.FromArgb(191, 191, 0))
            m_colorList.Add(Color.FromArgb(223, 223, 0))
            m_colorList.Add(Color.FromArgb(255, 255, 0))
            m_colorList.Add(Color.FromArgb(255, 232, 0))
            m_colorList.Add(Color.FromArgb(255, 210, 0))
            m_colorList.Add(Color.FromArgb(255, 188, 0))
            m_colorList.Add(Color.FromArgb(255, 166, 0))
            m_colorList.Add(Color.FromArgb(255, 144, 0))
            m_colorList.Add(Color.FromArgb(255, 122, 0))
            m_colorList.Add(Color.FromArgb(255, 100, 0))
        Catch ex As Exception
            log.ErrorFormat( _
            "error in method initST30PressureColors" + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Full build: rows, vertical geometry, colour table, legend, calendar and filter panel.
    ''' initColorSchema must run before the legend and the bars read m_colorList.
    ''' </summary>
    Private Sub createCalendarView()

        log.InfoFormat("select view 'Therapy Calendar'")

        prepareDataList(PreparingReason.CreateView)

        prepareViewLogistics()

        initColorSchema()

        Dim pressureScalaGraphic As Graphics = Nothing
        Try

            ' The legend is drawn directly onto pnlUpper without a buffer, so pnlUpper_Paint draws
            ' it again whenever that panel repaints.
            pressureScalaGraphic = pnlUpper.CreateGraphics()
            paintPressureScala(pressureScalaGraphic, pnlUpper, New PointF(0, 0))

        Finally
            If Not pressureScalaGraphic Is Nothing Then pressureScalaGraphic.Dispose()
        End Try

        paintTherapyView()

        layoutFilterView()

    End Sub

    ''' <summary>
    ''' m_hasToPaint has to be True before createCalendarView, otherwise paintTherapyView and
    ''' layoutFilterView inside it would return without drawing.
    ''' </summary>
    Public Sub showView()

        m_hasToPaint = True
        createCalendarView()
        Me.Activate()
        Me.Show()

    End Sub

    ''' <summary>
    ''' The listed device IDs get the 27-colour table and all other devices get the default table.
    ''' Without a current device, or on any exception (which is swallowed), the table from the
    ''' previous call stays.
    ''' </summary>
    Private Sub initColorSchema()
        Try
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                With DeviceModel.getInstance().CurrentDevice
                    Select Case .ID
                        Case AcceptedDevices.CARATETIST30.ID, _
                             AcceptedDevices.VECTORETIST30.ID, _
                             AcceptedDevices.VECTORETST30.ID, _
                             AcceptedDevices.TREND2ST30.ID, _
                             AcceptedDevices.ICARATETIST30.ID, _
                             AcceptedDevices.MELODY4ST30.ID, _
                             AcceptedDevices.ATMOIVORYST30.ID
                            initST30PressureColors()
                        Case Else
                            initPressureColors()
                    End Select
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "data preparing and counting"
    ''' <summary>
    ''' Builds the rows newest on top when the source lists are in ascending date order. Each
    ''' therapy day is inserted at index 0, with gap days inserted just beneath it. Compliance days
    ''' follow at the boundary from getLastTherapyIndex. Exceptions are logged and leave the list as
    ''' far as it got.
    ''' </summary>
    Private Sub prepareDataList(ByVal aPreparingReason As PreparingReason)

        ' False only for NextTherapyInterpreted. It is passed to the device-log getters and,
        ' together with the skipped Clear, turns the rebuild into a merge.
        Dim takeAllTherapies As Boolean = True

        log.DebugFormat("prepare data list, reason: {0}", _
                        aPreparingReason.ToString)

        Select Case aPreparingReason
            ' Every reason except NextTherapyInterpreted starts from an empty row list.
            Case PreparingReason.DataDeleting, PreparingReason.TherapyFiltered, _
                 PreparingReason.TherapyInterpreted, PreparingReason.CreateView
                'Löschen der bisherigen Kompkmmist Liste
                m_complianceTherapyList.Clear()

            Case PreparingReason.NextTherapyInterpreted

                'Wenn ein neues Compliance EvVent empfangen wurde,
                'schaue ich genauer hin. In diesem Fall nur die
                'Daten für die Anzeige der Tage seit der letzten
                'aktuellen Therapie anzeigen
                takeAllTherapies = False

        End Select


        Try

            Dim currentTherapyDay As TherapyDay = Nothing
            Dim currentComplianceDay As ComplianceDay = Nothing
            ' Both lists are fetched before either is merged, so each can serve as the compare
            ' list when gaps are filled for the other.
            Dim therapyList As System.Collections.IList = getTherapyDaysList(takeAllTherapies)
            Dim complianceList As System.Collections.IList = getComplianceDaysList(takeAllTherapies)

            'Solange tägliche Therapien in der Therapy oder Compliance Headliste vorhanden sind
            'Diese in die Daten-Liste einfügen

            If Not therapyList Is Nothing Then

                ' currentTherapyDay trails one element behind, so every day after the first is
                ' gap-filled against its predecessor in the source list.
                For Each currentDayElement As TherapyDay In therapyList

                    ' ArrayList.IndexOf uses the element's Equals, so a day already present (under
                    ' whatever equality TherapyDay defines) is found instead of being added twice
                    ' during a merge.
                    Dim insertIndex As Integer = m_complianceTherapyList.IndexOf(currentDayElement)

                    Dim isContainedInDataList As Boolean = False

                    If Not insertIndex = -1 Then
                        ' Only a TherapyDay match counts as already present. A ComplianceDay or
                        ' gap row that happens to compare equal does not absorb therapies, and the
                        ' new day is inserted as its own row.
                        If TypeOf (m_complianceTherapyList(insertIndex)) Is TherapyDay Then
                            isContainedInDataList = True
                        End If
                    End If


                    ' An existing day absorbs the incoming therapies, so a merge never creates a
                    ' second row for the same day.
                    If isContainedInDataList Then

                        For Each therapyInfo As Therapy In currentDayElement.Therapies
                            DirectCast(m_complianceTherapyList(insertIndex), _
                             TherapyDay).add(therapyInfo)
                        Next

                    Else

                        'Alle ungenutzten Therapien bis zum übergebenen Datum an die Liste anhägen
                        fillUpWithUnusedTherapies( _
                         currentTherapyDay, currentDayElement, 0, _
                         complianceList)


                        ' Example with therapy days on the 1st and the 4th in all-days mode:
                        ' [1st], then the 2nd and the 3rd are inserted at 0 giving [3rd, 2nd,
                        ' 1st], then the 4th gives [4th, 3rd, 2nd, 1st].
                        m_complianceTherapyList.Insert(0, currentDayElement)

                    End If

                    ' Updated on the merge path too, so the next gap is always measured from the
                    ' element just processed.
                    currentTherapyDay = currentDayElement

                Next

            End If

            ' Computed once after the therapy rows are in place. Every compliance day and its gaps
            ' are inserted at this same index, so each later insert pushes the earlier ones down:
            ' the compliance days C1 and then C2 become [.., C2, C1].
            Dim lastTherapyIndex As Integer = getLastTherapyIndex()

            If Not complianceList Is Nothing Then
                For Each currentDayElement As ComplianceDay In complianceList
                    'Alle ungenutzten Therapien bis zum übergebenen Datum an die Liste anhägen
                    fillUpWithUnusedTherapies( _
                    currentComplianceDay, _
                    currentDayElement, _
                     lastTherapyIndex, _
                     therapyList)

                    m_complianceTherapyList.Insert(lastTherapyIndex, currentDayElement)


                    currentComplianceDay = currentDayElement
                Next
            End If


        Catch ex As Exception
            log.ErrorFormat( _
            "error while prepare data list, error: {0}, stackTrace: {1}", _
            ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first ComplianceDay row that is not a TherapyDay and has a non-zero
    ''' Duration. If there is none it returns the list count, which is 0 for an empty list.
    ''' Examples: [T, T, C(2 h)] gives 2 and [T, T] gives 2. Zero-duration ComplianceDay rows, such
    ''' as the placeholders from fillUpWithUnusedTherapies, are passed over.
    ''' </summary>
    Private Function getLastTherapyIndex() As Integer

        Dim dateValue
        Dim i As Integer

        For i = 0 To (m_complianceTherapyList.Count - 1)
            dateValue = m_complianceTherapyList(i)
            If TypeOf (dateValue) Is ComplianceDay And Not TypeOf (dateValue) Is TherapyDay Then
                If DirectCast(dateValue, ComplianceDay).Duration.TotalSeconds > 0 Then
                    Return i
                End If
            End If
        Next

        If m_complianceTherapyList.Count > 0 Then
            Return m_complianceTherapyList.Count
        End If
        Return 0
    End Function

    ''' <summary>
    ''' PDB and SD_Device sources use the persistent therapy-day list and every other source uses
    ''' the regular one. Without a device an empty list is returned, so callers can iterate it
    ''' directly.
    ''' </summary>
    Private Function getTherapyDaysList(ByVal takeAllTherapies As Boolean) _
                         As IList

        If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
            With DeviceModel.getInstance().CurrentDevice
                If .DataSource.ID = DeviceGroupId.PDB Or .DataSource.ID = _
                 DeviceGroupId.SD_Device Then
                    Return .DeviceLogs.getPersistentTherapyDaysList(takeAllTherapies)
                End If
                Return .DeviceLogs.getTherapyDaysList(takeAllTherapies)
            End With
        End If

        Return New ArrayList
    End Function

    ''' <summary>
    ''' Same fallback as above: an empty list when no device is current.
    ''' </summary>
    Private Function getComplianceDaysList(ByVal takeAllTherapies As Boolean) _
                         As IList
        If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
            With DeviceModel.getInstance().CurrentDevice
                Return .DeviceLogs.getComplianceDaysList(takeAllTherapies)
            End With
        End If

        Return New ArrayList
    End Function

    ''' <summary>
    ''' Looked up for every visible row in updateDataView to find the EDS values with a matching
    ''' date.
    ''' </summary>
    Public Function getEDSDaysList() As IList
        If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
            With DeviceModel.getInstance().CurrentDevice
                Return .DeviceLogs.EDS_DaysList
            End With
        End If

        Return New ArrayList
    End Function

    ''' <summary>
    ''' <para>
    ''' Fügt Zwischen den beiden übergebenen Werten alle fehlenden Tage als 
    ''' leere Therapiedaten für das Kalendarium ein
    ''' </para>
    ''' <para>
    ''' Im Light-Mode (selectAllUnusedtherapies = false ) werden die fehlenden Tage 
    ''' bereits vorher entfernt, da sie nicht dargestellt werden sollen 
    ''' </para>
    ''' <para>
    '''   Date: 03.01.2008 
    ''' </para>
    ''' 
    ''' </summary>
    ''' <param name="thDayPrevious">Der Tag der Vorgänger der Lücke.
    ''' Dieser ist gemeinsam mit dem nächsten Tag Begrenzung der 
    ''' einzufügenden Lücke </param>
    ''' <param name="thDayNext">Der Tag der Nachfolger der Lücke.
    ''' Dieser ist gemeinsam mit dem vorhergehen Tag Begrenzung der 
    ''' einzufügenden Lücke </param>
    ''' <param name="indexOfInsert">Der Index an dem der Fehlende Tag 
    ''' eingefügt werden soll.
    ''' </param>
    ''' <param name="CompareList">Die Liste die auch fehlende Tage haben kkann 
    ''' In der Regel ist das die Therapie- oder Compliance-Tage Liste, 
    ''' Wenn deren Einträge mit der HeaderListe übereinstimmen dann sind 
    ''' Die Fehlende Tage dort relevant 
    '''  </param>
    '''
    Private Sub fillUpWithUnusedTherapies( _
    ByVal thDayPrevious As ComplianceDay, ByVal thDayNext As ComplianceDay, _
    ByVal indexOfInsert As Integer, _
    ByVal CompareList As IList)

        ' Walks from thDayPrevious.Start in one-day steps and stops before thDayNext, inserting an
        ' empty ComplianceDay for each date that CompareList does not already cover. Example:
        ' previous on the 1st at 12:00 and next on the 4th at 12:00 give candidates on the 2nd and
        ' the 3rd. Each insert uses indexOfInsert, so the later date lands above the earlier one.
        Try
            Dim currentFillUpDate As Date
            Dim FillEntryInList As Boolean


            ' Gap rows appear only in all-days mode. In therapy-days mode the data rows sit
            ' directly next to each other.
            If RdBtnDisplayAllDays.Checked Then
                ' nur Füllen, wenn Alle Tage angezeigt werden solllen
                'Prüfen ob zwischen den beiden Daten alle fehlende Tage als leere Tage eingefügt werden sollen.
                'Wenn Compare List existiert, dann auf jeden Fall auch checken.
                If Not thDayPrevious Is Nothing Then
                    currentFillUpDate = thDayPrevious.Start

                    ' TimeSpan.Days truncates, so the loop continues while at least two whole days
                    ' separate the candidate from the next day. Example: the 1st at 12:00 and the
                    ' 3rd at 13:00 fill only the 2nd at 12:00.
                    Do While thDayNext.Start.Subtract(currentFillUpDate).Days > 1

                        currentFillUpDate = currentFillUpDate.AddDays(1)

                        'ShowAll ist immer für die Kalenderdarstellung True
                        FillEntryInList = True

                        If Not CompareList Is Nothing Then

                            ' The scan starts at the beginning of CompareList and stops at the
                            ' first entry a whole day or more after the candidate, which assumes
                            ' CompareList is in ascending order.
                            For Each checkedDay As ObdeRa.devicelog.ComplianceDay In CompareList
                                ' Days truncates toward zero, so any entry less than 24 hours
                                ' before or after the candidate counts as covering that date, and
                                ' no gap row is made for it.
                                If checkedDay.Start.Subtract(currentFillUpDate).Days = 0 Then
                                    FillEntryInList = False
                                    Exit For
                                Else
                                    ' wenn ein Compareday größer ist als das Datum, ist die Suche beendet
                                    If checkedDay.Start.Subtract(currentFillUpDate).Days > 0 Then
                                        Exit For
                                    End If
                                End If
                            Next

                            ' Additional check for a non-empty list: if its last entry is not a
                            ' TherapyDay and starts a whole day or more after the candidate, the
                            ' candidate is not filled either.
                            If FillEntryInList And CompareList.Count > 0 Then

                                If (Not TypeOf (CompareList(CompareList.Count - 1)) Is TherapyDay) And _
                                    CompareList(CompareList.Count - 1).Start.Subtract(currentFillUpDate).Days > 0 Then
                                    'wenn infrage kommende Liste voll ist und mit einem CopplianceDay abschließ kann es zu Falschen Schlüssen kommen
                                    FillEntryInList = False
                                End If

                            End If
                        End If


                        If FillEntryInList Then
                            ' Placeholder rows are ComplianceDay objects built only from a date;
                            ' getLastTherapyIndex passes over ComplianceDay rows whose Duration is
                            ' zero.
                            m_complianceTherapyList.Insert( _
                             indexOfInsert, _
                             New ComplianceDay(currentFillUpDate))
                        End If

                    Loop

                End If

            End If

        Catch ex As Exception
            log.ErrorFormat( _
            "Error while filling up with unused Therapies, error: {0}, stackTrace: {1}", _
            ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Derives the vertical layout and scroll range from the list length and panel height. It must
    ''' follow every prepareDataList call and every panel resize, and run before painting and mouse
    ''' hit tests.
    ''' </summary>
    Private Sub prepareViewLogistics()

        ' Ausgangsparameter
        Dim labelDimension As Size = ViewUtils.getLabelSize(pnlTherapy, Date.Now.ToString("dd.MM.yyyy"))
        Dim dataObjectCount As Integer = m_complianceTherapyList.Count

        ' Ermittelte Kenngrößen
        m_upperTherapyScalaPos = pnlTherapy.Top + labelDimension.Height * 1.5
        m_upperTherapyDataPos = m_upperTherapyScalaPos + labelDimension.Height + yOFFSET

        ' The row pitch is m_lineHeight + yOFFSET, as in paintEmptyRows, updateDataView,
        ' paintMouseHint and getDataUnderMousePos. The \ operator rounds Single operands to whole
        ' numbers first. Example:
        ' 268 pixels free and a pitch of 25.8 give 268 \ 26 = 10 rows.
        Dim predictedViewCount As Integer = (pnlTherapy.Height - m_upperTherapyDataPos) \ _
                                            (m_lineHeight + yOFFSET)

        ' Visible rows are the smaller of the rows that fit and the rows available, or 0 for an
        ' empty list. Example: 10 fit and 6 exist gives 6. IIf evaluates both branches, which is
        ' harmless here since both are plain values.
        m_lineCount = IIf(dataObjectCount > 0, IIf(predictedViewCount <= dataObjectCount, _
                                                   predictedViewCount, dataObjectCount), 0)
        ' Keeps the last visible row inside the list. Example: 40 rows, 10 visible and a top index
        ' of 35 give a top index of 30. For an empty list the top index becomes 0.
        If m_upperDataIndex + m_lineCount > dataObjectCount Then
            m_upperDataIndex = dataObjectCount - m_lineCount
            vscrollTherapy.Value = m_upperDataIndex
        End If
        ' The scroll bar appears only when rows do not fit. With Maximum = count - 1 and
        ' LargeChange = rows that fit, a WinForms scroll bar lets the user reach at most Maximum -
        ' LargeChange + 1. Example: 40 rows and 10 fitting give a top index of up to 30.
        If predictedViewCount < dataObjectCount Then

            vscrollTherapy.Minimum = 0

            vscrollTherapy.Maximum = dataObjectCount - 1
            vscrollTherapy.LargeChange = predictedViewCount

            vscrollTherapy.Visible = True

        Else

            vscrollTherapy.Visible = False

        End If
    End Sub
#End Region

#Region "Paint methods"
    ''' <summary>
    ''' Layers are drawn into the buffer in a fixed order, each over the previous one: scale (which
    ''' also sets the column and hour widths), row backgrounds, then data. The finished image is
    ''' copied to the panel in one call, which avoids visible partial drawing.
    ''' </summary>
    Private Sub paintTherapyView()

        If Not m_hasToPaint Then Exit Sub
        'Verwden bf, um das Bild zu zeichnen
        If m_imageBuffer Is Nothing Then
            ' A new bitmap is created only after SizeChanged or Disposed released the old one, so
            ' it always matches the panel size at that moment.
            m_imageBuffer = New Bitmap(pnlTherapy.Width, pnlTherapy.Height)
        End If

        paintTherapyScala()
        paintEmptyRows()
        updateDataView()

        Dim calendarGraphics As Graphics = Nothing

        Try

            calendarGraphics = pnlTherapy.CreateGraphics()
            calendarGraphics.DrawImageUnscaled(m_imageBuffer, 0, 0)

        Catch ex As Exception

            log.ErrorFormat( _
            "error while paint therapy view, error: {0}, stackTrace: {1}", _
            ex.Message, ex.StackTrace)

        Finally

            If Not calendarGraphics Is Nothing Then calendarGraphics.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Malen des Hintergrundrechtecks der freien Reihen nach unten hin bzw.
    ''' Ausmalen des Bereich mit Hintergrundfarbe
    ''' </summary>
    Private Sub paintEmptyRows()

        Dim calendarGraphics As Graphics
        Dim backBrush As New SolidBrush(Color.Black)
        Dim gridPen As New Pen(ColorTranslator.FromOle(COLOR_NIGHTLINES_GRID), 1)
        Dim xPos, yPos, xEndPos, lineWidth As Single
        Dim currentHour, currentLine As Integer
        Dim labelDimension As Size
        ' EDS devices get two extra columns to the right of the duration column, so the band
        ' background is shortened and two separate column boxes are filled instead.
        Dim isEDS_Device As Boolean = False

        Try

            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                If DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS Or _
                   DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS Then

                    isEDS_Device = True
                End If
            End If

            If m_imageBuffer Is Nothing Then
                Exit Sub
            End If

            ' Draws into the buffer only; paintTherapyView copies the buffer to the screen
            ' afterwards.
            calendarGraphics = Graphics.FromImage(m_imageBuffer)

            labelDimension = ViewUtils.getLabelSize(pnlTherapy, Date.Now.ToString("dd.MM.yyyy"))
            yPos = m_upperTherapyDataPos

            'Hintergrundrechteck
            backBrush.Color = pnlTherapy.BackColor

            ' Clears everything below the scale area first, so rows left over from a longer list
            ' or a scrolled view disappear.
            calendarGraphics.FillRectangle(backBrush, New RectangleF(0, m_upperTherapyDataPos, pnlTherapy.Width, pnlTherapy.Height - m_upperTherapyDataPos))

            For currentLine = 0 To m_lineCount - 1
                ' xPos starts at the left edge of the 24-hour band, right of the date column.
                xPos = pnlTherapy.Left + xOFFSET + m_InfoColumnWidth
                'Backrechteck signalisieren
                backBrush.Color = System.Drawing.ColorTranslator.FromOle(COLOR_NIGHTLINES_BACKGROUND)
                ' Non-EDS: one background band from x = 10 to 20 pixels short of the panel width,
                ' which also covers the date and duration columns.
                lineWidth = pnlTherapy.Width - 20
                If isEDS_Device Then
                    ' EDS example with a panel width of 1000, info width 100 and xOFFSET 10: the
                    ' band is 770 wide, and the two column boxes start at 785 and 890, each 100
                    ' wide.
                    lineWidth = pnlTherapy.Width - xOFFSET - 20 - (2 * m_InfoColumnWidth)
                End If
                calendarGraphics.FillRectangle(backBrush, 10, yPos, lineWidth, m_lineHeight)
                If isEDS_Device Then
                    calendarGraphics.FillRectangle(backBrush, lineWidth + xOFFSET + 5, yPos, m_InfoColumnWidth, m_lineHeight)
                    calendarGraphics.FillRectangle(backBrush, lineWidth + xOFFSET + 10 + m_InfoColumnWidth, yPos, m_InfoColumnWidth, m_lineHeight)
                End If


                'Rahmenrechtecke signalisieren
                backBrush.Color = ColorTranslator.FromOle(COLOR_NIGHTLINES_GRID)

                'Malen der Bauten Kästen Ausmalen vor der Datumsspalte
                calendarGraphics.FillRectangle(backBrush, xPos - 4, yPos, 8, m_lineHeight)

                ' An 8-pixel grid-colour bar is centred on the band start, then 23 one-pixel lines
                ' mark the hours. The loop leaves xPos at start + 24 * m_hourWidth, where the
                ' closing bar is drawn.
                xPos += m_hourWidth
                'Malen der Bauten Kästen Ausmalen zwischen den Zeiteinheiten
                For currentHour = 1 To 23
                    calendarGraphics.DrawLine(gridPen, xPos, yPos, xPos, yPos + m_lineHeight - 1)
                    xPos += m_hourWidth
                Next

                ' Closing 8-pixel bar centred on the end of hour 24. The row loop then moves yPos
                ' down by one pitch.
                calendarGraphics.FillRectangle(backBrush, xPos - 4, yPos, 8, m_lineHeight)
                'Malen der Bauten Kästen Ausmalen nach der Zeiteinheiten
                yPos += m_lineHeight + yOFFSET

            Next

        Catch ex As Exception

            log.ErrorFormat( _
            "error while paint empty rows, error: {0}, stackTrace: {1}", _
            ex.Message, ex.StackTrace)

        Finally

            If Not calendarGraphics Is Nothing Then calendarGraphics.Dispose()

            If Not backBrush Is Nothing Then backBrush.Dispose()

            If Not gridPen Is Nothing Then gridPen.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Besides drawing the hour labels and column headers, this recomputes m_InfoColumnWidth and
    ''' m_hourWidth from the current texts and panel width. paintEmptyRows, updateDataView and the
    ''' mouse methods all use those values, so it has to run first in every paint.
    ''' </summary>
    Private Sub paintTherapyScala()

        Dim calendarGraphics As Graphics
        Dim backBrush As New SolidBrush(Color.Black)

        Dim dateInfoContentSize As Size
        Dim dateValueContentSize As Size
        Dim aheadInfoContentSize As Size
        Dim usageLabelContentSize As Size
        Dim usageInfoContentSize As Size
        Dim leakageInfoContentSize As Size
        Dim PressureInfoContentSize As Size
        Dim dateHintString, daysAndPriceString, aheadInfoString, PressureString As String

        Dim yPos, xPos As Single
        Dim relevantContentSizeArray As Array
        Dim currentValue As Integer

        Dim ahiString As String
        Dim isEDS_Device As Boolean = False

        Try

            'Verwden bf, um das Bild zu zeichnen
            If m_imageBuffer Is Nothing Then
                Exit Sub
            End If

            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                If DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS Or _
                   DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS Then

                    isEDS_Device = True
                End If
            End If


            'die Maße der in der Therapy-Datenhöhe angezeigten Werte 
            dateInfoContentSize = ViewUtils.getLabelSize( _
            pnlTherapy, m_dateString)

            dateValueContentSize = ViewUtils.getLabelSize( _
            pnlTherapy, Date.Now.ToString("dd.MM.yyyy"))

            'Die Maße ausgegebener Texte
            daysAndPriceString = m_usageString
            usageLabelContentSize = ViewUtils.getLabelSize( _
            pnlTherapy, daysAndPriceString)

            usageInfoContentSize = ViewUtils.getLabelSize( _
            pnlTherapy, Date.Now.ToString("hh:mm") + " h")


            ' The AHI label is used for the listed auto devices, and for other devices whenever
            ' ParaNames.IFlex is not -1; otherwise the AI label is used. With no current device
            ' the AHI label stays.
            ahiString = ResourceTools.getResourceString(PRFrmMain.StatLng, 17, "AHI")
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then


                Select Case DeviceModel.getInstance().CurrentDevice.ID

                    Case AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.TREND2AUTO.ID, _
                         AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VIVA4AUTO.ID, _
                         AcceptedDevices.ATMOIVORYAUTO.ID

                        ahiString = ResourceTools.getResourceString(PRFrmMain.StatLng, 17, "AHI")

                    Case Else

                        If Not Deklarationen.ParaNames.IFlex = -1 Then

                            ahiString = ResourceTools.getResourceString(PRFrmMain.StatLng, 17, "AHI")

                        Else
                            ahiString = ResourceTools.getResourceString(PRFrmMain.NightLng, 23, "AI")
                        End If


                End Select

            End If


            aheadInfoString = ahiString
            aheadInfoContentSize = ViewUtils.getLabelSize( _
             pnlTherapy, aheadInfoString)

            ' Column widths come from fixed sample strings sized for the widest expected value,
            ' not from the actual values, so the columns keep their size while scrolling.
            PressureInfoContentSize = ViewUtils.getLabelSize( _
            pnlTherapy, "0000.0")

            leakageInfoContentSize = ViewUtils.getLabelSize( _
            pnlTherapy, m_LeckageString)

            Dim percentInfoContentSize As Size = ViewUtils.getLabelSize( _
            pnlTherapy, "00.0 %")

            'Maximales Maß der Elemente finden
            relevantContentSizeArray = {dateInfoContentSize.Width, _
                                        dateValueContentSize.Width + _
                                         picSelect.Width + 2, _
                                        usageLabelContentSize.Width, _
                                        usageInfoContentSize.Width, _
                                        aheadInfoContentSize.Width, _
                                        PressureInfoContentSize.Width, _
                                        leakageInfoContentSize.Width, _
                                        percentInfoContentSize.Width}

            m_InfoColumnWidth = dateInfoContentSize.Width

            For Each currentValue In relevantContentSizeArray
                If m_InfoColumnWidth < currentValue Then
                    m_InfoColumnWidth = currentValue
                End If
            Next

            'Erweiterung der Min-Breite
            m_InfoColumnWidth = m_InfoColumnWidth + (2 * xOFFSET)

            'Breite der angezeigten Tage
            m_hourWidth = (pnlTherapy.Width - (2 * xOFFSET + 2 * m_InfoColumnWidth)) / 24

            ' Non-EDS: two info columns and two margins share the panel width with 24 hours, so
            ' width 1000 and info width 100 give (1000 - 220) / 24 = 32.5. EDS reserves four
            ' columns and three margins: (1000 - 430) / 24 = 23.75.
            If isEDS_Device Then
                'Breite der angezeigten Tage
                m_hourWidth = (pnlTherapy.Width - (3 * xOFFSET + 4 * m_InfoColumnWidth)) / 24
            End If


            ' The buffer exists at this point; the earlier check returns when it does not.
            calendarGraphics = Graphics.FromImage(m_imageBuffer)
            ' Der obere Bereich wird freigelassen
            yPos = m_upperTherapyScalaPos

            'Die Rechteck, welches die Therapiescala bedeckt Ausmalen 
            backBrush.Color = pnlTherapy.BackColor
            ' Clears the strip above the first data row before the labels are written, so old
            ' header text does not show through.
            calendarGraphics.FillRectangle(backBrush, _
             New RectangleF(0, 0, pnlTherapy.Width, m_upperTherapyDataPos))


            'malen der ersten Spalte, die die Label-Werte trägt
            backBrush.Color = Color.Black

            calendarGraphics.DrawString(m_dateString, pnlTherapy.Font, backBrush, _
             xOFFSET + (m_InfoColumnWidth - dateInfoContentSize.Width) / 2, yPos)

            xPos = pnlTherapy.Left + xOFFSET + m_InfoColumnWidth

            ' 25 labels for 24 hours: the band opens and closes at 12, with 0 in the middle. Each
            ' label is centred on its hour line by subtracting half its measured width.
            Dim dateHintArray() As String = {"12", "13", "14", "15", "16", "17", _
                                             "18", "19", "20", "21", "22", "23", "0", _
                                             "1", "2", "3", "4", "5", "6", _
                                             "7", "8", "9", "10", "11", "12"}

            Dim index As Integer
            For index = 0 To 24
                calendarGraphics.DrawString(dateHintArray(index), pnlTherapy.Font, backBrush, _
                 xPos - ViewUtils.getLabelSize(pnlTherapy, dateHintArray(index)).Width / 2, _
                 yPos)
                xPos += m_hourWidth
            Next

            ' After the loop xPos is one hour past the band end. Stepping back puts it on the band
            ' end, where the duration header column begins, matching the x used for duration
            ' values in updateDataView.
            xPos -= m_hourWidth
            calendarGraphics.DrawString(daysAndPriceString, pnlTherapy.Font, backBrush, _
            xPos + (m_InfoColumnWidth - usageLabelContentSize.Width) / 2, yPos)

            If isEDS_Device Then
                ' Each EDS header column is m_InfoColumnWidth wide and follows a 5-pixel gap, the
                ' same offsets updateDataView uses when it centres the AHI and leakage values.
                xPos = xPos + 5 + m_InfoColumnWidth

                calendarGraphics.DrawString(ahiString, pnlTherapy.Font, backBrush, _
                (xPos + (m_InfoColumnWidth - aheadInfoContentSize.Width) / 2), yPos)
                xPos = xPos + 5 + m_InfoColumnWidth

                calendarGraphics.DrawString(m_LeckageString, pnlTherapy.Font, backBrush, _
                 (xPos + (m_InfoColumnWidth - leakageInfoContentSize.Width) / 2), yPos)
            End If

        Catch ex As Exception

            log.ErrorFormat( _
            "error while paint therapy scala, error: {0}, stackTrace: {1}", _
            ex.Message, ex.StackTrace)

        Finally

            If Not calendarGraphics Is Nothing Then calendarGraphics.Dispose()

            If Not backBrush Is Nothing Then backBrush.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Draws the legend: the device-usage text, a grey sample box, the pressure title with its
    ''' unit, then one coloured box per pressure step from the device's start-pressure Min to Max,
    ''' each labelled with its step number. clipPosition is added to every coordinate, so a caller
    ''' can place the legend anywhere on the Graphics it passes in.
    ''' </summary>
    Public Sub paintPressureScala(ByVal scalaGraphics As Graphics, ByVal scalaPanel As Panel, ByVal clipPosition As PointF)

        Dim backBrush As New SolidBrush(Color.Black)
        Dim barWidthF As Single
        Dim labelPos As Single
        Dim unitStartCount, unitEndCount, unitCount As Integer
        Dim devUsageContentDimension, barLabelContentDimension As Size
        Dim usageLabel As String

        Try

            If DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Exit Sub
            End If

            ' The legend is shown only if the device can record therapy data or the source is PDB
            ' or SD_Device; otherwise the target panel is hidden.
            If DeviceModel.getInstance().CurrentDevice.CanTherapyDataRecording Or _
                DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.PDB Or _
                DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then

                ' The step range is the StartPress parameter's Min and Max, each divided by its
                ' Convert factor and rounded with CInt.
                unitStartCount = CInt(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Min / _
                                      Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Convert)
                unitEndCount = CInt(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Max / _
                                    Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Convert)

                devUsageContentDimension = ViewUtils.getLabelSize(scalaPanel, m_deviceUsageString)
                usageLabel = "[hPa]"

                If Not Device.DevicePara Is Nothing Then
                    If Not Deklarationen.ParaNames.PressureUnit = -1 Then
                        usageLabel = ViewUtils.getUnitString( _
                         Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureUnit).Saved)
                    End If
                End If

                m_pressureString = _
                    ResourceTools.getResourceString(PRFrmMain.PatLng, 34) + " [" + usageLabel + "]"
                ' Each box gets an equal share of the width left after both texts and 50 pixels,
                ' divided by the step count plus one. Example: panel 800, texts 100 and 120, steps
                ' 4 to 20: (800 - 270) / 18 = 29.4, rounded to 29.
                barLabelContentDimension = ViewUtils.getLabelSize(scalaPanel, m_pressureString)

                'Für die Darstellung der einzelnen Druckstufen
                barWidthF = Math.Round((scalaPanel.Width - (devUsageContentDimension.Width + _
                                           barLabelContentDimension.Width + _
                                           50)) / _
                    (unitEndCount - unitStartCount + 2))

                'Platz schaffen für den Beschreibungstext der Total Zeiten
                labelPos = scalaPanel.Left + xOFFSET

                ' The texts are vertically centred on 60 % of the panel height, and the boxes
                ' cover 40 % to 80 % of it.
                scalaGraphics.DrawString(m_deviceUsageString, scalaPanel.Font, backBrush, _
                 New PointF(labelPos + clipPosition.X, _
                    clipPosition.Y + 0.6 * scalaPanel.Height - devUsageContentDimension.Height / 2))


                ' The grey usage sample starts after the usage text and two margins.
                labelPos = 2 * xOFFSET + devUsageContentDimension.Width

                Dim usageRectF As New RectangleF( _
                 clipPosition.X + labelPos, _
                 0.4 * scalaPanel.Height + clipPosition.Y, _
                 barWidthF, 0.4 * scalaPanel.Height)

                backBrush.Color = ColorTranslator.FromOle(COLOR_DEVICEUSAGE)

                scalaGraphics.FillRectangle(backBrush, usageRectF)

                backBrush.Color = Color.Black
                labelPos = 3 * xOFFSET + barWidthF + devUsageContentDimension.Width

                scalaGraphics.DrawString(m_pressureString, _
                  scalaPanel.Font, backBrush, _
                 New PointF(3 * xOFFSET + barWidthF + devUsageContentDimension.Width + clipPosition.X, _
                    clipPosition.Y + 0.6 * scalaPanel.Height - devUsageContentDimension.Height / 2))


                ' The coloured boxes start after the usage text, the sample box, the pressure
                ' title and four margins, and sit edge to edge at barWidthF spacing.
                labelPos = 4 * xOFFSET + barWidthF + devUsageContentDimension.Width + barLabelContentDimension.Width

                Dim relContentDimension As Size
                Dim currentElement As Integer = 0

                ' The colour index is step minus start step, so the first colour belongs to the
                ' device minimum, not to MIN_PRESSURE_SCALA as it does in the calendar bars.
                For unitCount = unitStartCount To unitEndCount

                    backBrush.Color = DirectCast(m_colorList(currentElement), Color)

                    ' The box is rounded to whole pixels with CInt before it is filled.
                    usageRectF = New Rectangle( _
                     CInt(labelPos + clipPosition.X), _
                     CInt(0.4 * scalaPanel.Height + clipPosition.Y), _
                     CInt(barWidthF), _
                     CInt(0.4 * scalaPanel.Height))

                    scalaGraphics.FillRectangle(backBrush, usageRectF)

                    backBrush.Color = Color.Black

                    relContentDimension = ViewUtils.getLabelSize(scalaPanel, unitCount.ToString)

                    scalaGraphics.DrawString(unitCount.ToString, scalaPanel.Font, backBrush, _
                     CSng(labelPos + 0.5 * barWidthF - relContentDimension.Width / 2 + clipPosition.X), _
                        CSng(scalaPanel.Height * 0.1 + clipPosition.Y))

                    labelPos += barWidthF
                    currentElement += 1
                Next
                scalaPanel.Visible = True
            Else
                scalaPanel.Visible = False
            End If

        Catch ex As Exception
            log.ErrorFormat( _
            "error while paint pressure scala, error: {0}, stackTrace: {1}", _
            ex.Message, ex.StackTrace)
        Finally
            If Not backBrush Is Nothing Then backBrush.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Handles a click on the selection mark. Only the mark's x range counts and the row comes from
    ''' getDataUnderMousePos. A hit toggles the day's Selected flag, repaints, updates the radio
    ''' buttons and raises the device-log selection event.
    ''' </summary>
    Private Sub selectTherapyUnderMousePos()
        Try

            If m_lineCount > 0 Then

                Dim currentMousePos As Point = System.Windows.Forms.Control.MousePosition

                Dim mouseClientPos As Point = pnlTherapy.PointToClient(currentMousePos)

                Dim labelDimension As Size = ViewUtils.getLabelSize( _
                     pnlTherapy, Date.Now.ToString("dd.MM.yyyy"))

                ' The mark's x range matches the drawing in updateDataView: panel Left + label
                ' width + 20, and 0.6 row height wide. Example: Left 0, label 60 and row height 25
                ' give x from 80 to 95.
                Dim dataSelectionPosStartX As Integer = _
                 pnlTherapy.Left + labelDimension.Width + 20

                Dim dataSelectionWidth As Integer = m_lineHeight * 0.6


                If dataSelectionPosStartX <= mouseClientPos.X And mouseClientPos.X <= _
                 dataSelectionPosStartX + dataSelectionWidth Then
                    Dim curObject = getDataUnderMousePos(mouseClientPos)

                    ' Only therapy rows carry a mark; clicks on compliance and gap rows are
                    ' ignored.
                    If TypeOf (curObject) Is TherapyDay Then
                        Dim curTherapyDay As TherapyDay = _
                        DirectCast(curObject, TherapyDay)

                        curTherapyDay.Selected = Not curTherapyDay.Selected

                        paintTherapyView()

                        UpdateTherapyDaysSelectionControls()

                        ' Bei Selection ändern zusätzlicher Therapytag
                        DeviceModel.getInstance().CurrentDevice. _
                        DeviceLogs.callTherapyDaySelectionEvent()
                    End If
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat( _
                "error while select therapy under mouse pos, err: {0}, stack: {1}", _
                  ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Scans therapy rows top-down, counting all of them (i) and the selected ones (j). A selected
    ''' day after an unselected one means the marks are not a top-N block, so every preset is
    ''' unchecked. Otherwise j chooses the preset, with all winning first. Example: 20 days with the
    ''' top 14 marked gives the 14-day preset; marking the 16th as well gives no preset.
    ''' </summary>
    Private Sub UpdateTherapyDaysSelectionControls()

        Try
            ''  Überprüfen ob alle Therapien selektiert sind
            Dim j As Integer = 0
            Dim i As Integer = 0
            Dim firstDay As Boolean = False
            Dim MulDays As Boolean = False
            For Each currentElement As Object In m_complianceTherapyList
                If TypeOf (currentElement) Is TherapyDay Then
                    Dim currentTherapyDay As TherapyDay = _
                    DirectCast(currentElement, TherapyDay)
                    i = i + 1
                    If currentTherapyDay.Selected Then
                        j = j + 1
                        If firstDay Then
                            MulDays = True
                            ' The counts stop being updated here, but that branch ignores i and j.
                            Exit For
                        End If
                    Else
                        firstDay = True
                    End If
                End If
            Next

            If MulDays Then
                ' keinstates für Radiobuttons
                Call SetRdBtnSelectionStates( _
                    TherapySelectionCount.NotSpezified)
            Else
                If j = i Then
                    Call SetRdBtnSelectionStates( _
                        TherapySelectionCount.all)
                ElseIf j = 60 Then
                    Call SetRdBtnSelectionStates( _
                        TherapySelectionCount.LastSixty)
                ElseIf j = 30 Then
                    Call SetRdBtnSelectionStates( _
                        TherapySelectionCount.LastThirty)
                ElseIf j = 14 Then
                    Call SetRdBtnSelectionStates( _
                    TherapySelectionCount.LastForteen)
                ElseIf j = 0 Then
                    Call SetRdBtnSelectionStates( _
                        TherapySelectionCount.NoOne)
                Else
                    ' keinstates für Radiobuttons
                    Call SetRdBtnSelectionStates( _
                        TherapySelectionCount.NotSpezified)
                End If

            End If


        Catch ex As Exception
            log.ErrorFormat( _
                  "error in method updateAllTherapySelectedState " + ex.ToString, _
                  ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Attaches the five preset handlers. SetRdBtnSelectionStates detaches them with
    ''' DeregisterRdBtnListener before it changes Checked and calls this afterwards.
    ''' </summary>
    Private Sub RegisterRdBtnListener()

        AddHandler RdBtnAll.CheckedChanged, AddressOf RdBtnAll_CheckedChanged
        AddHandler RdBtn14Days.CheckedChanged, AddressOf RdBtn14Days_CheckedChanged
        AddHandler RdBtn30Days.CheckedChanged, AddressOf RdBtn30Days_CheckedChanged
        AddHandler RdBtn60Days.CheckedChanged, AddressOf RdBtn60Days_CheckedChanged
        AddHandler RdBtnNoDays.CheckedChanged, AddressOf RdBtnNoDays_CheckedChanged

    End Sub

    Private Sub DeregisterRdBtnListener()

        RemoveHandler RdBtnAll.CheckedChanged, AddressOf RdBtnAll_CheckedChanged
        RemoveHandler RdBtn14Days.CheckedChanged, AddressOf RdBtn14Days_CheckedChanged
        RemoveHandler RdBtn30Days.CheckedChanged, AddressOf RdBtn30Days_CheckedChanged
        RemoveHandler RdBtn60Days.CheckedChanged, AddressOf RdBtn60Days_CheckedChanged
        RemoveHandler RdBtnNoDays.CheckedChanged, AddressOf RdBtnNoDays_CheckedChanged

    End Sub


    ''' <summary>
    ''' Copies the clean buffer to the panel, then, when the pointer is over the band and the
    ''' visible rows, draws a red vertical line and a white box above and to the left of the
    ''' pointer. The box shows the date and time plus the pressure and therapy range, or just the
    ''' interval. The hint is never drawn into the buffer, so the next move removes it.
    ''' </summary>
    Private Sub paintMouseHint()

        Dim calendarGraphics As Graphics = Nothing
        Dim backBrush As SolidBrush
        Dim unitMousePos As Point
        Dim gridPen As Pen
        Dim hintWindowContentSize As Size
        Dim convTherapyInfos As PresentableTherapyInformations
        Dim hintLabelInterspacing, hintWindowSize As Size
        Dim xPos, yPosStart, yPosEndStart, yPosEnd As Integer
        Dim xEndPos, yEndPos As Integer
        Dim labelDimension As Size
        Dim dateAndTimeString As String
        Dim xBorderStart, xBorderEnd As Integer
        Dim infoString, pressureString As String
        Dim pressureTimeString As String

        ' No hint and no buffer copy while the list is empty.
        If m_lineCount > 0 Then
            backBrush = New SolidBrush(Color.White)
            gridPen = New Pen(ColorTranslator.FromOle(COLOR_RED))


            unitMousePos = Control.MousePosition
            unitMousePos = pnlTherapy.PointToClient(unitMousePos)

            Try

                'Wenn das image buffer nicht existiert 
                If m_imageBuffer Is Nothing Then
                    Exit Sub
                End If

                'Rechnen der Elemente um die Hinweis rechnung
                xBorderStart = pnlTherapy.Left + xOFFSET + m_InfoColumnWidth
                xBorderEnd = xBorderStart + m_hourWidth * 24

                'Verwenden bp, um in den Buffer zu zeichnen
                'diesen dann neu zeichnen
                calendarGraphics = pnlTherapy.CreateGraphics()
                ' The buffer is copied before the bounds checks, so moving out of the band also
                ' removes the previous hint.
                calendarGraphics.DrawImageUnscaled(m_imageBuffer, 0, 0)

                ' Horizontal limits are the band edges: from the start of the hour area to start +
                ' 24 hours.
                If unitMousePos.X < xBorderStart Or unitMousePos.X > xBorderEnd Then
                    Exit Sub
                End If

                ' Vertical limits are the first data row and the bottom of the last visible row's
                ' pitch.
                If unitMousePos.Y < m_upperTherapyDataPos Or _
                   unitMousePos.Y > m_upperTherapyDataPos + m_lineCount * (m_lineHeight + yOFFSET) Then
                    Exit Sub
                End If

                convTherapyInfos = getPresentableInformationsUnderMousePos(unitMousePos)

                Dim currentTime As Date

                'Die Maße des Labels bzw. des Hint-Windows werden bestimmt
                labelDimension = ViewUtils.getLabelSize( _
                    pnlTherapy, Date.Now.ToString("dd.MM.yyyy HH:mm"))

                ' The box fits one date-and-time line, a second line and margins of three xOFFSET
                ' horizontally and three yOFFSET vertically.
                hintWindowSize = New Size( _
                labelDimension.Width + xOFFSET * 3, _
                       labelDimension.Height * 2 + _
                           yOFFSET * 3)

                'Die Koordinaten müssen errechnet werden 
                yEndPos = m_upperTherapyDataPos + m_lineCount * (m_lineHeight + yOFFSET) - yOFFSET - 1

                ' The line spans from the top of the first row to the bottom of the last visible
                ' row, leaving out the trailing row gap.
                calendarGraphics.DrawLine(gridPen, unitMousePos.X, m_upperTherapyDataPos, unitMousePos.X, yEndPos)

                calendarGraphics.FillRectangle(backBrush, unitMousePos.X - hintWindowSize.Width, unitMousePos.Y - hintWindowSize.Height, _
                                            hintWindowSize.Width, hintWindowSize.Height)
                calendarGraphics.DrawRectangle(gridPen, unitMousePos.X - hintWindowSize.Width, unitMousePos.Y - hintWindowSize.Height, _
                                            hintWindowSize.Width, hintWindowSize.Height)

                'datumsangabe zuerst:
                currentTime = convTherapyInfos.Time
                ' A zero-tick time means no row was found under the pointer, so the date line
                ' stays empty.
                dateAndTimeString = IIf(currentTime.Ticks > 0, _
                                        currentTime.ToString("dd.MM.yyyy HH:mm"), _
                                         String.Empty)


                backBrush.Color = ColorTranslator.FromOle(COLOR_RED)
                yPosStart = unitMousePos.Y - hintWindowSize.Height + labelDimension.Height + xOFFSET
                xPos = unitMousePos.X - hintWindowSize.Width + xOFFSET

                'Datum und Zeit
                calendarGraphics.DrawString(dateAndTimeString, pnlTherapy.Font, backBrush, _
                                          xPos, unitMousePos.Y - hintWindowSize.Height + 5)

                'Fertig zeichnen am Punkt
                If convTherapyInfos.Pressure <> -1 Then
                    ' With a pressure, the value and unit are drawn first and the therapy range is
                    ' placed right after them. Without one, only the range of a containing
                    ' compliance interval is drawn, if there is one.
                    pressureString = "hPa"
                    If Not Device.DevicePara Is Nothing Then
                        If Not Deklarationen.ParaNames.PressureUnit = -1 Then
                            pressureString = _
                            ViewUtils.getUnitString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureUnit).Saved)
                        End If
                    End If

                    pressureTimeString = convTherapyInfos.Pressure.ToString + " " + pressureString
                    calendarGraphics.DrawString(pressureTimeString, pnlTherapy.Font, backBrush, _
                    xPos, yPosStart)

                    Dim pressureTextSize As Size
                    pressureTextSize = ViewUtils.getLabelSize( _
                     pnlTherapy, pressureTimeString)
                    calendarGraphics.DrawString(convTherapyInfos.Range.ToString, pnlTherapy.Font, backBrush, _
                                          xPos + pressureTextSize.Width + 2, yPosStart)
                Else
                    If Not convTherapyInfos.Range Is Nothing Then
                        calendarGraphics.DrawString(convTherapyInfos.Range.ToString, pnlTherapy.Font, backBrush, _
                                              xPos, yPosStart)
                    End If
                End If

            Catch ex As Exception
                log.ErrorFormat( _
                "error while paint hint window, error: {0}, stackTrace: {1}", _
                ex.Message, ex.StackTrace)
            Finally

                If Not calendarGraphics Is Nothing Then calendarGraphics.Dispose()
                If Not gridPen Is Nothing Then gridPen.Dispose()
                If Not backBrush Is Nothing Then backBrush.Dispose()

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Converts the pixel offset from the band start into minutes at m_hourWidth / 60 pixels per
    ''' minute, and adds it to the row's Start. Example: hour width 30 and 45 pixels into the band
    ''' give 90 minutes, so Start + 1:30. If no row is under the pointer, the default Date (0 ticks)
    ''' is returned.
    ''' </summary>
    Private Function getTimeUnderMousePos(ByVal mousePos As Point) As Date

        Dim currentElement = getDataUnderMousePos(mousePos)

        Dim xDiff As Integer
        Dim yDiff, offsetInTicks, offsetInMinutes As Double
        Dim minutesOffset As System.TimeSpan
        Dim timeUnderMouse As Date

        Dim xPos = pnlTherapy.Left + xOFFSET + m_InfoColumnWidth

        xDiff = mousePos.X - xPos

        offsetInMinutes = xDiff / (m_hourWidth / 60)
        ' 10,000,000 ticks per second times 60 gives ticks per minute; the Double is converted to
        ' Long for the TimeSpan constructor.
        offsetInTicks = offsetInMinutes * 10000000 * 60
        minutesOffset = New TimeSpan(offsetInTicks)

        If TypeOf (currentElement) Is TherapyDay Then

            Dim currentContent As TherapyDay = _
             DirectCast(currentElement, TherapyDay)

            timeUnderMouse = currentContent.Start.Add(minutesOffset)

        ElseIf TypeOf (currentElement) Is ComplianceDay Then

            Dim currentCompliance As ComplianceDay = _
             DirectCast(currentElement, ComplianceDay)

            timeUnderMouse = currentCompliance.Start.Add(minutesOffset)

        End If

        Return timeUnderMouse

    End Function
    ''' <summary>
    ''' For a therapy row, takes the first pressure entry, across the day's therapies, whose
    ''' StartTime to EndTime range includes the time at both ends. It stores Data / 100 as the
    ''' pressure and the whole therapy's start and end as the range. For a compliance row only the
    ''' containing interval's range is set and the pressure stays -1.
    ''' </summary>
    Private Function getPresentableInformationsUnderMousePos( _
    ByVal mousePos As Point) As PresentableTherapyInformations

        Dim currentElement = getDataUnderMousePos(mousePos)
        Dim resultClass As PresentableTherapyInformations = _
        New PresentableTherapyInformations

        resultClass.Time = getTimeUnderMousePos(mousePos)

        If TypeOf (currentElement) Is TherapyDay Then

            Dim currentContent As TherapyDay = _
             DirectCast(currentElement, TherapyDay)
            'die Therapie und den Druck finden unter dem mousePos

            For Each currentTherapy As Therapy In currentContent.Therapies

                ' The outer loop stops at the first therapy that produced a pressure; the inner
                ' Exit For only leaves the pressure-entry loop.
                If resultClass.Pressure <> -1 Then
                    Exit For
                End If
                For Each currentPressure As TherapyDataEntry In currentTherapy.PressureList
                    If DateTime.Compare(currentPressure.StartTime, resultClass.Time) <= 0 And _
                       DateTime.Compare(resultClass.Time, currentPressure.EndTime) <= 0 Then
                        'Bei Druck muss durch 100 geteilt werden 
                        resultClass.Pressure = currentPressure.Data / 100
                        resultClass.Range = New TimeRange( _
                                            currentTherapy.StartTime, _
                                            currentTherapy.EndTime)
                        Exit For
                    End If
                Next

            Next

        ElseIf TypeOf (currentElement) Is ComplianceDay Then

            Dim currentCompliance As ComplianceDay = _
             DirectCast(currentElement, ComplianceDay)
            'die Therapie finden unter dem mousePos

            For Each currentTherapy As Compliance In currentCompliance.Therapies
                If DateTime.Compare(currentTherapy.StartTime, resultClass.Time) <= 0 And _
                   DateTime.Compare(resultClass.Time, currentTherapy.EndTime) <= 0 Then
                    resultClass.Range = New TimeRange( _
                                        currentTherapy.StartTime, _
                                        currentTherapy.EndTime)
                    Exit For
                End If
            Next

        End If

        Return resultClass

    End Function

    ''' <summary>
    ''' Row = (y - data top) \ pitch + top index, where \ rounds both operands to integers first.
    ''' Example: y 100, data top 45, pitch 25.8 give 55 \ 26 = 2, and with a top index of 10 the row
    ''' is 12. A y just above the data area, such as -15 \ 26 = 0, still maps to the top visible
    ''' row. Indexes outside the list return Nothing.
    ''' </summary>
    Private Function getDataUnderMousePos(ByVal mousePos As Point) As Object
        Dim objectIndex As Integer

        objectIndex = (mousePos.Y - m_upperTherapyDataPos) \ (m_lineHeight + yOFFSET) + m_upperDataIndex
        If (0 <= objectIndex And objectIndex < m_complianceTherapyList.Count) Then
            'Man befindet sich im aktuellen Therapy-Data-Bereich
            Return m_complianceTherapyList(objectIndex)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Selects which display-mode radio button is checked; fillUpWithUnusedTherapies reads the
    ''' all-days button directly.
    ''' </summary>
    Private Sub initOptions(ByVal allTherapies As Boolean, ByVal allUnusedTherapies As Boolean)
        If allUnusedTherapies Then
            RdBtnDisplayAllDays.Select()
        Else
            RdBtnOnlyTheraDays.Select()
        End If

    End Sub

    ''' <summary>
    ''' Applies the preset in two places: the row list counted top-down, and the device's full
    ''' therapy-day list counted from its end backwards. When the rows are newest on top and the
    ''' device list is oldest first, both mark the newest N days. NoOne and NotSpezified clear every
    ''' mark. At the end the device's selection event is raised.
    ''' </summary>
    Private Sub markTherapyDays(ByVal selection As TherapySelectionCount)

        Try

            Dim currentTherapyCount As Integer = 0
            For Each currentElement As Object In m_complianceTherapyList
                If TypeOf (currentElement) Is TherapyDay Then
                    Dim curTherapyDay As TherapyDay = DirectCast(currentElement, TherapyDay)

                    currentTherapyCount += 1
                    ' Every day is unmarked first, so switching to a smaller preset clears days
                    ' beyond N.
                    curTherapyDay.Selected = False
                    Select Case selection
                        Case TherapySelectionCount.all
                            curTherapyDay.Selected = True
                        Case TherapySelectionCount.LastForteen
                            If currentTherapyCount <= 14 Then
                                curTherapyDay.Selected = True
                            End If
                        Case TherapySelectionCount.LastThirty
                            If currentTherapyCount <= 30 Then
                                curTherapyDay.Selected = True
                            End If
                        Case TherapySelectionCount.LastSixty
                            If currentTherapyCount <= 60 Then
                                curTherapyDay.Selected = True
                            End If
                    End Select

                End If
            Next


            ''In der Therapy und Compliance Sicht 
            currentTherapyCount = 0
            ' True requests the full list, regardless of whether the rows were just merged or
            ' rebuilt.
            Dim TherapydaysList As IList = Me.getTherapyDaysList(True)

            If Not TherapydaysList Is Nothing Then

                For i As Integer = TherapydaysList.Count - 1 To 0 Step -1
                    If TypeOf (TherapydaysList(i)) Is TherapyDay Then
                        Dim curTherapyDay As TherapyDay = DirectCast(TherapydaysList(i), TherapyDay)

                        currentTherapyCount += 1
                        curTherapyDay.Selected = False
                        Select Case selection
                            Case TherapySelectionCount.all
                                curTherapyDay.Selected = True
                            Case TherapySelectionCount.LastForteen
                                If currentTherapyCount <= 14 Then
                                    curTherapyDay.Selected = True
                                End If
                            Case TherapySelectionCount.LastThirty
                                If currentTherapyCount <= 30 Then
                                    curTherapyDay.Selected = True
                                End If
                            Case TherapySelectionCount.LastSixty
                                If currentTherapyCount <= 60 Then
                                    curTherapyDay.Selected = True
                                End If
                        End Select

                    End If
                Next

            End If


            ' Notifies listeners on the device logs once per call, after both lists are updated.
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                DeviceModel.getInstance().CurrentDevice.DeviceLogs.callTherapyDaySelectionEvent()
            End If

        Catch ex As Exception
            log.ErrorFormat( _
                "Error in method markAllTherapies " + ex.ToString, _
                      ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Das Paint und UpdateView macht damit nun alle Therapien und Compliance Aufbauten. Somit dürfen die werte aus der Compliance 
    ''' Liste nur ausgehend von den letzteren erkannt werden.
    ''' </summary>
    ''' <remarks>
    ''' Date: 01.10.2009
    ''' </remarks>
    Private Sub updateDataView()

        Dim calendarGraphics As Graphics = Nothing

        Dim backBrush As New SolidBrush(Color.Black)
        Dim usageBrush As New SolidBrush(ColorTranslator.FromOle(COLOR_DEVICEUSAGE))
        Dim yPos As Single
        Dim dateOfDay As Date
        Dim dateString As String
        Dim selectionXPos As Integer
        Dim labelDimension As Size
        Dim schnittStartPunkt, schnittEndPunkt As Single
        Dim barWidth As Single
        Dim CurCompDay As ObdeRa.devicelog.ComplianceDay
        Dim CurTherapyDay As ObdeRa.devicelog.TherapyDay
        Dim firstPos As Single
        Dim secondPos As Single
        Dim displayEndDate As DateTime
        Dim displayDurString As String
        Dim EDS_ApnoeHypopnoeIndex As String
        Dim EDS_Leackage As String
        Dim CurDev As BreathDevice
        Dim xPosition As Integer
        Dim textDimension As Size

        ' Paints each visible row starting at m_upperDataIndex: date, duration, the EDS values
        ' where applicable, then either the selection mark and pressure bars for a therapy day or
        ' grey intervals for a compliance day. It needs m_InfoColumnWidth and m_hourWidth from the
        ' paintTherapyScala call of the same pass.
        Try
            If DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Exit Sub
            End If

            ' With no data the rows stay as the backgrounds painted by paintEmptyRows.
            If Not DeviceModel.getInstance().CurrentDevice.DeviceLogs.HasComplianceOrTherapyData Then
                Exit Sub
            End If

            'Verwenden bp, um in den Buffer zu zeichnen
            If m_imageBuffer Is Nothing Then
                Exit Sub
            End If

            calendarGraphics = Graphics.FromImage(m_imageBuffer)

            labelDimension = ViewUtils.getLabelSize( _
            pnlTherapy, Date.Now.ToString("dd.MM.yyyy"))

            Dim minuteDimension As Size = ViewUtils.getLabelSize( _
            pnlTherapy, Date.Now.ToString("hh:mm") + " h")

            yPos = m_upperTherapyDataPos
            CurDev = DeviceModel.getInstance().CurrentDevice

            ' Pixel edges of the 24-hour band, matching paintEmptyRows and the mouse methods.
            schnittStartPunkt = pnlTherapy.Left + xOFFSET + m_InfoColumnWidth
            schnittEndPunkt = pnlTherapy.Left + xOFFSET + m_InfoColumnWidth + 24 * m_hourWidth

            For currentRowCount As Integer = 0 To m_lineCount - 1

                ' Therapy rows are tested first; the row index is the visible row plus the top
                ' index, which prepareViewLogistics keeps within the list.
                If TypeOf (m_complianceTherapyList(currentRowCount + m_upperDataIndex)) Is TherapyDay Then
                    CurTherapyDay = DirectCast(m_complianceTherapyList(currentRowCount + m_upperDataIndex), _
                                                       TherapyDay)
                    'wenn es eine therapie gibt setzte ich den CurcompDay auf Nothing sonst bleIbt der alte stehen
                    'und es werden nach jeder Therapy die Inhalte dieses Tages noch einmal gemalt
                    CurCompDay = Nothing
                    dateOfDay = CurTherapyDay.Start
                    ' A duration under one day is formatted as HH:mm by adding it to
                    ' DateTime.MinValue, and one day or more prints 24:00 h. Example: 7 h 5 min
                    ' gives 07:05 h.
                    If (CurTherapyDay.Duration.Days < 1) Then
                        displayEndDate = DateTime.MinValue
                        displayEndDate = displayEndDate.Add(CurTherapyDay.Duration)
                        displayDurString = displayEndDate.ToString("HH:mm") + " h"
                    Else
                        displayDurString = "24:00 h"
                    End If

                Else
                    If TypeOf (m_complianceTherapyList(currentRowCount + m_upperDataIndex)) Is ComplianceDay Then
                        CurCompDay = DirectCast(m_complianceTherapyList(currentRowCount + m_upperDataIndex), _
                                                           ComplianceDay)
                        CurTherapyDay = Nothing
                        dateOfDay = CurCompDay.Start

                        If (CurCompDay.Duration.Days < 1) Then
                            displayEndDate = DateTime.MinValue
                            displayEndDate = displayEndDate.Add(CurCompDay.Duration)
                            displayDurString = displayEndDate.ToString("HH:mm") + " h"
                        Else
                            displayDurString = "24:00 h"
                        End If
                    End If
                End If
                'Zuerst den Ausgabe-Label ausmalen was mit datumsangabe passiert und so.
                dateString = dateOfDay.ToString("dd.MM.yyyy")
                backBrush.Color = ColorTranslator.FromOle(COLOR_NIGHTLINES_GRID)

                selectionXPos = pnlTherapy.Left + xOFFSET
                calendarGraphics.DrawString(dateString, pnlTherapy.Font, backBrush, _
                 selectionXPos, _
                 yPos + (m_lineHeight - minuteDimension.Height) / 2)


                'Die Minuten-Leiste ausmalen
                xPosition = CInt(selectionXPos + m_InfoColumnWidth + 24 * m_hourWidth + (m_InfoColumnWidth - minuteDimension.Width) / 2)
                ' The duration text is centred in the column right of the band, at the same x as
                ' the duration header.
                calendarGraphics.DrawString(displayDurString, pnlTherapy.Font, backBrush, _
                 xPosition, _
                 yPos + (m_lineHeight - minuteDimension.Height) / 2)

                If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                    If DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS Or _
                     DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS Then
                        ' Suchen nach 1 ter passender resul der EDS zum Dateum
                        ' bestimmen und zuzuordnen
                        Dim CompareDays As IList = Me.getEDSDaysList()
                        ' "---" stays when no EDS entry has the row's calendar date; the first
                        ' matching entry wins.
                        EDS_ApnoeHypopnoeIndex = "---"
                        EDS_Leackage = "---"
                        For Each EDS_deviceEntry As ObdeRa.devicelog.EDS_Entry In _
                        CompareDays
                            If EDS_deviceEntry.StartDate.Date.Equals(dateOfDay.Date) Then
                                EDS_ApnoeHypopnoeIndex = EDS_deviceEntry.ApnoeHypopnoeIndexString
                                EDS_Leackage = EDS_deviceEntry.LeckageInPercentString
                                Exit For
                            End If
                        Next

                        textDimension = ViewUtils.getTextSize(EDS_ApnoeHypopnoeIndex, pnlTherapy.Font)
                        xPosition = CInt(selectionXPos + m_InfoColumnWidth + 24 * m_hourWidth + 5 + m_InfoColumnWidth + (m_InfoColumnWidth - textDimension.Width) / 2)
                        ' The AHI value is centred in the column 5 pixels past the duration
                        ' column, and the leakage value in the next column another 5 pixels on,
                        ' the same offsets used for the headers in paintTherapyScala.
                        calendarGraphics.DrawString(EDS_ApnoeHypopnoeIndex, pnlTherapy.Font, backBrush, _
                                                xPosition, _
                                                yPos + (m_lineHeight - minuteDimension.Height) / 2)

                        textDimension = ViewUtils.getTextSize(EDS_Leackage, pnlTherapy.Font)
                        xPosition = CInt(selectionXPos + m_InfoColumnWidth + 24 * m_hourWidth + 10 + (2 * m_InfoColumnWidth) + (m_InfoColumnWidth - textDimension.Width) / 2)
                        calendarGraphics.DrawString(EDS_Leackage, pnlTherapy.Font, backBrush, _
                                        xPosition, _
                                        yPos + (m_lineHeight - minuteDimension.Height) / 2)

                    End If
                End If

                'Nun die Therapy Intervalle ausmalen.
                backBrush.Color = ColorTranslator.FromOle(COLOR_DEVICEUSAGE)

                If Not CurTherapyDay Is Nothing Then

                    If CurTherapyDay.Selected Then
                        ' The mark is a square of 0.6 row height, 20 % below the row top. Its x is
                        ' the range selectTherapyUnderMousePos accepts for a click.
                        calendarGraphics.DrawImage(picSelect.Image, _
                                               selectionXPos + labelDimension.Width + xOFFSET, _
                                               yPos + CInt(m_lineHeight * 0.2), _
                                               CInt(m_lineHeight * 0.6), _
                                               CInt(m_lineHeight * 0.6))
                    Else
                        calendarGraphics.DrawImage(picSelectDeactive.Image, _
                                               selectionXPos + labelDimension.Width + xOFFSET, _
                                               yPos + CInt(m_lineHeight * 0.2), _
                                               CInt(m_lineHeight * 0.6), _
                                               CInt(m_lineHeight * 0.6))


                    End If
                    ' Pressure bars are drawn into the same buffer Graphics at this row's y.
                    paintColorPressureBars(CurTherapyDay, calendarGraphics, yPos)
                Else
                    'die Compliance Anzeige muss hier gepaintet werdeen.
                    If Not CurCompDay Is Nothing Then
                        For Each curcompliance As ObdeRa.devicelog.Compliance In CurCompDay.Therapies
                            ' Each interval's x is the band start plus the minutes since the row's
                            ' Start at m_hourWidth / 60 pixels per minute. Example: Start 12:00,
                            ' interval 23:00 to 06:30, hour width 30: from 330 to 555 pixels into
                            ' the band, 225 wide.
                            secondPos = schnittStartPunkt + curcompliance.StartTime.Subtract(CurCompDay.Start).TotalSeconds / 60.0 * (m_hourWidth / 60)
                            firstPos = schnittStartPunkt + curcompliance.EndTime.Subtract(CurCompDay.Start).TotalSeconds / 60.0 * (m_hourWidth / 60)
                            barWidth = firstPos - secondPos

                            calendarGraphics.FillRectangle(usageBrush, secondPos, yPos + CSng(m_lineHeight * 0.1), barWidth, CSng(m_lineHeight * 0.8))
                        Next
                    End If

                End If

                ' Advances by one pitch, the same pitch the hit tests divide by.
                yPos += m_lineHeight + yOFFSET
            Next
            CurDev = Nothing

        Catch ex As Exception
            log.ErrorFormat( _
            "error while update view, error: {0}, stackTrace: {1}", _
            ex.Message, ex.StackTrace)
        Finally

            If Not calendarGraphics Is Nothing Then calendarGraphics.Dispose()
            If Not backBrush Is Nothing Then backBrush.Dispose()
            If Not usageBrush Is Nothing Then usageBrush.Dispose()

        End Try

    End Sub

    Private Sub paintColorPressureBars(ByVal curTherapyDay As TherapyDay, _
     ByVal scalaGraphics As Graphics, ByVal currY As Single)

        ' Collects the pending pressure entries of one therapy until together they span at least
        ' 200 seconds.
        Dim PresEvents As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim curAveragePres As Integer = 0
        Dim discPres As Integer = 0
        Dim newPressure As TherapyDataEntry
        Dim newDataEntry As TherapyDataEntry

        Try

            ' PDB and SD_Device sources draw every pressure entry as it is (see the Else branch).
            ' All other sources merge entries per therapy into blocks before drawing.
            If Not DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.PDB And _
               Not DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then

                ' Falls es sich um COS_BR, THS, STL und VENT DEVICES handelt
                For Each currTherapy As Therapy In curTherapyDay.Therapies
                    For Each currEvent As TherapyDataEntry In currTherapy.PressureList

                        PresEvents.Add(currEvent)

                        ' Running maximum of Data in the current block. Despite the name it is not
                        ' an average, and it becomes the bar value for RCI bilevel devices.
                        If curAveragePres < currEvent.Data Then
                            curAveragePres = currEvent.Data
                        End If

                        Dim firstDataEntry As TherapyDataEntry
                        Dim lastDataEntry As TherapyDataEntry

                        firstDataEntry = DirectCast(PresEvents(0), TherapyDataEntry)
                        lastDataEntry = DirectCast(PresEvents(PresEvents.Count - 1), TherapyDataEntry)

                        ' Span from the first pending entry's start to the newest entry's end; at
                        ' 200 seconds or more the block is flushed.
                        Dim diffTime As Double = lastDataEntry.EndTime.Subtract(firstDataEntry.StartTime).TotalSeconds

                        If diffTime >= 200 Then
                            discPres = 0

                            If DeviceModel.getInstance().CurrentDevice.IsRCI_BILEVEL Then
                                discPres = curAveragePres
                            Else
                                For Each presEntry As TherapyDataEntry In PresEvents
                                    discPres += presEntry.Data
                                Next

                                ' Integer average of the block; Convert.ToInt32 rounds half to
                                ' even. Example: 1000, 1050 and 1100 give 1050.
                                discPres = Convert.ToInt32(discPres / PresEvents.Count)
                            End If

                            newPressure = New TherapyDataEntry(firstDataEntry.StartTime, EventType.PRESSURE, discPres)

                            ' The flushed bar is drawn from the block start for a fixed 3 minutes,
                            ' not over the whole block span. Example: entries covering 0 to 240
                            ' seconds give a bar from 0 to 180 seconds.
                            newPressure.EndTime = newPressure.StartTime.AddMinutes(3)

                            paintDiscretePressureBar(newPressure, curTherapyDay, scalaGraphics, CInt(currY))

                            PresEvents.Clear()
                            curAveragePres = 0

                            ' Whatever part of the last entry lies beyond those 3 minutes is drawn
                            ' on its own if it lasts 200 seconds or more. Otherwise it starts the
                            ' next block with its pressure as the running maximum, as the 180 to
                            ' 240 second remainder in the example would.
                            If newPressure.EndTime.Ticks < lastDataEntry.EndTime.Ticks Then
                                newDataEntry = New TherapyDataEntry( _
                                newPressure.EndTime, EventType.PRESSURE, lastDataEntry.Data)


                                newDataEntry.EndTime = lastDataEntry.EndTime

                                diffTime = newDataEntry.EndTime.Subtract(newDataEntry.StartTime).TotalSeconds

                                If diffTime >= 200 Then
                                    paintDiscretePressureBar( _
                                    newDataEntry, curTherapyDay, scalaGraphics, CInt(currY))
                                Else
                                    PresEvents.Add(newDataEntry)
                                    curAveragePres = newDataEntry.Data
                                End If

                            End If
                        End If

                    Next


                    ' A leftover block shorter than 200 seconds at the end of a therapy is drawn
                    ' over its real span, from its first start to its last end.
                    If PresEvents.Count > 0 Then

                        Dim firstDataEntry As TherapyDataEntry = DirectCast(PresEvents(0), TherapyDataEntry)
                        Dim lastDataEntry As TherapyDataEntry = DirectCast(PresEvents(PresEvents.Count - 1), TherapyDataEntry)


                        'schonmal das Mittel malen über die letzten Events in dieser Therapie.
                        Dim lastDiscPres As Integer = 0

                        If DeviceModel.getInstance().CurrentDevice.IsRCI_BILEVEL Then
                            lastDiscPres = curAveragePres
                        Else
                            For Each presEntry As TherapyDataEntry In PresEvents
                                lastDiscPres += presEntry.Data
                            Next

                            lastDiscPres = Convert.ToInt32(lastDiscPres / PresEvents.Count)
                        End If


                        newPressure = New TherapyDataEntry(firstDataEntry.StartTime, EventType.PRESSURE, lastDiscPres)
                        newPressure.EndTime = lastDataEntry.EndTime

                        paintDiscretePressureBar(newPressure, curTherapyDay, scalaGraphics, CInt(currY))
                    End If


                    ' Reset per therapy, so a block never bridges two therapies.
                    PresEvents.Clear()
                    curAveragePres = 0

                Next
            Else
                ' Für PDB- und SD-DEVICES

                ' Alle Pressureblöcke aus den Therapies direkt ausgeben.
                For Each currTherapy As Therapy In curTherapyDay.Therapies
                    For Each currEvent As TherapyDataEntry In currTherapy.PressureList
                        paintDiscretePressureBar(currEvent, curTherapyDay, scalaGraphics, CInt(currY))
                    Next
                Next
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method paintPressureBar " + ex.ToString, _
                            ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Malen eines Druckbocks mit Beachtung der Druckstufen Farbe 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub paintDiscretePressureBar(ByVal aIntervalEvent As TherapyDataEntry, _
        ByVal curTheraDay As TherapyDay, ByVal curScalaGraphics As Graphics, ByVal curY As Integer)
        Dim xPos As Single
        Dim CurPressure As Integer
        Dim firstPos As Single
        Dim secondPos As Single
        Dim barWidth As Single

        ' Maps Data / 100, rounded half to even, to a colour: clamped to 4 through 30, shifted so
        ' 4 becomes index 0, and any index past the end of the table uses the last colour.
        ' Example: Data 1249 gives 12.49, then 12, then index 8.
        Try
            xPos = pnlTherapy.Left + xOFFSET + m_InfoColumnWidth
            CurPressure = Convert.ToInt32(aIntervalEvent.Data / 100)


            If CurPressure < MIN_PRESSURE_SCALA Then
                CurPressure = MIN_PRESSURE_SCALA
            End If
            If CurPressure > MAX_PRESSURE_SCALA Then
                CurPressure = MAX_PRESSURE_SCALA
            End If
            ' erste Farbe sollte mit min beginne
            CurPressure -= MIN_PRESSURE_SCALA

            If CurPressure > m_colorList.Count - 1 Then
                ' The shared Deklarationen.Brush has its colour overwritten for every bar.
                Deklarationen.Brush.Color = DirectCast(m_colorList(m_colorList.Count - 1), Color)
            Else
                Deklarationen.Brush.Color = DirectCast(m_colorList(CurPressure), Color)
            End If

            ' hier muss die Startzeiet ausgerechnet werden.

            firstPos = xPos + aIntervalEvent.StartTime.Subtract(curTheraDay.Start).TotalSeconds / 60.0 * (m_hourWidth / 60)
            ' Same minute-to-pixel mapping as the compliance intervals, measured from the day's
            ' Start.
            secondPos = xPos + aIntervalEvent.EndTime.Subtract(curTheraDay.Start).TotalSeconds / 60.0 * (m_hourWidth / 60)
            barWidth = secondPos - firstPos

            ' The bar fills 80 % of the row height, starting 10 % below the row top.
            curScalaGraphics.FillRectangle(Deklarationen.Brush, firstPos, curY + CSng(m_lineHeight * 0.1), barWidth, CSng(m_lineHeight * 0.8))
        Catch ex As Exception
            log.ErrorFormat("Error in method paintDiscretePressureBar " + ex.ToString, _
                                 ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "properties"

    ''' <summary>
    ''' return well ever ShowAllUnusedTherapies is 'true' or 'false'
    ''' </summary>
    ''' <value></value><returns></returns>
    ''' <remarks>code was imported from frmTherapy_new</remarks>
    Private Property ShowAllUnusedTherapies() As Boolean
        Get
            ' Stored on the MDI parent as TherapyCheck(1), with 0 and 1 meaning False and True.
            ' Without an FrmMain parent the getter returns False and the setter does nothing.
            Dim mainForm As FrmMain = CType(MdiParent, FrmMain)

            If Not mainForm Is Nothing Then Return Convert.ToBoolean(mainForm.TherapyCheck(1))

            Return False
        End Get
        Set(ByVal value As Boolean)

            Dim mainForm As FrmMain = CType(MdiParent, FrmMain)

            If Not mainForm Is Nothing Then mainForm.TherapyCheck(1) = Convert.ToInt32(value)

        End Set
    End Property
#End Region

#Region "New TherapyCalendar Filterview methods"
    Private Sub layoutFilterView()

        ' Gated like painting, so texts and enabled states are refreshed only while the form is
        ' shown and active.
        If Not m_hasToPaint Then Exit Sub

        Dim CountTherapyDays As Integer
        Dim Zeit As String
        Dim Device As BreathDevice
        Dim ts As TimeSpan
        Dim i As Integer
        Dim dTotalHours As Double

        If DeviceModel.getInstance().CurrentDevice Is Nothing Then Exit Sub
        RdBtnAll.Text = m_selectAllString
        RdBtn14Days.Text = m_select14DaysString
        RdBtn30Days.Text = m_select30DaysString
        RdBtn60Days.Text = m_select60DaysString
        RdBtnNoDays.Text = m_selectNoDayString

        RdBtnDisplayAllDays.Text = m_DisplayAllDaysString
        RdBtnOnlyTheraDays.Text = m_DisplayOnlyTherapyDaysString

        lblTotalTime.Text = m_allUsageString
        lblAverageTime.Text = m_averageUsagePerDayString

        LblDaySelection.Text = m_SelectionLabelText
        LblShowAllDays.Text = m_DisplayLabelText
        btnProtocol.Text = m_protocollBtnString


        ' With data, the display options and the protocol button are enabled and the usage labels
        ' are filled. Without data everything is disabled and the labels are cleared.
        If DeviceModel.getInstance().CurrentDevice.DeviceLogs.HasComplianceOrTherapyData Then


            RdBtnDisplayAllDays.Enabled = True
            RdBtnOnlyTheraDays.Enabled = True
            btnProtocol.Enabled = True

            Device = DeviceModel.getInstance().CurrentDevice
            CountTherapyDays = getTherapyDaysList(True).Count


            ' The selection presets need at least one therapy day.
            If CountTherapyDays > 0 Then

                RdBtnAll.Enabled = True
                RdBtn14Days.Enabled = True
                RdBtn30Days.Enabled = True
                RdBtn60Days.Enabled = True
                RdBtnNoDays.Enabled = True

            End If

            ts = Device.DeviceLogs.StatisticModel.TherapyUsage
            ' Total hours are floored so the minutes are not rounded into the hour, and ts.Minutes
            ' adds the remaining minutes. Example: 1 day 3 h 40 min gives 27:40 h.
            dTotalHours = Math.Floor(ts.TotalHours)
            Zeit = dTotalHours.ToString("00") + ":" + ts.Minutes.ToString("d2") + " h"
            lblTotalTimeValue.Text = Zeit
            If RdBtnDisplayAllDays.Checked Then
                ' In all-days mode the total usage is divided by the number of rows, gap rows
                ' included, using integer tick division. Otherwise the model's per-day value is
                ' used. Example: 70 h over 10 rows gives 07:00 h. HH:mm shows only the time of
                ' day, so 24 h or more would start again at 00.
                lblAverageTimeValue.Text = DateTime.MinValue.Add( _
                    New TimeSpan(Device.DeviceLogs.StatisticModel.TherapyUsage.Ticks \ m_complianceTherapyList.Count)).ToString("HH:mm") + " h"
            Else
                lblAverageTimeValue.Text = DateTime.MinValue.Add(Device.DeviceLogs.StatisticModel.TherapyUsagePerDay).ToString("HH:mm") + " h"
            End If
            Device = Nothing

        Else
            ' keine Daten vorhanden dann kann man die Filter wieder ausschalten!
            lblTotalTimeValue.Text = String.Empty
            lblAverageTimeValue.Text = String.Empty

            'für den Neubeginn beim Löschen aller vorhandener Daten.
            RdBtnAll.Enabled = False
            RdBtn14Days.Enabled = False
            RdBtn30Days.Enabled = False
            RdBtn60Days.Enabled = False
            RdBtnNoDays.Enabled = False

            RdBtnDisplayAllDays.Enabled = False
            RdBtnOnlyTheraDays.Enabled = False
            btnProtocol.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Draws the legend with a new Graphics for the panel rather than e.Graphics, and releases it
    ''' in Finally.
    ''' </summary>
    Private Sub pnlUpper_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlUpper.Paint

        Dim pressureScalaGraphic As Graphics = Nothing

        Try

            pressureScalaGraphic = pnlUpper.CreateGraphics()
            paintPressureScala(pressureScalaGraphic, pnlUpper, New PointF(0, 0))

        Finally
            If Not pressureScalaGraphic Is Nothing Then pressureScalaGraphic.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Both protocol buttons open the same dialog instance modally.
    ''' </summary>
    Private Sub btnProtocoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProtocol.Click, btnCalProtocol.Click
        m_protocolView.ShowDialog()
    End Sub

    Private Sub pnlTherapy_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTherapy.Paint
        ' Every system repaint rebuilds the buffer completely, within the m_hasToPaint gate.
        paintTherapyView()
    End Sub

    Private Sub pnlTherapy_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTherapy.MouseWheel

        ' One row per wheel event. Scrolling down is allowed while Value + visible rows <=
        ' Maximum, so the top index stops at count - visible rows. Example: 40 rows and 10 visible
        ' stop at 30. Changing Value repaints through ValueChanged.
        If vscrollTherapy.Visible Then

            If e.Delta < 0 Then

                If vscrollTherapy.Value + m_lineCount <= vscrollTherapy.Maximum Then
                    vscrollTherapy.Value += 1
                End If
            Else
                If vscrollTherapy.Value > vscrollTherapy.Minimum Then
                    vscrollTherapy.Value -= 1
                End If
            End If
        End If
    End Sub

    Private Sub vscrollTherapy_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vscrollTherapy.ValueChanged
        ' Apart from resets and the clamp in prepareViewLogistics, this is where the scroll
        ' position reaches m_upperDataIndex.
        m_upperDataIndex = vscrollTherapy.Value
        paintTherapyView()
    End Sub

    Private Sub pnlTherapy_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTherapy.MouseMove

        ' The panel takes focus on hover because WinForms sends MouseWheel to the focused control;
        ' the hint is then redrawn on every move.
        If pnlTherapy.CanFocus Then
            pnlTherapy.Focus()
        End If

        paintMouseHint()

    End Sub

    Private Sub FrmTherapyCalendar_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Painting stops while the form is inactive, and showView turns it back on. An open
        ' protocol dialog is closed.
        m_hasToPaint = False
        If m_protocolView.Visible Then
            m_protocolView.Close()
        End If
    End Sub

    Private Sub FrmTherapy_new_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the buffer bitmap and the protocol dialog together with the form.
        If Not m_imageBuffer Is Nothing Then
            m_imageBuffer.Dispose()
            m_imageBuffer = Nothing
        End If
        m_protocolView.Dispose()
    End Sub

    Private Sub pnlTherapy_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlTherapy.SizeChanged
        ' Dropping the buffer lets the next paintTherapyView create one at the new size, and the
        ' row count and scroll range are recomputed for the new height. Nothing happens before the
        ' first paint, when there is no buffer yet.
        If Not m_imageBuffer Is Nothing Then
            m_imageBuffer.Dispose()
            m_imageBuffer = Nothing

            prepareViewLogistics()

        End If
        MyBase.OnSizeChanged(e)
    End Sub

    Private Sub pnlTherapy_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTherapy.MouseDown
        selectTherapyUnderMousePos()
    End Sub


    Private Sub FrmTherapy_new_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On first load the gate is normally still closed, so this only has an effect if showView
        ' already ran.
        Call layoutFilterView()
    End Sub

    'Einsammeln der jewweiligen Events der aggregierten forms
    Public Sub registerLanguageChangeListener()


        ' Has to be called after MdiParent is set; with no FrmMain parent nothing is subscribed.
        ' The protocol dialog subscribes to the same parent.
        Dim mainForm As FrmMain = CType(MdiParent, FrmMain)

        If Not mainForm Is Nothing Then

            AddHandler mainForm.LanguageChanged, AddressOf OnLanguageChanged

            m_protocolView.registerLanguageChangeListener(mainForm)

        End If

    End Sub

#Region "Radiobuttons filter, language, view"
    ''' <summary>
    ''' CheckedChanged also fires on the button being unchecked, so each preset handler acts only
    ''' when its own button becomes checked. It remembers the preset, syncs the buttons, marks the
    ''' days and repaints.
    ''' </summary>
    Private Sub RdBtnAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdBtnAll.CheckedChanged

        If RdBtnAll.Checked Then
            m_CurTherapyDaySelection = TherapySelectionCount.all
            Call SetRdBtnSelectionStates(TherapySelectionCount.all)
            Call markTherapyDays(TherapySelectionCount.all)

            paintTherapyView()
        End If
    End Sub

    Private Sub RdBtn14Days_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdBtn14Days.CheckedChanged

        ' Same sequence for the 14-day preset: the newest 14 therapy days are marked when the rows
        ' are newest on top.
        If RdBtn14Days.Checked Then
            m_CurTherapyDaySelection = TherapySelectionCount.LastForteen

            Call SetRdBtnSelectionStates(TherapySelectionCount.LastForteen)
            Call markTherapyDays(TherapySelectionCount.LastForteen)
            paintTherapyView()

        End If

    End Sub

    Private Sub RdBtn30Days_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdBtn30Days.CheckedChanged

        ' Same sequence for the 30-day preset.
        If RdBtn30Days.Checked Then
            m_CurTherapyDaySelection = TherapySelectionCount.LastThirty

            Call SetRdBtnSelectionStates(TherapySelectionCount.LastThirty)
            Call markTherapyDays(TherapySelectionCount.LastThirty)
            paintTherapyView()

        End If


    End Sub

    Private Sub RdBtn60Days_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdBtn60Days.CheckedChanged

        ' Same sequence for the 60-day preset.
        If RdBtn60Days.Checked Then
            m_CurTherapyDaySelection = TherapySelectionCount.LastSixty

            Call SetRdBtnSelectionStates(TherapySelectionCount.LastSixty)


            Call markTherapyDays(TherapySelectionCount.LastSixty)
            paintTherapyView()

        End If

    End Sub

    Private Sub RdBtnNoDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdBtnNoDays.CheckedChanged

        ' NoOne clears every mark in markTherapyDays.
        If RdBtnNoDays.Checked Then
            m_CurTherapyDaySelection = TherapySelectionCount.NoOne

            Call SetRdBtnSelectionStates(TherapySelectionCount.NoOne)
            Call markTherapyDays(TherapySelectionCount.NoOne)

            paintTherapyView()

        End If


    End Sub

    ''' <summary>
    ''' Set all Radiobuttons of RadioButton-List to the current State
    ''' </summary>
    ''' <param name="CurRdButton"></param>
    ''' <remarks>
    ''' Taken over from FrmTherapyLeftControl
    ''' </remarks>
    Private Sub SetRdBtnSelectionStates(ByVal CurRdButton As TherapySelectionCount)
        ' Unchecks all five buttons, then checks the one for the preset. NotSpezified leaves all
        ' of them unchecked, a state the user cannot reach by clicking a radio button.
        Try

            DeregisterRdBtnListener()

            RdBtn14Days.Checked = False
            RdBtn30Days.Checked = False
            RdBtn60Days.Checked = False
            RdBtnAll.Checked = False
            RdBtnNoDays.Checked = False

            Select Case CurRdButton

                Case TherapySelectionCount.all
                    RdBtnAll.Checked = True

                Case TherapySelectionCount.LastForteen
                    RdBtn14Days.Checked = True

                Case TherapySelectionCount.LastSixty
                    RdBtn60Days.Checked = True

                Case TherapySelectionCount.LastThirty
                    RdBtn30Days.Checked = True

                Case TherapySelectionCount.NoOne
                    RdBtnNoDays.Checked = True
                Case TherapySelectionCount.NotSpezified

            End Select

            RegisterRdBtnListener()

        Catch ex As Exception
            log.ErrorFormat("Error while Setting Radionbuttons in method SetRdBtnSelectionStates " + ex.StackTrace, ex.StackTrace)
        End Try
    End Sub

    Private Sub RdBtnDisplayAllDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdBtnDisplayAllDays.CheckedChanged
        ' Acting only on the newly checked button means one rebuild per switch, not one for each
        ' button of the pair.
        If RdBtnDisplayAllDays.Checked Then
            Call ShowUnusedDaysTo(True)
        End If
    End Sub


    Private Sub RdBtnOnlyTheraDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdBtnOnlyTheraDays.CheckedChanged
        If RdBtnOnlyTheraDays.Checked Then
            Call ShowUnusedDaysTo(False)
        End If
    End Sub

    ''' <summary>
    ''' Stores the mode on the main form, then rebuilds with TherapyFiltered, which clears and
    ''' refills the rows. Gap filling reads RdBtnDisplayAllDays.Checked rather than the stored
    ''' value. The view is scrolled to the top because the rows have changed.
    ''' </summary>
    Private Sub ShowUnusedDaysTo(ByVal ShowAllDays As Boolean)
        ShowAllUnusedTherapies = ShowAllDays
        prepareDataList(PreparingReason.TherapyFiltered)
        prepareViewLogistics()

        m_upperDataIndex = 0
        vscrollTherapy.Value = 0

        paintTherapyView()
        layoutFilterView()

    End Sub
#End Region


#End Region

End Class
End Namespace
