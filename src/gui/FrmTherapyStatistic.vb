' Windows Forms view that turns the device model's therapy statistics into bar charts: how
' pressure was distributed, the effect of therapy pressure, one chart per respiratory event
' category and one per device state, each shown as a total count or as a per-hour rate. A day
' selector drives the TherapyDaysIndex property: the combo box plus first, previous, next and last
' buttons. That property asks the singleton DeviceModel's statistic model to prepare data either
' for all selected therapies or for one day. Drawing happens in paintAllDiagramms, which is
' reached from showView, from a language change and from the model's PreparingStatisticFinished
' event. Several SimpleChart objects share one panel, and the checked radio buttons decide which
' of them the panel's Paint and MouseMove handlers use. Model events may arrive off the UI thread
' and are queued back with BeginInvoke; m_hasToUpdate makes the next index assignment recompute
' even when the index itself is unchanged.
Imports ObdeRa.tools
Imports System.Text.RegularExpressions
Imports log4net


Namespace gui
Public Class FrmTherapyStatistic

#Region "Resource Declarations"

	''' <summary>
	''' Localised captions. getCurrentResourceStrings fills them from the PRFrmMain.StatLng, DataLng
	''' and NightLng tables, and it runs again on every language change. layoutView copies the
	''' option texts onto the radio buttons, while createChart and getChartLabels put the title and
	''' axis texts into the charts. The two group box fields are set to empty strings during
	''' loading, so both group boxes end up with no caption.
	''' </summary>
	Private m_resourceGroupboxEvents As String
	Private m_resourceGroupboxAmount As String
	Private m_resourceOptionCentralSleepApnoe As String
	Private m_resourceOptionObstructiveSleepApnoe As String
	Private m_resourceOptionMixedSleepApnoe As String
	Private m_resourceOptionHypopnoe As String
	Private m_resourceOptionObstructiveHypopnoe As String
	Private m_resourceOptionAirwayConstriction As String
	Private m_resourceOptionSnoring As String
	Private m_resourceOptionHyperventilation As String
	Private m_resourceOptionAdjustmentPhase As String
	Private m_resourceOptionLeakage As String
	Private m_resourceOptionCommonArteface As String
	Private m_resourceOptionMouthExpiration As String
	Private m_resourceOptionCPAPBasePressure As String
	Private m_resourceOptionCompleteNumber As String
	Private m_resourceOptionNumberPerHour As String
	Private m_resourceTemporaryPressureDistribution As String
	Private m_resourceFrequencyOfHypopnoe As String
	Private m_resourceFrequencyOfObstructiveHypopnoe As String
	Private m_resourceFrequencyOfObstructiveApnoe As String
	Private m_resourceFrequencyOfMixedApnoe As String
	Private m_resourceFrequencyOfCentralApnoe As String
	Private m_resourceFrequencyOfResistance As String
	Private m_resourceFrequencyOfSnore As String
	Private m_resourceFrequencyOfHyperventilation As String
	Private m_resourceFrequencyOfAdjustmentPhase As String
	Private m_resourceFrequencyOfLeakage As String
	Private m_resourceFrequencyOfCommonArtefact As String
	Private m_resourceFrequencyOfMouthExpiration As String
	Private m_resourceFrequencyOfCPAPBasePressure As String
	Private m_resourceEffectOfTherapyPressure As String
	Private m_resourceDistributionOfEvents As String
	Private m_resourceDiagramYCaptionEvents As String
	Private m_resourceDiagramYCaptionTime As String
	Private m_resourceDiagramYCaptionTimePerMinute As String
	Private m_resourceDiagramYCaptionMinute As String
	Private m_resourceDiagramYCaptionAmountPerHour As String
	Private m_resourceDiagramYCaptionAmountAbsolute As String
	''' <summary>
	''' Holds the raw pressure axis template with its ??D token until layoutView inserts the
	''' pressure unit. getCurrentResourceStrings resets it to the raw text, so layoutView has to run
	''' after every reload before getChartLabels uses it.
	''' </summary>
	Private m_resourceDiagramXCaptionPressure As String
	Private m_resourceDiagramXCaptionTime As String
	Private m_resourceSeeTherapyCalendar As String
	Private m_resourceStatisticalEvaluation As String
	Private m_resourceTooltipPressureDistribution As String
	Private m_resourceTherapyDay As String
	Private m_resourceStatisticAmountLabel As String
	Private m_resourceDays As String
	Private m_resourceDay As String

	''' <summary>
	''' Tooltip templates for the event and state charts, with a complete-number variant and a
	''' per-hour variant for each category. getRawTooltip picks one by StatisticKind. getTooltipText
	''' then fills ??C with the bar's left edge, ??B with its right edge, ??A with its height and
	''' ??D with the pressure unit, so a translation can place these tokens in any order.
	''' </summary>
	Private m_resourceTooltipCentralApnoenPerPressureAndComplete As String
	Private m_resourceTooltipCentralApnoenPerPressureAndHour As String
	Private m_resourceTooltipObstructiveApnoenPerPressureAndComplete As String
	Private m_resourceTooltipObstructiveApnoenPerPressureAndHour As String
	Private m_resourceTooltipMixedApnoenPerPressureAndComplete As String
	Private m_resourceTooltipMixedApnoenPerPressureAndHour As String
	Private m_resourceTooltipHypopnoenPerPressureAndComplete As String
	Private m_resourceTooltipHypopnoenPerPressureAndHour As String
	Private m_resourceTooltipObstructiveHypopnoenPerPressureAndComplete As String
	Private m_resourceTooltipObstructiveHypopnoenPerPressureAndHour As String
	Private m_resourceTooltipAirwayConstrictionsPerPressureAndComplete As String
	Private m_resourceTooltipAirwayConstrictionsPerPressureAndHour As String
	Private m_resourceTooltipSnorePerPressureAndComplete As String
	Private m_resourceTooltipSnorePerPressureAndHour As String
	Private m_resourceTooltipDistributionOfEvents As String
	Private m_resourceTooltipEffectOfTherapyPressure As String
	Private m_resourceTooltipHyperventilationPerPressureAndComplete As String
	Private m_resourceTooltipHyperventilationPerPressureAndHour As String
	Private m_resourceTooltipAdjustmentPhasePerPressureAndComplete As String
	Private m_resourceTooltipAdjustmentPhasePerPressureAndHour As String
	Private m_resourceTooltipLeakagePerPressureAndComplete As String
	Private m_resourceTooltipLeakagePerPressureAndHour As String
	Private m_resourceTooltipCommonArtefactPerPressureAndComplete As String
	Private m_resourceTooltipCommonArtefactPerPressureAndHour As String
	Private m_resourceTooltipMouthExpirationPerPressureAndComplete As String
	Private m_resourceTooltipMouthExpirationPerPressureAndHour As String
	Private m_resourceTooltipCPAPBasePressurePerPressureAndComplete As String
	Private m_resourceTooltipCPAPBasePressurePerPressureAndHour As String

#End Region

#Region "Verwaltungssachen"

#Region "Enum"

	''' <summary>
	''' Every event or state category has a TotalNumbers member and a PerMinutes member.
	''' getStatisticList turns TotalNumbers into AmountType.AllMinutes and PerMinutes into
	''' AmountType.MinutesPerHour, and both members of a pair are drawn on the same SimpleChart.
	''' PressureDistribution, EffectOfTherapy and EventDistribution have no amount variant;
	''' getStatisticKind returns them by panel identity alone.
	''' </summary>
	Public Enum StatisticKind
		PressureDistribution = 0			 'Druckverteilung gesamt  ***x
		EffectOfTherapy = 1						 'Wirkung der Therapiedrücke  ***x
		EventDistribution = 2          'Verteilung der Events   ***x

		SnoringTotalNumbers = 3					 'Schnarchen absolute Anzahl ***x 
		SnoringPerMinutes = 4			'Schnarchen je Std			***x

		AirwayConstrictionTotalNumbers = 5          'Resistance absolute Anzahl  ***x
		AirwayConstrictionPerMinutes = 6			 'Resistance je Std  ***x

		HypopnoeTotalNumbers = 7                      'Hopnoe absolut anzahl 
		HypopnoePerMinutes = 8                      'Hypopnoe Je Std

		ObstructiveHypopnoeTotalNumbers = 9
		ObstructiveHypopnoePerMinutes = 10			'Obstructive Hypopnoe je Std

		MixedApnoeTotalNumbers = 11         'Mischapnoe gesamt
		MixedApnoePerMinutes = 12					 'Mischapnoe je Std

		ObstructiveApnoeTotalNumbers = 13       'obstruktive apnoe total numbers
		ObstructiveApnoePerMinutes = 14		 'obstruktive apnoe je Std

		CentralApnoeTotalNumbers = 15						'Zentral Apnoe absolut anzahl
		CentralApnoePerMinutes = 16             'Zentral Apnoe je Std

		HyperventilationTotalNumbers = 17
		AdjustmentPhaseTotalNumbers = 18
		LeakageTotalNumbers = 19
		CommonArtefactTotalNumbers = 20
		MouthExpirationTotalNumbers = 21
		CPAPBasePressureTotalNumbers = 22
		HyperventilationPerMinutes = 23
		AdjustmentPhasePerMinutes = 24
		LeakagePerMinutes = 25
		CommonArtefactPerMinutes = 26
		MouthExpirationPerMinutes = 27
		CPAPBasePressurePerMinutes = 28
	End Enum

	''' <summary>
	''' Names one SimpleChart field per member. createChart uses it to choose the initial title,
	''' axis setup and fill colour, getChartsImage uses it to pick the printing image, and
	''' getCorrespondingBarViewData uses it to pick the bar colour key. Unlike StatisticKind it
	''' carries no total versus per-hour distinction.
	''' </summary>
	Public Enum ChartKind
		PressureDistribution = 0			 'Druckverteilung gesamt  ***x
		EffectOfTherapy = 1						 'Wirkung der Therapiedrücke  ***x
		OccurrenceCentralApnoe = 2				 'Auftreten von Zentral Apnoe  ***x
		OccurrenceObstructiveApnoe = 3			 'Auftreten von Obstructive Apnoe  ***x
		OccurrenceMergedApnoe = 4				'Auftreten von merged Apnoe   ***x
		OccurrenceHypopnoe = 5					'Auftreten von Hypopnoe      ***x
		OccurrenceObstructiveHypopnoe = 6			 'Auftreten von Obstruktive Hypopnoe   ***x
		OccurenceAirwayContraction = 7          'Auftreten one Airway contraction 
		SnoringDuration = 8				  'Dauer von Schnarchen

		Hyperventilation = 9
		AdjustmentPhase = 10
		Leakage = 11
		CommonArtefact = 12
		MouthExpiration = 13
		CPAPBasePressure = 14

	End Enum

	''' <summary>
	''' Immutable title and axis captions, built by getChartLabels and copied into a chart by
	''' paintChart once its bars have been replaced.
	''' </summary>
	Public Structure ChartLabels
		Private m_title As String
		Private m_yAxisLabel As String
		Private m_xAxisLabel As String

		Public Sub New(ByVal title As String, ByVal yAxisLabel As String, ByVal xAxisLabel As String)
			m_title = title
			m_yAxisLabel = yAxisLabel
			m_xAxisLabel = xAxisLabel
		End Sub

		Public ReadOnly Property Title() As String
			Get
				Return m_title
			End Get
		End Property

		Public ReadOnly Property YAxisLabel() As String
			Get
				Return m_yAxisLabel
			End Get
		End Property

		Public ReadOnly Property XAxisLabel() As String
			Get
				Return m_xAxisLabel
			End Get
		End Property


	End Structure

	''' <summary>
	''' Item type bound to comboTherapy. An item whose Data is Nothing is the header entry that
	''' PrepareDataList puts at index 0, and selecting it means statistics over all selected
	''' therapies. Every other item wraps exactly one TherapyDay.
	''' </summary>
	Public Class TherapyDaysSelection
		Private m_data As devicelog.TherapyDay
		Private m_text As String

		Public Sub New(ByVal data As devicelog.TherapyDay, ByVal text As String)
			m_data = data
			m_text = text
		End Sub

		Public ReadOnly Property Data() As devicelog.TherapyDay
			Get
				Return m_data
			End Get
		End Property

		''' <summary>
		''' Writable so that layoutView can relabel the header entry in place after a language
		''' change, without rebuilding the list or rebinding the combo.
		''' </summary>
		Public Property Text() As String
			Get
				Return m_text
			End Get
			Set(ByVal value As String)
				m_text = value
			End Set
		End Property

		''' <summary>
		''' The combo shows this string. A day entry reads "start - start+1", with both dates
		''' formatted dd.MM.yyyy, so a day starting on date d shows d and the following calendar
		''' date. The header entry shows its Text, or an empty string when Text is Nothing.
		''' </summary>
		Public Overrides Function toString() As String
			If (Not m_data Is Nothing) Then
				Dim dtStart As String = m_data.Start.ToString("dd.MM.yyyy")
				Dim dtEnd As String = m_data.Start.AddDays(1).ToString("dd.MM.yyyy")

				Dim buffer As New System.Text.StringBuilder()
				buffer.Append(dtStart)
				buffer.Append(" - ")
				buffer.Append(dtEnd)
				Return buffer.ToString()
			Else
				If Not m_text Is Nothing Then
					Return m_text
				Else
					Return String.Empty
				End If
			End If
		End Function

		''' <summary>
		''' Compares the wrapped TherapyDay values through TherapyDay.Equals, and a Nothing argument
		''' yields False. This overload takes a TherapyDaysSelection and does not override
		''' Object.Equals, so list lookups such as IList.IndexOf still match entries by reference.
		''' </summary>
		Public Overloads Function Equals(ByVal aSelection As TherapyDaysSelection) As Boolean
			If Object.ReferenceEquals(aSelection, Nothing) Then Return False

			Return m_data.Equals(aSelection.Data)
		End Function


    End Class

