' Builds therapy statistics for the therapy days selected in one DeviceLogs object and exposes
' them as hashtables, CommonStatistics objects and sorted value-pair lists for display.
' PrepareStatisticsForAllSelectedTherapies, or PrepareStatisticForTherapyDay for a single day,
' first calls clearStatistic and then feeds each day through three passes: event durations grouped
' by half-unit pressure steps, event time grouped by clock hour, and per-day minimum, maximum and
' count figures. All of these passes accumulate into shared fields, so results from several days
' add up until the next clear. The public properties and list getters read those fields afterwards
' and compute averages from the total therapy time of the days collected in
' m_therapyDaysOfStatistic. Progress and completion are reported through events, so the caller
' must subscribe before starting a preparation.
Imports ObdeRa.Deklarationen
Imports ObdeRa.devicelog
Imports ObdeRa.common
Imports ObdeRa.formatlibrary
Imports log4net
Imports ObdeRa.devicedef

Namespace devicelog
	Public Class TherapyStatistics
		''' <summary>
		''' One logger per class, named after the declaring type through reflection.
		''' </summary>
		Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
		''' <summary>
		''' Source of the therapy day lists used for selection, for the day count in
		''' PercentageToAllTherapyDays and for the usage totals.
		''' </summary>
		Private m_devicelog As DeviceLogs

		''' <summary>
		''' Raised once a full preparation, a single-day preparation or the empty view has been
		''' filled. It is also raised when the user cancels part-way, so handlers see partial
		''' results in that case.
		''' </summary>
		Public Event StatisticPreparationFinished As PreparedStatisticDelegate
		''' <summary>
		''' Sets up the progress dialog. MaxProgressValue is the number of selected days, and
		''' RaiseProgressView is raised once before the loop and once per finished day.
		''' </summary>
		Public Event InitProgressView(ByVal ProgressViewCaption As String, ByVal ProgressViewComment As String, ByVal MaxProgressValue As Integer, ByVal BtnCancelText As String, ByVal ShowCancelButton As Boolean)
		Public Event ShowProgressView()
		Public Event RaiseProgressView()
		Public Event CloseProgressView()

		''' <summary>
		''' Equals the half-unit step of the pressure keys that getKey returns.
		''' </summary>
		Public Const PRESSURE_RANGE As Single = 0.5
		''' <summary>
		''' Equals the one-hour width of the windows used by prepareTimeStatisticForTherapyDay.
		''' </summary>
		Public Const HOUR_RANGE As Integer = 1 ' = 60 Minuten
		''' <summary>
		''' Pressure-keyed tables. Keys are Single values from getKey. The time table holds a
		''' TimeSpan per key, and the event tables hold a StatisticsDuration per key with the summed
		''' event spans and the events themselves.
		''' </summary>
		Private m_statisticPressureTime As Hashtable
		Private m_statisticPressureSnore As Hashtable
		Private m_statisticPressureResistance As Hashtable
		Private m_statisticPressureHypopnoe As Hashtable
		Private m_statisticPressureObstructiveHypopnoe As Hashtable
		Private m_statisticPressureApnoe As Hashtable
		Private m_statisticPressureCentralApnoe As Hashtable
		Private m_statisticPressureObstructiveApnoe As Hashtable
		Private m_statisticPressureMixedApnoe As Hashtable
		Private m_statisticPressureHyperventilation As Hashtable
		Private m_statisticPressureAdjustmentphase As Hashtable
		Private m_statisticPressureLeakage As Hashtable
		Private m_statisticPressureCommonArtefact As Hashtable
		Private m_statisticPressureMouthExpiration As Hashtable
		Private m_statisticPressureCPAPBasePressure As Hashtable

		''' <summary>
		''' Hour-keyed tables. Keys are Single clock hours 0 to 23, and values are
		''' StatisticsDuration holding only the part of each event that falls inside that hour.
		''' </summary>
		Private m_statisticTimeSnore As Hashtable
		Private m_statisticTimeResistance As Hashtable
		Private m_statisticTimeHypopnoe As Hashtable
		Private m_statisticTimeObstructiveHypopnoe As Hashtable
		Private m_statisticTimeCentralApnoe As Hashtable
		Private m_statisticTimeObstructiveApnoe As Hashtable
		Private m_statisticTimeMixedApnoe As Hashtable
		''' <summary>
		''' Days added by PrepareStatisticForTherapyDay since the last clear. This list decides
		''' UsingTimeOfAllSlectedDays and therefore every average the properties return.
		''' </summary>
		Private m_therapyDaysOfStatistic As IList
		Private m_statisticTimeHyperventilation As Hashtable
		Private m_statisticTimeAdjustmentPhase As Hashtable
		Private m_statisticTimeLeakage As Hashtable
		Private m_statisticTimeCommonArtefact As Hashtable
		Private m_statisticTimeMouthExpiration As Hashtable
		Private m_statisticTimeCPAPBasePressure As Hashtable

		' Parameters
		Private m_pressureStatistic As CommonStatistics
		Private m_ApnoeStatistic As CommonStatistics
		Private m_centralApnoeStatistic As CommonStatistics
		Private m_obstructiveApnoeStatistic As CommonStatistics
		Private m_mixedApnoeStatistic As CommonStatistics
		Private m_hypopnoeStatistic As CommonStatistics
		Private m_obstructiveHypopnoeStatistic As CommonStatistics
		Private m_breathResistanceStatistic As CommonStatistics
		Private m_snoreStatistic As CommonStatistics
		''' <summary>
		''' Shared by the three AHI properties. Minimum and maximum come from
		''' prepareCommonStatisticsOf, and each property overwrites Average with its own formula.
		''' </summary>
		Private m_ahiStatistic As CommonStatistics
		Private m_hyperventilationStatistic As CommonStatistics
		Private m_adjustmentPhaseStatistic As CommonStatistics
		Private m_leakageStatistic As CommonStatistics
		Private m_commonArtefactStatistic As CommonStatistics
		Private m_mouthExpirationStatistic As CommonStatistics
		Private m_CPAPBasePressureStatistic As CommonStatistics
		Private m_OxigeneStatistic As CommonStatistics
		Private m_PulseStatistic As CommonStatistics


		''' <summary>
		''' Creates every table and statistic object up front, so the other methods never test a
		''' field for Nothing. Minimum and maximum keep their default values until clearStatistic
		''' sets the starting values.
		''' </summary>
		Public Sub New(ByVal devicelog As DeviceLogs)
			m_devicelog = devicelog
			m_therapyDaysOfStatistic = New ArrayList
			m_statisticPressureTime = New Hashtable
			m_statisticPressureSnore = New Hashtable
			m_statisticPressureResistance = New Hashtable
			m_statisticPressureHypopnoe = New Hashtable
			m_statisticPressureObstructiveHypopnoe = New Hashtable
			m_statisticPressureApnoe = New Hashtable
			m_statisticPressureCentralApnoe = New Hashtable
			m_statisticPressureObstructiveApnoe = New Hashtable
			m_statisticPressureMixedApnoe = New Hashtable
			m_statisticPressureHyperventilation = New Hashtable
			m_statisticPressureAdjustmentphase = New Hashtable
			m_statisticPressureLeakage = New Hashtable
			m_statisticPressureCommonArtefact = New Hashtable
			m_statisticPressureMouthExpiration = New Hashtable
			m_statisticPressureCPAPBasePressure = New Hashtable

			m_statisticTimeSnore = New Hashtable
			m_statisticTimeResistance = New Hashtable
			m_statisticTimeHypopnoe = New Hashtable
			m_statisticTimeObstructiveHypopnoe = New Hashtable
			m_statisticTimeCentralApnoe = New Hashtable
			m_statisticTimeObstructiveApnoe = New Hashtable
			m_statisticTimeMixedApnoe = New Hashtable
			m_statisticTimeHyperventilation = New Hashtable
			m_statisticTimeAdjustmentPhase = New Hashtable
			m_statisticTimeLeakage = New Hashtable
			m_statisticTimeCommonArtefact = New Hashtable
			m_statisticTimeMouthExpiration = New Hashtable
			m_statisticTimeCPAPBasePressure = New Hashtable
			m_pressureStatistic = New CommonStatistics
			m_ApnoeStatistic = New CommonStatistics
			m_centralApnoeStatistic = New CommonStatistics
			m_obstructiveApnoeStatistic = New CommonStatistics
			m_mixedApnoeStatistic = New CommonStatistics
			m_hypopnoeStatistic = New CommonStatistics
			m_obstructiveHypopnoeStatistic = New CommonStatistics
			m_breathResistanceStatistic = New CommonStatistics
			m_snoreStatistic = New CommonStatistics
			m_ahiStatistic = New CommonStatistics
			m_hyperventilationStatistic = New CommonStatistics
			m_adjustmentPhaseStatistic = New CommonStatistics
			m_leakageStatistic = New CommonStatistics
			m_commonArtefactStatistic = New CommonStatistics
			m_mouthExpirationStatistic = New CommonStatistics
			m_CPAPBasePressureStatistic = New CommonStatistics
			m_OxigeneStatistic = New CommonStatistics
			m_PulseStatistic = New CommonStatistics
		End Sub


		''' <summary>
		''' Walks the pressure entries of one therapy and files each overlapping event under the
		''' pressure step of that entry. Each event list keeps its own forward-moving start index,
		''' which lets one pass over the pressures also pass once over each event list. The indexes
		''' are local, so they restart at 0 for every therapy.
		''' </summary>
		Private Sub preparePressureStatisticForTherapy(ByVal aTherapy As Therapy)
			Dim snoreStartIndex As Integer = 0
			Dim resistanceStartIndex As Integer = 0
			Dim hypopnoeStartIndex As Integer = 0
			Dim obstructiveHypopnoeStartIndex As Integer = 0
			Dim apnoeStartIndex As Integer = 0
			Dim centralApnoeStartIndex As Integer = 0
			Dim obstructiveApnoeStartIndex As Integer = 0
			Dim mixedApnoeStartIndex As Integer = 0
			Dim hyperventilationStartIndex As Integer = 0
			Dim alignmentStartIndex As Integer = 0
			Dim leackagestartindex As Integer = 0
			Dim commonArtefactStartIndex As Integer = 0
			Dim mouthExpirationStartIndex As Integer = 0
			Dim basePressureStartIndex As Integer = 0

			Try
				' The start indexes only move forward, so PressureList and every event list are
				' expected in ascending time order.
				For Each data As TherapyDataEntry In aTherapy.PressureList
					' Data holds pressure in hundredths, and getKey turns it into a half-unit
					' step. For example, 830 becomes 8.0 and 870 becomes 8.5.
					Dim realPressure As Single = getKey(data.Data)
					' Entries whose key lies outside 4 to 20 inclusive add neither time nor events
					' to any pressure table.
					If 4 <= realPressure And realPressure <= 20 Then
						' A ByRef index is updated here and read again when the next pressure
						' entry is handled.
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureSnore, aTherapy.SnoringList, snoreStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureResistance, aTherapy.ResistanceList, resistanceStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureHypopnoe, aTherapy.HypopnoeList, hypopnoeStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureObstructiveHypopnoe, aTherapy.ObstructiveHypopnoeList, obstructiveHypopnoeStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureApnoe, aTherapy.ApneaList, apnoeStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureCentralApnoe, aTherapy.CentralApnoeList, centralApnoeStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureObstructiveApnoe, aTherapy.ObstructiveApnoeList, obstructiveApnoeStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureMixedApnoe, aTherapy.MixedApnoeList, mixedApnoeStartIndex)
						' Adds the full length of this pressure entry to its step.
						' getPressureDistributionValueList later turns these sums into
						' percentages.
						updateDurationHash(m_statisticPressureTime, realPressure, data.EndTime.Subtract(data.StartTime))
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureHyperventilation, aTherapy.HyperventilationList, hyperventilationStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureAdjustmentphase, aTherapy.AlignmentList, alignmentStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureLeakage, aTherapy.LeckageList, leackagestartindex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureCommonArtefact, aTherapy.CommonArtefactList, commonArtefactStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureMouthExpiration, aTherapy.MouthExpirationList, mouthExpirationStartIndex)
						prepareEventsDurationPerPressure(data, realPressure, m_statisticPressureCPAPBasePressure, aTherapy.BasePressureRunningList, basePressureStartIndex)
					End If
				Next
			Catch ex As Exception
				' A failure stops the rest of this therapy only. Entries already written to the
				' shared tables stay in place.
				log.ErrorFormat("error while prepare pressure statistic for therapy {0}, exception: {1}", aTherapy, ex.StackTrace)
			End Try
		End Sub

		''' <summary>
		''' Logs one line per change of startIndex with each pressure key, its event count and its
		''' summed seconds. The header is written only when the index first reaches 1.
		''' lastStartIndex is updated through ByRef so that repeated calls with the same index stay
		''' silent.
		''' </summary>
		Private Sub debugPressureStatistic(ByVal pressureEntry As TherapyDataEntry, ByVal startIndex As Integer, ByRef lastStartIndex As Integer, ByVal statisticPressureList As Hashtable, ByVal debugText As String)
			If startIndex <> lastStartIndex Then
				If startIndex = 1 Then
					log.DebugFormat("output pressure statistik {0} ...", debugText)
				End If
				Dim str As New Text.StringBuilder
				str.Append(pressureEntry.StartTime.ToString("HH:mm:ss"))
				str.Append(" .. ")
				str.Append(pressureEntry.EndTime.ToString("HH:mm:ss"))
				For Each i As Integer In statisticPressureList.Keys
					Dim statDuration As StatisticsDuration = CType(statisticPressureList.Item(i), StatisticsDuration)
					str.Append(";")
					str.Append(i)
					str.Append(";")
					str.Append(statDuration.TherapyEvents.Length)
					str.Append("--")
					str.Append(statDuration.Duration.TotalSeconds)
				Next
				log.DebugFormat(str.ToString)
				lastStartIndex = startIndex
			End If
		End Sub

		''' <summary>
		''' Returns True only if the user cancelled. For PDB and SD data sources it collects the
		''' selected days first so that it can size and drive a cancellable progress view, and it
		''' uses the post-calculated version of each day. Other sources are prepared straight from
		''' the device log without progress or cancel. Every day is passed with forSingleTherapyDay
		''' False, so results accumulate after the single clear at the start.
		''' </summary>
		Public Function PrepareStatisticsForAllSelectedTherapies() As Boolean
			Dim isCanceld As Boolean = False
			Try
				Dim allPrepared As Boolean = True

				' Must run before the loops, because the per-day methods only add to the tables
				' and compare against the stored minimum and maximum.
				clearStatistic()

				' if this code changes, then also the code in GraphicalPresentationFrm must be changed. (Method MnuTherapieDay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuTherapieDay.Click)
				If DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.PDB Or DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
					' Filled first so that idx, the number of selected days, can serve as the
					' progress maximum before any work starts.
					Dim therapyDays As New ArrayList
					Dim therapyDay As TherapyDay
					Dim idx As Integer = 0
					For Each therapyDayOfList As TherapyDay In m_devicelog.THStherapyDaysList
						If therapyDayOfList.Selected Then
							therapyDays.Add(therapyDayOfList)
							idx += 1
						End If
					Next

					Dim title As String = ResourceTools.getResourceString(PRFrmMain.MnuLng, 20, "Statistics")
					Dim msg As String = ResourceTools.getResourceString(PRFrmMain.StatLng, 101, "Please wait, generating statistics for selected therapy days....")
					Dim cancelText As String = ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
					Dim maxProgressValue As Integer = idx
					Dim aShowCancel As Boolean = True
					RaiseEvent InitProgressView(title, msg, maxProgressValue, cancelText, aShowCancel)

					RaiseEvent ShowProgressView()
					RaiseEvent RaiseProgressView()
					For Each therapyDayOfStat As TherapyDay In therapyDays
						' The flag is set from outside and checked once per day. Days prepared
						' before the cancel remain in the statistic.
						If PRFrmMain.LoadingCanceledByUser Then
							isCanceld = True
							log.Debug("-> receiving cancel action from user in method prepareStatisticsForAllSelectedTherapies")
							Exit For
						End If
						' This replaces the listed day with its post-calculated form. A Nothing
						' result is ignored by PrepareStatisticForTherapyDay.
						therapyDay = DeviceModel.getInstance.CurrentDevice.DeviceLogs.getPostcalculatedTherapyDay(therapyDayOfStat)
						PrepareStatisticForTherapyDay(therapyDay, False)
						' Clearing the flag marks that at least one day was processed, so the zero
						' preset below is skipped.
						allPrepared = False
						RaiseEvent RaiseProgressView()
						' Pumps the message loop so the progress view repaints and a cancel click
						' can set the flag before the next day.
						Application.DoEvents()
					Next

					' CloseProgressView is raised again in Finally, so handlers can receive it
					' twice on the normal path.
					RaiseEvent CloseProgressView()
				Else
					' No progress view here, and the day objects from the list are used as they
					' are.
					For Each therapyDayOfStat As TherapyDay In m_devicelog.THStherapyDaysList
						If therapyDayOfStat.Selected Then
							PrepareStatisticForTherapyDay(therapyDayOfStat, False)
							allPrepared = False
						End If
					Next
				End If
				' When no day was processed, each statistic would still hold the starting values
				' 1000 and -1000 from clearStatistic. Setting them to 0 gives the view plain
				' zeros.
				If allPrepared Then
					' preset statistic, if all therapy days have no entry and there is no time at all
					Dim statistics As CommonStatistics() = {m_pressureStatistic, m_ApnoeStatistic, m_centralApnoeStatistic, m_obstructiveApnoeStatistic, m_mixedApnoeStatistic, _
					  m_hypopnoeStatistic, m_obstructiveHypopnoeStatistic, m_breathResistanceStatistic, m_snoreStatistic, m_ahiStatistic, m_hyperventilationStatistic, _
					  m_adjustmentPhaseStatistic, m_leakageStatistic, m_commonArtefactStatistic, m_mouthExpirationStatistic, m_CPAPBasePressureStatistic, m_OxigeneStatistic, _
					  m_PulseStatistic}
					For Each statistic As CommonStatistics In statistics
						statistic.Minimum = 0
						statistic.Maximum = 0
					Next
				End If

				' Raised for full, partial and cancelled runs, but not when an exception jumps to
				' the Catch.
				RaiseEvent StatisticPreparationFinished()
			Catch ex As Exception
				log.ErrorFormat("error while prepare statistic for all selected therapy days, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
			Finally
				' Guarantees the progress view closes after an exception as well.
				RaiseEvent CloseProgressView()
			End Try

			Return isCanceld
		End Function

		''' <summary>
		''' Gives the view a zeroed statistic without touching any therapy day. All tables are
		''' emptied and every minimum and maximum is set to 0 before subscribers are told.
		''' </summary>
		Public Sub InitEmptyStatisticView()
			Try
				clearStatistic()

				' preset statistic, if all therapy days have no entry and there is no time at all
				Dim statistics As CommonStatistics() = {m_pressureStatistic, m_ApnoeStatistic, m_centralApnoeStatistic, m_obstructiveApnoeStatistic, m_mixedApnoeStatistic, _
				  m_hypopnoeStatistic, m_obstructiveHypopnoeStatistic, m_breathResistanceStatistic, m_snoreStatistic, m_ahiStatistic, m_hyperventilationStatistic, _
				  m_adjustmentPhaseStatistic, m_leakageStatistic, m_commonArtefactStatistic, m_mouthExpirationStatistic, m_CPAPBasePressureStatistic, m_OxigeneStatistic, _
				  m_PulseStatistic}
				For Each statistic As CommonStatistics In statistics
					statistic.Minimum = 0
					statistic.Maximum = 0
				Next

				RaiseEvent StatisticPreparationFinished()
			Catch ex As Exception
				log.ErrorFormat("error while preparing empty statistic for all selected therapy days, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
			End Try

		End Sub

		' idea to prepare not for a therapy list, but prepare single therapy day statistic (in new therapy day statistic view)
		' for every therapy day, which is selected, and already postcalculated is, prepare a statistic list entry. common stat and therapy list stat
		Public Sub PrepareStatisticForTherapyDay(ByVal thday As TherapyDay, ByVal forSingleTherapyDay As Boolean)
			' A missing day is skipped without an error. This also covers a post-calculation
			' lookup that returns nothing.
			If thday Is Nothing Then
				Exit Sub
			End If
			Try
				' A single-day view starts from scratch. Multi-day callers pass False and clear
				' once themselves.
				If forSingleTherapyDay Then
					clearStatistic()
				End If
				' Added before processing, so the day counts toward usage time even if a later
				' pass fails.
				m_therapyDaysOfStatistic.Add(thday)

				Dim thPressure As Therapy
				' Pressure statistics are built per therapy, while the time and common passes
				' below handle the whole day at once.
				For Each thPressure In thday.Therapies
					preparePressureStatisticForTherapy(thPressure)
					Application.DoEvents()
				Next
				prepareTimeStatisticForTherapyDay(thday)
				prepareCommonStatisticsOf(thday)

				' Only the single-day path raises completion here. The multi-day path raises it
				' once after its loop.
				If forSingleTherapyDay Then
					RaiseEvent StatisticPreparationFinished()
				End If
			Catch ex As Exception
				log.ErrorFormat("error while prepare statistic for therapy day: {0}, err: {1}, stack: {2}", thday.Start.ToString("dd.MM.yyyy"), ex.Message, ex.StackTrace)
			End Try
		End Sub


		''' <summary>
		''' Distributes event time over 24 one-hour windows for the noon-to-noon period that starts
		''' on the day's calendar date. Each window is checked against every event of 13 event
		''' lists, so an event spanning several hours is split across them.
		''' </summary>
		Private Sub prepareTimeStatisticForTherapyDay(ByVal thday As TherapyDay)

			Try
				' Midnight of the calendar date on which the therapy day starts.
				Dim therapyDayStart As New DateTime(thday.Start.Year, thday.Start.Month, thday.Start.Day)
				Dim secondPeriodStart As DateTime
				Dim startHour As Single = 0
				' Hours 12 to 23 are placed on the start date and hours 0 to 11 on the following
				' date. For example, startHour 14 covers 14:00 to 15:00 on the start date, and
				' startHour 3 covers 03:00 to 04:00 on the next date. Events outside that period
				' are not counted.
				Do
					' first period
					' 12 Uhr bis 12 uhr

					secondPeriodStart = IIf(12 <= startHour And startHour <= 23, therapyDayStart, therapyDayStart.AddDays(1))

					Dim therapy As Therapy
					For Each therapy In thday.Therapies

						' This array and timeHashList are matched by index, so their order and
						' length must stay in step. ApneaList is not part of this hourly pass.
						Dim listsToCheck() As IList = {therapy.SnoringList, therapy.ResistanceList, therapy.HypopnoeList, therapy.CentralApnoeList,
																					 therapy.ObstructiveApnoeList, therapy.MixedApnoeList, therapy.HyperventilationList, therapy.AlignmentList,
																					 therapy.LeckageList, therapy.CommonArtefactList, therapy.MouthExpirationList, therapy.BasePressureRunningList, therapy.ObstructiveHypopnoeList}
						Dim timeHashList() As Hashtable = {m_statisticTimeSnore, m_statisticTimeResistance, m_statisticTimeHypopnoe, m_statisticTimeCentralApnoe,
																							 m_statisticTimeObstructiveApnoe, m_statisticTimeMixedApnoe, m_statisticTimeHyperventilation, m_statisticTimeAdjustmentPhase,
																							 m_statisticTimeLeakage, m_statisticTimeCommonArtefact, m_statisticTimeMouthExpiration, m_statisticTimeCPAPBasePressure, m_statisticTimeObstructiveHypopnoe}
						For i As Integer = 0 To listsToCheck.Length - 1
							Dim list As IList = listsToCheck(i)
							Dim timeHash As Hashtable = timeHashList(i)
							Dim e As System.Collections.IEnumerator = list.GetEnumerator()
							Dim hourStart As DateTime


							While e.MoveNext

								Dim eventEntry As TherapyEventEntry = CType(e.Current, TherapyEventEntry)
								' Only the overlap with the current hour is added. For example, an
								' event from 02:50 to 03:10 gives 10 minutes under key 2 and 10
								' minutes under key 3, and it is listed as an event under both
								' keys.
								Dim eventRange As New TimeRange(eventEntry.StartTime, eventEntry.EndTime)
								hourStart = secondPeriodStart.AddHours(startHour)
								Dim hourRange As TimeRange = New TimeRange(hourStart, hourStart.AddHours(1))
								Dim intersectedTimeRange As TimeRange = hourRange.intersectedRange(eventRange)

								' Events that only touch the hour boundary give a zero overlap and
								' are left out.
								If intersectedTimeRange.Span.TotalSeconds > 0 Then
									updateDurationCounterHash(timeHash, startHour, intersectedTimeRange.Span, eventEntry)
								End If

							End While
						Next
					Next
					' The Single counter runs from 0 to 23, and these values become the table
					' keys.
					startHour += 1
				Loop Until startHour > 23
			Catch ex As Exception
				log.ErrorFormat("error while prepare time statistic for therapy day: {0}, exception: {1}", thday, ex.StackTrace)
			End Try
		End Sub

		''' <summary>
		''' Sums each event count over all therapies of the day and feeds it to the per-type
		''' minimum, maximum and count. It also updates the pressure, oxygen and pulse curve
		''' statistics per therapy, then computes the day's apnoea-hypopnoea index for the AHI
		''' minimum and maximum.
		''' </summary>
		Private Sub prepareCommonStatisticsOf(ByVal thday As TherapyDay)
			Try
				Dim hyperventilationCounter As Integer = 0
				Dim adjustmentPhaseCounter As Integer = 0
				Dim commonArtefactCounter As Integer = 0
				Dim centralApnoeCounter As Integer = 0
				Dim leakageCounter As Integer = 0
				Dim obstructiveApnoeCounter As Integer = 0
				Dim mixedApnoeCounter As Integer = 0
				Dim apnoeCounter As Integer = 0
				Dim basePressureCounter As Integer = 0
				Dim hypopnoeCounter As Integer = 0
				Dim mouthExpirationCounter As Integer = 0
				Dim obstructiveHypopnoeCounter As Integer = 0
				Dim resistanceCounter As Integer = 0
				Dim snoreCounter As Integer = 0

				' Curve statistics are updated once per therapy, so a day with several therapies
				' can set the minimum or maximum from any one of them.
				For Each dayTherapy As Therapy In thday.Therapies
					updateCurveDataStatistics(thday, CommonStatisticType.Pressure, dayTherapy.PressureList)
					updateCurveDataStatistics(thday, CommonStatisticType.Oxigene, dayTherapy.OxygenValueList)
					updateCurveDataStatistics(thday, CommonStatisticType.Pulse, dayTherapy.PulsList)

					apnoeCounter += dayTherapy.ApneaList.Count
					centralApnoeCounter += dayTherapy.CentralApnoeList.Count
					obstructiveApnoeCounter += dayTherapy.ObstructiveApnoeList.Count
					mixedApnoeCounter += dayTherapy.MixedApnoeList.Count
					hypopnoeCounter += dayTherapy.HypopnoeList.Count
					obstructiveHypopnoeCounter += dayTherapy.ObstructiveHypopnoeList.Count
					resistanceCounter += dayTherapy.ResistanceList.Count
					snoreCounter += dayTherapy.SnoringList.Count
					hyperventilationCounter += dayTherapy.HyperventilationList.Count
					adjustmentPhaseCounter += dayTherapy.AlignmentList.Count
					leakageCounter += dayTherapy.LeckageList.Count
					commonArtefactCounter += dayTherapy.CommonArtefactList.Count
					mouthExpirationCounter += dayTherapy.MouthExpirationList.Count
					basePressureCounter += dayTherapy.BasePressureRunningList.Count
				Next

				' All 14 types are always reported, including zero counts, so a day without events
				' can still set a minimum of 0.
				updateEvent_StatesStatistics(thday, CommonStatisticType.Apnoe, apnoeCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.CentralApnoe, centralApnoeCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.ObstructiveApnoe, obstructiveApnoeCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.MixedApnoe, mixedApnoeCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.Hypopnoe, hypopnoeCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.ObstructiveHypopnoe, obstructiveHypopnoeCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.BreathResistance, resistanceCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.Snore, snoreCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.Hyperventilation, hyperventilationCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.AdjustmentPhase, adjustmentPhaseCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.Leakage, leakageCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.CommonArtefact, commonArtefactCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.MouthExpiration, mouthExpirationCounter)
				updateEvent_StatesStatistics(thday, CommonStatisticType.CPAPBasePressure, basePressureCounter)

				' A zero-length day would divide by zero, so the index is skipped. The per-type
				' updates above guard themselves in the same way.
				Dim therapyRange As TimeSpan = thday.Duration
				If therapyRange.TotalMinutes = 0 Then
					Exit Sub
				End If
				Dim occurances As Integer = 0

				' The device ID decides which event counts make up the index. These counts must
				' match the formula in the AHI property that the view reads for that device.
				Select Case DeviceModel.getInstance.CurrentDevice.ID
					' First device set: plain apnoea count plus hypopnoea count.
					Case AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.ATMOIVORYFLEX.ID
						occurances = apnoeCounter + hypopnoeCounter
					' Second device set: central, obstructive and mixed apnoea plus obstructive
					' hypopnoea.
					Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID
						occurances = centralApnoeCounter + obstructiveApnoeCounter + mixedApnoeCounter + obstructiveHypopnoeCounter
					' All other devices: central, obstructive and mixed apnoea plus hypopnoea.
					Case Else
						occurances = centralApnoeCounter + obstructiveApnoeCounter + mixedApnoeCounter + hypopnoeCounter
				End Select
				' Events per hour of therapy. For example, 30 events over 450 minutes give 30 * 60
				' / 450 = 4.0.
				Dim amount As Double = (occurances * 60) / therapyRange.TotalMinutes

				' Only the AHI minimum and maximum are set per day. Its Average is computed later
				' by the property that is read.
				If amount < m_ahiStatistic.Minimum Then
					m_ahiStatistic.Minimum = amount
					m_ahiStatistic.MinimumDate = thday.Start
				End If
				If amount > m_ahiStatistic.Maximum Then
					m_ahiStatistic.Maximum = amount
					m_ahiStatistic.MaximumDate = thday.Start
				End If
			Catch ex As Exception
				log.ErrorFormat("error in Method prepareCommonStatisticsOf " & ex.ToString, ex.StackTrace)
			End Try
		End Sub


		''' <summary>
		''' Updates the minimum, maximum and dates of one statistic with the events-per-hour rate of
		''' one day, and adds the raw count to Count. The property getters later divide Count by the
		''' total usage time of all collected days.
		''' </summary>
		Private Sub updateEvent_StatesStatistics(ByVal thDay As TherapyDay, ByVal aType As CommonStatisticType, ByVal OccurenceOfTheDay As Integer)
			Try
				Dim therapyRange As TimeSpan = thDay.Duration
				' Guards both divisions below. A day of zero duration changes neither the count
				' nor the minimum and maximum.
				If therapyRange.TotalHours = 0 Or therapyRange.TotalMinutes = 0 Then
					Exit Sub
				End If

				' Both values are rates per hour, because events * 60 / minutes equals events /
				' hours. For example, 12 events in 4 hours give 3.0 for both. Apnoea and hypopnoea
				' types use the second value, the other types the first.
				Dim averageValuePerH As Double = OccurenceOfTheDay / therapyRange.TotalHours
				Dim averageValuePerMin As Double = (OccurenceOfTheDay * 60) / therapyRange.TotalMinutes

				Select Case aType
					' Apnoea Statistics
					Case CommonStatisticType.Apnoe
						If averageValuePerMin < m_ApnoeStatistic.Minimum Then
							m_ApnoeStatistic.Minimum = averageValuePerMin
							m_ApnoeStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerMin > m_ApnoeStatistic.Maximum Then
							m_ApnoeStatistic.Maximum = averageValuePerMin
							m_ApnoeStatistic.MaximumDate = thDay.Start
						End If
						m_ApnoeStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.CentralApnoe
						If averageValuePerMin < m_centralApnoeStatistic.Minimum Then
							m_centralApnoeStatistic.Minimum = averageValuePerMin
							m_centralApnoeStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerMin > m_centralApnoeStatistic.Maximum Then
							m_centralApnoeStatistic.Maximum = averageValuePerMin
							m_centralApnoeStatistic.MaximumDate = thDay.Start
						End If
						m_centralApnoeStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.ObstructiveApnoe
						If averageValuePerMin < m_obstructiveApnoeStatistic.Minimum Then
							m_obstructiveApnoeStatistic.Minimum = averageValuePerMin
							m_obstructiveApnoeStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerMin > m_obstructiveApnoeStatistic.Maximum Then
							m_obstructiveApnoeStatistic.Maximum = averageValuePerMin
							m_obstructiveApnoeStatistic.MaximumDate = thDay.Start
						End If
						m_obstructiveApnoeStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.MixedApnoe
						If averageValuePerMin < m_mixedApnoeStatistic.Minimum Then
							m_mixedApnoeStatistic.Minimum = averageValuePerMin
							m_mixedApnoeStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerMin > m_mixedApnoeStatistic.Maximum Then
							m_mixedApnoeStatistic.Maximum = averageValuePerMin
							m_mixedApnoeStatistic.MaximumDate = thDay.Start
						End If
						m_mixedApnoeStatistic.Count += OccurenceOfTheDay


					Case CommonStatisticType.Hypopnoe
						If averageValuePerMin < m_hypopnoeStatistic.Minimum Then
							m_hypopnoeStatistic.Minimum = averageValuePerMin
							m_hypopnoeStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerMin > m_hypopnoeStatistic.Maximum Then
							m_hypopnoeStatistic.Maximum = averageValuePerMin
							m_hypopnoeStatistic.MaximumDate = thDay.Start
						End If
						m_hypopnoeStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.ObstructiveHypopnoe
						If averageValuePerMin < m_obstructiveHypopnoeStatistic.Minimum Then
							m_obstructiveHypopnoeStatistic.Minimum = averageValuePerMin
							m_obstructiveHypopnoeStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerMin > m_obstructiveHypopnoeStatistic.Maximum Then
							m_obstructiveHypopnoeStatistic.Maximum = averageValuePerMin
							m_obstructiveHypopnoeStatistic.MaximumDate = thDay.Start
						End If
						m_obstructiveHypopnoeStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.BreathResistance
						If averageValuePerH < m_breathResistanceStatistic.Minimum Then
							m_breathResistanceStatistic.Minimum = averageValuePerH
							m_breathResistanceStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_breathResistanceStatistic.Maximum Then
							m_breathResistanceStatistic.Maximum = averageValuePerH
							m_breathResistanceStatistic.MaximumDate = thDay.Start
						End If
						m_breathResistanceStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.Snore
						If averageValuePerH < m_snoreStatistic.Minimum Then
							m_snoreStatistic.Minimum = averageValuePerH
							m_snoreStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_snoreStatistic.Maximum Then
							m_snoreStatistic.Maximum = averageValuePerH
							m_snoreStatistic.MaximumDate = thDay.Start
						End If
						m_snoreStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.Hyperventilation
						If averageValuePerH < m_hyperventilationStatistic.Minimum Then
							m_hyperventilationStatistic.Minimum = averageValuePerH
							m_hyperventilationStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_hyperventilationStatistic.Maximum Then
							m_hyperventilationStatistic.Maximum = averageValuePerH
							m_hyperventilationStatistic.MaximumDate = thDay.Start
						End If
						m_hyperventilationStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.AdjustmentPhase
						If averageValuePerH < m_adjustmentPhaseStatistic.Minimum Then
							m_adjustmentPhaseStatistic.Minimum = averageValuePerH
							m_adjustmentPhaseStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_adjustmentPhaseStatistic.Maximum Then
							m_adjustmentPhaseStatistic.Maximum = averageValuePerH
							m_adjustmentPhaseStatistic.MaximumDate = thDay.Start
						End If
						m_adjustmentPhaseStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.Leakage
						If averageValuePerH < m_leakageStatistic.Minimum Then
							m_leakageStatistic.Minimum = averageValuePerH
							m_leakageStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_leakageStatistic.Maximum Then
							m_leakageStatistic.Maximum = averageValuePerH
							m_leakageStatistic.MaximumDate = thDay.Start
						End If
						m_leakageStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.CommonArtefact
						If averageValuePerH < m_commonArtefactStatistic.Minimum Then
							m_commonArtefactStatistic.Minimum = averageValuePerH
							m_commonArtefactStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_commonArtefactStatistic.Maximum Then
							m_commonArtefactStatistic.Maximum = averageValuePerH
							m_commonArtefactStatistic.MaximumDate = thDay.Start
						End If
						m_commonArtefactStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.MouthExpiration
						If averageValuePerH < m_mouthExpirationStatistic.Minimum Then
							m_mouthExpirationStatistic.Minimum = averageValuePerH
							m_mouthExpirationStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_mouthExpirationStatistic.Maximum Then
							m_mouthExpirationStatistic.Maximum = averageValuePerH
							m_mouthExpirationStatistic.MaximumDate = thDay.Start
						End If
						m_mouthExpirationStatistic.Count += OccurenceOfTheDay

					Case CommonStatisticType.CPAPBasePressure
						If averageValuePerH < m_CPAPBasePressureStatistic.Minimum Then
							m_CPAPBasePressureStatistic.Minimum = averageValuePerH
							m_CPAPBasePressureStatistic.MinimumDate = thDay.Start
						End If

						If averageValuePerH > m_CPAPBasePressureStatistic.Maximum Then
							m_CPAPBasePressureStatistic.Maximum = averageValuePerH
							m_CPAPBasePressureStatistic.MaximumDate = thDay.Start
						End If
						m_CPAPBasePressureStatistic.Count += OccurenceOfTheDay
				End Select
			Catch ex As Exception
				log.ErrorFormat("error in Method updateEvent_StatesStatistics " & ex.ToString, ex.StackTrace)
			End Try
		End Sub

		''' <summary>
		''' Folds one curve list of a day into the matching statistic. Each value is clamped to a
		''' fixed range, minimum and maximum are tracked, and a duration-weighted sum is added to
		''' Count. The property getter later divides that sum by seconds to give a time-weighted
		''' average. Other values of aType are ignored.
		''' </summary>
		Private Sub updateCurveDataStatistics(ByVal thDay As TherapyDay, ByVal aType As CommonStatisticType, ByVal eventList As IList)
			Try
				Dim eDp As Single
				' Starting values that any real sample replaces. If a list is empty they stay as
				' they are, and the strict comparisons below then leave the stored statistic
				' unchanged.
				Dim eMin As Double = 1000
				Dim eMax As Double = -1000
				Dim eSum As Double = 0
				Select Case aType
					Case CommonStatisticType.Pressure

						Try
							' The device's pressure range is used for clamping. Min and Max are
							' scaled to hundredths to match the unit of Data.
							Dim range As Range = DeviceModel.getInstance.CurrentDevice.PressureRange
							Dim pressureMin As Integer = range.Min * 100
							Dim pressureMax As Integer = range.Max * 100
							Dim pressureTarget As Double
							' Scaled so that, for an empty list, the values come back to 1000 and
							' -1000 after the division by 100 below.
							eMin = eMin * 100 ' start values in hundredths as well
							eMax = eMax * 100
							Dim datum As TherapyDataEntry
							For Each datum In eventList
								If datum.Data < pressureMin Then
									pressureTarget = pressureMin
								ElseIf datum.Data > pressureMax Then
									pressureTarget = pressureMax
								Else
									pressureTarget = datum.Data
								End If
								' Clamping keeps out-of-range samples from setting the minimum or
								' maximum beyond the device's range.
								eMin = Math.Min(eMin, pressureTarget)
								eMax = Math.Max(eMax, pressureTarget)
								' collect for average
								eSum += pressureTarget * datum.EndTime.Subtract(datum.StartTime).TotalSeconds
							Next

							' For example, 800 held for 60 s and 1000 held for 30 s give a sum of
							' 78000, which becomes 780 mbar·s. Over 90 s that is an average of
							' 8.67 mbar.
							eMin = eMin / 100 ' convert to mBar
							eMax = eMax / 100 ' convert to mBar
							eSum = eSum / 100 ' convert to mBar * s
							If eMin < m_pressureStatistic.Minimum Then
								m_pressureStatistic.Minimum = eMin
								m_pressureStatistic.MinimumDate = thDay.Start
							End If
							If m_pressureStatistic.Maximum < eMax Then
								m_pressureStatistic.Maximum = eMax
								m_pressureStatistic.MaximumDate = thDay.Start
							End If
							' Count collects mbar·s across days. PressureStatistik divides it by
							' the seconds of UsingTimeOfAllSlectedDays.
							m_pressureStatistic.Count += eSum

						Catch ex As Exception
							log.ErrorFormat("error in Method updateCurveDataStatistics " & ex.ToString, ex.StackTrace)
						End Try

					' Oxygen samples with value 0 are skipped entirely. They add neither to the
					' sum nor to UsageTime, so the average covers valid samples only.
					Case CommonStatisticType.Oxigene
						Dim totalUsageTime As New TimeSpan

						Dim oxygenMin As Integer
						Dim oxygenMax As Integer
						oxygenMin = 0
						oxygenMax = 100
						Dim datum As OxygenDataEntry
						For Each datum In eventList
							If datum.Value <> 0 Then
								If datum.Value < oxygenMin Then
									eDp = oxygenMin
								ElseIf datum.Value > oxygenMax Then
									eDp = oxygenMax
								Else
									eDp = datum.Value
								End If

								eMin = Math.Min(eMin, eDp)
								eMax = Math.Max(eMax, eDp)
								' collect for average
								eSum += eDp * datum.EndTime.Subtract(datum.StartTime).TotalSeconds
								' UsageTime holds the duration of non-zero samples, which is the
								' divisor used by OxigeneStatistic.
								totalUsageTime = totalUsageTime.Add(datum.EndTime.Subtract(datum.StartTime))
							End If
						Next

						If eMin < m_OxigeneStatistic.Minimum Then
							m_OxigeneStatistic.Minimum = eMin
							m_OxigeneStatistic.MinimumDate = thDay.Start
						End If
						If m_OxigeneStatistic.Maximum < eMax Then
							m_OxigeneStatistic.Maximum = eMax
							m_OxigeneStatistic.MaximumDate = thDay.Start
						End If
						m_OxigeneStatistic.Count += eSum
						m_OxigeneStatistic.UsageTime = m_OxigeneStatistic.UsageTime.Add(totalUsageTime)
						' A day with no oxygen samples still gets its start date as minimum and
						' maximum date, but only while those dates are unset.
						If eventList.Count = 0 Then
							If m_OxigeneStatistic.MinimumDate = DateTime.MinValue Then
								m_OxigeneStatistic.MinimumDate = thDay.Start
							End If
							If m_OxigeneStatistic.MaximumDate = DateTime.MinValue Then
								m_OxigeneStatistic.MaximumDate = thDay.Start
							End If
						End If

					' Pulse follows the same rules as oxygen, with zero samples skipped and values
					' clamped to 0 to 250.
					Case CommonStatisticType.Pulse
						Dim pulsMin As Integer
						Dim pulsMax As Integer
						pulsMin = 0
						pulsMax = 250
						Dim totalUsageTime As New TimeSpan

						Dim datum As TherapyDataEntry
						For Each datum In eventList
							If datum.Data <> 0 Then
								If datum.Data < pulsMin Then
									eDp = pulsMin
								ElseIf datum.Data > pulsMax Then
									eDp = pulsMax
								Else
									eDp = datum.Data
								End If

								eMin = Math.Min(eMin, eDp)
								eMax = Math.Max(eMax, eDp)
								' collect for average
								eSum += eDp * datum.EndTime.Subtract(datum.StartTime).TotalSeconds
								totalUsageTime = totalUsageTime.Add(datum.EndTime.Subtract(datum.StartTime))
							End If
						Next

						If eMin < m_PulseStatistic.Minimum Then
							m_PulseStatistic.Minimum = eMin
							m_PulseStatistic.MinimumDate = thDay.Start
						End If
						If m_PulseStatistic.Maximum < eMax Then
							m_PulseStatistic.Maximum = eMax
							m_PulseStatistic.MaximumDate = thDay.Start
						End If
						' As with oxygen, Count is a weighted sum and PulseStatistic divides it by
						' the valid-sample time.
						m_PulseStatistic.Count += eSum
						m_PulseStatistic.UsageTime = m_PulseStatistic.UsageTime.Add(totalUsageTime)
						If eventList.Count = 0 Then
							If m_PulseStatistic.MinimumDate = DateTime.MinValue Then
								m_PulseStatistic.MinimumDate = thDay.Start
							End If
							If m_PulseStatistic.MaximumDate = DateTime.MinValue Then
								m_PulseStatistic.MaximumDate = thDay.Start
							End If
						End If

				End Select
			Catch ex As Exception
				log.ErrorFormat("error while update common statistics to type: {0}, err: {1}, stack: {2}", aType.ToString, ex.Message, ex.StackTrace)
			End Try
		End Sub

		''' <summary>
		''' Empties every table and the day list and resets every statistic. Minimum 1000 and
		''' maximum -1000 are starting values that the first real value replaces in the strict
		''' comparisons used elsewhere.
		''' </summary>
		Public Sub clearStatistic()
			m_therapyDaysOfStatistic.Clear()
			m_statisticPressureTime.Clear()
			m_statisticPressureSnore.Clear()
			m_statisticPressureResistance.Clear()
			m_statisticPressureHypopnoe.Clear()
			m_statisticPressureObstructiveHypopnoe.Clear()
			m_statisticPressureApnoe.Clear()
			m_statisticPressureCentralApnoe.Clear()
			m_statisticPressureObstructiveApnoe.Clear()
			m_statisticPressureMixedApnoe.Clear()
			m_statisticPressureHyperventilation.Clear()
			m_statisticPressureAdjustmentphase.Clear()
			m_statisticPressureLeakage.Clear()
			m_statisticPressureCommonArtefact.Clear()
			m_statisticPressureMouthExpiration.Clear()
			m_statisticPressureCPAPBasePressure.Clear()
			m_statisticTimeSnore.Clear()
			m_statisticTimeResistance.Clear()
			m_statisticTimeHypopnoe.Clear()
			m_statisticTimeObstructiveHypopnoe.Clear()
			m_statisticTimeCentralApnoe.Clear()
			m_statisticTimeObstructiveApnoe.Clear()
			m_statisticTimeMixedApnoe.Clear()
			m_statisticTimeHyperventilation.Clear()
			m_statisticTimeAdjustmentPhase.Clear()
			m_statisticTimeLeakage.Clear()
			m_statisticTimeCommonArtefact.Clear()
			m_statisticTimeMouthExpiration.Clear()
			m_statisticTimeCPAPBasePressure.Clear()
			Dim statistics As CommonStatistics() = {m_pressureStatistic, m_ApnoeStatistic, m_centralApnoeStatistic, m_obstructiveApnoeStatistic, m_mixedApnoeStatistic, _
			  m_hypopnoeStatistic, m_obstructiveHypopnoeStatistic, m_breathResistanceStatistic, m_snoreStatistic, m_ahiStatistic, m_hyperventilationStatistic, _
			  m_adjustmentPhaseStatistic, m_leakageStatistic, m_commonArtefactStatistic, m_mouthExpirationStatistic, m_CPAPBasePressureStatistic, m_OxigeneStatistic, _
			  m_PulseStatistic}
			For Each statistic As CommonStatistics In statistics
				statistic.Minimum = 1000
				statistic.Maximum = -1000
				statistic.Count = 0
				statistic.Average = 0
				statistic.MinimumDate = System.DateTime.MinValue
				statistic.MaximumDate = System.DateTime.MinValue
				statistic.UsageTime = System.TimeSpan.Zero
			Next
		End Sub

		''' <summary>
		''' Adds every event that overlaps this pressure entry to the entry's pressure key, and
		''' keeps startIndex so the next entry can begin later in the list. The full span of the
		''' event is added, not only the overlap.
		''' </summary>
		Private Sub prepareEventsDurationPerPressure(ByVal pressureEntry As TherapyDataEntry, ByVal pressureKey As Single, ByVal statisticPressureHash As Hashtable, _
	 ByVal therapyEventList As IList, ByRef startIndex As Integer)
			Dim pressureDataRange As New TimeRange(pressureEntry.StartTime, pressureEntry.EndTime)
			' Events that end before this entry match neither branch and are passed over without
			' moving startIndex.
			For therapyEventIdx As Integer = startIndex To therapyEventList.Count - 1
				Dim therapyEvent As TherapyEventEntry = CType(therapyEventList.Item(therapyEventIdx), TherapyEventEntry)
				Dim therapyEventRange As TimeRange = New TimeRange(therapyEvent.StartTime, therapyEvent.EndTime)
				Dim intersectedTimeRange As TimeRange = pressureDataRange.intersectedRange(therapyEventRange)
				If intersectedTimeRange.Span.TotalSeconds > 0 Then
					' An event that overlaps a pressure entry is filed under that entry's key with
					' its full length.
					updateDurationCounterHash(statisticPressureHash, pressureKey, therapyEventRange.Span, therapyEvent)
					startIndex += 1
				ElseIf therapyEvent.StartTime.Ticks >= pressureDataRange.TimeUntil.Ticks Then
					startIndex = therapyEventIdx
					Exit For
				End If
			Next
		End Sub

		''' <summary>
		''' Creates the StatisticsDuration for a new key, or adds the span and the event to the
		''' existing one. A Hashtable returns Nothing for a missing key, which is the test used
		''' here.
		''' </summary>
		Private Sub updateDurationCounterHash(ByVal hash As Hashtable, ByVal key As Single, ByVal timeSpan As TimeSpan, ByVal aTherapyEvent As TherapyEventEntry)
			If hash.Item(key) Is Nothing Then
				hash.Item(key) = New StatisticsDuration(aTherapyEvent, timeSpan)
			Else
				Dim statDuration As StatisticsDuration = CType(hash.Item(key), StatisticsDuration)
				statDuration.Duration = statDuration.Duration.Add(timeSpan)
				statDuration.addTherapyEvent(aTherapyEvent)
			End If
		End Sub

		''' <summary>
		''' Keeps a running TimeSpan per key. The value is replaced rather than changed in place,
		''' because TimeSpan is a value type stored boxed.
		''' </summary>
		Private Sub updateDurationHash(ByVal hash As Hashtable, ByVal key As Single, ByVal timeSpan As TimeSpan)
			If hash.Item(key) Is Nothing Then
				hash.Item(key) = timeSpan
			Else
				Dim ts As TimeSpan = CType(hash.Item(key), TimeSpan)
				hash.Item(key) = ts.Add(timeSpan)
			End If

		End Sub

		''' <summary>
		''' Keeps a running integer per key. Convert.ToInt32 unboxes the stored object before the
		''' addition.
		''' </summary>
		Private Sub updateCounterHash(ByVal hash As Hashtable, ByVal key As Single, ByVal amount As Integer)
			If hash.Item(key) Is Nothing Then
				hash.Item(key) = amount
			Else
				hash.Item(key) = Convert.ToInt32(hash.Item(key)) + amount
			End If
		End Sub

		''' <summary>
		''' Maps a pressure in hundredths to a half-unit step. For example, 830 has remainder 30 and
		''' rounds to 800, giving 8.0. For 870, the remainder is -30 and the value rounds to 900,
		''' and subtracting 50 gives 850, so the key is 8.5.
		''' </summary>
		Private Function getKey(ByVal val As Integer) As Single
			' IEEERemainder measures from the nearest multiple of 100, so its sign shows whether
			' the value was rounded up.
			Dim remainder As Double = Math.IEEERemainder(val, 100)
			' Math.Round to the nearest hundred; x is still in hundredths here.
			Dim x As Single = CSng(Math.Round(val / 100) * 100)
			' A value that was rounded up is moved back by half a step.
			If remainder < 0 Then
				x -= 50
			End If
			Return x / 100
		End Function

		''' <summary>
		''' The public getters each pass one pressure table and its type to
		''' getEventPerPressureValueList. Only the snore getter produces minutes, and the others
		''' produce event counts.
		''' </summary>
		Public Function getSnoringPerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, SnoresPerPressure, CommonStatisticType.Snore)
		End Function

		Public Function getResistancePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, ResistancePerPressure, CommonStatisticType.BreathResistance)
		End Function

		Public Function getHypopnoePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, HypopnoePerPressure, CommonStatisticType.Hypopnoe)
		End Function

		Public Function getObstructiveHypopnoePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, ObstructiveHypopnoePerPressure, CommonStatisticType.ObstructiveHypopnoe)
		End Function

		Public Function getMixedApnoePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, MixedApnoePerPressure, CommonStatisticType.MixedApnoe)
		End Function

		Public Function getObstructiveApnoePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, ObstructiveApnoePerPressure, CommonStatisticType.ObstructiveApnoe)
		End Function

		Public Function getCentralApnoePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, CentralApnoePerPressure, CommonStatisticType.CentralApnoe)
		End Function

		Public Function getHyperventilationPerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, HyperventilationPerPressure, CommonStatisticType.Hyperventilation)
		End Function

		Public Function getAdjustmentPhasePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, AdjustmentphasePerPressure, CommonStatisticType.AdjustmentPhase)
		End Function

		Public Function getLeakagePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, LeakagePerPressure, CommonStatisticType.Leakage)
		End Function

		Public Function getCommonArtefactPerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, CommonArtefactPerPressure, CommonStatisticType.CommonArtefact)
		End Function

		Public Function getMouthExpirationPerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, MouthExpirationPerPressure, CommonStatisticType.MouthExpiration)
		End Function

		Public Function getCPAPBasePressurePerPressureValueList(ByVal aAmountType As AmountType) As IList
			Return getEventPerPressureValueList(aAmountType, CPAPBasePressurePerPressure, CommonStatisticType.CPAPBasePressure)
		End Function


		''' <summary>
		''' Turns a pressure table into ValuePairs of pressure step and amount, sorted with
		''' ValuePairComparer.instance. For snoring the amount is event minutes; for every other
		''' type it is the number of events, either in total or divided by the usage hours of the
		''' collected days. Any other AmountType returns an empty list.
		''' </summary>
		Private Function getEventPerPressureValueList(ByVal aAmountType As AmountType, ByVal aEventTable As Hashtable, ByVal aType As CommonStatisticType) As IList
			Dim valueList As New ArrayList
			Try
				Select Case aType
					Case CommonStatisticType.Snore
						If aAmountType = aAmountType.AllMinutes Then
							Dim snoreListEnum As IEnumerator = aEventTable.Keys.GetEnumerator
							While snoreListEnum.MoveNext
								Dim i As Single = CSng(snoreListEnum.Current)
								Dim durationCounter As StatisticsDuration = CType(aEventTable.Item(i), StatisticsDuration)
								valueList.Add(New ValuePair(i, durationCounter.Duration.TotalMinutes))
							End While
						ElseIf aAmountType = aAmountType.MinutesPerHour Then
							' Read once, because the property sums every therapy span each time it
							' is accessed.
							Dim timeUsage As TimeSpan = UsingTimeOfAllSlectedDays
							' If the collected days hold no therapy time, the list stays empty
							' instead of dividing by zero.
							If timeUsage.TotalHours > 0 Then ' something to divide
								Dim snoreListEnum As IEnumerator = aEventTable.Keys.GetEnumerator
								While snoreListEnum.MoveNext
									Dim i As Single = CSng(snoreListEnum.Current)
									Dim durationCounter As StatisticsDuration = CType(aEventTable.Item(i), StatisticsDuration)
									valueList.Add(New ValuePair(i, durationCounter.Duration.TotalMinutes / timeUsage.TotalHours))
								End While
							End If
						End If
						valueList.Sort(ValuePairComparer.instance)
					' For these types the AllMinutes and MinutesPerHour options give counts and
					' counts per hour, not minutes.
					Case Else
						If aAmountType = aAmountType.AllMinutes Then
							Dim listEnum As IEnumerator = aEventTable.Keys.GetEnumerator
							While listEnum.MoveNext
								Dim i As Single = CSng(listEnum.Current)
								Dim counter As StatisticsDuration = CType(aEventTable.Item(i), StatisticsDuration)
								valueList.Add(New ValuePair(i, counter.TherapyEvents.Length))
							End While
						ElseIf aAmountType = aAmountType.MinutesPerHour Then
							Dim timeUsage As TimeSpan = UsingTimeOfAllSlectedDays
							If timeUsage.TotalHours > 0 Then ' something to divide
								Dim listEnum As IEnumerator = aEventTable.Keys.GetEnumerator
								While listEnum.MoveNext
									Dim i As Single = CSng(listEnum.Current)
									Dim counter As StatisticsDuration = CType(aEventTable.Item(i), StatisticsDuration)
									' For example, 6 events at 9.0 over 3 usage hours give the
									' pair 9.0, 2.0.
									valueList.Add(New ValuePair(i, counter.TherapyEvents.Length / timeUsage.TotalHours))
								End While
							End If
						End If
						valueList.Sort(ValuePairComparer.instance)
				End Select
			Catch ex As Exception
				log.Error("error, while getting a event per pressure value list)", ex)
			End Try

			Return valueList
		End Function

		''' <summary>
		''' Gives the share of total pressure time spent at each pressure step. For example, 2 h at
		''' 8.0 and 6 h at 8.5 give 25 and 75 percent. When the total is zero every share is 0.
		''' </summary>
		Public Function getPressureDistributionValueList() As IList
			Dim valueList As New ArrayList
			Try
				Dim overallTime As TimeSpan
				' The first pass only builds the total, because each percentage needs it.
				Dim hashEnum As IEnumerator = TimesPerPressure.Keys.GetEnumerator
				Dim pressure As Single
				While hashEnum.MoveNext
					pressure = CSng(hashEnum.Current)
					Dim t As TimeSpan
					t = CType(TimesPerPressure.Item(pressure), TimeSpan)
					overallTime += t
				End While

				Dim pressureTime As TimeSpan
				hashEnum = TimesPerPressure.Keys.GetEnumerator
				While hashEnum.MoveNext
					pressure = CSng(hashEnum.Current)
					Dim t As TimeSpan
					t = CType(TimesPerPressure.Item(pressure), TimeSpan)
					pressureTime = t
					valueList.Add(New ValuePair(pressure, getPercent(overallTime.TotalSeconds, pressureTime.TotalSeconds)))
				End While
				valueList.Sort(ValuePairComparer.instance)
			Catch ex As Exception
				log.Error("error, while getting pressure distribution value", ex)
			End Try
			Return valueList
		End Function

		''' <summary>
		''' Merges the event counts of several pressure tables per pressure step and returns each
		''' step's share of all counted events. The device model, the SD data source and the IFlex
		''' parameter decide which event types are merged.
		''' </summary>
		Public Function getEventsPerPressureValueList() As IList
			Dim valueList As New ArrayList
			Try
				Dim statEvents As StatisticsDuration
				Dim allDurationCounter As Hashtable()
				' The IFlex part of the test uses ParaNames.IFlex. The two other conditions must
				' also hold for this branch to apply.
				If (
						DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.TREND2FLEX.ID _
				Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VECTORETIFLEX.ID _
				Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VECTORETFLEX.ID _
				Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VIVA4FLEX.ID _
				Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.CARATETIFLEX.ID _
				Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOIVORYFLEX.ID _
					) _
					  And (DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device) And ParaNames.IFlex <> -1 Then
					' This device set counts plain apnoea and hypopnoea only.
					allDurationCounter = New Hashtable() {ApnoePerPressure, HypopnoePerPressure}
				Else
					' All other cases merge resistance, hypopnoea, and mixed, obstructive and
					' central apnoea.
					allDurationCounter = New Hashtable() {ResistancePerPressure, HypopnoePerPressure, MixedApnoePerPressure, ObstructiveApnoePerPressure, CentralApnoePerPressure}
				End If
				Dim eventTypeCounter As New Hashtable
				Dim overallEvents As Integer = 0
				For Each durationCounterHash As Hashtable In allDurationCounter
					Dim pressureListEnum As IEnumerator = durationCounterHash.Keys.GetEnumerator
					While pressureListEnum.MoveNext
						Dim pressure As Single = CSng(pressureListEnum.Current)
						statEvents = CType(durationCounterHash.Item(pressure), StatisticsDuration)
						overallEvents += statEvents.TherapyEvents.Length
						' Counts of different event types add up under the same pressure key.
						updateCounterHash(eventTypeCounter, pressure, statEvents.TherapyEvents.Length)
					End While
				Next

				Dim eventEnum As IEnumerator = eventTypeCounter.Keys.GetEnumerator
				While eventEnum.MoveNext
					Dim pressure As Single = CSng(eventEnum.Current)
					' For example, 3 hypopnoeas and 1 central apnoea at 9.0 out of 10 events
					' overall give the pair 9.0, 40.
					valueList.Add(New ValuePair(pressure, getPercent(overallEvents, CType(eventTypeCounter.Item(pressure), Double))))
				End While
				valueList.Sort(ValuePairComparer.instance)
			Catch ex As Exception
				log.Error("error, while getting events per pressure value list)", ex)
			End Try

			Return valueList
		End Function

		''' <summary>
		''' The keys are clock hours 0 to 23. An
		''' event that crosses an hour boundary is counted in both hours.
		''' </summary>
		Public Function getEventsPerTimeValueList() As IList
			Dim valueList As New ArrayList
			Try
				Dim statEvents As StatisticsDuration
				' Uses the same five event types as the non-IFlex branch of
				' getEventsPerPressureValueList.
				Dim allDurationCounter As Hashtable() = {ResistancePerHour, HypopnoePerHour, MixedApnoePerHour, ObstructiveApnoePerHour, CentralApnoePerHour}
				Dim eventTypeCounter As New Hashtable
				Dim overallEvents As Integer = 0
				For Each durationCounterHash As Hashtable In allDurationCounter
					Dim hourListEnum As IEnumerator = durationCounterHash.Keys.GetEnumerator
					While hourListEnum.MoveNext
						Dim hour As Single = CSng(hourListEnum.Current)
						statEvents = CType(durationCounterHash.Item(hour), StatisticsDuration)
						overallEvents += statEvents.TherapyEvents.Length
						' An event split across two hours is listed in both hours, so
						' overallEvents can exceed the number of distinct events and each hour's
						' share is measured against that larger total.
						updateCounterHash(eventTypeCounter, hour, statEvents.TherapyEvents.Length)
					End While
				Next

				Dim eventEnum As IEnumerator = eventTypeCounter.Keys.GetEnumerator
				While eventEnum.MoveNext
					Dim hour As Single = CSng(eventEnum.Current)
					valueList.Add(New ValuePair(hour, getPercent(overallEvents, CType(eventTypeCounter.Item(hour), Double))))
				End While
				valueList.Sort(ValuePairComparer.instance)
			Catch ex As Exception
				log.Error("error, while getting events per time value", ex)
			End Try
			Return valueList
		End Function

		''' <summary>
		''' Returns partValue as a percentage of hundredValue, or 0 when the total is zero or
		''' negative.
		''' </summary>
		Private Function getPercent(ByVal hundredValue As Double, ByVal partValue As Double) As Double
			If hundredValue > 0 Then
				Return (100 * partValue) / hundredValue
			Else
				Return 0
			End If
		End Function

		''' <summary>
		''' Returns a fresh array copy of the collected days, or Nothing when none are collected, so
		''' callers must test for Nothing.
		''' </summary>
		Public ReadOnly Property TherapyDaysOfStatistic() As TherapyDay()
			Get
				If m_therapyDaysOfStatistic.Count > 0 Then
					Dim daySet(m_therapyDaysOfStatistic.Count - 1) As TherapyDay
					m_therapyDaysOfStatistic.CopyTo(daySet, 0)
					Return daySet
				End If
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' The number of days in the statistic as a percentage of all therapy days in the device
		''' log. For example, 5 of 20 gives 25. Returns 0 when no day is collected.
		''' </summary>
		Public ReadOnly Property PercentageToAllTherapyDays() As Single
			Get
				If TherapyDaysOfStatistic IsNot Nothing Then
					Return getPercent(m_devicelog.THStherapyDaysList.Count, TherapyDaysOfStatistic.Length)
				End If
				Return 0
			End Get
		End Property

		''' <summary>
		''' Sum of the start-to-end spans of every therapy in the collected days. It is recomputed
		''' on every read and is the divisor for most averages below.
		''' </summary>
		Public ReadOnly Property UsingTimeOfAllSlectedDays() As TimeSpan
			Get
				Dim totalUsageTime As New TimeSpan
				Dim usageTime As TimeSpan
				If Not (TherapyDaysOfStatistic Is Nothing) Then
					For Each day As TherapyDay In TherapyDaysOfStatistic
						For Each Therapy As Therapy In day.Therapies
							usageTime = Therapy.EndTime.Subtract(Therapy.StartTime)
							totalUsageTime += usageTime
						Next
					Next
				End If
				Return totalUsageTime
			End Get
		End Property

		''' <summary>
		''' Covers every therapy day and every compliance day in the log, whether selected or not.
		''' </summary>
		Public ReadOnly Property TherapyUsage() As TimeSpan
			Get
				Dim totalTime As New TimeSpan
				For Each day As TherapyDay In m_devicelog.THStherapyDaysList
					For Each Therapy As Therapy In day.Therapies
						totalTime = totalTime.Add(Therapy.EndTime.Subtract(Therapy.StartTime))
					Next
				Next
				For Each complianceday As ComplianceDay In m_devicelog.ComplianceDaysList
					For Each compliance As Compliance In complianceday.Therapies
						totalTime = totalTime.Add(compliance.EndTime.Subtract(compliance.StartTime))
					Next
				Next
				Return totalTime
			End Get
		End Property

		''' <summary>
		''' Total usage divided evenly over therapy and compliance days, using integer division on
		''' ticks. For example, 21 hours over 3 days gives 7 hours. Returns zero when there are no
		''' days.
		''' </summary>
		Public ReadOnly Property TherapyUsagePerDay() As TimeSpan
			Get
				Dim totalCount As Integer = m_devicelog.THStherapyDaysList.Count + m_devicelog.ComplianceDaysList.Count
				Dim avTime As TimeSpan
				If totalCount > 0 Then
					avTime = New TimeSpan(TherapyUsage.Ticks \ totalCount)
				End If
				Return avTime
			End Get
		End Property

		''' <summary>
		''' Reads the selected days of MergedTherapyDaysList, which is not the list used by
		''' UsingTimeOfAllSlectedDays, so the two totals can differ.
		''' </summary>
		Public ReadOnly Property UsedTherapyTime() As TimeSpan
			Get
				Dim totalTime As New TimeSpan
				For Each day As TherapyDay In m_devicelog.MergedTherapyDaysList
					If day.Selected Then
						For Each Therapy As Therapy In day.Therapies
							totalTime = totalTime.Add(Therapy.EndTime.Subtract(Therapy.StartTime))
						Next
					End If
				Next
				Return totalTime
			End Get
		End Property

		''' <summary>
		''' Average is the time-weighted mean pressure in mbar: summed mbar·s divided by the total
		''' therapy seconds of the collected days. It is left unchanged when there is no usage time.
		''' </summary>
		Public ReadOnly Property PressureStatistik() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_pressureStatistic.Average = m_pressureStatistic.Count / UsingTimeOfAllSlectedDays.TotalSeconds
				End If
				Return m_pressureStatistic
			End Get
		End Property

		''' <summary>
		''' Average is based on the time of non-zero samples only. Without such samples, minimum and
		''' maximum are forced to 0 so the starting values of 1000 and -1000 are never shown.
		''' </summary>
		Public ReadOnly Property OxigeneStatistic() As CommonStatistics
			Get
				If m_OxigeneStatistic.UsageTime.TotalSeconds > 0 Then
					m_OxigeneStatistic.Average = m_OxigeneStatistic.Count / m_OxigeneStatistic.UsageTime.TotalSeconds
				Else
					m_OxigeneStatistic.Minimum = 0
					m_OxigeneStatistic.Maximum = 0
				End If
				Return m_OxigeneStatistic
			End Get
		End Property

		''' <summary>
		''' Works like OxigeneStatistic, with its own weighted sum and its own valid-sample time.
		''' </summary>
		Public ReadOnly Property PulseStatistic() As CommonStatistics
			Get
				If m_PulseStatistic.UsageTime.TotalSeconds > 0 Then
					m_PulseStatistic.Average = m_PulseStatistic.Count / m_PulseStatistic.UsageTime.TotalSeconds
				Else
					m_PulseStatistic.Minimum = 0
					m_PulseStatistic.Maximum = 0
				End If
				Return m_PulseStatistic
			End Get
		End Property

		''' <summary>
		''' Events per hour over all collected days. For example, 42 apnoeas over 420 minutes give
		''' 42 * 60 / 420 = 6.0. The central, obstructive, mixed and hypopnoea properties below use
		''' the same formula.
		''' </summary>
		Public ReadOnly Property ApnoeStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_ApnoeStatistic.Average = (m_ApnoeStatistic.Count * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_ApnoeStatistic
			End Get
		End Property

		Public ReadOnly Property CentralApnoeStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_centralApnoeStatistic.Average = (m_centralApnoeStatistic.Count * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_centralApnoeStatistic
			End Get
		End Property

		Public ReadOnly Property ObstructiveApnoeStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_obstructiveApnoeStatistic.Average = (m_obstructiveApnoeStatistic.Count * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_obstructiveApnoeStatistic
			End Get
		End Property

		Public ReadOnly Property MixedApnoeStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_mixedApnoeStatistic.Average = (m_mixedApnoeStatistic.Count * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_mixedApnoeStatistic
			End Get
		End Property

		Public ReadOnly Property HypopnoeStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_hypopnoeStatistic.Average = (m_hypopnoeStatistic.Count * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_hypopnoeStatistic
			End Get
		End Property

		Public ReadOnly Property ObstructiveHypopnoeStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_obstructiveHypopnoeStatistic.Average = (m_obstructiveHypopnoeStatistic.Count * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_obstructiveHypopnoeStatistic
			End Get
		End Property

		''' <summary>
		''' Resistance and snoring use count divided by hours, which gives the same per-hour rate as
		''' the minute-based formula above.
		''' </summary>
		Public ReadOnly Property BreathResistanceStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_breathResistanceStatistic.Average = m_breathResistanceStatistic.Count / UsingTimeOfAllSlectedDays.TotalHours
				End If
				Return m_breathResistanceStatistic
			End Get
		End Property

		Public ReadOnly Property SnoreStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_snoreStatistic.Average = m_snoreStatistic.Count / UsingTimeOfAllSlectedDays.TotalHours
				End If
				Return m_snoreStatistic
			End Get
		End Property

		''' <summary>
		''' Plain apnoea plus hypopnoea, matching the day formula of the first device set in
		''' prepareCommonStatisticsOf. All three AHI properties write to the same object, so reading
		''' one changes the Average seen through the others.
		''' </summary>
		Public ReadOnly Property CPAPApnoeHypopnoeIndexStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_ahiStatistic.Average = ((m_ApnoeStatistic.Count + m_hypopnoeStatistic.Count) * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_ahiStatistic
			End Get
		End Property

		''' <summary>
		''' Central, obstructive and mixed apnoea plus hypopnoea, matching the default case of the
		''' day formula.
		''' </summary>
		Public ReadOnly Property ApnoeHypopnoeIndexStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_ahiStatistic.Average = ((m_centralApnoeStatistic.Count + m_obstructiveApnoeStatistic.Count + m_mixedApnoeStatistic.Count + m_hypopnoeStatistic.Count) * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_ahiStatistic
			End Get
		End Property

		''' <summary>
		''' Central, obstructive and mixed apnoea plus obstructive hypopnoea, matching the second
		''' device set of the day formula.
		''' </summary>
		Public ReadOnly Property Apnoe_ObstructiveHypopnoeIndexStatistic() As CommonStatistics
			Get
				If UsingTimeOfAllSlectedDays.TotalHours > 0 Then
					m_ahiStatistic.Average = ((m_centralApnoeStatistic.Count + m_obstructiveApnoeStatistic.Count + m_mixedApnoeStatistic.Count + m_obstructiveHypopnoeStatistic.Count) * 60) / UsingTimeOfAllSlectedDays.TotalMinutes
				End If
				Return m_ahiStatistic
			End Get
		End Property

		''' <summary>
		''' Returns the live table, not a copy. Its TimeSpan values change with every preparation
		''' and are emptied by clearStatistic.
		''' </summary>
		Public ReadOnly Property TimesPerPressure() As Hashtable
			Get
				Return m_statisticPressureTime
			End Get
		End Property

		''' <summary>
		''' The pressure event tables are also returned live. Each value is a StatisticsDuration
		''' keyed by pressure step.
		''' </summary>
		Public ReadOnly Property SnoresPerPressure() As Hashtable
			Get
				Return m_statisticPressureSnore
			End Get
		End Property

		Public ReadOnly Property ResistancePerPressure() As Hashtable
			Get
				Return m_statisticPressureResistance
			End Get
		End Property

		Public ReadOnly Property HypopnoePerPressure() As Hashtable
			Get
				Return m_statisticPressureHypopnoe
			End Get
		End Property
		Public ReadOnly Property ObstructiveHypopnoePerPressure() As Hashtable
			Get
				Return m_statisticPressureObstructiveHypopnoe
			End Get
		End Property


		Public ReadOnly Property ApnoePerPressure() As Hashtable
			Get
				Return m_statisticPressureApnoe
			End Get
		End Property

		Public ReadOnly Property CentralApnoePerPressure() As Hashtable
			Get
				Return m_statisticPressureCentralApnoe
			End Get
		End Property

		Public ReadOnly Property ObstructiveApnoePerPressure() As Hashtable
			Get
				Return m_statisticPressureObstructiveApnoe
			End Get
		End Property

		Public ReadOnly Property MixedApnoePerPressure() As Hashtable
			Get
				Return m_statisticPressureMixedApnoe
			End Get
		End Property

		Public ReadOnly Property HyperventilationPerPressure() As Hashtable
			Get
				Return m_statisticPressureHyperventilation
			End Get
		End Property

		Public ReadOnly Property AdjustmentphasePerPressure() As Hashtable
			Get
				Return m_statisticPressureAdjustmentphase
			End Get
		End Property

		Public ReadOnly Property LeakagePerPressure() As Hashtable
			Get
				Return m_statisticPressureLeakage
			End Get
		End Property

		Public ReadOnly Property CommonArtefactPerPressure() As Hashtable
			Get
				Return m_statisticPressureCommonArtefact
			End Get
		End Property

		Public ReadOnly Property MouthExpirationPerPressure() As Hashtable
			Get
				Return m_statisticPressureMouthExpiration
			End Get
		End Property

		Public ReadOnly Property CPAPBasePressurePerPressure() As Hashtable
			Get
				Return m_statisticPressureCPAPBasePressure
			End Get
		End Property

		''' <summary>
		''' The hour tables are returned live as well, keyed by clock hour 0 to 23 as a Single.
		''' </summary>
		Public ReadOnly Property SnoresPerHour() As Hashtable
			Get
				Return m_statisticTimeSnore
			End Get
		End Property

		Public ReadOnly Property ResistancePerHour() As Hashtable
			Get
				Return m_statisticTimeResistance
			End Get
		End Property

		Public ReadOnly Property HypopnoePerHour() As Hashtable
			Get
				Return m_statisticTimeHypopnoe
			End Get
		End Property
		Public ReadOnly Property ObstructiveHypopnoePerHour() As Hashtable
			Get
				Return m_statisticTimeObstructiveHypopnoe
			End Get
		End Property

		Public ReadOnly Property CentralApnoePerHour() As Hashtable
			Get
				Return m_statisticTimeCentralApnoe
			End Get
		End Property

		Public ReadOnly Property ObstructiveApnoePerHour() As Hashtable
			Get
				Return m_statisticTimeObstructiveApnoe
			End Get
		End Property

		''' <summary>
		''' Filled by the hourly pass from MixedApnoeList, and read by getEventsPerTimeValueList.
		''' </summary>
		Public ReadOnly Property MixedApnoePerHour() As Hashtable
			Get
				Return m_statisticTimeMixedApnoe
			End Get
		End Property
	End Class
End Namespace
