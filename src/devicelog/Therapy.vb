' Turns a breathing device's raw log events into timed therapy entries and classifies the apnoe
' events among them. addRawEvent collects raw events, and interpretEvents walks them in order.
' Algorithm state words open an entry when a flag bit rises and close it when the bit falls.
' Delayed events open apnoe and hypopnoe entries that later delayed ends close, state words give
' alignment entries, and data samples become step series; the last open entry of each list then
' gets the therapy's EndTime. interpretApnoen and correctHypopnoen work on the lists
' interpretEvents filled, and interpretApnoen sorts each apnoe into central, obstructive or mixed
' by its overlap with resistance entries. Most event getters return a fresh copy filtered by
' duration through DeviceLogs.EventFilterMode, while value series are returned as live lists.
Namespace devicelog
    '
    ' therapy EventLine output and interpretion of basic events into higher events.
    '
    Public Class Therapy
        Inherits Compliance

        ''' <summary>
        ''' Logger named after the declaring type through reflection. Each getter and interpretation
        ''' step below catches its own exceptions and reports them only here, so failures do not
        ''' reach the caller.
        ''' </summary>
        Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        ''' <summary>
        ''' Only forwards start and device to the Compliance constructor. Nothing is interpreted
        ''' until interpretEvents runs over the raw events gathered by addRawEvent.
        ''' </summary>
        Public Sub New(ByVal start As DateTime, ByVal device As devicedef.BreathDevice)
            MyBase.New(start, device)
        End Sub
        '
        ' add new therapy events
        '
        Public Sub addRawEvent(ByVal rawEvent As IEvent)
            ' TypeOf on Nothing yields False, so a null argument is dropped. Events are kept in
            ' call order, and interpretEvents relies on that order to pair each start with its
            ' end.
            If TypeOf rawEvent Is IEvent Then
                m_rawEvents.Add(rawEvent)
            End If
        End Sub
        '
        ' return list of therapy events
        '
        Public ReadOnly Property RawEvents() As IList
            Get
                ' Returns the live list, not a copy: a caller adding or removing items changes
                ' what interpretEvents will walk. EraseRawEvents empties it.
                Return m_rawEvents
            End Get

        End Property

        ''' <summary>
        ''' Raw events in the order addRawEvent received them. interpretEvents only reads them, and
        ''' EraseRawEvents clears them without touching the lists derived from them.
        ''' </summary>
        Private m_rawEvents As IList = New ArrayList
        ''' <summary>
        ''' Every apnoe opened by interpretEvents, created with kind APNOE_EVALUATING.
        ''' interpretApnoen removes negative-span entries from it, then sets each remaining entry's
        ''' Kind and adds it to the central, obstructive or mixed list. ApneaList reads from here,
        ''' so it shows apnoe entries whatever their class.
        ''' </summary>
        Private m_rawApnoeList As IList = New ArrayList

#Region "Getter LogData"
        ''' <summary>
        ''' Like the other filtered getters below, builds a new list on each read. It keeps entries
        ''' whose UnSplittedTimeRange reaches the threshold of the current
        ''' DeviceLogs.EventFilterMode, and keeps all entries in any other mode. Changing the
        ''' returned list leaves m_resistanceList untouched. If an element cannot be cast to
        ''' TherapyEventEntry, the loop stops, the error is logged at debug level and the entries
        ''' gathered so far are returned.
        ''' </summary>
        Public Overrides ReadOnly Property ResistanceList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_resistanceList
                        ' The thresholds are compared with the seconds of UnSplittedTimeRange; the
                        ' entry's StartTime and EndTime are not consulted here.
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            ' The comparison is >=, so an entry whose duration equals the
                            ' threshold exactly is kept; only strictly shorter ones are left out.
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            ' Any filter mode other than FiveSeconds and TenSeconds passes every
                            ' entry through.
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy resistance list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter as ResistanceList, applied to the entries interpretEvents opens on
        ''' bit 512 of an algorithm state.
        ''' </summary>
        Public Overrides ReadOnly Property CommonArtefactList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_commonArtefactList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy common artefact list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over m_spontaneousBreathingList. interpretEvents adds no entries to
        ''' this list and only closes its last entry if that entry is still open.
        ''' </summary>
        Public Overrides ReadOnly Property SpontaneousBreathingList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_spontaneousBreathingList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy spontaneous breathing list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over the ventilation entries, which interpretEvents opens on bit
        ''' 256 and closes when that bit clears.
        ''' </summary>
        Public Overrides ReadOnly Property VentilationList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_ventilationList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy artificial respiration  list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over the leckage entries, opened on bit 32 of an algorithm state.
        ''' </summary>
        Public Overrides ReadOnly Property LeckageList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_leckageList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy leckage list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over the snoring entries, opened on bit 64 of an algorithm state.
        ''' </summary>
        Public Overrides ReadOnly Property SnoringList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_snoringList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy snoring list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over the hyperventilation entries, opened on bit 16384.
        ''' </summary>
        Public Overrides ReadOnly Property HyperventilationList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_hyperventilationList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy hyperventilation list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over the mouth expiration entries, opened on bit 32768.
        ''' </summary>
        Public Overrides ReadOnly Property MouthExpirationList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_mouthExpirationList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy hyperventilation list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Filled only by classifyApnoeToResistance, so it is empty until interpretApnoen has run;
        ''' the duration filter is the same as above.
        ''' </summary>
        Public Overrides ReadOnly Property CentralApnoeList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_centralApnoeList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy central apnoe list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Filled only by classifyApnoeToResistance, with apnoe entries that resistance covers
        ''' fully or nearly fully; the duration filter is the same as above.
        ''' </summary>
        Public Overrides ReadOnly Property ObstructiveApnoeList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_obstructiveApnoeList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy obstructive apnoe list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property
        ''' <summary>
        ''' Filled only by classifyApnoeToResistance, with apnoe entries that resistance covers only
        ''' in part; the duration filter is the same as above.
        ''' </summary>
        Public Overrides ReadOnly Property MixedApnoeList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_mixedApnoeList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy mixed apnoe list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Hypopnoe entries come from delayed-start algorithm events, not from state bits.
        ''' correctHypopnoen removes negative spans from the underlying list, not from this copy.
        ''' </summary>
        Public Overrides ReadOnly Property HypopnoeList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_hypopnoeList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy hypopnoe list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over the obstructive hypopnoe entries, opened on bit 2048.
        ''' </summary>
        Public Overrides ReadOnly Property ObstructiveHypopnoeList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_obstructiveHypopnoeList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get obstructive hypopnoe list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Reads m_rawApnoeList, so it lists every apnoe left after interpretApnoen's cleanup,
        ''' whatever class it was given.
        ''' </summary>
        Public Overrides ReadOnly Property ApneaList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_rawApnoeList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy apnea list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Live list without duration filtering. Its values were already scaled by SystemFlowFactor
        ''' when interpretEvents stored them.
        ''' </summary>
        Public Overrides ReadOnly Property MiddleSystemFlowList() As IList
            Get
                Return m_middleSystemFlowList
            End Get
        End Property

        ''' <summary>
        ''' Live list of breath flow samples, each holding until the next sample of the same kind.
        ''' </summary>
        Public Overrides ReadOnly Property BreathFlowList() As IList
            Get
                Return m_breathFlowList
            End Get
        End Property

        ''' <summary>
        ''' Live list of relative breath volume samples, each holding until the next sample of the
        ''' same kind.
        ''' </summary>
        Public Overrides ReadOnly Property RelativeBreathVolumeList() As IList
            Get
                Return m_relativeBreathVolumeList
            End Get
        End Property

        ''' <summary>
        ''' ReplacePressureEventList refills this same list object in place, so a reference obtained
        ''' here also sees the replacement.
        ''' </summary>
        Public Overrides ReadOnly Property PressureList() As IList
            Get
                Return m_pressureList
            End Get
        End Property

        ''' <summary>
        ''' Live list of frequency samples without filtering.
        ''' </summary>
        Public Overrides ReadOnly Property FrequencyList() As IList
            Get
                Return m_FrequencyList
            End Get
        End Property

        ''' <summary>
        ''' Live list of tidal volume samples without filtering.
        ''' </summary>
        Public Overrides ReadOnly Property TidalVolumeList() As IList
            Get
                Return m_TidalVolumeList
            End Get
        End Property

        ''' <summary>
        ''' Holds MODE and EZM_MODE samples in one sequence, typed as a generic list unlike the
        ''' others.
        ''' </summary>
        Public Overrides ReadOnly Property ModeList() As List(Of TherapyDataEntry)
            Get
                Return m_modeList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over alignment entries. These come from bit 64 of StateEventEntry
        ''' states rather than from algorithm events.
        ''' </summary>
        Public Overrides ReadOnly Property AlignmentList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_alignmentList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy alignment list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Returned live and unfiltered, although its entries are events opened on bit 128.
        ''' </summary>
        Public Overrides ReadOnly Property NormValueChangedList() As IList
            Get
                Return m_normValueChangedList
            End Get
        End Property

        ''' <summary>
        ''' Same duration filter over the base pressure running entries, opened on bit 4096.
        ''' </summary>
        Public Overrides ReadOnly Property BasePressureRunningList() As IList
            Get
                Dim retList As ArrayList = New ArrayList
                Try
                    For Each entry As TherapyEventEntry In m_basePressureRunningList
                        Dim span As Double = entry.UnSplittedTimeRange.TotalSeconds
                        If DeviceLogs.EventFilterMode = EnumEventTimeFilter.FiveSeconds Then
                            If span >= DeviceLogs.EVENT_FIVE_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        ElseIf DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds Then
                            If span >= DeviceLogs.EVENT_TEN_SECONDS_FILTER Then
                                retList.Add(entry)
                            End If
                        Else
                            retList.Add(entry)
                        End If
                    Next
                Catch ex As Exception
                    log.DebugFormat("error while get therapy base pressure list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
                End Try
                Return retList
            End Get
        End Property

        ''' <summary>
        ''' Returned live and unfiltered; its entries are events opened on bit 8192.
        ''' </summary>
        Public Overrides ReadOnly Property PressureIncrementList() As IList
            Get
                Return m_pressureIncrementList
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Drops hypopnoe entries whose EndTime lies before StartTime, working on m_hypopnoeList
        ''' itself. An entry that was never closed keeps the DateTime default, which is earlier than
        ''' any real start. Its span is therefore negative and it is removed; interpretEvents fills
        ''' in an end only for the last entry.
        ''' </summary>
        Sub correctHypopnoen()

            Dim lstHypopnoen = Me.m_hypopnoeList
            Dim count As Integer = lstHypopnoen.Count

            ' Cancellation is checked once before the loop; a cancel during the loop does not stop
            ' it.
            If DeviceLogs.Canceled Then
                Return
            End If

            ' Walking from the end means RemoveAt shifts only entries that were already visited,
            ' so none is skipped. Example: with entries 0 to 3 and entry 2 removed, entry 3 was
            ' already checked, and entries 0 and 1 keep their indices.
            For ii As Integer = count - 1 To 0 Step -1
                Dim hypop As TherapyEventEntry = lstHypopnoen(ii)
                Dim span As TimeSpan = hypop.EndTime.Subtract(hypop.StartTime)

                ' A zero-length entry has Ticks = 0 and is kept; only strictly negative spans are
                ' removed.
                If span.Ticks < 0 Then
                    lstHypopnoen.RemoveAt(ii)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Only has work after interpretEvents has filled m_rawApnoeList and m_resistanceList and
        ''' closed their last open entries. Nothing here clears the central, obstructive and mixed
        ''' lists, so a second call would add every apnoe to them again.
        ''' </summary>
        Sub interpretApnoen()

            Dim runningIndex As Integer = 0

            Dim count As Integer = Me.m_rawApnoeList.Count

            If DeviceLogs.Canceled Then
                Return
            End If

            ' Negative spans are removed first, walking backwards as in correctHypopnoen, so the
            ' classification below only sees entries whose EndTime is at or after StartTime.
            For ii As Integer = count - 1 To 0 Step -1
                Dim apnoeEvent As TherapyEventEntry = Me.m_rawApnoeList(ii)
                Dim span As TimeSpan = apnoeEvent.EndTime.Subtract(apnoeEvent.StartTime)

                If span.Ticks < 0 Then
                    Me.m_rawApnoeList.RemoveAt(ii)
                End If
            Next

            ' Each call returns where its scan of m_resistanceList stopped, and the next apnoe
            ' starts there. Resistances before that index are not looked at again for later apnoe
            ' entries.
            For Each apnoe As TherapyEventEntry In Me.m_rawApnoeList
                runningIndex = classifyApnoeToResistance(runningIndex, apnoe)
            Next

        End Sub

        ''' <summary>
        ''' Sums how many seconds of the apnoe the resistance entries cover, starting at startIndex,
        ''' then sets the apnoe's Kind and adds it to one class list. No coverage gives central and
        ''' full coverage gives obstructive. Partial coverage gives obstructive or mixed, depending
        ''' on whether the uncovered time is under 5 seconds. Returns the index where the next
        ''' apnoe's scan should start, or -1 if cancelled. An exception is logged, and the index
        ''' reached so far is returned, possibly with the apnoe left unclassified.
        ''' </summary>
        Private Function classifyApnoeToResistance(ByVal startIndex As Integer, ByVal apnoe As ITherapyEvent) As Integer
            Dim resistanceSpan As Double = 0
            Dim runningIndex As Integer = -1
            Dim ii As Integer
            Try
                Dim apnoeRange As New ObdeRa.common.TimeRange(apnoe.StartTime, apnoe.EndTime)
                ' Apnoe length in seconds; for example, an apnoe from 10:00:00 to 10:00:20 gives
                ' 20.
                Dim apnoeSpan As Double = apnoeRange.Span.TotalSeconds
                If DeviceLogs.Canceled Then
                    Return runningIndex
                End If
                Dim overlapResistances As ArrayList = New ArrayList

                For ii = startIndex To m_resistanceList.Count - 1
                    Dim therapyEvent As TherapyEventEntry = m_resistanceList(ii)
                    Dim therapyRange As New ObdeRa.common.TimeRange(therapyEvent.StartTime, therapyEvent.EndTime)
                    Dim intersected As ObdeRa.common.TimeRange = apnoeRange.intersectedRange(therapyRange)

                    ' Only an overlap with a positive span counts toward coverage.
                    If (intersected.Span.TotalSeconds > 0) Then
                        If Not therapyRange.isEnclosing(apnoeRange) Then
                            ' Each overlap is added separately, so seconds where two resistances
                            ' overlap each other count twice toward resistanceSpan.
                            resistanceSpan += intersected.Span.TotalSeconds
                            overlapResistances.Add(therapyEvent)
                        Else
                            ' An enclosing resistance settles the case at once. Coverage is set to
                            ' the whole apnoe length, so the apnoe is classed obstructive below.
                            ' The next apnoe's scan starts at this same resistance, which may
                            ' enclose it too.
                            resistanceSpan = apnoeSpan
                            runningIndex = ii
                            Exit For
                        End If
                    Else
                        ' For a resistance without overlap for which TimeRange's <= holds, the
                        ' scan stops here. The next apnoe starts at the first resistance that
                        ' overlapped this apnoe, as it may reach into the next one, or else at
                        ' this resistance. With start-ordered resistances, later entries lie
                        ' even further away.
                        If apnoeRange <= therapyRange Then
                            If overlapResistances.Count > 0 Then
                                runningIndex = m_resistanceList.IndexOf(overlapResistances(0))
                            Else
                                runningIndex = ii
                            End If
                            Exit For
                        End If
                    End If
                Next
                ' Example: a 20 s apnoe with no overlapping resistance keeps resistanceSpan 0 and
                ' is central.
                If resistanceSpan = 0 Then
                    apnoe.Kind = EventType.CENTRAL_APNOE
                    m_centralApnoeList.Add(apnoe)
                ElseIf apnoeSpan <= resistanceSpan Then
                    apnoe.Kind = EventType.OBSTRUCTIVE_APNOE
                    m_obstructiveApnoeList.Add(apnoe)
                ElseIf overlapResistances.Count = 1 Then
                    Dim resistance As TherapyEventEntry = overlapResistances.Item(0)
                    ' The resistance began at or before the apnoe, so only the uncovered tail
                    ' matters. Example: for an apnoe from 0 to 20 s, a resistance from -5 to 17 s
                    ' leaves 3 s and gives obstructive; a resistance from -5 to 12 s leaves 8 s
                    ' and gives mixed.
                    If resistance.StartTime <= apnoe.StartTime Then
                        Dim deltaInEnd As Double = apnoe.EndTime.Subtract(resistance.EndTime).TotalSeconds
                        If deltaInEnd < 5 Then
                            apnoe.Kind = EventType.OBSTRUCTIVE_APNOE
                            m_obstructiveApnoeList.Add(apnoe)
                        Else
                            apnoe.Kind = EventType.MIXED_APNOE
                            m_mixedApnoeList.Add(apnoe)
                        End If
                    ElseIf apnoe.StartTime < resistance.StartTime And resistance.EndTime < apnoe.EndTime Then
                        Dim deltaInBegin As Double = resistance.StartTime.Subtract(apnoe.StartTime).TotalSeconds
                        Dim deltaInEnd As Double = apnoe.EndTime.Subtract(resistance.EndTime).TotalSeconds
                        If (deltaInBegin < 5 And deltaInEnd < 5) Then
                            apnoe.Kind = EventType.OBSTRUCTIVE_APNOE
                            m_obstructiveApnoeList.Add(apnoe)
                        Else
                            apnoe.Kind = EventType.MIXED_APNOE
                            m_mixedApnoeList.Add(apnoe)
                        End If
                    ElseIf apnoe.StartTime < resistance.StartTime And resistance.StartTime < apnoe.EndTime Then
                        Dim deltaInBegin As Double = resistance.StartTime.Subtract(apnoe.StartTime).TotalSeconds
                        If deltaInBegin < 5 Then
                            apnoe.Kind = EventType.OBSTRUCTIVE_APNOE
                            m_obstructiveApnoeList.Add(apnoe)
                        Else
                            apnoe.Kind = EventType.MIXED_APNOE
                            m_mixedApnoeList.Add(apnoe)
                        End If
                    End If
                Else
                    ' More than one partial overlap: only the total uncovered time is compared.
                    ' Example: overlaps of 6 s and 7 s in a 20 s apnoe leave 7 s and give mixed;
                    ' overlaps of 8 s and 8 s leave 4 s and give obstructive.
                    If apnoeSpan - resistanceSpan < 5 Then
                        apnoe.Kind = EventType.OBSTRUCTIVE_APNOE
                        m_obstructiveApnoeList.Add(apnoe)
                    Else
                        apnoe.Kind = EventType.MIXED_APNOE
                        m_mixedApnoeList.Add(apnoe)
                    End If
                End If
                ' No stop condition was met, so the loop ran out and left ii one past the last
                ' index it visited; the next scan then restarts at the last resistance. Example: 5
                ' resistances scanned from index 2 leave ii = 5 and return 4. With no resistances
                ' and startIndex 0, ii stays 0 and 0 is returned.
                If runningIndex = -1 Then
                    If ii > 0 Then
                        runningIndex = ii - 1
                    Else
                        runningIndex = 0
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error while classify apnoen, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            End Try
            Return runningIndex
        End Function

        '
        ' set alarms for discontinue persisting events like alignment
        ' ensure, there are not started alarms.
        '
        Public Sub interpretEvents()
            ' Walks RawEvents once, in order. Algorithm events open and close apnoe, hypopnoe and
            ' flag-bit entries, state events open and close alignment entries, and data events
            ' become value series in which each sample ends when the next of its kind arrives.
            ' Entries are only appended, so running it again over the same raw events adds
            ' duplicates.
            Dim addedIndex As Integer = -1

            ' Each index holds the position of the latest sample in its data list, or -1 before
            ' the first one, so the next sample can close it. ArrayList.Add returns that position.
            ' Mode samples use the list's last element instead of an index.
            Dim pressureIndex As Integer = -1
            Dim msfIndex As Integer = -1
            Dim oxygenIndex As Integer = -1
            Dim pulsIndex As Integer = -1
            Dim frequencyIndex As Integer = -1
            Dim tidalVolumeIndex As Integer = -1

            Dim ezmBreathFlowCurrentIndex As Integer = -1
            Dim ezmRelativeBreathVolumeIndex As Integer = -1

            ' inTimeEndingList queues delayed apnoe and hypopnoe entries still waiting for an end,
            ' oldest first; inTimeNewList holds flag-bit entries still open. stateAllways and
            ' stateData are the previous algorithm and device state words used to find rising and
            ' falling bits. Both start at 0, so every bit set in the first state word counts as
            ' rising.
            Dim inTimeEndingList As ArrayList = New ArrayList
            Dim inTimeNewList As ArrayList = New ArrayList
            Dim stateAllways As Integer = 0
            Dim stateData As Integer = 0
            Try


                ' get one raw event, interpret there meaning, and copy to event output list

                If DeviceLogs.Canceled Then
                    Return
                End If
                For Each entry As IEvent In RawEvents
                    If TypeOf entry Is AlgorithmusEventEntry Then
                        Dim algorithmusEntry As AlgorithmusEventEntry = CType(entry, AlgorithmusEventEntry)
                        ' A delayed-saved start opens an apnoe or hypopnoe, and a separate
                        ' delayed-end event closes it later. When IsApnoeOn is set, IsHypopnoeOn
                        ' of the same event is not examined.
                        If algorithmusEntry.isDelayedSavedStart Then
                            If (algorithmusEntry.IsApnoeOn) Then
                                ' ArrayList.Add returns the new element's index. addedIndex
                                ' only holds that index for the next line and is reused for every
                                ' list below.
                                addedIndex = m_rawApnoeList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.APNOE_EVALUATING))
                                inTimeEndingList.Add(m_rawApnoeList.Item(addedIndex))
                            ElseIf (algorithmusEntry.IsHypopnoeOn) Then
                                addedIndex = m_hypopnoeList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.HYPOPNOE))
                                inTimeEndingList.Add(m_hypopnoeList.Item(addedIndex))
                            End If
                        ElseIf algorithmusEntry.isDelayedEnd Then
                            ' Each delayed end closes the oldest waiting entry, whatever its kind.
                            ' Example: an apnoe start at t1 and a hypopnoe start at t2, followed
                            ' by ends at t3 and t4, close the apnoe at t3 and the hypopnoe at t4.
                            ' An end with nothing waiting is ignored.
                            If inTimeEndingList.Count > 0 Then
                                CType(inTimeEndingList(0), TherapyEventEntry).EndTime = algorithmusEntry.Time
                                inTimeEndingList.RemoveAt(0)
                            End If
                        End If
                        ' Events marked IsSavingDelayed are left out of edge detection and do not
                        ' change stateAllways, so the next other event is compared with the last
                        ' state that was not delayed.
                        If Not algorithmusEntry.IsSavingDelayed Then

                            ' Bits set now but not in the previous state are rising edges; bits
                            ' set before but not now are falling edges. Example: previous state 80
                            ' (64+16) and current state 48 (32+16) give rising 32, which opens a
                            ' LECKAGE entry, and falling 64, which closes the open SNORE entry.
                            ' Bit 16 stays set, so its RESISTANCE entry runs on.
                            Dim state As Integer = algorithmusEntry.State And Not stateAllways
                            Dim tmpDelState As Integer = stateAllways And Not algorithmusEntry.State

                            ' Each rising bit appends an entry that starts at the event time with
                            ' no end yet, and records it in inTimeNewList until its bit falls.
                            If (state And 64) <> 0 Then
                                addedIndex = m_snoringList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.SNORE))
                                inTimeNewList.Add(m_snoringList.Item(addedIndex))
                            End If
                            If (state And 16) <> 0 Then
                                addedIndex = m_resistanceList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.RESISTANCE))
                                inTimeNewList.Add(m_resistanceList.Item(addedIndex))
                            End If
                            ' Bits 16 and 1024 both open entries of kind RESISTANCE in the same
                            ' list, so if both rise together, two entries start at the same time.
                            If (state And 1024) <> 0 Then
                                addedIndex = m_resistanceList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.RESISTANCE))
                                inTimeNewList.Add(m_resistanceList.Item(addedIndex))
                            End If
                            If (state And 2048) <> 0 Then
                                addedIndex = m_obstructiveHypopnoeList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.OBSTRUCTIVE_HYPOPNOE))
                                inTimeNewList.Add(m_obstructiveHypopnoeList.Item(addedIndex))
                            End If
                            If (state And 512) <> 0 Then
                                addedIndex = m_commonArtefactList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.COMMON_ARTEFACT))
                                inTimeNewList.Add(m_commonArtefactList.Item(addedIndex))
                            End If
                            If (state And 256) <> 0 Then
                                addedIndex = m_ventilationList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.VENTILATION))
                                inTimeNewList.Add(m_ventilationList.Item(addedIndex))
                            End If
                            If (state And 32) <> 0 Then
                                addedIndex = m_leckageList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.LECKAGE))
                                inTimeNewList.Add(m_leckageList.Item(addedIndex))
                            End If
                            If (state And 16384) <> 0 Then
                                addedIndex = m_hyperventilationList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.HYPERVENTILATION))
                                inTimeNewList.Add(m_hyperventilationList.Item(addedIndex))
                            End If
                            If (state And 32768) <> 0 Then
                                addedIndex = m_mouthExpirationList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.MOUTH_EXPIRATION))
                                inTimeNewList.Add(m_mouthExpirationList.Item(addedIndex))
                            End If
                            If (state And 128) <> 0 Then
                                addedIndex = m_normValueChangedList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.NORM_VALUE_CHANGED))
                                inTimeNewList.Add(m_normValueChangedList.Item(addedIndex))
                            End If
                            If (state And 4096) <> 0 Then
                                addedIndex = m_basePressureRunningList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.BASE_PRESSURE_RUNNING))
                                inTimeNewList.Add(m_basePressureRunningList.Item(addedIndex))
                            End If
                            If (state And 8192) <> 0 Then
                                addedIndex = m_pressureIncrementList.Add(New TherapyEventEntry(algorithmusEntry.Time, EventType.PRESSURE_INCREMENT))
                                inTimeNewList.Add(m_pressureIncrementList.Item(addedIndex))
                            End If

                            ' Falling bits close entries by kind through setEndingToInTimeList,
                            ' which takes the oldest open entry of that kind. Because bits 16 and
                            ' 1024 share RESISTANCE, a fall of either bit closes whichever
                            ' RESISTANCE entry was opened first.
                            If (tmpDelState And 64) <> 0 Then
                                setEndingToInTimeList(EventType.SNORE, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 16) <> 0 Then
                                setEndingToInTimeList(EventType.RESISTANCE, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 1024) <> 0 Then
                                setEndingToInTimeList(EventType.RESISTANCE, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 2048) <> 0 Then
                                setEndingToInTimeList(EventType.OBSTRUCTIVE_HYPOPNOE, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 512) <> 0 Then
                                setEndingToInTimeList(EventType.COMMON_ARTEFACT, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 256) <> 0 Then
                                setEndingToInTimeList(EventType.VENTILATION, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 32) <> 0 Then
                                setEndingToInTimeList(EventType.LECKAGE, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 16384) <> 0 Then
                                setEndingToInTimeList(EventType.HYPERVENTILATION, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 32768) <> 0 Then
                                setEndingToInTimeList(EventType.MOUTH_EXPIRATION, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 128) <> 0 Then
                                setEndingToInTimeList(EventType.NORM_VALUE_CHANGED, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 4096) <> 0 Then
                                setEndingToInTimeList(EventType.BASE_PRESSURE_RUNNING, inTimeNewList, algorithmusEntry.Time)
                            End If
                            If (tmpDelState And 8192) <> 0 Then
                                setEndingToInTimeList(EventType.PRESSURE_INCREMENT, inTimeNewList, algorithmusEntry.Time)
                            End If
                            ' Stored only here, after both edge passes, so every bit of this event
                            ' is compared against the same previous state.
                            stateAllways = algorithmusEntry.State
                        End If

                    ElseIf TypeOf entry Is StateEventEntry Then
                        Dim stateEntry As StateEventEntry = CType(entry, StateEventEntry)

                        Dim state As Integer = stateEntry.State
                        ' The current device is looked up for every state event; with no current
                        ' device, the state is used as recorded.
                        Dim model As DeviceModel = DeviceModel.getInstance()
                        If (Not model.CurrentDevice Is Nothing) Then

                            ' For the AUTOTREND device with a software version at or below 1.305,
                            ' the recorded state word is inverted bitwise before edges are found,
                            ' so a cleared bit 64 in the record opens an alignment entry.
                            If (model.CurrentDevice.ID = devicedef.AcceptedDevices.AUTOTREND.ID And model.CurrentDevice.SoftwareVersion <= Convert.ToSingle(1.305)) Then
                                state = Not stateEntry.State
                            End If
                        End If
                        model = Nothing
                        Dim actState As Integer = state And Not stateData
                        Dim delActState As Integer = stateData And Not state
                        ' Only bit 64 of the device state word is used; its rise opens an
                        ' alignment entry at the event time.
                        If ((actState And 64) <> 0) Then
                            Me.m_alignmentList.Add(New TherapyEventEntry(stateEntry.Time, EventType.ALIGNMENT))
                        End If
                        ' Bit 64 must rise before it can fall, so when it falls the last alignment
                        ' entry is the open one, and its end is set here.
                        If ((delActState And 64) <> 0) Then
                            CType(m_alignmentList(m_alignmentList.Count - 1), TherapyEventEntry).EndTime = stateEntry.Time
                        End If
                        ' Saved after use, inverted or not, so the next state event is compared
                        ' with this one.
                        stateData = state

                    ElseIf TypeOf entry Is DataEventEntry Then
                        ' therapy data: set enddate of running data, new list for beginning data
                        Dim dataEntry As DataEventEntry = CType(entry, DataEventEntry)
                        ' Each data kind forms a step series: a new sample sets the previous
                        ' sample's EndTime to its own time and becomes the open sample. Example:
                        ' pressure samples at 10:00 and 10:05 give a first entry from 10:00 to
                        ' 10:05 and a second left open until the final pass.
                        If (dataEntry.Kind = DataKind.MASK_PRESSURE) Then
                            If pressureIndex <> -1 Then
                                CType(m_pressureList(pressureIndex), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            pressureIndex = m_pressureList.Add(New TherapyDataEntry(entry.Time, EventType.PRESSURE, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.MIDDLE_SYSTEM_FLOW Then
                            If msfIndex <> -1 Then
                                CType(m_middleSystemFlowList(msfIndex), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            ' System flow is stored scaled by SystemFlowFactor and rounded by
                            ' CInt, which rounds to the nearest integer with halves going to the
                            ' even neighbour (2.5 becomes 2, 3.5 becomes 4).
                            msfIndex = m_middleSystemFlowList.Add(New TherapyDataEntry(entry.Time, EventType.MIDDLE_SYSTEM_FLOW, CInt(dataEntry.Value * devicedef.BreathDevice.SystemFlowFactor)))
                        ElseIf dataEntry.Kind = DataKind.MODE Then
                            ' MODE and EZM_MODE samples share m_modeList, so a sample of either
                            ' kind closes the previous sample of both.
                            If Me.m_modeList.Count > 0 Then
                                CType(m_modeList(m_modeList.Count - 1), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            Me.m_modeList.Add(New TherapyDataEntry(entry.Time, EventType.MODE, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.EZM_MODE Then
                            If Me.m_modeList.Count > 0 Then
                                CType(m_modeList(m_modeList.Count - 1), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            Me.m_modeList.Add(New TherapyDataEntry(entry.Time, EventType.MODE, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.EZM_BREATH_FLOW_CURRENT Then
                            If ezmBreathFlowCurrentIndex <> -1 Then
                                CType(m_breathFlowList(ezmBreathFlowCurrentIndex), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            ezmBreathFlowCurrentIndex = m_breathFlowList.Add(New TherapyDataEntry(entry.Time, EventType.BREATH_FLOW, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.EZM_RELATIVE_BREATH_VOLUME Then
                            If ezmRelativeBreathVolumeIndex <> -1 Then
                                CType(m_relativeBreathVolumeList(ezmRelativeBreathVolumeIndex), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            ezmRelativeBreathVolumeIndex = m_relativeBreathVolumeList.Add(New TherapyDataEntry(entry.Time, EventType.RELATIVE_BREATH_VOLUME, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.OXYGEN_VALUE_QUALITY Then
                            If oxygenIndex <> -1 Then
                                ' Oxygen samples are OxygenDataEntry rather than TherapyDataEntry;
                                ' the casts here and in the final pass must match that type.
                                CType(m_oxygenList(oxygenIndex), OxygenDataEntry).EndTime = dataEntry.Time
                            End If
                            oxygenIndex = m_oxygenList.Add(New OxygenDataEntry(entry.Time, EventType.OXYGEN, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.OXYGEN_PULS Then
                            If pulsIndex <> -1 Then
                                CType(m_pulsList(pulsIndex), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            pulsIndex = m_pulsList.Add(New TherapyDataEntry(entry.Time, EventType.PULS, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.EZM_FREQUENCY Then
                            If frequencyIndex <> -1 Then
                                CType(m_FrequencyList(frequencyIndex), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            frequencyIndex = m_FrequencyList.Add(New TherapyDataEntry(entry.Time, EventType.FREQUENCY, dataEntry.Value))
                        ElseIf dataEntry.Kind = DataKind.EZM_TIDAL_VOLUME Then
                            If tidalVolumeIndex <> -1 Then
                                CType(m_TidalVolumeList(tidalVolumeIndex), TherapyDataEntry).EndTime = dataEntry.Time
                            End If
                            tidalVolumeIndex = m_TidalVolumeList.Add(New TherapyDataEntry(entry.Time, EventType.TIDAL_VOLUME, dataEntry.Value))
                        End If
                    End If

                Next

                ' Final pass: only the last entry of each list is checked. It gets this therapy's
                ' EndTime when its EndTime still has 0 ticks, the DateTime default for an entry
                ' never closed. Earlier entries left open keep that default, and correctHypopnoen
                ' and interpretApnoen later remove such hypopnoe and apnoe entries because their
                ' span comes out negative.
                If Me.m_alignmentList.Count > 0 Then
                    If CType(m_alignmentList(m_alignmentList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_alignmentList(m_alignmentList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If

                ' The apnoe tail must be closed before interpretApnoen runs, or its span would be
                ' negative and it would be dropped instead of classified.
                If m_rawApnoeList.Count > 0 Then
                    If CType(m_rawApnoeList(m_rawApnoeList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_rawApnoeList(m_rawApnoeList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If

                If m_basePressureRunningList.Count > 0 Then
                    If CType(m_basePressureRunningList(m_basePressureRunningList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_basePressureRunningList(m_basePressureRunningList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If

                If m_hyperventilationList.Count > 0 Then
                    If CType(m_hyperventilationList(m_hyperventilationList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_hyperventilationList(m_hyperventilationList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If

                If m_hypopnoeList.Count > 0 Then
                    If CType(m_hypopnoeList(m_hypopnoeList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_hypopnoeList(m_hypopnoeList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_obstructiveHypopnoeList.Count > 0 Then
                    If CType(m_obstructiveHypopnoeList(m_obstructiveHypopnoeList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_obstructiveHypopnoeList(m_obstructiveHypopnoeList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_leckageList.Count > 0 Then
                    If CType(m_leckageList(m_leckageList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_leckageList(m_leckageList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_mouthExpirationList.Count > 0 Then
                    If CType(m_mouthExpirationList(m_mouthExpirationList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_mouthExpirationList(m_mouthExpirationList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_normValueChangedList.Count > 0 Then
                    If CType(m_normValueChangedList(m_normValueChangedList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_normValueChangedList(m_normValueChangedList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_pressureIncrementList.Count > 0 Then
                    If CType(m_pressureIncrementList(m_pressureIncrementList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_pressureIncrementList(m_pressureIncrementList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_resistanceList.Count > 0 Then
                    If CType(m_resistanceList(m_resistanceList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_resistanceList(m_resistanceList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_commonArtefactList.Count > 0 Then
                    If CType(m_commonArtefactList(m_commonArtefactList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_commonArtefactList(m_commonArtefactList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_spontaneousBreathingList.Count > 0 Then
                    If CType(m_spontaneousBreathingList(m_spontaneousBreathingList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_spontaneousBreathingList(m_spontaneousBreathingList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_ventilationList.Count > 0 Then
                    If CType(m_ventilationList(m_ventilationList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_ventilationList(m_ventilationList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_snoringList.Count > 0 Then
                    If CType(m_snoringList(m_snoringList.Count - 1), TherapyEventEntry).EndTime.Ticks = 0 Then
                        CType(m_snoringList(m_snoringList.Count - 1), TherapyEventEntry).EndTime = EndTime
                    End If
                End If
                If m_pressureList.Count > 0 Then
                    If CType(m_pressureList(m_pressureList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_pressureList(m_pressureList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If
                If m_middleSystemFlowList.Count > 0 Then
                    If CType(m_middleSystemFlowList(m_middleSystemFlowList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_middleSystemFlowList(m_middleSystemFlowList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If

                If m_breathFlowList.Count > 0 Then
                    If CType(m_breathFlowList(m_breathFlowList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_breathFlowList(m_breathFlowList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If

                If m_relativeBreathVolumeList.Count > 0 Then
                    If CType(m_relativeBreathVolumeList(m_relativeBreathVolumeList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_relativeBreathVolumeList(m_relativeBreathVolumeList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If
                If m_modeList.Count > 0 Then
                    If CType(m_modeList(m_modeList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_modeList(m_modeList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If
                If m_oxygenList.Count > 0 Then
                    If CType(m_oxygenList(m_oxygenList.Count - 1), OxygenDataEntry).EndTime.Ticks = 0 Then
                        CType(m_oxygenList(m_oxygenList.Count - 1), OxygenDataEntry).EndTime = EndTime
                    End If
                End If
                If m_pulsList.Count > 0 Then
                    If CType(m_pulsList(m_pulsList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_pulsList(m_pulsList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If

                If m_FrequencyList.Count > 0 Then
                    If CType(m_FrequencyList(m_FrequencyList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_FrequencyList(m_FrequencyList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If

                If m_TidalVolumeList.Count > 0 Then
                    If CType(m_TidalVolumeList(m_TidalVolumeList.Count - 1), TherapyDataEntry).EndTime.Ticks = 0 Then
                        CType(m_TidalVolumeList(m_TidalVolumeList.Count - 1), TherapyDataEntry).EndTime = EndTime
                    End If
                End If

            Catch ex As Exception
                ' An exception ends the walk early and is only logged. The lists stay filled up to
                ' the failing event, and the final pass does not run.
                log.ErrorFormat("error while interpret events, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            End Try
        End Sub

        ' end alarm ending in inTimeEndingList, all events before time
        Private Shared Sub setEndingToInTimeList(ByVal kind As EventType, ByVal inTimeEndingList As IList, ByVal time As DateTime)
            ' Scans from the front, so the oldest open entry of the given kind gets the end time.
            ' Returning right after RemoveAt means the shifted indices are never used. If no entry
            ' of that kind is open, nothing changes. Every element must be a TherapyEventEntry, or
            ' the cast throws into interpretEvents' handler.
            For ii As Integer = 0 To inTimeEndingList.Count - 1
                Dim te As TherapyEventEntry = CType(inTimeEndingList(ii), TherapyEventEntry)

                If (te.Kind = kind) Then
                    te.EndTime = time

                    inTimeEndingList.RemoveAt(ii)
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' Clears m_pressureList in place and copies in the given entries in their order, so any
        ''' reference held to PressureList sees the new content. An element that is not a
        ''' TherapyDataEntry stops the copy with the earlier entries already added, and the error is
        ''' logged.
        ''' </summary>
        Public Sub ReplacePressureEventList(ByVal NewPressureEvents As IList)
            Try
                Me.m_pressureList.Clear()

                For Each tde As TherapyDataEntry In NewPressureEvents
                    m_pressureList.Add(tde)
                Next
            Catch ex As Exception
                log.ErrorFormat("Error in method ReplacePressureEventList, " & ex.ToString(), ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Frees the raw events only; the interpreted lists stay. A later interpretEvents finds no
        ''' raw events and adds nothing, though its final pass still checks the last entries' end
        ''' times.
        ''' </summary>
        Public Sub EraseRawEvents()
            m_rawEvents.Clear()
        End Sub

        ''' <summary>
        ''' Writes start and end, then every entry of each list. The filtered lists are read through
        ''' their getters, so the text depends on DeviceLogs.EventFilterMode at the time of the
        ''' call.
        ''' </summary>
        Public Overrides Function ToString() As String

            Dim builder As Text.StringBuilder = New Text.StringBuilder
            builder.AppendFormat(">therapy, start: {0}, end: {1}", Me.StartTime.ToString, Me.EndTime.ToString)

            For Each o As Object In PressureList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In MiddleSystemFlowList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In BreathFlowList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In RelativeBreathVolumeList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In ModeList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In AlignmentList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In ResistanceList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In LeckageList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In SnoringList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In HyperventilationList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In ObstructiveHypopnoeList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In MouthExpirationList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In CentralApnoeList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In MixedApnoeList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In ObstructiveApnoeList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In HypopnoeList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In ApneaList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In NormValueChangedList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In BasePressureRunningList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In PressureIncrementList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In OxygenValueList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            For Each o As Object In PulsList
                builder.AppendFormat(", {0}", o.ToString)
            Next
            Return builder.ToString
        End Function

        ''' <summary>
        ''' Orders ITherapyEvent items by StartTime for ArrayList.Sort and similar callers.
        ''' instance() creates one shared comparer on its first call and returns that same object
        ''' afterwards.
        ''' </summary>
        Public NotInheritable Class TherapyTimeComparer

            Implements IComparer
            Private Shared m_instance As TherapyTimeComparer = Nothing

            Private Sub New()
            End Sub

            Public Shared Function instance() As Therapy.TherapyTimeComparer
                If m_instance Is Nothing Then
                    m_instance = New Therapy.TherapyTimeComparer
                End If
                Return m_instance
            End Function

            ''' <summary>
            ''' Nothing sorts after any item: Compare(Nothing, e) returns 1, so null elements end up
            ''' last in an ascending sort. A non-null argument that is not an ITherapyEvent makes
            ''' the CType cast throw.
            ''' </summary>
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                If x Is Nothing And y Is Nothing Then
                    Return 0
                End If
                If x Is Nothing Then
                    Return 1
                End If
                If y Is Nothing Then
                    Return -1
                End If
                Dim u As ITherapyEvent = CType(x, ITherapyEvent)
                Dim v As ITherapyEvent = CType(y, ITherapyEvent)

                Return u.StartTime.CompareTo(v.StartTime)

            End Function 'Compare 
        End Class

        ''' <summary>
        ''' Uses the same single shared instance and null ordering as TherapyTimeComparer, but
        ''' compares TherapyDataEntry items by their Data value instead of by time.
        ''' </summary>
        Public NotInheritable Class TherapyDataComparer

            Implements IComparer
            Private Shared m_instance As TherapyDataComparer = Nothing

            Private Sub New()
            End Sub

            Public Shared Function instance() As Therapy.TherapyDataComparer
                If m_instance Is Nothing Then
                    m_instance = New Therapy.TherapyDataComparer
                End If
                Return m_instance
            End Function

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                If x Is Nothing And y Is Nothing Then
                    Return 0
                End If
                If x Is Nothing Then
                    Return 1
                End If
                If y Is Nothing Then
                    Return -1
                End If
                Dim u As TherapyDataEntry = CType(x, TherapyDataEntry)
                Dim v As TherapyDataEntry = CType(y, TherapyDataEntry)

                ' The order follows the CompareTo of Data's own type; arguments that are not
                ' TherapyDataEntry make the cast above throw.
                Return u.Data.CompareTo(v.Data)

            End Function 'Compare 
        End Class

    End Class

End Namespace