#End Region

	''' <summary>
	''' The order of steps matters here. Resource strings are loaded before createChart so that each
	''' chart starts with its localised title, and every SimpleChart is built with the panel it will
	''' draw into. The seven event charts share SplitContainer5.Panel1 and the six device-state
	''' charts share SplitContainer6.Panel1; only the chart that matches the checked radio buttons
	''' is painted there. Model listeners are attached here, while GUI listeners wait for Load.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		InitializeComponent()

		'Initialize custom fields
        m_therapyList = New ArrayList()

		' This dereferences DeviceModel.getInstance to look at the current device, because
		' device-specific hypopnoea captions are chosen during loading.
		getCurrentResourceStrings()

		m_chartPressureDistribution = New SimpleChart(SplitContainer3.Panel1)
		m_chartEffectOfTherapy = New SimpleChart(SplitContainer3.Panel2)
		m_chartCentralApnoeOccurrence = New SimpleChart(SplitContainer5.Panel1)
		m_chartObstructiveApnoeOccurrence = New SimpleChart(SplitContainer5.Panel1)
		m_chartMergedApnoeOccurrence = New SimpleChart(SplitContainer5.Panel1)
		m_chartHypopnoeOccurrence = New SimpleChart(SplitContainer5.Panel1)
		m_chartObstructiveHypopnoeOccurrence = New SimpleChart(SplitContainer5.Panel1)
		m_chartAirwayContractionOccurence = New SimpleChart(SplitContainer5.Panel1)
		m_chartDurationOfSnoring = New SimpleChart(SplitContainer5.Panel1)
		m_chartHyperventilation = New SimpleChart(SplitContainer6.Panel1)
		m_chartAdjustmentPhase = New SimpleChart(SplitContainer6.Panel1)
		m_chartLeakage = New SimpleChart(SplitContainer6.Panel1)
		m_chartCommonArtefact = New SimpleChart(SplitContainer6.Panel1)
		m_chartMouthExpiration = New SimpleChart(SplitContainer6.Panel1)
		m_chartCPAPBasePressure = New SimpleChart(SplitContainer6.Panel1)

		' createChart only sets each chart's title, axis range and colours; the bars and final
		' labels come later from paintChart.
		createChart(ChartKind.PressureDistribution, m_chartPressureDistribution, SplitContainer3.Panel1)
		createChart(ChartKind.EffectOfTherapy, m_chartEffectOfTherapy, SplitContainer3.Panel2)

		createChart(ChartKind.OccurenceAirwayContraction, m_chartAirwayContractionOccurence, SplitContainer5.Panel1)
		createChart(ChartKind.OccurrenceCentralApnoe, m_chartCentralApnoeOccurrence, SplitContainer5.Panel1)
		createChart(ChartKind.OccurrenceHypopnoe, m_chartHypopnoeOccurrence, SplitContainer5.Panel1)
		createChart(ChartKind.OccurrenceObstructiveHypopnoe, m_chartObstructiveHypopnoeOccurrence, SplitContainer5.Panel1)
		createChart(ChartKind.OccurrenceMergedApnoe, m_chartMergedApnoeOccurrence, SplitContainer5.Panel1)
		createChart(ChartKind.OccurrenceObstructiveApnoe, m_chartObstructiveApnoeOccurrence, SplitContainer5.Panel1)
		createChart(ChartKind.SnoringDuration, m_chartDurationOfSnoring, SplitContainer5.Panel1)

		createChart(ChartKind.Hyperventilation, m_chartHyperventilation, SplitContainer6.Panel1)
		createChart(ChartKind.AdjustmentPhase, m_chartAdjustmentPhase, SplitContainer6.Panel1)
		createChart(ChartKind.Leakage, m_chartLeakage, SplitContainer6.Panel1)
		createChart(ChartKind.CommonArtefact, m_chartCommonArtefact, SplitContainer6.Panel1)
		createChart(ChartKind.MouthExpiration, m_chartMouthExpiration, SplitContainer6.Panel1)
		createChart(ChartKind.CPAPBasePressure, m_chartCPAPBasePressure, SplitContainer6.Panel1)

		' Subscribes to the model singleton's events. The handlers below may be called on another
		' thread and then re-queue themselves onto the UI thread.
		registerDeviceModelListener()

	End Sub

	''' <summary>
	''' GUI listeners are attached before the default radio selections are set. Any assignment below
	''' that changes a Checked state therefore raises CheckedChanged, and that repaints the affected
	''' chart (paintChart leaves charts untouched while there is no current device). The minimum
	''' sizes keep each chart pane at least 225 pixels wide or high.
	''' </summary>
	Private Sub FrmTherapyStatistic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		registerGuiListener()

		radioCentralApnoe.Checked = True
		radioCompleteNumber.Checked = True
        RdBtnCompleteNumber2.Checked = True
		RdBtnHyperventilation.Checked = True

		SplitContainer4.Panel1MinSize = 225
		SplitContainer4.Panel2MinSize = 225
		SplitContainer3.Panel1MinSize = 225
		SplitContainer3.Panel2MinSize = 225

		' With no entries yet, moving the index from its initial -1 to 0 runs the setter. The
		' setter finds SomeDaysSelected False and disables the combo, the statistic button and all
		' four navigation buttons.
		If (m_therapyList.Count = 0) Then
			TherapyDaysIndex = 0
		End If
	End Sub

#Region "Simple Chart declaration"

	''' <summary>
	''' Chart objects that hold the bars, labels and a cached Image. The panel Paint handlers copy
	''' that image onto the panel, so repainting a panel never recomputes data.
	''' </summary>
	Private m_chartPressureDistribution As SimpleChart
	Private m_chartEffectOfTherapy As SimpleChart
	Private m_chartEventsDistribution As SimpleChart

	Private m_chartCentralApnoeOccurrence As SimpleChart
	Private m_chartObstructiveApnoeOccurrence As SimpleChart
	Private m_chartMergedApnoeOccurrence As SimpleChart
	Private m_chartHypopnoeOccurrence As SimpleChart
	Private m_chartObstructiveHypopnoeOccurrence As SimpleChart
	Private m_chartAirwayContractionOccurence As SimpleChart
	Private m_chartDurationOfSnoring As SimpleChart

	Private m_chartHyperventilation As SimpleChart
	Private m_chartAdjustmentPhase As SimpleChart
	Private m_chartLeakage As SimpleChart
	Private m_chartCommonArtefact As SimpleChart
	Private m_chartMouthExpiration As SimpleChart
	Private m_chartCPAPBasePressure As SimpleChart

	''' <summary>
	''' Index into both m_therapyList and comboTherapy. A value of -1 means no selection, and 0
	''' means the header entry that stands for all selected therapies. It starts at -1 so that the
	''' first assignment of 0 counts as a change.
	''' </summary>
	Private m_currentTherapyDaysIndex As Integer = -1
	''' <summary>
	''' Data source of comboTherapy, rebuilt by PrepareDataList and cleared when compliance
	''' therapies are deleted: the header entry at index 0 is followed by one TherapyDaysSelection
	''' per therapy day.
	''' </summary>
	Private m_therapyList As IList

	''' <summary>
	''' Set when the model reports a change the view cannot act on right away. The next
	''' TherapyDaysIndex assignment then recomputes even if the index is the same, and clears the
	''' flag. initiateStatistics also stores the result of PrepareStatisticsForAllSelectedTherapies
	''' here.
	''' </summary>
	Private m_hasToUpdate As Boolean = False

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region


    ''' <summary>
    ''' Public hook for the owner to call once MdiParent has been set. Without a FrmMain parent no
    ''' handler is attached, and the captions keep the language they were last loaded in.
    ''' </summary>
    Public Sub registerLanguageChangeListener()
        Dim parentform As FrmMain = CType(Me.MdiParent, FrmMain)
        If Not parentform Is Nothing Then
            AddHandler parentform.LanguageChanged, AddressOf OnLanguageChanged
        End If
    End Sub

#Region "UI-Elements-Events"

	''' <summary>
	''' Forwards the combo selection to TherapyDaysIndex. The setter in turn assigns
	''' comboTherapy.SelectedIndex, which raises this handler again. That second call does nothing,
	''' because the index is already equal and m_hasToUpdate has been cleared.
	''' </summary>
	Private Sub comboTherapy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboTherapy.SelectedIndexChanged
		log.DebugFormat("selected therapy changed in combo")
		TherapyDaysIndex = comboTherapy.SelectedIndex
	End Sub

	''' <summary>
	''' The navigation buttons keep the index within 0 to Count-1 and ignore clicks while the list
	''' is empty. With five entries, Last goes to 4, Next at 4 stays at 4, and Previous at 0 stays
	''' at 0.
	''' </summary>
	Private Sub btnFirstTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirstTherapy.Click
		If m_therapyList.Count > 0 Then
			log.DebugFormat(">> click first therapy button")
			TherapyDaysIndex = 0
		End If
	End Sub

	Private Sub btnPreviousTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviousTherapy.Click
		If m_therapyList.Count > 0 Then
			If TherapyDaysIndex > 0 Then
				log.DebugFormat(">> click previous therapy button")
				TherapyDaysIndex = TherapyDaysIndex - 1
			End If
		End If
	End Sub

	Private Sub btnNextTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextTherapy.Click
		If m_therapyList.Count > 0 Then
			If TherapyDaysIndex < m_therapyList.Count - 1 Then
				log.DebugFormat(">> click next therapy button")
				TherapyDaysIndex = TherapyDaysIndex + 1
			End If
		End If
	End Sub

	Private Sub btnLastTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLastTherapy.Click
		If m_therapyList.Count > 0 Then
			log.DebugFormat(">> click last therapy button")
			TherapyDaysIndex = m_therapyList.Count - 1
		End If
	End Sub

    ''' <summary>
    ''' Draws the device-state chart picked from the checked radio buttons onto
    ''' SplitContainer6.Panel1, copying the chart's cached image unscaled to the top-left corner.
    ''' Any exception is swallowed without logging.
    ''' </summary>
    Private Sub pnlStatBottomRight_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

		Dim currentChart As SimpleChart = Nothing
		Dim g As Graphics = Nothing
		Try

			' When no state radio button is checked, the kind is SnoringTotalNumbers, which
			' matches none of these cases. currentChart then stays Nothing and the Try block ends
			' in the empty Catch.
			Select Case getStaticticKindOfDeviceStates()
				Case StatisticKind.HyperventilationTotalNumbers, StatisticKind.HyperventilationPerMinutes
					currentChart = m_chartHyperventilation
				Case StatisticKind.AdjustmentPhaseTotalNumbers, StatisticKind.AdjustmentPhasePerMinutes
					currentChart = m_chartAdjustmentPhase
				Case StatisticKind.LeakageTotalNumbers, StatisticKind.LeakagePerMinutes
					currentChart = m_chartLeakage
				Case StatisticKind.CommonArtefactTotalNumbers, StatisticKind.CommonArtefactPerMinutes
					currentChart = m_chartCommonArtefact
				Case StatisticKind.MouthExpirationTotalNumbers, StatisticKind.MouthExpirationPerMinutes
					currentChart = m_chartMouthExpiration
				Case StatisticKind.CPAPBasePressureTotalNumbers, StatisticKind.CPAPBasePressurePerMinutes
					currentChart = m_chartCPAPBasePressure
			End Select

			If Not currentChart.Image Is Nothing Then
				g = SplitContainer6.Panel1.CreateGraphics()
				g.DrawImageUnscaled(currentChart.Image, 0, 0)
			End If
		Catch ex As Exception

		Finally
			If Not g Is Nothing Then g.Dispose()
		End Try

	End Sub

	''' <summary>
	''' Same pattern as the device-state handler, but for the event charts on
	''' SplitContainer5.Panel1, with the chart chosen from the event category and amount radio
	''' buttons.
	''' </summary>
	Private Sub pnlStatUpperRight_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		Dim currentChart As SimpleChart = Nothing
		Dim g As Graphics = Nothing
		Try
			Select Case getStaticticKindOfEvents()
				Case StatisticKind.AirwayConstrictionTotalNumbers, StatisticKind.AirwayConstrictionPerMinutes
					currentChart = m_chartAirwayContractionOccurence
				Case StatisticKind.CentralApnoeTotalNumbers, StatisticKind.CentralApnoePerMinutes
					currentChart = m_chartCentralApnoeOccurrence
				Case StatisticKind.HypopnoeTotalNumbers, StatisticKind.HypopnoePerMinutes
					currentChart = m_chartHypopnoeOccurrence
				Case StatisticKind.ObstructiveHypopnoeTotalNumbers, StatisticKind.ObstructiveHypopnoePerMinutes
					currentChart = m_chartObstructiveHypopnoeOccurrence
				Case StatisticKind.MixedApnoeTotalNumbers, StatisticKind.MixedApnoePerMinutes
					currentChart = m_chartMergedApnoeOccurrence
				Case StatisticKind.ObstructiveApnoeTotalNumbers, StatisticKind.ObstructiveApnoePerMinutes
					currentChart = m_chartObstructiveApnoeOccurrence
				Case StatisticKind.SnoringTotalNumbers, StatisticKind.SnoringPerMinutes
					currentChart = m_chartDurationOfSnoring
			End Select

			If Not currentChart.Image Is Nothing Then
				g = SplitContainer5.Panel1.CreateGraphics()
				g.DrawImageUnscaled(currentChart.Image, 0, 0)
			End If
		Catch ex As Exception

		Finally
			If Not g Is Nothing Then g.Dispose()
		End Try
	End Sub

	''' <summary>
	''' Hover tooltip shared by all chart panels. The chart for the sender panel comes from
	''' getChart. The mouse position is converted into data coordinates using the chart's current
	''' data range, and the bar under the cursor is looked up. The cached chart image is drawn again
	''' first, which erases the previous tooltip. The text is produced by getRawTooltip for the
	''' panel's current StatisticKind and filled in by getTooltipText.
	''' </summary>
	Private Sub OnChartsMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		Dim g As Graphics = Nothing

		Try
			Dim chartsPanel As Panel = CType(sender, Panel)
			Dim chart As SimpleChart = getChart(chartsPanel)

			Dim minX As Single
			Dim maxX As Single
			Dim minYValue As Single
			Dim maxYValue As Single

			chart.getDataRange(minX, maxX, minYValue, maxYValue)

			' getValueToPosition takes the pixel location, the data minimum and maximum and
			' ChartDataRect, and returns a PointPair in data units. intersectedBarData returns the
			' bar rectangle that contains that point; a zero width means no bar was hit.
			Dim scaledCoords As PointPair = chart.getValueToPosition(e.Location, minX, minYValue, maxX, maxYValue, chart.ChartDataRect)
			Dim selectedData As RectangleF = chart.intersectedBarData(scaledCoords)

			g = chartsPanel.CreateGraphics()

			' The Graphics object already exists at this point. Leaving through Return still runs
			' Finally, which disposes it.
			If chart.Image Is Nothing Then Return
			g.DrawImageUnscaled(chart.Image, 0, 0)

			' A bar that paintChart added for key 6.5 with value 12 has X 6.5, Width 0.5 and
			' Height 12. The template therefore receives 6.5, 7.0 and 12 for ??C, ??B and ??A.
			If selectedData.Width > 0 Then

				Dim kind As StatisticKind = getStatisticKind(chartsPanel)
				Dim rawBuffer As String = getRawTooltip(kind)
				Dim buffer As String = getTooltipText(rawBuffer, selectedData.X, selectedData.X + selectedData.Width, selectedData.Height, kind)

				Dim sizeBuffer As SizeF = g.MeasureString(buffer, SplitContainer3.Panel1.Font)
				' The box is the measured text size plus 4 pixels in each direction, which leaves
				' the 2-pixel padding that the DrawString offset below relies on.
				Dim sizeTooltip As Size = New Size(CInt(sizeBuffer.Width + 4), CInt(sizeBuffer.Height + 4))

				Dim toolTipPlace As Integer = e.X
				Dim maxXofContainer As Single = chartsPanel.Width
				' If the box would pass the panel width, it is moved left so its right edge lands one
				' pixel before that limit.
				If maxXofContainer < (e.X + sizeTooltip.Width) Then
					toolTipPlace = CInt(maxXofContainer - sizeTooltip.Width - 1)
				End If

				' The box sits directly above the cursor, with its top at e.Y minus its height.
				' For example, with a panel width of 300, a cursor X of 250 and a box width of 80,
				' 250 + 80 = 330 exceeds 300, so the box starts at 300 - 80 - 1 = 219.
				g.FillRectangle(Drawing.Brushes.White, toolTipPlace, e.Y - sizeTooltip.Height, sizeTooltip.Width, sizeTooltip.Height)
				g.DrawRectangle(Drawing.Pens.Red, toolTipPlace, e.Y - sizeTooltip.Height, sizeTooltip.Width, sizeTooltip.Height)
				g.DrawString(buffer, chartsPanel.Font, Drawing.Brushes.Black, toolTipPlace + 2, e.Y - sizeTooltip.Height + 2)
			End If
            
		Catch ex As Exception
			log.ErrorFormat("error while paint charts mouse hint, stacktrace: {0}, error: {1}", ex.StackTrace, ex.Message)
		Finally
			If Not g Is Nothing Then g.Dispose()

		End Try

	End Sub

	''' <summary>
	''' A switch between two radio buttons raises CheckedChanged twice, once for the button being
	''' unchecked and once for the one being checked. Both calls read the current selection, so the
	''' newly selected chart is rebuilt from the model and refreshed twice, while the previous chart
	''' is left as it was.
	''' </summary>
	Private Sub OnEventsStatisticChange(ByVal sender As Object, ByVal e As EventArgs)
		Select Case getStaticticKindOfEvents()
			Case StatisticKind.AirwayConstrictionTotalNumbers, StatisticKind.AirwayConstrictionPerMinutes
				paintChart(m_chartAirwayContractionOccurence, getStaticticKindOfEvents)
				m_chartAirwayContractionOccurence.refreshChart()
			Case StatisticKind.CentralApnoeTotalNumbers, StatisticKind.CentralApnoePerMinutes
				paintChart(m_chartCentralApnoeOccurrence, getStaticticKindOfEvents)
				m_chartCentralApnoeOccurrence.refreshChart()
			Case StatisticKind.HypopnoeTotalNumbers, StatisticKind.HypopnoePerMinutes
				paintChart(m_chartHypopnoeOccurrence, getStaticticKindOfEvents)
				m_chartHypopnoeOccurrence.refreshChart()
			Case StatisticKind.ObstructiveHypopnoeTotalNumbers, StatisticKind.ObstructiveHypopnoePerMinutes
				paintChart(m_chartObstructiveHypopnoeOccurrence, getStaticticKindOfEvents)
				m_chartObstructiveHypopnoeOccurrence.refreshChart()
			Case StatisticKind.MixedApnoeTotalNumbers, StatisticKind.MixedApnoePerMinutes
				paintChart(m_chartMergedApnoeOccurrence, getStaticticKindOfEvents)
				m_chartMergedApnoeOccurrence.refreshChart()
			Case StatisticKind.ObstructiveApnoeTotalNumbers, StatisticKind.ObstructiveApnoePerMinutes
				paintChart(m_chartObstructiveApnoeOccurrence, getStaticticKindOfEvents)
				m_chartObstructiveApnoeOccurrence.refreshChart()
			Case StatisticKind.SnoringTotalNumbers, StatisticKind.SnoringPerMinutes
				paintChart(m_chartDurationOfSnoring, getStaticticKindOfEvents)
				m_chartDurationOfSnoring.refreshChart()
		End Select
	End Sub

	''' <summary>
	''' Same as the event handler, for the six device-state charts and their radio buttons.
	''' </summary>
	Private Sub OnStateStatisticChange(ByVal sender As Object, ByVal e As EventArgs)
		Select Case getStaticticKindOfDeviceStates()
			Case StatisticKind.HyperventilationTotalNumbers, StatisticKind.HyperventilationPerMinutes
				paintChart(m_chartHyperventilation, getStaticticKindOfDeviceStates)
				m_chartHyperventilation.refreshChart()
			Case StatisticKind.AdjustmentPhaseTotalNumbers, StatisticKind.AdjustmentPhasePerMinutes
				paintChart(m_chartAdjustmentPhase, getStaticticKindOfDeviceStates)
				m_chartAdjustmentPhase.refreshChart()
			Case StatisticKind.LeakageTotalNumbers, StatisticKind.LeakagePerMinutes
				paintChart(m_chartLeakage, getStaticticKindOfDeviceStates)
				m_chartLeakage.refreshChart()
			Case StatisticKind.CommonArtefactTotalNumbers, StatisticKind.CommonArtefactPerMinutes
				paintChart(m_chartCommonArtefact, getStaticticKindOfDeviceStates)
				m_chartCommonArtefact.refreshChart()
			Case StatisticKind.MouthExpirationTotalNumbers, StatisticKind.MouthExpirationPerMinutes
				paintChart(m_chartMouthExpiration, getStaticticKindOfDeviceStates)
				m_chartMouthExpiration.refreshChart()
			Case StatisticKind.CPAPBasePressureTotalNumbers, StatisticKind.CPAPBasePressurePerMinutes
				paintChart(m_chartCPAPBasePressure, getStaticticKindOfDeviceStates)
				m_chartCPAPBasePressure.refreshChart()
		End Select
	End Sub

	''' <summary>
	''' When the amount mode changes, all seven event charts are filled again from the model for the
	''' new mode. refreshChart is then called only on the chart that matches the checked category.
	''' </summary>
	Private Sub OnEventsStatisticsAmountChange(ByVal sender As Object, ByVal e As EventArgs)

		If radioCompleteNumber.Checked Then
			paintChart(m_chartAirwayContractionOccurence, StatisticKind.AirwayConstrictionTotalNumbers)
			paintChart(m_chartCentralApnoeOccurrence, StatisticKind.CentralApnoeTotalNumbers)
			paintChart(m_chartHypopnoeOccurrence, StatisticKind.HypopnoeTotalNumbers)
			paintChart(m_chartObstructiveHypopnoeOccurrence, StatisticKind.ObstructiveHypopnoeTotalNumbers)
			paintChart(m_chartMergedApnoeOccurrence, StatisticKind.MixedApnoeTotalNumbers)
			paintChart(m_chartObstructiveApnoeOccurrence, StatisticKind.ObstructiveApnoeTotalNumbers)
			paintChart(m_chartDurationOfSnoring, StatisticKind.SnoringTotalNumbers)
		Else
			paintChart(m_chartAirwayContractionOccurence, StatisticKind.AirwayConstrictionPerMinutes)
			paintChart(m_chartCentralApnoeOccurrence, StatisticKind.CentralApnoePerMinutes)
			paintChart(m_chartHypopnoeOccurrence, StatisticKind.HypopnoePerMinutes)
			paintChart(m_chartObstructiveHypopnoeOccurrence, StatisticKind.ObstructiveHypopnoePerMinutes)
			paintChart(m_chartMergedApnoeOccurrence, StatisticKind.MixedApnoePerMinutes)
			paintChart(m_chartObstructiveApnoeOccurrence, StatisticKind.ObstructiveApnoePerMinutes)
			paintChart(m_chartDurationOfSnoring, StatisticKind.SnoringPerMinutes)
		End If

		Select Case getStaticticKindOfEvents()
			Case StatisticKind.AirwayConstrictionTotalNumbers, StatisticKind.AirwayConstrictionPerMinutes
				m_chartAirwayContractionOccurence.refreshChart()
			Case StatisticKind.CentralApnoeTotalNumbers, StatisticKind.CentralApnoePerMinutes
				m_chartCentralApnoeOccurrence.refreshChart()
			Case StatisticKind.HypopnoeTotalNumbers, StatisticKind.HypopnoePerMinutes
				m_chartHypopnoeOccurrence.refreshChart()
			Case StatisticKind.ObstructiveHypopnoeTotalNumbers, StatisticKind.ObstructiveHypopnoePerMinutes
				m_chartObstructiveHypopnoeOccurrence.refreshChart()
			Case StatisticKind.MixedApnoeTotalNumbers, StatisticKind.MixedApnoePerMinutes
				m_chartMergedApnoeOccurrence.refreshChart()
			Case StatisticKind.ObstructiveApnoeTotalNumbers, StatisticKind.ObstructiveApnoePerMinutes
				m_chartObstructiveApnoeOccurrence.refreshChart()
			Case StatisticKind.SnoringTotalNumbers, StatisticKind.SnoringPerMinutes
				m_chartDurationOfSnoring.refreshChart()
		End Select
	End Sub

	''' <summary>
	''' Counterpart for the device-state charts, driven by RdBtnCompleteNumber2: all six charts get
	''' the new mode's data, and only the selected one is refreshed.
	''' </summary>
	Private Sub OnStatesStatisticsAmountChange(ByVal sender As Object, ByVal e As EventArgs)

		If RdBtnCompleteNumber2.Checked Then
			paintChart(m_chartHyperventilation, StatisticKind.HyperventilationTotalNumbers)
			paintChart(m_chartAdjustmentPhase, StatisticKind.AdjustmentPhaseTotalNumbers)
			paintChart(m_chartLeakage, StatisticKind.LeakageTotalNumbers)
			paintChart(m_chartCommonArtefact, StatisticKind.CommonArtefactTotalNumbers)
			paintChart(m_chartMouthExpiration, StatisticKind.MouthExpirationTotalNumbers)
			paintChart(m_chartCPAPBasePressure, StatisticKind.CPAPBasePressureTotalNumbers)
		Else
			paintChart(m_chartHyperventilation, StatisticKind.HyperventilationPerMinutes)
			paintChart(m_chartAdjustmentPhase, StatisticKind.AdjustmentPhasePerMinutes)
			paintChart(m_chartLeakage, StatisticKind.LeakagePerMinutes)
			paintChart(m_chartCommonArtefact, StatisticKind.CommonArtefactPerMinutes)
			paintChart(m_chartMouthExpiration, StatisticKind.MouthExpirationPerMinutes)
            paintChart(m_chartCPAPBasePressure, StatisticKind.CPAPBasePressurePerMinutes)
		End If

		Select Case getStaticticKindOfDeviceStates()
			Case StatisticKind.HyperventilationTotalNumbers, StatisticKind.HyperventilationPerMinutes
				m_chartHyperventilation.refreshChart()
			Case StatisticKind.AdjustmentPhaseTotalNumbers, StatisticKind.AdjustmentPhasePerMinutes
				m_chartAdjustmentPhase.refreshChart()
			Case StatisticKind.LeakageTotalNumbers, StatisticKind.LeakagePerMinutes
				m_chartLeakage.refreshChart()
			Case StatisticKind.CommonArtefactTotalNumbers, StatisticKind.CommonArtefactPerMinutes
				m_chartCommonArtefact.refreshChart()
			Case StatisticKind.MouthExpirationTotalNumbers, StatisticKind.MouthExpirationPerMinutes
				m_chartMouthExpiration.refreshChart()
			Case StatisticKind.CPAPBasePressureTotalNumbers, StatisticKind.CPAPBasePressurePerMinutes
				m_chartCPAPBasePressure.refreshChart()
		End Select
	End Sub

	''' <summary>
	''' Opens the statistic protocol dialog modally with this form's MDI parent, and disposes it
	''' once it is closed.
	''' </summary>
	Private Sub btnStatistic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatistic.Click
		Dim view As New FrmStatisticProtocol(Me.MdiParent)
		view.ShowDialog()
		view.Dispose()
	End Sub

#End Region
#Region "Events-from-Model-or-Parent"

	''' <summary>
	''' The handlers are attached only when the singleton exists. Every event is routed to a handler
	''' that can be called from another thread.
	''' </summary>
	Private Sub registerDeviceModelListener()
		If Not devicelog.DeviceModel.getInstance Is Nothing Then
			AddHandler devicelog.DeviceModel.getInstance.ComplianceTherapyDelete, AddressOf OnComplianceTherapyDeleted
			AddHandler devicelog.DeviceModel.getInstance.TherapyDaySelected, AddressOf OnTherapyDaysSelected
			AddHandler devicelog.DeviceModel.getInstance.TherapyTimeFilterChanged, AddressOf OnTherapyFiltered
			AddHandler devicelog.DeviceModel.getInstance.EventTimeFilterChanged, AddressOf OnEventsFiltered
			AddHandler devicelog.DeviceModel.getInstance.PreparingStatisticFinished, AddressOf OnStaticsPrepared
		End If
	End Sub

	''' <summary>
	''' Attached in Load, after the form's controls are created. Each category radio button shares
	''' one handler per group, and each amount pair shares another. MouseMove from five panels goes
	''' to OnChartsMouseMove, which tells the panels apart through getChart and getStatisticKind.
	''' </summary>
	Private Sub registerGuiListener()
		AddHandler radioCentralApnoe.CheckedChanged, AddressOf OnEventsStatisticChange
		AddHandler radioObstructiveApnoe.CheckedChanged, AddressOf OnEventsStatisticChange
		AddHandler radioMixedApnoe.CheckedChanged, AddressOf OnEventsStatisticChange
		AddHandler radioHypopnoe.CheckedChanged, AddressOf OnEventsStatisticChange
		AddHandler radioResistance.CheckedChanged, AddressOf OnEventsStatisticChange
		AddHandler radioSnoring.CheckedChanged, AddressOf OnEventsStatisticChange

		AddHandler radioCompleteNumber.CheckedChanged, AddressOf OnEventsStatisticsAmountChange
		AddHandler radioPerHour.CheckedChanged, AddressOf OnEventsStatisticsAmountChange

		AddHandler RdBtnHyperventilation.CheckedChanged, AddressOf OnStateStatisticChange
		AddHandler RdBtnAdjustment.CheckedChanged, AddressOf OnStateStatisticChange
		AddHandler RdBtnLeakage.CheckedChanged, AddressOf OnStateStatisticChange
		AddHandler RdBtnCommonArtefact.CheckedChanged, AddressOf OnStateStatisticChange
		AddHandler RdBtnMouthExpiration.CheckedChanged, AddressOf OnStateStatisticChange
		AddHandler RdBtnBasePressure.CheckedChanged, AddressOf OnStateStatisticChange

		AddHandler RdBtnCompleteNumber2.CheckedChanged, AddressOf OnStatesStatisticsAmountChange
		AddHandler RdBtnNumberPerHour2.CheckedChanged, AddressOf OnStatesStatisticsAmountChange

		AddHandler SplitContainer3.Panel1.MouseMove, AddressOf OnChartsMouseMove
		AddHandler SplitContainer5.Panel1.MouseMove, AddressOf OnChartsMouseMove
		AddHandler SplitContainer6.Panel1.MouseMove, AddressOf OnChartsMouseMove
		AddHandler SplitContainer3.Panel2.MouseMove, AddressOf OnChartsMouseMove
		AddHandler SplitContainer4.Panel2.MouseMove, AddressOf OnChartsMouseMove
	End Sub

#Region "DeviceModel"

	''' <summary>
	''' The model and parent handlers share one pattern. If InvokeRequired is true (checked on
	''' SplitContainer3.Panel1), the same handler is queued with BeginInvoke and returns at once,
	''' and the queued UI-thread call does the work. A language change reloads the captions, lays
	''' the form out again and repaints all charts with the new labels.
	''' </summary>
	Private Sub OnLanguageChanged()
		If (SplitContainer3.Panel1.InvokeRequired) Then
			Dim aDeleg As New LanguageChangedDelegate(AddressOf OnLanguageChanged)
			Me.BeginInvoke(aDeleg)

		Else
			log.DebugFormat(">> event 'LanguageChanged' was catched ")

			getCurrentResourceStrings()
			layoutView()
			paintAllDiagramms()
		End If
	End Sub

	''' <summary>
	''' Clearing the list first makes the setter, given -1, find SomeDaysSelected False and disable
	''' navigation. initiateStatistics then takes its -1 branch and asks the model for an empty
	''' statistic view.
	''' </summary>
	Private Sub OnComplianceTherapyDeleted()
		If (SplitContainer3.Panel1.InvokeRequired) Then
			Dim aDeleg As New devicelog.ComplianceTherapyDeleteDelegate(AddressOf OnComplianceTherapyDeleted)
			Me.BeginInvoke(aDeleg)
		Else
			log.DebugFormat(">> event 'ComplianceTherapyDeleted' was catched ")

			m_therapyList.Clear()
			TherapyDaysIndex = -1
			initiateStatistics()
		End If
	End Sub

	''' <summary>
	''' Only sets the flag. The next TherapyDaysIndex assignment then recomputes even if the index
	''' is unchanged; PrepareDataList makes such an assignment when showView runs.
	''' </summary>
	Private Sub OnTherapyDaysSelected()
		If (SplitContainer3.Panel1.InvokeRequired) Then
			Dim aDeleg As New devicelog.TherapyDaySelectedDelegate(AddressOf OnTherapyDaysSelected)
			Me.BeginInvoke(aDeleg)
		Else
			log.DebugFormat(">> event 'TherapyDaysSelected' was catched ")

			m_hasToUpdate = True
		End If

	End Sub

	''' <summary>
	''' Recomputes at once when the form is visible. Otherwise it sets the flag so that the next
	''' index assignment does the work.
	''' </summary>
	Private Sub OnTherapyFiltered()
		If (SplitContainer3.Panel1.InvokeRequired) Then
			Dim aDeleg As New devicelog.TherapyFilterDelegate(AddressOf OnTherapyFiltered)
			Me.BeginInvoke(aDeleg)
		Else
			log.DebugFormat(">> event 'TherapyFiltered' was catched ")

			If Me.Visible Then
				initiateStatistics()
			Else
				m_hasToUpdate = True
			End If
		End If
	End Sub

	''' <summary>
	''' Same visibility rule as for the therapy filter, triggered by the event time filter.
	''' </summary>
	Private Sub OnEventsFiltered()
		If (SplitContainer3.Panel1.InvokeRequired) Then
			Dim aDeleg As New devicelog.EventsFilterDelegate(AddressOf OnEventsFiltered)
			Me.BeginInvoke(aDeleg)
		Else
			log.DebugFormat(">> event 'EventsFiltered' was catched ")

			If Me.Visible Then
				initiateStatistics()
			Else
				m_hasToUpdate = True
			End If
		End If
	End Sub

	''' <summary>
	''' initiateStatistics only prepares data in the model and draws nothing. New statistics
	''' therefore become visible when this event arrives and paintAllDiagramms runs.
	''' </summary>
	Private Sub OnStaticsPrepared()
		If (SplitContainer3.Panel1.InvokeRequired) Then
			Dim aDeleg As New devicelog.PreparedStatisticDelegate(AddressOf OnStaticsPrepared)
			Me.BeginInvoke(aDeleg)
		Else
			log.DebugFormat(">> event 'StatisticPrepared' was catched ")
			paintAllDiagramms()
		End If
	End Sub

#End Region

#End Region

#End Region
#Region "Model"

	''' <summary>
	''' Each lookup takes a table, an index and an English fallback text, and all captions and
	''' tooltip templates are reloaded for the current language. The pressure axis caption keeps its
	''' ??D token here. For the device IDs listed in the Select below, the hypopnoea option and
	''' chart title are replaced with central-hypopnoea texts after the general lookup.
	''' </summary>
	Private Sub getCurrentResourceStrings()

		m_resourceGroupboxAmount = ""
		m_resourceGroupboxEvents = ""
		m_resourceOptionCentralSleepApnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 12, "Central Sleep Apnea")
		m_resourceOptionObstructiveSleepApnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 13, "Obstructive Sleep Apnea")
		m_resourceOptionMixedSleepApnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 14, "Mixed Sleep Apnea")
		m_resourceOptionHypopnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 15, "Hypopnea")
		m_resourceOptionObstructiveHypopnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 15, "Hypopnea")
		m_resourceOptionAirwayConstriction = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 13, "Airway Constriction")
		m_resourceOptionSnoring = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 16, "Snoring")
		m_resourceOptionHyperventilation = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 31, "Hyperventilation")
		m_resourceOptionAdjustmentPhase = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 29, "Adjustment")
		m_resourceOptionLeakage = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 25, "Leakage")
		m_resourceOptionCommonArteface = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 37, "General Artefact")
		m_resourceOptionMouthExpiration = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 30, "Mouth Exhalation")
		m_resourceOptionCPAPBasePressure = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 79, "Base Pressure")
		m_resourceOptionCompleteNumber = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 63, "Complete Number")
		m_resourceOptionNumberPerHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 64, "Number per Hour")
		m_resourceTemporaryPressureDistribution = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 21, "Temporary Pressure Distribution")
		m_resourceFrequencyOfHypopnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 26, "Frequency of Hypopneas")
		m_resourceFrequencyOfObstructiveHypopnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 26, "Frequency of Hypopneas")
		m_resourceFrequencyOfObstructiveApnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 24, "Frequency of Obstructive Sleep Apneas")
		m_resourceFrequencyOfMixedApnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 25, "Frequency of Mixed Sleep Apneas")
		m_resourceFrequencyOfCentralApnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 23, "Frequency of Central Sleep Apneas")
		m_resourceFrequencyOfResistance = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 27, "Frequency of Airway Constrictions")
        
        ' This override has to come after the generic hypopnoea assignments above, or they would
        ' overwrite it. It is skipped when no device is current.
        If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
            Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID, devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID
                    m_resourceOptionHypopnoe = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 42, "Central Hypopnea")
                    m_resourceFrequencyOfHypopnoe = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 98, "Frequency of Central Hypopnea")
            End Select
        End If

		m_resourceFrequencyOfSnore = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 28, "Duration of Snoring")
		m_resourceFrequencyOfHyperventilation = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 73, "Frequency of Hyperventilations")
		m_resourceFrequencyOfAdjustmentPhase = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 74, "Frequency of Adjustmentphases")
		m_resourceFrequencyOfLeakage = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 75, "Frequency of Leakages")
		m_resourceFrequencyOfCommonArtefact = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 76, "Frequency of Common Artefacts")
		m_resourceFrequencyOfMouthExpiration = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 77, "Frequency of Mouthexpirations")
		m_resourceFrequencyOfCPAPBasePressure = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 78, "Frequency of Basepressures")
		m_resourceEffectOfTherapyPressure = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 29, "Effect of Therapy Pressure (without Snoring)")
		m_resourceDistributionOfEvents = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 22, "Distribution of Events based on Time (without Snoring)")
		m_resourceDiagramYCaptionEvents = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 37, "Events [%]")
		m_resourceDiagramYCaptionTime = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 30, "Time [%]")
		m_resourceDiagramYCaptionTimePerMinute = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 39, "min / hour")
		m_resourceDiagramYCaptionMinute = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 38, "min")
		m_resourceDiagramYCaptionAmountPerHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 32, "Number / hour")
		m_resourceDiagramYCaptionAmountAbsolute = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 31, "Number absolutely")
		m_resourceDiagramXCaptionPressure = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 33, "p [??D]")
		m_resourceDiagramXCaptionTime = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 71, "Time [h]")
        m_resourceSeeTherapyCalendar = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 67, "See Therapy Calendar")
		m_resourceStatisticalEvaluation = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 0, "Statistical Analysis")
		m_resourceTherapyDay = common.ResourceTools.getResourceString(PRFrmMain.DataLng, 32, "Therapy Day")
		m_resourceStatisticAmountLabel = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 2, "Number of selected Days")
		m_resourceDay = common.ResourceTools.getResourceString(PRFrmMain.NightLng, 14, "Day")
		m_resourceDays = common.ResourceTools.getResourceString(PRFrmMain.NightLng, 13, "Days")
		' The event distribution template describes a time range rather than a pressure range, so
		' it carries no ??D token and only ??A, ??B and ??C are replaced.
		m_resourceTooltipDistributionOfEvents = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 34, "??A % of the events occurred during ??C - ??B o'clock.")
		m_resourceTooltipEffectOfTherapyPressure = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 35, "??A % of the events occurred at a therapy pressure of ??C to ??B ??D.")
		m_resourceTooltipPressureDistribution = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 48, "A pressure of ??C to ??B ??D occurred at ??A % of time.")
        m_resourceTooltipCentralApnoenPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 49, "At a pressure of ??C to ??B ??D ??A central sleep apneas occurred.")
		m_resourceTooltipCentralApnoenPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 50, "At a pressure of ??C to ??B ??D ??A central sleep apneas per hour occurred.")
		m_resourceTooltipObstructiveApnoenPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 51, "At a pressure of ??C to ??B ??D ??A obstructive sleep apneas occurred.")
		m_resourceTooltipObstructiveApnoenPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 52, "At a pressure of ??C to ??B ??D ??A obstructive sleep apneas per hour occurred.")
		m_resourceTooltipMixedApnoenPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 53, "At a pressure of ??C to ??B ??D ??A mixed sleep apneas occurred.")
		m_resourceTooltipMixedApnoenPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 54, "At a pressure of ??C to ??B ??D ??A mixed sleep apneas per hour occurred.")
        m_resourceTooltipHypopnoenPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 55, "At a pressure of ??C to ??B ??D ??A hypopneas occurred.")
		m_resourceTooltipHypopnoenPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 56, "At a pressure of ??C to ??B ??D ??A hypopneas per hour occurred.")
        m_resourceTooltipObstructiveHypopnoenPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 55, "At a pressure of ??C to ??B ??D ??A hypopneas occurred.")
        m_resourceTooltipObstructiveHypopnoenPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 56, "At a pressure of ??C to ??B ??D ??A hypopneas per hour occurred.")
        m_resourceTooltipAirwayConstrictionsPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 57, "At a pressure of ??C to ??B ??D ??A airway constrictions occurred.")
		m_resourceTooltipAirwayConstrictionsPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 58, "At a pressure of ??C to ??B ??D ??A airway constrictions per hour occurred.")
		m_resourceTooltipSnorePerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 59, "At a pressure of ??C to ??B ??D ??A min were snored.")
		m_resourceTooltipSnorePerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 60, "At a pressure of ??C to ??B ??D ??A min / hour were snored.")
        m_resourceTooltipHyperventilationPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 80, "At a pressure of ??C to ??B ??D ??A hyperventilations occurred.")
		m_resourceTooltipHyperventilationPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 81, "At a pressure of ??C to ??B ??D ??A hyperventilations per hour occurred.")
		m_resourceTooltipAdjustmentPhasePerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 82, "At a pressure of ??C to ??B ??D ??A adjustments occurred.")
		m_resourceTooltipAdjustmentPhasePerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 83, "At a pressure of ??C to ??B ??D ??A adjustments per hour occurred.")
        m_resourceTooltipLeakagePerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 84, "At a pressure of ??C to ??B ??D ??A leakages occurred.")
		m_resourceTooltipLeakagePerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 85, "At a pressure of ??C to ??B ??D ??A leakages per hour occurred.")
		m_resourceTooltipCommonArtefactPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 86, "At a pressure of ??C to ??B ??D ??A general artefacts occurred.")
        m_resourceTooltipCommonArtefactPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 87, "At a pressure of ??C to ??B ??D ??A general artefacts per hour occurred.")
        m_resourceTooltipMouthExpirationPerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 88, "At a pressure of ??C to ??B ??D ??A mouth exhalations occurred.")
        m_resourceTooltipMouthExpirationPerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 89, "At a pressure of ??C to ??B ??D ??A mouth exhalations per hour occurred.")
        m_resourceTooltipCPAPBasePressurePerPressureAndComplete = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 90, "At a pressure of ??C to ??B ??D ??A base pressures occurred.")
		m_resourceTooltipCPAPBasePressurePerPressureAndHour = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 91, "At a pressure of ??C to ??B ??D ??A base pressures per hour occurred.")
	End Sub

	''' <summary>
	''' Replaces the tokens in a fixed order: ??C with x, ??B with x2 and ??A with y, each formatted
	''' by getCorrectFormatedAxisLabel, and then ??D with the pressure unit. For example, the
	''' default central apnoea per-hour template with 6.5, 7.0 and 1.234 and unit hPa gives "At a
	''' pressure of 6.5 to 7.0 hPa 1.23 central sleep apneas per hour occurred." An empty template
	''' returns an empty string.
	''' </summary>
	Private Function getTooltipText(ByVal rawResourceText As String, ByVal x As Single, ByVal x2 As Single, ByVal y As Single, ByVal aStatisticKind As StatisticKind) As String
		If rawResourceText Is Nothing Or rawResourceText.Length = 0 Then Return String.Empty

		Dim aRegex As Regex
		Dim regexArray() As Regex = New Regex(2) {}
		regexArray(0) = New Regex("\?\?C")
		regexArray(1) = New Regex("\?\?B")
		regexArray(2) = New Regex("\?\?A")

		Dim valueArray() As Single = {x, x2, y}
		' Index i selects both the regex and the value, and getCorrectFormatedAxisLabel formats
		' index 2, the bar height, differently from the two pressures.
		For i As Integer = 0 To 2
			aRegex = regexArray(i)
			rawResourceText = aRegex.Replace(rawResourceText, getCorrectFormatedAxisLabel(i, valueArray, aStatisticKind))
		Next

		' The unit defaults to hPa. It is taken from the device's saved pressure unit parameter
		' only when device parameters are loaded and the PressureUnit index is not -1. layoutView
		' resolves the axis caption unit the same way, so the two should stay in step.
		Dim sUnit As String = "hPa"
		If Not Device.DevicePara Is Nothing Then
			If ParaNames.PressureUnit <> -1 Then
				sUnit = getUnitString(prDeviceHandle.DevicePara(ParaNames.PressureUnit).Saved)
			End If
		End If

		aRegex = New Regex("\?\?D")

		rawResourceText = aRegex.Replace(rawResourceText, sUnit)

		Return rawResourceText
	End Function

	''' <summary>
	''' The pressures at indexes 0 and 1 use one decimal. For the bar height at index 2, per-hour
	''' kinds use two decimals, count kinds are rounded to an integer, and the remaining kinds keep
	''' one decimal: the three overall charts and SnoringTotalNumbers. For example, 2.346 becomes
	''' "2.35" for a per-hour kind, "2" for a count kind and "2.3" otherwise.
	''' </summary>
	Private Function getCorrectFormatedAxisLabel(ByVal valueIndex As Integer, ByVal values() As Single, ByVal aStatisticKind As StatisticKind) As String
		Dim buffer As String = values(valueIndex).ToString("0.0")

		If valueIndex = 2 Then
			Select Case aStatisticKind
				Case StatisticKind.SnoringPerMinutes, StatisticKind.AirwayConstrictionPerMinutes, StatisticKind.HypopnoePerMinutes, StatisticKind.ObstructiveHypopnoePerMinutes, StatisticKind.MixedApnoePerMinutes, StatisticKind.ObstructiveApnoePerMinutes, StatisticKind.CentralApnoePerMinutes, _
					StatisticKind.HyperventilationPerMinutes, StatisticKind.AdjustmentPhasePerMinutes, StatisticKind.LeakagePerMinutes, StatisticKind.CommonArtefactPerMinutes, StatisticKind.MouthExpirationPerMinutes, StatisticKind.CPAPBasePressurePerMinutes
					buffer = values(valueIndex).ToString("0.00")

				Case StatisticKind.AirwayConstrictionTotalNumbers, StatisticKind.HypopnoeTotalNumbers, StatisticKind.ObstructiveHypopnoeTotalNumbers, StatisticKind.MixedApnoeTotalNumbers, StatisticKind.ObstructiveApnoeTotalNumbers, StatisticKind.CentralApnoeTotalNumbers, _
					StatisticKind.HyperventilationTotalNumbers, StatisticKind.AdjustmentPhaseTotalNumbers, StatisticKind.LeakageTotalNumbers, StatisticKind.CommonArtefactTotalNumbers, StatisticKind.MouthExpirationTotalNumbers, StatisticKind.CPAPBasePressureTotalNumbers
					buffer = values(valueIndex).ToString("0")
			End Select
		End If

		Return buffer
	End Function

	''' <summary>
	''' Maps each StatisticKind to exactly one template; any kind not listed gives an empty string,
	''' and getTooltipText then also returns an empty string.
	''' </summary>
	Private Function getRawTooltip(ByVal aStatisticKind As StatisticKind) As String
		Dim buffer As String = String.Empty
		Select Case aStatisticKind
			Case StatisticKind.PressureDistribution
				buffer = m_resourceTooltipPressureDistribution
			Case StatisticKind.EffectOfTherapy
				buffer = m_resourceTooltipEffectOfTherapyPressure
			Case StatisticKind.EventDistribution
				buffer = m_resourceTooltipDistributionOfEvents
			Case StatisticKind.SnoringTotalNumbers
				buffer = m_resourceTooltipSnorePerPressureAndComplete
			Case StatisticKind.SnoringPerMinutes
				buffer = m_resourceTooltipSnorePerPressureAndHour
			Case StatisticKind.AirwayConstrictionTotalNumbers
				buffer = m_resourceTooltipAirwayConstrictionsPerPressureAndComplete
			Case StatisticKind.AirwayConstrictionPerMinutes
                    buffer = m_resourceTooltipAirwayConstrictionsPerPressureAndHour
			Case StatisticKind.HypopnoeTotalNumbers
                    buffer = m_resourceTooltipHypopnoenPerPressureAndComplete
			Case StatisticKind.HypopnoePerMinutes
                    buffer = m_resourceTooltipHypopnoenPerPressureAndHour
			Case StatisticKind.ObstructiveHypopnoeTotalNumbers
                    buffer = m_resourceTooltipObstructiveHypopnoenPerPressureAndComplete
			Case StatisticKind.ObstructiveHypopnoePerMinutes
                    buffer = m_resourceTooltipObstructiveHypopnoenPerPressureAndHour
			Case StatisticKind.MixedApnoeTotalNumbers
                    buffer = m_resourceTooltipMixedApnoenPerPressureAndComplete
			Case StatisticKind.MixedApnoePerMinutes
                    buffer = m_resourceTooltipMixedApnoenPerPressureAndHour
			Case StatisticKind.ObstructiveApnoeTotalNumbers
                    buffer = m_resourceTooltipObstructiveApnoenPerPressureAndComplete
			Case StatisticKind.ObstructiveApnoePerMinutes
                    buffer = m_resourceTooltipObstructiveApnoenPerPressureAndHour
			Case StatisticKind.CentralApnoeTotalNumbers
                    buffer = m_resourceTooltipCentralApnoenPerPressureAndComplete
			Case StatisticKind.CentralApnoePerMinutes
                    buffer = m_resourceTooltipCentralApnoenPerPressureAndHour
			Case StatisticKind.HyperventilationTotalNumbers
				buffer = m_resourceTooltipHyperventilationPerPressureAndComplete
			Case StatisticKind.HyperventilationPerMinutes
				buffer = m_resourceTooltipHyperventilationPerPressureAndHour
			Case StatisticKind.AdjustmentPhaseTotalNumbers
				buffer = m_resourceTooltipAdjustmentPhasePerPressureAndComplete
			Case StatisticKind.AdjustmentPhasePerMinutes
				buffer = m_resourceTooltipAdjustmentPhasePerPressureAndHour
			Case StatisticKind.LeakageTotalNumbers
				buffer = m_resourceTooltipLeakagePerPressureAndComplete
			Case StatisticKind.LeakagePerMinutes
				buffer = m_resourceTooltipLeakagePerPressureAndHour
			Case StatisticKind.CommonArtefactTotalNumbers
				buffer = m_resourceTooltipCommonArtefactPerPressureAndComplete
			Case StatisticKind.CommonArtefactPerMinutes
				buffer = m_resourceTooltipCommonArtefactPerPressureAndHour
			Case StatisticKind.MouthExpirationTotalNumbers
				buffer = m_resourceTooltipMouthExpirationPerPressureAndComplete
			Case StatisticKind.MouthExpirationPerMinutes
				buffer = m_resourceTooltipMouthExpirationPerPressureAndHour
			Case StatisticKind.CPAPBasePressureTotalNumbers
				buffer = m_resourceTooltipCPAPBasePressurePerPressureAndComplete
			Case StatisticKind.CPAPBasePressurePerMinutes
                    buffer = m_resourceTooltipCPAPBasePressurePerPressureAndHour
		End Select
        
		Return buffer
	End Function

	''' <summary>
	''' Decides by panel identity. The shared event and state panels defer to the checked radio
	''' buttons, and a panel that matches none of the checks gives PressureDistribution.
	''' </summary>
	Private Function getStatisticKind(ByVal chartsPanel As Panel) As StatisticKind
		Dim result As StatisticKind = StatisticKind.PressureDistribution
	
		If chartsPanel.Equals(SplitContainer3.Panel1) Then
			result = StatisticKind.PressureDistribution
		ElseIf chartsPanel.Equals(SplitContainer5.Panel1) Then
			result = getStaticticKindOfEvents()
		ElseIf chartsPanel.Equals(SplitContainer3.Panel2) Then
			result = StatisticKind.EffectOfTherapy
		ElseIf chartsPanel.Equals(SplitContainer4.Panel2) Then
			result = StatisticKind.EventDistribution
		ElseIf chartsPanel.Equals(SplitContainer6.Panel1) Then
			result = getStaticticKindOfDeviceStates()
		End If

		Return result
	End Function

	''' <summary>
	''' The order of steps matters. PrepareDataList rebuilds the day list first, so its header uses
	''' the previously loaded calendar text. Captions are then reloaded, and layoutView applies them
	''' and relabels the header. All charts are repainted from whatever the model currently holds.
	''' The wait cursor covers this synchronous work, and Show comes last.
	''' </summary>
	Public Sub showView()
		log.DebugFormat("statistic view selected")

		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		PrepareDataList()
		getCurrentResourceStrings()
		layoutView()
		paintAllDiagramms()
		Me.Activate()
		Me.Cursor = System.Windows.Forms.Cursors.Arrow

		Me.Show()
	End Sub

	''' <summary>
	''' Puts the captions on the controls and positions labels relative to the navigation buttons.
	''' When a device is current, it also rebuilds the panel tree and sets which radio buttons are
	''' visible. An exception is logged and ends the layout at the failing step.
	''' </summary>
	Private Sub layoutView()
		Try
			Dim sUnit As String = "hPa"
			If Not Device.DevicePara Is Nothing Then
				If ParaNames.PressureUnit <> -1 Then
					sUnit = getUnitString(prDeviceHandle.DevicePara(ParaNames.PressureUnit).Saved)
				End If
			End If

			' The caption is read again before the unit is inserted. This keeps the ??D token
			' present even if layoutView already replaced it on an earlier call.
			m_resourceDiagramXCaptionPressure = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 33, "p [??D]")
            Dim regexDBUnit As Regex = New Regex("\?\?D")
			m_resourceDiagramXCaptionPressure = regexDBUnit.Replace(m_resourceDiagramXCaptionPressure, sUnit)

			groupAmount.Text = m_resourceGroupboxAmount
			groupEvents.Text = m_resourceGroupboxEvents
			radioCentralApnoe.Text = m_resourceOptionCentralSleepApnoe
			radioObstructiveApnoe.Text = m_resourceOptionObstructiveSleepApnoe
			radioMixedApnoe.Text = m_resourceOptionMixedSleepApnoe
			radioHypopnoe.Text = m_resourceOptionHypopnoe
			radioObstructiveHypopnoe.Text = m_resourceOptionObstructiveHypopnoe
			radioResistance.Text = m_resourceOptionAirwayConstriction
			radioSnoring.Text = m_resourceOptionSnoring
			radioCompleteNumber.Text = m_resourceOptionCompleteNumber
			radioPerHour.Text = m_resourceOptionNumberPerHour

			RdBtnHyperventilation.Text = m_resourceOptionHyperventilation
			RdBtnAdjustment.Text = m_resourceOptionAdjustmentPhase
			RdBtnLeakage.Text = m_resourceOptionLeakage
			RdBtnCommonArtefact.Text = m_resourceOptionCommonArteface
			RdBtnMouthExpiration.Text = m_resourceOptionMouthExpiration
			RdBtnBasePressure.Text = m_resourceOptionCPAPBasePressure


			RdBtnCompleteNumber2.Text = m_resourceOptionCompleteNumber
			RdBtnNumberPerHour2.Text = m_resourceOptionNumberPerHour

			'Arrange locations in buttonPanel
			Dim space As Integer = 5
			lblDay.Text = m_resourceTherapyDay

			' The label is moved so that its right edge ends exactly 5 pixels left of
			' btnFirstTherapy, both when it overlaps the button and when the gap is wider than 5.
			' For example, a label at X 100 with width 60 ends at 160; with the button at 200 the
			' gap is 40, so the label moves to 200 - 60 - 5 = 135.
			If lblDay.Location.X + lblDay.Width > btnFirstTherapy.Location.X Or btnFirstTherapy.Location.X - (lblDay.Location.X + lblDay.Width) > space Then
				lblDay.Location = New Point(btnFirstTherapy.Location.X - lblDay.Width - space, lblDay.Location.Y)
			End If

			btnStatistic.Text = m_resourceStatisticalEvaluation

			'Statistikanzahl
			lblStatisticAmountLabel.Text = m_resourceStatisticAmountLabel
            ' Right-aligns this label 5 pixels before lblDay's right edge. For example, with
            ' lblDay at 135 and width 60 and this label 120 wide, X is 135 + 60 - 125 = 70.
            lblStatisticAmountLabel.Location = New Point(lblDay.Location.X + lblDay.Width - (lblStatisticAmountLabel.Width + 5), lblStatisticAmountLabel.Location.Y)


			lblStatisticAmount.Location = New Point(comboTherapy.Location.X, lblStatisticAmount.Location.Y)
            
			'combobox update
			If Not comboTherapy.DataSource Is Nothing Then
				Dim newComboIndex As Integer = comboTherapy.SelectedIndex

				' Relabels the header entry at index 0 in place. The combo's text for that entry
				' comes from toString, which returns Text when Data is Nothing.
				If m_therapyList.Count > 0 Then
					Dim noTherapySelection As TherapyDaysSelection = CType(m_therapyList.Item(0), TherapyDaysSelection)
					noTherapySelection.Text = m_resourceSeeTherapyCalendar
				End If
			End If
            
			If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
				' Snapshot of the current children taken before Clear, so they can be disposed
				' afterwards. SplitContainer2 is excluded from disposal because the default layout
				' adds it back.
				Dim oldControls(SplitContainer1.Panel1.Controls.Count - 1) As Control
				SplitContainer1.Panel1.Controls.CopyTo(oldControls, 0)

				Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID

					' For this group of device IDs, the area becomes two side-by-side panes. The
					' left pane is split top and bottom with SplitContainer6 on top, and the right
					' pane is an empty top and bottom split. SplitContainer6 is moved into its new
					' parent before the old containers are disposed, because disposing a control
					' also disposes the children still inside it.
					Case devicedef.AcceptedDevices.TREND2FLEX.ID, devicedef.AcceptedDevices.VECTORETFLEX.ID, devicedef.AcceptedDevices.VECTORETIFLEX.ID, _
						devicedef.AcceptedDevices.VIVA4FLEX.ID, devicedef.AcceptedDevices.CARATETIFLEX.ID, devicedef.AcceptedDevices.ATMOIVORYFLEX.ID

						SplitContainer1.Panel1.Controls.Clear()
						Dim HSplit_Left As SplitContainer = createNewSplitcontainer(False)
						SplitContainer1.Panel1.Controls.Add(HSplit_Left)
						' Half of the outer width, rounded by Convert.ToInt32 to the nearest even
						' integer on a tie. For example, a width of 801 gives 400.5 and then 400.
						HSplit_Left.SplitterDistance = System.Convert.ToInt32(SplitContainer1.Width / 2)
						HSplit_Left.Panel1MinSize = 400

						Dim VSplit_Left As SplitContainer = createNewSplitcontainer(True)
						VSplit_Left.Panel1.Controls.Add(SplitContainer6)
						disposeOldSplitContainers(oldControls)
						HSplit_Left.Panel1.Controls.Add(VSplit_Left)
						' The right pane copies the left pane's splitter distance so that both
						' horizontal splits line up.
						VSplit_Left.SplitterDistance = System.Convert.ToInt32(SplitContainer2.Height / 2)

						Dim Vsplit_Right As SplitContainer = createNewSplitcontainer(True)
						HSplit_Left.Panel2.Controls.Add(Vsplit_Right)
						Vsplit_Right.SplitterDistance = VSplit_Left.SplitterDistance
                        Vsplit_Right.Select()
					' Default layout: SplitContainer2 goes back in place with SplitContainer6
					' inside SplitContainer4.Panel2. This re-parenting also happens before
					' disposal, for the same reason as above.
					Case Else
						SplitContainer1.Panel1.Controls.Clear()
						SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
						SplitContainer4.Panel2.Controls.Add(SplitContainer6)
						disposeOldSplitContainers(oldControls)
				End Select

				' There are three device groups. The first uses the same IDs as the layout switch
				' above: it hides the artefact, mouth exhalation and adjustment options and offers
				' hypopnoea and airway constriction. The second uses the same IDs as the hypopnoea
				' relabel: it offers adjustment and obstructive hypopnoea but hides hypopnoea and
				' airway constriction. All other devices show every option except obstructive
				' hypopnoea. Leakage, hyperventilation, base pressure, the apnoea options and
				' snoring are not changed here.
				Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
					Case devicedef.AcceptedDevices.TREND2FLEX.ID, devicedef.AcceptedDevices.VECTORETFLEX.ID, devicedef.AcceptedDevices.VECTORETIFLEX.ID, devicedef.AcceptedDevices.VIVA4FLEX.ID, devicedef.AcceptedDevices.CARATETIFLEX.ID, devicedef.AcceptedDevices.ATMOIVORYFLEX.ID
						RdBtnCommonArtefact.Visible = False
						RdBtnMouthExpiration.Visible = False
						RdBtnAdjustment.Visible = False
						radioResistance.Visible = True
						radioHypopnoe.Visible = True
						radioObstructiveHypopnoe.Visible = False
					Case Else
						Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
							Case devicedef.AcceptedDevices.POINT2CPAP.ID, devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID
								RdBtnCommonArtefact.Visible = False
								RdBtnMouthExpiration.Visible = False
								RdBtnAdjustment.Visible = True
								radioResistance.Visible = False
								radioObstructiveHypopnoe.Visible = True
								radioHypopnoe.Visible = False
							Case Else
								RdBtnCommonArtefact.Visible = True
								RdBtnMouthExpiration.Visible = True
								radioHypopnoe.Visible = True
								RdBtnAdjustment.Visible = True
								radioResistance.Visible = True
								radioObstructiveHypopnoe.Visible = False
						End Select
				End Select

			End If

		Catch ex As Exception
			log.ErrorFormat("error while layout statistc form, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
		End Try

	End Sub

	''' <summary>
	''' True gives Orientation.Horizontal, with the panels stacked top and bottom, and False gives
	''' Orientation.Vertical, with the panels side by side. The fixed Size is only a starting value,
	''' since Dock Fill resizes the container once it has a parent. Both minimum sizes match the 225
	''' used elsewhere. Nothing is returned only if setup throws.
	''' </summary>
	Private Function createNewSplitcontainer(ByVal HorizontalSplitter As Boolean) As SplitContainer
		Dim Vsplit_Right As SplitContainer
		Try
			Vsplit_Right = New SplitContainer
			Vsplit_Right.BorderStyle = BorderStyle.Fixed3D
			Vsplit_Right.Dock = DockStyle.Fill
			Vsplit_Right.Location = New Point(0, 0)
			If HorizontalSplitter Then
				Vsplit_Right.Orientation = Orientation.Horizontal
			Else
				Vsplit_Right.Orientation = Orientation.Vertical
			End If

			Vsplit_Right.Size = New Size(405, 502)
			Vsplit_Right.TabIndex = 0
			Vsplit_Right.Panel1MinSize = 225
			Vsplit_Right.Panel2MinSize = 225
			Return Vsplit_Right

		Catch ex As Exception
			log.ErrorFormat("error in Method createNewSplitcontainer, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
		End Try

		Return Nothing
	End Function

	''' <summary>
	''' Disposes split containers removed from SplitContainer1.Panel1, keeping SplitContainer2.
	''' </summary>
	Private Sub disposeOldSplitContainers(ByVal oldControls As Control())
		' Containers that are no longer in use are disposed together with anything still inside
		' them. Callers must therefore move SplitContainer6 out before calling this.
		For Each oldControl As Control In oldControls
			If Not oldControl Is SplitContainer2 Then oldControl.Dispose()
		Next
	End Sub

	''' <summary>
	''' Reads the statistic model's share of all therapy days and its day array. With no current
	''' device both stay 0, giving "0", the plural word and "(0.00 %)".
	''' </summary>
	Private Sub updateAmountStatistic()
		Dim totalTherapyDays As Integer = 0
		Dim percent As Double = 0.0R

		If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
			Dim modelRef As devicelog.TherapyStatistics = devicelog.DeviceModel.getInstance().CurrentDevice.DeviceLogs.StatisticModel
			percent = modelRef.PercentageToAllTherapyDays

			If (Not modelRef.TherapyDaysOfStatistic Is Nothing) Then
				totalTherapyDays = modelRef.TherapyDaysOfStatistic.Length
			End If

			modelRef = Nothing
		End If

		' The singular word is used only for exactly one day. For example, 1 day at 33.333 percent
		' shows "1 Day (33.33 %)" with the fallback texts, and 3 days at 12.5 shows "3 Days (12.50
		' %)".
		Dim resStringTherapyDays As String = CType(IIf(totalTherapyDays = 1, m_resourceDay, m_resourceDays), String)

		Me.lblStatisticAmount.Text = totalTherapyDays.ToString() & " " & resStringTherapyDays & " (" & percent.ToString("0.00") & " %)"
	End Sub


#Region "chart-construction-methods"

	''' <summary>
	''' Layout is suspended while properties are set. Every chart gets a fixed X axis from 4 to 20
	''' with step 1, since auto scaling is off. The event and state charts start with a Y maximum of
	''' 1 and take their fill colour from FrmTherapyInformations.getColor through
	''' getCorrespondingBarViewData. The two overall charts keep the blue fill set above.
	''' </summary>
	Private Sub createChart(ByVal aChartKind As ChartKind, ByVal chart As SimpleChart, ByVal statisticPanel As Panel)
		chart.suspendLayout()

		chart.ChartRectangle = New RectangleF(0, 0, 250, 200)
		chart.Background = statisticPanel.BackColor
		' The chart background comes from an OLE colour constant in FrmTherapyCalendar, converted
		' with ColorTranslator.
		chart.ChartColor = Drawing.ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_BACKGROUND)
		chart.LineColor = Color.Black
		chart.FillColor = Color.Blue
		chart.Dock = DockStyle.Fill
		chart.PaintXGridLine = True
		chart.PaintYGridLine = True
		chart.FillCurve = True
		chart.XAxis.AutoScale = False
		chart.XAxis.StepSize = 1
		Dim kindOfBar As KindOfBarView = getCorrespondingBarViewData(aChartKind)

		Select Case aChartKind
			Case ChartKind.PressureDistribution
				chart.Title = m_resourceTemporaryPressureDistribution
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Label = m_resourceDiagramYCaptionTime
			Case ChartKind.EffectOfTherapy
				chart.Title = m_resourceEffectOfTherapyPressure
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Label = m_resourceDiagramYCaptionEvents
			Case ChartKind.OccurenceAirwayContraction
				chart.Title = m_resourceFrequencyOfResistance
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.OccurrenceCentralApnoe
				chart.Title = m_resourceFrequencyOfCentralApnoe
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.OccurrenceHypopnoe
				chart.Title = m_resourceFrequencyOfHypopnoe
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.OccurrenceObstructiveHypopnoe
				chart.Title = m_resourceFrequencyOfObstructiveHypopnoe
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
                chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.OccurrenceMergedApnoe
				chart.Title = m_resourceFrequencyOfMixedApnoe
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.OccurrenceObstructiveApnoe
				chart.Title = m_resourceFrequencyOfObstructiveApnoe
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.SnoringDuration
				chart.Title = m_resourceFrequencyOfSnore
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.Hyperventilation
				chart.Title = m_resourceFrequencyOfHyperventilation
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.AdjustmentPhase
				chart.Title = m_resourceFrequencyOfAdjustmentPhase
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.Leakage
				chart.Title = m_resourceFrequencyOfLeakage
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.CommonArtefact
				chart.Title = m_resourceFrequencyOfCommonArtefact
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.MouthExpiration
				chart.Title = m_resourceFrequencyOfMouthExpiration
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
				chart.YAxis.Label = m_resourceDiagramYCaptionMinute
			Case ChartKind.CPAPBasePressure
				chart.Title = m_resourceFrequencyOfCPAPBasePressure
				chart.XAxis.Label = m_resourceDiagramXCaptionPressure
				chart.XAxis.Min = 4
				chart.XAxis.Max = 20
				chart.YAxis.Max = 1
				chart.FillColor = FrmTherapyInformations.getColor(kindOfBar)
                chart.YAxis.Label = m_resourceDiagramYCaptionMinute
		End Select

		chart.resumeLayout()
	End Sub

#End Region
#Region "painting-methods"

	''' <summary>
	''' Fills every chart for the current amount modes and then refreshes all of them, hidden ones
	''' included. Finally the day count label is updated. EventDistribution is not painted here.
	''' </summary>
	Private Sub paintAllDiagramms()
		paintChart(m_chartPressureDistribution, StatisticKind.PressureDistribution)
		paintChart(m_chartEffectOfTherapy, StatisticKind.EffectOfTherapy)

		If radioCompleteNumber.Checked Then
			paintChart(m_chartAirwayContractionOccurence, StatisticKind.AirwayConstrictionTotalNumbers)
			paintChart(m_chartCentralApnoeOccurrence, StatisticKind.CentralApnoeTotalNumbers)
			paintChart(m_chartHypopnoeOccurrence, StatisticKind.HypopnoeTotalNumbers)
			paintChart(m_chartObstructiveHypopnoeOccurrence, StatisticKind.ObstructiveHypopnoeTotalNumbers)
			paintChart(m_chartMergedApnoeOccurrence, StatisticKind.MixedApnoeTotalNumbers)
			paintChart(m_chartObstructiveApnoeOccurrence, StatisticKind.ObstructiveApnoeTotalNumbers)
			paintChart(m_chartDurationOfSnoring, StatisticKind.SnoringTotalNumbers)
		Else
			paintChart(m_chartAirwayContractionOccurence, StatisticKind.AirwayConstrictionPerMinutes)
			paintChart(m_chartCentralApnoeOccurrence, StatisticKind.CentralApnoePerMinutes)
			paintChart(m_chartHypopnoeOccurrence, StatisticKind.HypopnoePerMinutes)
			paintChart(m_chartObstructiveHypopnoeOccurrence, StatisticKind.ObstructiveHypopnoePerMinutes)
			paintChart(m_chartMergedApnoeOccurrence, StatisticKind.MixedApnoePerMinutes)
			paintChart(m_chartObstructiveApnoeOccurrence, StatisticKind.ObstructiveApnoePerMinutes)
			paintChart(m_chartDurationOfSnoring, StatisticKind.SnoringPerMinutes)
		End If


		If RdBtnCompleteNumber2.Checked Then
			paintChart(m_chartHyperventilation, StatisticKind.HyperventilationTotalNumbers)
			paintChart(m_chartAdjustmentPhase, StatisticKind.AdjustmentPhaseTotalNumbers)
			paintChart(m_chartLeakage, StatisticKind.LeakageTotalNumbers)
			paintChart(m_chartCommonArtefact, StatisticKind.CommonArtefactTotalNumbers)
			paintChart(m_chartMouthExpiration, StatisticKind.MouthExpirationTotalNumbers)
			paintChart(m_chartCPAPBasePressure, StatisticKind.CPAPBasePressureTotalNumbers)
		Else
			paintChart(m_chartHyperventilation, StatisticKind.HyperventilationPerMinutes)
			paintChart(m_chartAdjustmentPhase, StatisticKind.AdjustmentPhasePerMinutes)
			paintChart(m_chartLeakage, StatisticKind.LeakagePerMinutes)
			paintChart(m_chartCommonArtefact, StatisticKind.CommonArtefactPerMinutes)
			paintChart(m_chartMouthExpiration, StatisticKind.MouthExpirationPerMinutes)
            paintChart(m_chartCPAPBasePressure, StatisticKind.CPAPBasePressurePerMinutes)
		End If

		m_chartPressureDistribution.refreshChart()
		m_chartEffectOfTherapy.refreshChart()
		m_chartAirwayContractionOccurence.refreshChart()
		m_chartCentralApnoeOccurrence.refreshChart()
		m_chartHypopnoeOccurrence.refreshChart()
		m_chartObstructiveHypopnoeOccurrence.refreshChart()
		m_chartMergedApnoeOccurrence.refreshChart()
		m_chartObstructiveApnoeOccurrence.refreshChart()
		m_chartDurationOfSnoring.refreshChart()

		m_chartHyperventilation.refreshChart()
		m_chartAdjustmentPhase.refreshChart()
		m_chartLeakage.refreshChart()
		m_chartCommonArtefact.refreshChart()
		m_chartMouthExpiration.refreshChart()
		m_chartCPAPBasePressure.refreshChart()

		updateAmountStatistic()
	End Sub

	''' <summary>
	''' Builds one rectangle per ValuePair with X = Key, Y = 0, width 0.5 and height = Value. For
	''' example, key 10 and value 3.2 give a bar spanning 10 to 10.5 that is 3.2 high. For
	''' EventDistribution the key string is looked up in the chart's MappingDataOnTimeAxis and the
	''' width is 1. addBars is then called and the labels are set from getChartLabels. With no
	''' current device the chart is left unchanged.
	''' </summary>
	Private Sub paintChart(ByVal chart As SimpleChart, ByVal aStatisticKind As StatisticKind)

		Dim aRectList As New List(Of RectangleF)

		Dim xLabels As ChartLabels
		Dim valueList As IList
		Dim mapping As Hashtable
		Dim pair As devicelog.ValuePair
		Dim dataPair As devicelog.ValuePair
		Dim timeDataPair As devicelog.ValuePair

		If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
			Dim modelRef As devicelog.TherapyStatistics = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel
			valueList = getStatisticList(aStatisticKind)
			Dim buff As RectangleF

			If aStatisticKind = StatisticKind.EventDistribution Then
				mapping = chart.MappingDataOnTimeAxis

				For Each pair In valueList
					dataPair = pair
					' The Hashtable is keyed by the key's string form, and the mapped value
					' becomes the bar's X position.
					buff = New RectangleF(CSng(mapping.Item(dataPair.Key.ToString())), 0, 1, CSng(dataPair.Value))
					aRectList.Add(buff)
				Next
			Else
				For Each pair In valueList
					timeDataPair = pair
					buff = New RectangleF(CSng(timeDataPair.Key), 0, 0.5, CSng(timeDataPair.Value))
					aRectList.Add(buff)
				Next
			End If

			chart.addBars(aRectList)

			xLabels = getChartLabels(aStatisticKind)

			chart.Title = xLabels.Title
			chart.XAxis.Label = xLabels.XAxisLabel
			chart.YAxis.Label = xLabels.YAxisLabel

			modelRef = Nothing
		End If

	End Sub

#End Region

	''' <summary>
	''' Uses the current pressure caption, so the labels carry the unit only after layoutView has
	''' run. Count kinds get the absolute-number caption and per-hour kinds the number-per-hour
	''' caption, except snoring, which uses minutes and minutes per hour. A kind that is not listed
	''' returns a default structure whose texts are Nothing.
	''' </summary>
	Private Function getChartLabels(ByVal aStatisticKind As StatisticKind) As ChartLabels
		Dim aChartLabels As ChartLabels

		Select Case aStatisticKind

			Case StatisticKind.PressureDistribution
				aChartLabels = New ChartLabels(m_resourceTemporaryPressureDistribution, m_resourceDiagramYCaptionTime, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.EffectOfTherapy
				aChartLabels = New ChartLabels(m_resourceEffectOfTherapyPressure, m_resourceDiagramYCaptionEvents, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.EventDistribution
				aChartLabels = New ChartLabels(m_resourceDistributionOfEvents, m_resourceDiagramYCaptionEvents, m_resourceDiagramXCaptionTime)

			Case StatisticKind.SnoringTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfSnore, m_resourceDiagramYCaptionMinute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.SnoringPerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfSnore, m_resourceDiagramYCaptionTimePerMinute, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.AirwayConstrictionTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfResistance, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.AirwayConstrictionPerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfResistance, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.HypopnoeTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfHypopnoe, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.HypopnoePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfHypopnoe, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.ObstructiveHypopnoeTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfObstructiveHypopnoe, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.ObstructiveHypopnoePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfObstructiveHypopnoe, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.MixedApnoeTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfMixedApnoe, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.MixedApnoePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfMixedApnoe, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.ObstructiveApnoeTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfObstructiveApnoe, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.ObstructiveApnoePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfObstructiveApnoe, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.CentralApnoeTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfCentralApnoe, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.CentralApnoePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfCentralApnoe, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.HyperventilationTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfHyperventilation, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.HyperventilationPerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfHyperventilation, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.AdjustmentPhaseTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfAdjustmentPhase, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.AdjustmentPhasePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfAdjustmentPhase, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.LeakageTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfLeakage, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.LeakagePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfLeakage, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.CommonArtefactTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfCommonArtefact, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.CommonArtefactPerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfCommonArtefact, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.MouthExpirationTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfMouthExpiration, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.MouthExpirationPerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfMouthExpiration, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

			Case StatisticKind.CPAPBasePressureTotalNumbers
				aChartLabels = New ChartLabels(m_resourceFrequencyOfCPAPBasePressure, m_resourceDiagramYCaptionAmountAbsolute, m_resourceDiagramXCaptionPressure)
			Case StatisticKind.CPAPBasePressurePerMinutes
				aChartLabels = New ChartLabels(m_resourceFrequencyOfCPAPBasePressure, m_resourceDiagramYCaptionAmountPerHour, m_resourceDiagramXCaptionPressure)

		End Select

		Return aChartLabels
	End Function

	''' <summary>
	''' Returns the model's value list for the kind, with TotalNumbers mapped to AllMinutes and
	''' PerMinutes to MinutesPerHour. It returns Nothing when there is no current device or the kind
	''' is not listed.
	''' </summary>
	Private Function getStatisticList(ByVal aStatisticKind As StatisticKind) As IList

		If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then

			Dim modelRef As devicelog.TherapyStatistics = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel

			Select Case aStatisticKind

				Case StatisticKind.PressureDistribution
					Return modelRef.getPressureDistributionValueList()

				Case StatisticKind.EffectOfTherapy
					Return modelRef.getEventsPerPressureValueList()

				Case StatisticKind.EventDistribution
					Return modelRef.getEventsPerTimeValueList()

				Case StatisticKind.SnoringTotalNumbers
					Return modelRef.getSnoringPerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.SnoringPerMinutes
					Return modelRef.getSnoringPerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.AirwayConstrictionTotalNumbers
					Return modelRef.getResistancePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.AirwayConstrictionPerMinutes
					Return modelRef.getResistancePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.HypopnoeTotalNumbers
					Return modelRef.getHypopnoePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.HypopnoePerMinutes
					Return modelRef.getHypopnoePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.ObstructiveHypopnoeTotalNumbers
					Return modelRef.getObstructiveHypopnoePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.ObstructiveHypopnoePerMinutes
					Return modelRef.getObstructiveHypopnoePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.MixedApnoeTotalNumbers
					Return modelRef.getMixedApnoePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.MixedApnoePerMinutes
					Return modelRef.getMixedApnoePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.ObstructiveApnoeTotalNumbers
					Return modelRef.getObstructiveApnoePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.ObstructiveApnoePerMinutes
					Return modelRef.getObstructiveApnoePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.CentralApnoeTotalNumbers
					Return modelRef.getCentralApnoePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.CentralApnoePerMinutes
					Return modelRef.getCentralApnoePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.HyperventilationTotalNumbers
					Return modelRef.getHyperventilationPerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.HyperventilationPerMinutes
					Return modelRef.getHyperventilationPerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.AdjustmentPhaseTotalNumbers
					Return modelRef.getAdjustmentPhasePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.AdjustmentPhasePerMinutes
					Return modelRef.getAdjustmentPhasePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.LeakageTotalNumbers
					Return modelRef.getLeakagePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.LeakagePerMinutes
					Return modelRef.getLeakagePerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.CommonArtefactTotalNumbers
					Return modelRef.getCommonArtefactPerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.CommonArtefactPerMinutes
					Return modelRef.getCommonArtefactPerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.MouthExpirationTotalNumbers
					Return modelRef.getMouthExpirationPerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.MouthExpirationPerMinutes
					Return modelRef.getMouthExpirationPerPressureValueList(devicelog.AmountType.MinutesPerHour)

				Case StatisticKind.CPAPBasePressureTotalNumbers
					Return modelRef.getCPAPBasePressurePerPressureValueList(devicelog.AmountType.AllMinutes)
				Case StatisticKind.CPAPBasePressurePerMinutes
					Return modelRef.getCPAPBasePressurePerPressureValueList(devicelog.AmountType.MinutesPerHour)

			End Select

			modelRef = Nothing

		End If

		Return Nothing
	End Function

	''' <summary>
	''' Rebuilds the combo list with the header entry first, followed by the days in reverse order
	''' of getTherapyDaysList(True). It then rebinds the combo and restores the previous day by
	''' matching its TherapyDay, or falls back to the header. For example, if entry 3 was selected
	''' and a new day appears at the end of the source list, that new day lands at index 1 and the
	''' old selection is found at index 4.
	''' </summary>
	Public Sub PrepareDataList()

		Try
            log.DebugFormat("preparing data list for Statistic View")

			Dim selectedDevice As devicelog.DeviceModel = devicelog.DeviceModel.getInstance()
			If Not selectedDevice.CurrentDevice Is Nothing Then
				Dim curSelection As TherapyDaysSelection = Nothing
				Dim allTherapyDaysList As IList
				' The previous selection is read before Clear, and only when a single day is
				' selected; the header at index 0 needs no restoring.
				If TherapyDaysIndex > 0 Then
					curSelection = DirectCast(m_therapyList(TherapyDaysIndex), TherapyDaysSelection)
				End If

				m_therapyList.Clear()

				Dim headerLine As New TherapyDaysSelection(Nothing, m_resourceSeeTherapyCalendar)
                
				m_therapyList.Add(headerLine)

				allTherapyDaysList = getTherapyDaysList(True)
				Dim myDay As devicelog.TherapyDay
				For i As Integer = allTherapyDaysList.Count - 1 To 0 Step -1
					myDay = CType(allTherapyDaysList.Item(i), devicelog.TherapyDay)
                    m_therapyList.Add(New TherapyDaysSelection(myDay, String.Empty))
				Next

				initTherapyCombo()

				If Not curSelection Is Nothing Then
					' These assignments can run initiateStatistics through the setter when the
					' index changes or m_hasToUpdate is set.
					Dim index As Integer = getComboIndexOfCurDaySelection(curSelection)
					If index = -1 Then
						TherapyDaysIndex = 0
					Else
						TherapyDaysIndex = index
					End If
				Else
					TherapyDaysIndex = 0
				End If


            End If
			selectedDevice = Nothing
        
		Catch ex As Exception
			log.ErrorFormat("Error in method prepareDataList " & ex.ToString(), ex.StackTrace)
		End Try
    End Sub

	''' <summary>
	''' Linear search that skips the header entry. Exit Try jumps past the reset to -1, so a found
	''' index is returned, while no match or an error returns -1.
	''' </summary>
	Private Function getComboIndexOfCurDaySelection(ByVal curSelection As TherapyDaysSelection) As Integer
		Dim index As Integer = -1

		Try
			Dim aSelection As TherapyDaysSelection

			For Each aSelection In m_therapyList
				If Not aSelection.Data Is Nothing Then
					If aSelection.Equals(curSelection) Then
						index = m_therapyList.IndexOf(aSelection)
						Exit Try
					End If
				End If
			Next

			index = -1

		Catch ex As Exception
			log.ErrorFormat("error in method getComboIndexOfCurDaySelection " & ex.ToString(), ex.StackTrace)
		End Try

		Return index
	End Function

	''' <summary>
	''' Devices whose data source group is PDB or SD_Device read their persisted therapy days; other
	''' devices read from the device logs. An empty list is returned when no device is current.
	''' </summary>
	Private Function getTherapyDaysList(ByVal takeAllTherapies As Boolean) As IList
		If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
			Dim aDevice As devicedef.BreathDevice = devicelog.DeviceModel.getInstance.CurrentDevice

			If aDevice.DataSource.ID = devicedef.DeviceGroupId.PDB Or aDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device Then
				Return aDevice.DeviceLogs.getPersistentTherapyDaysList(takeAllTherapies)
			Else
				Return aDevice.DeviceLogs.getTherapyDaysList(takeAllTherapies)
			End If

		Else
			Return New ArrayList()
		End If
	End Function

	''' <summary>
	''' Prepares model data only, with three paths. Index -1 asks for an empty view, index 0
	''' prepares all selected therapies, and any other index prepares that one day. For PDB and
	''' SD_Device sources the day is first replaced by getPostcalculatedTherapyDay. Nothing happens
	''' without a current device or a statistic model.
	''' </summary>
	Private Sub initiateStatistics()
		Dim selectedDevice As devicelog.DeviceModel = devicelog.DeviceModel.getInstance()
		If Not selectedDevice.CurrentDevice Is Nothing Then
			If TherapyDaysIndex <> -1 Then
				If Not selectedDevice.CurrentDevice.DeviceLogs.StatisticModel Is Nothing Then

					If TherapyDaysIndex = 0 Then
						' The model's return value is stored in the flag, so a True result makes
						' the next index assignment recompute even if the index is unchanged.
						m_hasToUpdate = selectedDevice.CurrentDevice.DeviceLogs.StatisticModel.PrepareStatisticsForAllSelectedTherapies()
					Else
						If selectedDevice.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB Or selectedDevice.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device Then
							Dim curTherapyDay As devicelog.TherapyDay = DirectCast(m_therapyList(TherapyDaysIndex), TherapyDaysSelection).Data
							Dim newTherapyDay As devicelog.TherapyDay = selectedDevice.CurrentDevice.DeviceLogs.getPostcalculatedTherapyDay(curTherapyDay)
							selectedDevice.CurrentDevice.DeviceLogs.StatisticModel.PrepareStatisticForTherapyDay(newTherapyDay, True)
						Else
							selectedDevice.CurrentDevice.DeviceLogs.StatisticModel.PrepareStatisticForTherapyDay(DirectCast(m_therapyList(TherapyDaysIndex), TherapyDaysSelection).Data, True)
						End If
					End If
				End If
            Else
				selectedDevice.CurrentDevice.DeviceLogs.StatisticModel.InitEmptyStatisticView()
            End If
		End If
		selectedDevice = Nothing
	End Sub

	''' <summary>
	''' Every selection change passes through here. It runs only when the value differs or
	''' m_hasToUpdate is set. The flag is cleared and the index stored before the combo is updated,
	''' which makes the re-entrant call from comboTherapy_SelectedIndexChanged a no-op. For a valid
	''' index it syncs the combo, enables buttons by position and prepares statistics under a wait
	''' cursor; otherwise it disables every control and prepares nothing.
	''' </summary>
	Private Property TherapyDaysIndex() As Integer
		Get
			Return m_currentTherapyDaysIndex
		End Get
		Set(ByVal value As Integer)
			If m_currentTherapyDaysIndex <> value Or m_hasToUpdate Then
				m_hasToUpdate = False
				m_currentTherapyDaysIndex = value
				If SomeDaysSelected Then
					comboTherapy.SelectedIndex = m_currentTherapyDaysIndex
					comboTherapy.Enabled = True
					btnStatistic.Enabled = True

					' With five entries, index 0 disables First and Previous and index 4 disables
					' Last and Next. A list holding only the header disables all four buttons.
					If m_currentTherapyDaysIndex = 0 Then
						btnFirstTherapy.Enabled = False
						btnPreviousTherapy.Enabled = False
					Else
						btnFirstTherapy.Enabled = True
						btnPreviousTherapy.Enabled = True
					End If

					If m_currentTherapyDaysIndex = m_therapyList.Count - 1 Then
						btnLastTherapy.Enabled = False
						btnNextTherapy.Enabled = False
					Else
						btnLastTherapy.Enabled = True
						btnNextTherapy.Enabled = True
					End If
					Me.Cursor = Cursors.WaitCursor
					' The form is refreshed before the possibly long preparation, so the new
					' button states and the wait cursor appear first.
					Me.Refresh()
					initiateStatistics()
					Me.Cursor = Cursors.Arrow
				Else
					comboTherapy.Enabled = False
					btnStatistic.Enabled = False
					btnFirstTherapy.Enabled = False
					btnPreviousTherapy.Enabled = False
					btnNextTherapy.Enabled = False
					btnLastTherapy.Enabled = False
				End If

			End If
		End Set
	End Property

	''' <summary>
	''' True when the list is not empty and the index lies within 0 to Count-1. Index 0 with only
	''' the header present counts as selected, while -1 never does.
	''' </summary>
	Private ReadOnly Property SomeDaysSelected() As Boolean
		Get
			If m_therapyList.Count = 0 Then Return False

			If TherapyDaysIndex <> -1 Then
				If TherapyDaysIndex < m_therapyList.Count Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Get
	End Property

	''' <summary>
	''' The handler is detached while the combo is rebound, so the selection change caused by
	''' rebinding does not reach TherapyDaysIndex. DataSource is set to Nothing first because
	''' assigning the same list instance again would not rebind the combo.
	''' </summary>
	Private Sub initTherapyCombo()
		With comboTherapy
			' workaround to keep selection when switching over to statistic-view
			RemoveHandler comboTherapy.SelectedIndexChanged, AddressOf comboTherapy_SelectedIndexChanged

			.DataSource = Nothing
			.DataSource = m_therapyList
			AddHandler comboTherapy.SelectedIndexChanged, AddressOf comboTherapy_SelectedIndexChanged
		End With

	End Sub

    ''' <summary>
    ''' The first checked category in this order wins, and radioCompleteNumber picks between total
    ''' and per-hour. With no category checked the result is SnoringTotalNumbers.
    ''' </summary>
    Private Function getStaticticKindOfEvents() As StatisticKind
        Dim result As StatisticKind = StatisticKind.SnoringTotalNumbers

        If radioCentralApnoe.Checked Then
            If radioCompleteNumber.Checked Then
                result = StatisticKind.CentralApnoeTotalNumbers
            Else
                result = StatisticKind.CentralApnoePerMinutes
            End If
		ElseIf radioObstructiveApnoe.Checked Then
			If radioCompleteNumber.Checked Then
				result = StatisticKind.ObstructiveApnoeTotalNumbers
			Else
				result = StatisticKind.ObstructiveApnoePerMinutes
			End If
        ElseIf radioMixedApnoe.Checked Then
            If radioCompleteNumber.Checked Then
                result = StatisticKind.MixedApnoeTotalNumbers
            Else
                result = StatisticKind.MixedApnoePerMinutes
            End If
        ElseIf radioHypopnoe.Checked Then
            If radioCompleteNumber.Checked Then
                result = StatisticKind.HypopnoeTotalNumbers
            Else
                result = StatisticKind.HypopnoePerMinutes
            End If
        ElseIf radioObstructiveHypopnoe.Checked Then
            If radioCompleteNumber.Checked Then
                result = StatisticKind.ObstructiveHypopnoeTotalNumbers
            Else
                result = StatisticKind.ObstructiveHypopnoePerMinutes
            End If
        ElseIf radioResistance.Checked Then
            If radioCompleteNumber.Checked Then
                result = StatisticKind.AirwayConstrictionTotalNumbers
            Else
                result = StatisticKind.AirwayConstrictionPerMinutes
            End If
        ElseIf radioSnoring.Checked Then
            If radioCompleteNumber.Checked Then
                result = StatisticKind.SnoringTotalNumbers
            Else
                result = StatisticKind.SnoringPerMinutes
            End If
        End If

        Return result
    End Function

	''' <summary>
	''' Same scheme for the device states, using RdBtnCompleteNumber2. The default
	''' SnoringTotalNumbers matches none of the device-state cases in the callers' Select blocks.
	''' </summary>
	Private Function getStaticticKindOfDeviceStates() As StatisticKind
		Dim result As StatisticKind = StatisticKind.SnoringTotalNumbers

		If RdBtnHyperventilation.Checked Then
			If RdBtnCompleteNumber2.Checked Then
				result = StatisticKind.HyperventilationTotalNumbers
			Else
				result = StatisticKind.HyperventilationPerMinutes
			End If
		ElseIf RdBtnAdjustment.Checked Then
			If RdBtnCompleteNumber2.Checked Then
				result = StatisticKind.AdjustmentPhaseTotalNumbers
			Else
				result = StatisticKind.AdjustmentPhasePerMinutes
			End If
		ElseIf RdBtnLeakage.Checked Then
			If RdBtnCompleteNumber2.Checked Then
				result = StatisticKind.LeakageTotalNumbers
			Else
				result = StatisticKind.LeakagePerMinutes
			End If
		ElseIf RdBtnCommonArtefact.Checked Then
			If RdBtnCompleteNumber2.Checked Then
				result = StatisticKind.CommonArtefactTotalNumbers
			Else
				result = StatisticKind.CommonArtefactPerMinutes
			End If
		ElseIf RdBtnMouthExpiration.Checked Then
			If RdBtnCompleteNumber2.Checked Then
				result = StatisticKind.MouthExpirationTotalNumbers
			Else
				result = StatisticKind.MouthExpirationPerMinutes
			End If
		ElseIf RdBtnBasePressure.Checked Then
			If RdBtnCompleteNumber2.Checked Then
				result = StatisticKind.CPAPBasePressureTotalNumbers
			Else
				result = StatisticKind.CPAPBasePressurePerMinutes
			End If
		End If

		Return result
	End Function

	''' <summary>
	''' Returns Nothing for a Nothing panel or an unrecognised one. On the two shared panels the
	''' chart is resolved from the checked radio buttons at the time of the call.
	''' </summary>
	Private Function getChart(ByVal chartsPanel As Panel) As SimpleChart
		Dim result As SimpleChart = Nothing

		If chartsPanel Is Nothing Then Return result

		If chartsPanel.Equals(SplitContainer3.Panel1) Then
			result = m_chartPressureDistribution
        ElseIf chartsPanel.Equals(SplitContainer5.Panel1) Then
			Select Case getStaticticKindOfEvents()
				Case StatisticKind.AirwayConstrictionTotalNumbers, StatisticKind.AirwayConstrictionPerMinutes
					result = m_chartAirwayContractionOccurence
				Case StatisticKind.CentralApnoeTotalNumbers, StatisticKind.CentralApnoePerMinutes
					result = m_chartCentralApnoeOccurrence
				Case StatisticKind.HypopnoeTotalNumbers, StatisticKind.HypopnoePerMinutes
					result = m_chartHypopnoeOccurrence
				Case StatisticKind.ObstructiveHypopnoeTotalNumbers, StatisticKind.ObstructiveHypopnoePerMinutes
					result = m_chartObstructiveHypopnoeOccurrence
				Case StatisticKind.MixedApnoeTotalNumbers, StatisticKind.MixedApnoePerMinutes
					result = m_chartMergedApnoeOccurrence
				Case StatisticKind.ObstructiveApnoeTotalNumbers, StatisticKind.ObstructiveApnoePerMinutes
					result = m_chartObstructiveApnoeOccurrence
				Case StatisticKind.SnoringTotalNumbers, StatisticKind.SnoringPerMinutes
					result = m_chartDurationOfSnoring
            End Select
		ElseIf chartsPanel.Equals(SplitContainer3.Panel2) Then
			result = m_chartEffectOfTherapy
        ElseIf chartsPanel.Equals(SplitContainer6.Panel1) Then
			Select Case getStaticticKindOfDeviceStates()
				Case StatisticKind.HyperventilationTotalNumbers, StatisticKind.HyperventilationPerMinutes
					result = m_chartHyperventilation
				Case StatisticKind.AdjustmentPhaseTotalNumbers, StatisticKind.AdjustmentPhasePerMinutes
					result = m_chartAdjustmentPhase
				Case StatisticKind.LeakageTotalNumbers, StatisticKind.LeakagePerMinutes
					result = m_chartLeakage
				Case StatisticKind.CommonArtefactTotalNumbers, StatisticKind.CommonArtefactPerMinutes
					result = m_chartCommonArtefact
				Case StatisticKind.MouthExpirationTotalNumbers, StatisticKind.MouthExpirationPerMinutes
					result = m_chartMouthExpiration
				Case StatisticKind.CPAPBasePressureTotalNumbers, StatisticKind.CPAPBasePressurePerMinutes
					result = m_chartCPAPBasePressure
			End Select

        End If

		Return result

	End Function

	''' <summary>
	''' Public entry point for printing, returning each chart's PrintingImage. A kind that is not
	''' listed returns Nothing.
	''' </summary>
	Public Function getChartsImage(ByVal aChartKind As ChartKind) As System.Drawing.Image
		Dim aImage As Image = Nothing

		Select Case aChartKind
			Case ChartKind.PressureDistribution
				aImage = m_chartPressureDistribution.PrintingImage
			Case ChartKind.EffectOfTherapy
				aImage = m_chartEffectOfTherapy.PrintingImage
			Case ChartKind.OccurenceAirwayContraction
				aImage = m_chartAirwayContractionOccurence.PrintingImage
			Case ChartKind.OccurrenceCentralApnoe
				aImage = m_chartCentralApnoeOccurrence.PrintingImage
			Case ChartKind.OccurrenceHypopnoe
				aImage = m_chartHypopnoeOccurrence.PrintingImage
			Case ChartKind.OccurrenceObstructiveHypopnoe
				aImage = m_chartObstructiveHypopnoeOccurrence.PrintingImage
			Case ChartKind.OccurrenceMergedApnoe
				aImage = m_chartMergedApnoeOccurrence.PrintingImage
			Case ChartKind.OccurrenceObstructiveApnoe
				aImage = m_chartObstructiveApnoeOccurrence.PrintingImage
			Case ChartKind.SnoringDuration
				aImage = m_chartDurationOfSnoring.PrintingImage
			Case ChartKind.Hyperventilation
				aImage = m_chartHyperventilation.PrintingImage
			Case ChartKind.AdjustmentPhase
				aImage = m_chartAdjustmentPhase.PrintingImage
			Case ChartKind.Leakage
				aImage = m_chartLeakage.PrintingImage
			Case ChartKind.CommonArtefact
				aImage = m_chartCommonArtefact.PrintingImage
			Case ChartKind.MouthExpiration
				aImage = m_chartMouthExpiration.PrintingImage
			Case ChartKind.CPAPBasePressure
				aImage = m_chartCPAPBasePressure.PrintingImage
		End Select

		Return aImage
    End Function

    ''' <summary>
    ''' The default Snore is what the two overall charts receive; createChart does not recolour
    ''' those charts, so the value has no effect there.
    ''' </summary>
    Private Function getCorrespondingBarViewData(ByVal aChartKind As ChartKind) As KindOfBarView
        Dim aKind As KindOfBarView = KindOfBarView.Snore

        Select Case aChartKind
            Case ChartKind.OccurrenceCentralApnoe
                aKind = KindOfBarView.CentralApnoe
            Case ChartKind.OccurrenceObstructiveApnoe
                aKind = KindOfBarView.ObstructiveApnoe
            Case ChartKind.OccurrenceMergedApnoe
                aKind = KindOfBarView.MixedApnoe
            Case ChartKind.OccurrenceHypopnoe
                aKind = KindOfBarView.Hypopnoe
            Case ChartKind.OccurrenceObstructiveHypopnoe
                aKind = KindOfBarView.ObstructiveHypopnoe
            Case ChartKind.OccurenceAirwayContraction
                aKind = KindOfBarView.Resistance
            Case ChartKind.SnoringDuration
                aKind = KindOfBarView.Snore
            Case ChartKind.Hyperventilation
                aKind = KindOfBarView.Hyperventilation
            Case ChartKind.AdjustmentPhase
                aKind = KindOfBarView.AdjustmentPhase
            Case ChartKind.Leakage
                aKind = KindOfBarView.Leakage
            Case ChartKind.CommonArtefact
                aKind = KindOfBarView.CommonArtefact
            Case ChartKind.MouthExpiration
                aKind = KindOfBarView.MouthExpiration
            Case ChartKind.CPAPBasePressure
                aKind = KindOfBarView.CPAPBasePressure
        End Select

        Return aKind
    End Function

	''' <summary>
	''' Copies the cached chart image unscaled to the panel's top-left corner and draws nothing
	''' until the chart has an image. The Graphics object from CreateGraphics is disposed in
	''' Finally.
	''' </summary>
	Private Sub SplitContainer3_Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer3.Panel1.Paint
		Dim g As Graphics = Nothing

		Try
			If Not m_chartPressureDistribution.Image Is Nothing Then
				g = SplitContainer3.Panel1.CreateGraphics()
				g.DrawImageUnscaled(m_chartPressureDistribution.Image, 0, 0)
			End If
		Catch ex As Exception
			log.ErrorFormat("error in Eventhandler " & "SplitContainer3_Panel1_Paint " & ex.ToString, ex.StackTrace)
		Finally
			If Not g Is Nothing Then g.Dispose()
		End Try

	End Sub

	''' <summary>
	''' Same as the pressure distribution panel, for the effect-of-therapy chart on
	''' SplitContainer3.Panel2.
	''' </summary>
	Private Sub SplitContainer3_Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer3.Panel2.Paint
		Dim g As Graphics = Nothing

		Try
			If Not m_chartEffectOfTherapy.Image Is Nothing Then
				g = SplitContainer3.Panel2.CreateGraphics()
				g.DrawImageUnscaled(m_chartEffectOfTherapy.Image, 0, 0)
			End If

		Catch ex As Exception
			log.ErrorFormat("error in Eventhandler " & "SplitContainer3_Panel2_Paint " & ex.ToString, ex.StackTrace)
		Finally
			If Not g Is Nothing Then g.Dispose()
		End Try
		
	End Sub

	''' <summary>
	''' getChart is called twice, and both calls resolve to the same chart because the radio state
	''' cannot change within this handler.
	''' </summary>
	Private Sub SplitContainer6_Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer6.Panel1.Paint
		Dim g As Graphics = Nothing

		Try
			If Not getChart(SplitContainer6.Panel1).Image Is Nothing Then
				g = SplitContainer6.Panel1.CreateGraphics()
				g.DrawImageUnscaled(getChart(SplitContainer6.Panel1).Image, 0, 0)
			End If
		Catch ex As Exception
			log.ErrorFormat("error in Eventhandler " & "SplitContainer6_Panel1_Paint " & ex.ToString, ex.StackTrace)
		Finally
			If Not g Is Nothing Then g.Dispose()
		End Try
	End Sub

	''' <summary>
	''' Same as the device-state panel, but for the event charts, and any exception is swallowed
	''' here without logging.
	''' </summary>
	Private Sub SplitContainer5_Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer5.Panel1.Paint
		Dim g As Graphics = Nothing

		Try
			If Not getChart(SplitContainer5.Panel1).Image Is Nothing Then
				g = SplitContainer5.Panel1.CreateGraphics()
				g.DrawImageUnscaled(getChart(SplitContainer5.Panel1).Image, 0, 0)
			End If

		Catch ex As Exception
		Finally
			If Not g Is Nothing Then g.Dispose()
		End Try

	End Sub

#End Region

End Class
End Namespace
