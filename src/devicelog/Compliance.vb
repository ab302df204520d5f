' Holds one device session between a start and an end time, with one list of therapy event entries
' per event type, and provides the time-range operations that keep those lists consistent.
' overwriteEventEntries merges freshly read entries into a stored list. It clips them to the
' session bounds and trims or drops stored entries they cover. getEventsInRange and
' copyAllEventsInTimeRange fill a session's lists with clipped copies of another session's lists.
' An entry cut at a boundary is marked Splitted and keeps its original span, just as the session
' itself does through Splitted and UnSplittedTimeRange. Equals compares start times to the minute,
' while IsOverlapping and EqualsWithAlittleOverlapping also use the end times, which must be set
' through EndTime before any range-based merge.
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports System.Reflection
Imports log4net
Imports Tools.SystemTools

Namespace devicelog
Public Class Compliance

    ''' <summary>
    ''' Tolerance in minutes, inclusive, by which two sessions' end times may differ and still count
    ''' as the same session in EqualsWithAlittleOverlapping.
    ''' </summary>
    Private Const END_TIME_DRIFT As Integer = 5 'minutes

    Private m_startTime As Date
    ''' <summary>
    ''' The constructor does not set this, so it keeps the Date default until EndTime is assigned;
    ''' overwriteEventEntries builds its clipping boundary from it.
    ''' </summary>
    Private m_endTime As Date
    ''' <summary>
    ''' When True, UnSplittedTimeRange reports m_boundaryTimeRange instead of the span between
    ''' StartTime and EndTime.
    ''' </summary>
    Private m_splitted As Boolean
    Private m_boundaryTimeRange As TimeSpan


    ''' <summary>
    ''' log4net.Logger
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' One list per event type, protected so subclasses can fill and expose them; getEventList maps
    ''' only some of them to EventType values for overwriteEventEntries and discardEventList.
    ''' </summary>
    Protected m_oxygenList As IList
    Protected m_pulsList As IList
    ''' <summary>
    ''' The only private list; it is reachable from outside through OxygenDeviceStateList and is
    ''' mapped to OXYGEN_MODUL_MODE.
    ''' </summary>
    Private m_oxygenDeviceStateList As IList
    Protected m_middleSystemFlowList As IList
    Protected m_breathFlowList As IList
    Protected m_relativeBreathVolumeList As IList
    Protected m_pressureList As IList
    ''' <summary>
    ''' The only generically typed list, so copyAllEventsInTimeRange filters it with
    ''' getEventsInRangeE instead of getEventsInRange.
    ''' </summary>
    Protected m_modeList As List(Of TherapyDataEntry)
    Protected m_FrequencyList As IList
    Protected m_TidalVolumeList As IList
    Protected m_resistanceList As IList
    Protected m_commonArtefactList As IList
    Protected m_spontaneousBreathingList As IList
    Protected m_ventilationList As IList
    Protected m_snoringList As IList
    Protected m_centralApnoeList As IList
    Protected m_obstructiveApnoeList As IList
    Protected m_mixedApnoeList As IList
    Protected m_hypopnoeList As IList
    Protected m_obstructiveHypopnoeList As IList
    Protected m_apneaList As IList
    Protected m_leckageList As IList
    Protected m_hyperventilationList As IList
    Protected m_mouthExpirationList As IList
    Protected m_basePressureRunningList As IList
    Protected m_alignmentList As IList
    Protected m_normValueChangedList As IList
    Protected m_pressureIncrementList As IList

    ''' <summary>
    ''' Set once in the constructor from CommonTools.getUniqueKey; copyAllEventsInTimeRange does not
    ''' change it and Equals does not compare it.
    ''' </summary>
    Protected m_id As String
    Protected m_device As BreathDevice

    ''' <summary>
    ''' Every list starts empty and non-null, so the list properties of a new session return empty
    ''' lists rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal start As Date, ByVal device As BreathDevice)
        m_startTime = start
        m_id = CommonTools.getUniqueKey()
        m_device = device
        m_oxygenList = New ArrayList()
        m_oxygenDeviceStateList = New ArrayList()
        m_pulsList = New ArrayList()
        m_middleSystemFlowList = New ArrayList()
        m_breathFlowList = New ArrayList()
        m_relativeBreathVolumeList = New ArrayList()
        m_pressureList = New ArrayList()
        m_modeList = New List(Of TherapyDataEntry)()
        m_FrequencyList = New ArrayList()
        m_TidalVolumeList = New ArrayList()
        m_alignmentList = New ArrayList()
        m_resistanceList = New ArrayList()
        m_commonArtefactList = New ArrayList()
        m_spontaneousBreathingList = New ArrayList()
        m_ventilationList = New ArrayList()
        m_leckageList = New ArrayList()
        m_snoringList = New ArrayList()
        m_hyperventilationList = New ArrayList()
        m_mouthExpirationList = New ArrayList()
        m_centralApnoeList = New ArrayList()
        m_obstructiveApnoeList = New ArrayList()
        m_mixedApnoeList = New ArrayList()
        m_hypopnoeList = New ArrayList()
        m_apneaList = New ArrayList()
        m_basePressureRunningList = New ArrayList()
        m_obstructiveHypopnoeList = New ArrayList()
        m_pressureIncrementList = New ArrayList()
        m_normValueChangedList = New ArrayList()
    End Sub


    Public ReadOnly Property Device() As BreathDevice
        Get
            Return m_device
        End Get
    End Property

    ''' <summary>
    ''' No check ties the end to StartTime; an end before the start gives a negative span in
    ''' UnSplittedTimeRange and makes IsOverlapping fail for this session.
    ''' </summary>
    Public Property EndTime() As Date
        Get
            Return m_endTime
        End Get
        Set(ByVal theDate As Date)
            m_endTime = theDate
        End Set
    End Property

    Public ReadOnly Property StartTime() As Date
        Get
            Return m_startTime
        End Get
    End Property


    ''' <summary>
    ''' Clears the stored list in place; for an event type that getEventList does not map, only a
    ''' temporary list is cleared and this session is unchanged.
    ''' </summary>
    Public Sub discardEventList(ByVal ezmType As EventType)
        Dim datas As IList = Me.getEventList(ezmType)
        datas.Clear()
    End Sub

    ''' <summary>
    ''' Replaces the stored entries of one type with a merge of old and new entries. The new entries
    ''' are grouped into gap-free runs and clipped to StartTime..EndTime. Each run then pushes aside
    ''' the stored entries it overlaps. New entries are modified in place when clipped, while
    ''' trimmed stored entries are clones. Any exception is logged and swallowed, and until the
    ''' Clear near the end the stored list is left untouched.
    ''' </summary>
    Public Sub overwriteEventEntries(ByVal ezmEventList As List(Of TherapyEventEntry), ByVal ezmType As EventType)
        Try
            Dim existingList As IList = Me.getEventList(ezmType)
            ' An empty input keeps the stored list as it is rather than clearing it.
            If (ezmEventList.Count = 0) Then
                Exit Sub
            End If
            ' A new run starts wherever an entry's StartTime differs from the previous entry's
            ' EndTime by even one tick; e.g. 10:00-10:05, 10:05-10:10 and 10:20-10:25 form two
            ' runs, 10:00-10:10 and 10:20-10:25.
            Dim readEventBalken As ArrayList = New ArrayList()
            Dim balken As ArrayList = Nothing
            Dim dataEntryBefore As TherapyEventEntry = Nothing
            For Each ezmEventEntry As TherapyEventEntry In ezmEventList
                ' read data has new event balken
                If (dataEntryBefore Is Nothing) Then
                    balken = New ArrayList
                    readEventBalken.Add(balken)
                ElseIf (Not dataEntryBefore.EndTime.Equals(ezmEventEntry.StartTime)) Then
                    balken = New ArrayList
                    readEventBalken.Add(balken)
                End If
                ' balken is already set here because the first entry always takes the first
                ' branch.
                balken.Add(ezmEventEntry)
                dataEntryBefore = ezmEventEntry
            Next
            ' The boundary is this session's own StartTime..EndTime, so EndTime must be set before
            ' this call.
            Dim boundary As TimeRange = New TimeRange(StartTime, EndTime)
            Dim foundBalkenList As ArrayList = New ArrayList()

            For Each balken In readEventBalken
                ' Every run holds at least one entry, so the first and last elements exist; the
                ' run's span goes from the first entry's start to the last entry's end.
                Dim fromEntry As TherapyEventEntry = balken(0)
                Dim untilEntry As TherapyEventEntry = balken(balken.Count - 1)
                Dim balkenTime As TimeRange = New TimeRange(fromEntry.StartTime, untilEntry.EndTime)
                Dim ezmEventSelected As ArrayList
                ' Runs lying entirely outside the session are dropped and leave the stored list
                ' alone.
                If (boundary.isOverlapping(balkenTime)) Then
                    ezmEventSelected = New ArrayList
                    'get truncated data entries within boundary
                    For Each ezmEventEntry As TherapyEventEntry In balken
                        Dim dataEntryTimeRange As TimeRange = _
                            New TimeRange(ezmEventEntry.StartTime, ezmEventEntry.EndTime)
                        Dim intersectRange As TimeRange = boundary.intersectedRange(dataEntryTimeRange)
                        ' An entry touching the boundary at a single point has a zero-length
                        ' intersection and is skipped.
                        If (intersectRange.Span.Ticks > 0) Then
                            If (Not boundary.isEnclosing(dataEntryTimeRange)) Then
                                ' Clipping changes the caller's own entry object.
                                ' UnSplittedTimeRange keeps its original length, e.g. a 20-minute
                                ' entry with 10 minutes inside the session keeps 20 minutes.
                                ezmEventEntry.StartTime = intersectRange.TimeFrom
                                ezmEventEntry.EndTime = intersectRange.TimeUntil
                                ezmEventEntry.Splitted = True
                                ezmEventEntry.UnSplittedTimeRange = dataEntryTimeRange.Span
                                ezmEventSelected.Add(ezmEventEntry)
                            Else
                                ezmEventSelected.Add(ezmEventEntry)
                            End If
                        End If
                    Next

                    ' now get all balkens, outside of this boundary, to attach this data 
                    If (ezmEventSelected.Count <> 0) Then
                        Dim newEventBeforeList As ArrayList = New ArrayList
                        Dim newEventAfterList As ArrayList = New ArrayList
                        If (existingList.Count <> 0) Then
                            ' if in database is no entry for this device-type, then the new list
                            ' is enough to show the new EzmEventEntries

                            'truncated the beginning and ending data in ezmEventSelected (modified-list)
                            Dim startTr As TherapyEventEntry = ezmEventSelected(0)
                            Dim endTr As TherapyEventEntry = ezmEventSelected(ezmEventSelected.Count - 1)
                            ' The merge range covers only the clipped run, so stored entries lying
                            ' in the part of the run cut off by the boundary are kept.
                            Dim balkenChangedTime As TimeRange = New TimeRange(startTr.StartTime, endTr.EndTime)

                            ' step through all EzmEvents outside of the the modified list.
                            ' search balkenList for an overlapping bar of the modified list. If overlapping and the
                            ' balken is longer as the balken of the modified list, then truncate this end of this 
                            ' balken and put this copy to the new list. Copy the balkens of this old list after
                            ' the modified list to the beginning of the new list
                            Dim oldFirst As Boolean = True
                            ' Walks the stored list in order. Entries ending before the new run
                            ' starts go before it, and the others go after. Stored entries
                            ' fully covered by the new run are dropped. This relies on the stored
                            ' list being time-ordered.
                            For Each EzmEventOld As TherapyEventEntry In existingList
                                Dim oldBalkenTime As TimeRange = _
                                    New TimeRange(EzmEventOld.StartTime, EzmEventOld.EndTime)
                                If (oldBalkenTime.isOverlapping(balkenChangedTime)) Then
                                    ' A stored entry overlapped only partly is replaced by up to
                                    ' two clones, one for the part before and one for the part
                                    ' after the merge range. Each clone is marked Splitted and
                                    ' keeps the stored entry's full span; the original stored
                                    ' object is not carried over.
                                    If (Not balkenChangedTime.isEnclosing(oldBalkenTime)) Then

                                        'therapyDataNewBefore prevents from the use in " as New TherapyEventEntry"
                                        'this is need!
                                        Dim therapyDataNewBefore As TherapyEventEntry = Nothing
                                        Dim therapyDataNewAfter As TherapyEventEntry = Nothing

                                        Dim tr As TimeRange = oldBalkenTime.leadingRangeOutOfIntersectionTo(balkenChangedTime)
                                        If (Not tr Is Nothing) Then
                                            'therapyDataNewBefore prevents from the use in " as New TherapyEventEntry"
                                            'this is need and not only if it is before the for-loop
                                            therapyDataNewBefore = CType(EzmEventOld.Clone, TherapyEventEntry)
                                            therapyDataNewBefore.StartTime = tr.TimeFrom
                                            therapyDataNewBefore.EndTime = tr.TimeUntil
                                            therapyDataNewBefore.Splitted = True
                                            therapyDataNewBefore.UnSplittedTimeRange = oldBalkenTime.Span
                                            newEventBeforeList.Add(therapyDataNewBefore)
                                        End If
                                        tr = oldBalkenTime.trailingRangeOutOfIntersectionTo(balkenChangedTime)
                                        If (Not tr Is Nothing) Then
                                            'therapyDataNewAfter prevents from the use in " as New TherapyEventEntry"
                                            'this is need and not only if it is before the for-loop
                                            therapyDataNewAfter = CType(EzmEventOld.Clone, TherapyEventEntry)
                                            therapyDataNewAfter.StartTime = tr.TimeFrom
                                            therapyDataNewAfter.EndTime = tr.TimeUntil
                                            therapyDataNewAfter.Splitted = True
                                            therapyDataNewAfter.UnSplittedTimeRange = oldBalkenTime.Span
                                            newEventAfterList.Add(therapyDataNewAfter)
                                        End If
                                    End If
                                    ' Once an overlap has been seen, every later non-overlapping
                                    ' stored entry goes to the after list, even one that ends
                                    ' before the run starts.
                                    oldFirst = False
                                Else
                                    ' Before any overlap, a stored entry ending at or before the
                                    ' run's start keeps its place in front of the run.
                                    If (oldFirst And EzmEventOld.EndTime <= balkenChangedTime.TimeFrom) Then
                                        newEventBeforeList.Add(EzmEventOld)
                                    Else
                                        newEventAfterList.Add(EzmEventOld)
                                    End If
                                End If
                            Next
                        End If


                        ' The entries before the run and the run itself are now final in the
                        ' result, in that order.
                        For Each EzmEventOld As TherapyEventEntry In newEventBeforeList
                            foundBalkenList.Add(EzmEventOld)
                        Next
                        For Each EzmEventOld As TherapyEventEntry In ezmEventSelected
                            foundBalkenList.Add(EzmEventOld)
                        Next

                        ' Only the local variable is redirected, so the next run is merged against
                        ' the stored entries left after this one; the stored list itself is still
                        ' unchanged at this point.
                        existingList = newEventAfterList
                    End If
                End If
            Next

            ' Whatever remains after the last overlapping run is appended. When no run overlapped,
            ' that is the whole stored list.
            For Each EzmEventOld As TherapyEventEntry In existingList
                foundBalkenList.Add(EzmEventOld)
            Next
            ' Re-fetched because existingList now points at a working list. The stored list object
            ' is cleared and refilled in place, so references callers already hold see the merged
            ' result.
            existingList = Me.getEventList(ezmType)
            existingList.Clear()
            For Each therapyData As TherapyEventEntry In foundBalkenList
                existingList.Add(therapyData)
            Next

        Catch ex As Exception
            log.ErrorFormat("Error in method overwriteEventEntries " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Maps eleven event types to their backing lists. Any other type gets a new empty list, so
    ''' reads through it see nothing and writes through it are lost. APNEA maps to m_apneaList,
    ''' which the base ApneaList property does not return.
    ''' </summary>
    Protected Function getEventList(ByVal ezmType As EventType) As IList
        Select Case ezmType
            Case EventType.PRESSURE
                Return Me.m_pressureList
            Case EventType.MIDDLE_SYSTEM_FLOW
                Return Me.m_middleSystemFlowList
            Case EventType.FLOW
                Return Me.m_breathFlowList
            Case EventType.RELATIVE_BREATH_VOLUME
                Return Me.m_relativeBreathVolumeList
            Case EventType.OXYGEN
                Return Me.m_oxygenList
            Case EventType.PULS
                Return Me.m_pulsList
            Case EventType.OXYGEN_MODUL_MODE
                Return Me.m_oxygenDeviceStateList
            Case EventType.MODE
                Return Me.m_modeList
            Case EventType.PRESSUREFREQUENCY
                Return Me.m_FrequencyList
            Case EventType.PRESSUREVOLUME
                Return Me.m_TidalVolumeList
            Case EventType.APNEA
                Return Me.m_apneaList
            Case Else
                Return New ArrayList()
        End Select
    End Function


    ''' <summary>
    ''' The base version returns a new empty list on each call, so nothing added to it is kept. The
    ''' same holds for every Overridable property below that returns New ArrayList.
    ''' copyAllEventsInTimeRange reads the source through these properties, so a source that does
    ''' not override them yields empty lists.
    ''' </summary>
    Public Overridable ReadOnly Property ResistanceList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property CommonArtefactList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property SpontaneousBreathingList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property VentilationList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property LeckageList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property SnoringList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property HyperventilationList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property
    Public Overridable ReadOnly Property MouthExpirationList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property CentralApnoeList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property ObstructiveApnoeList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property MixedApnoeList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property HypopnoeList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property
    Public Overridable ReadOnly Property ObstructiveHypopnoeList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property ApneaList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    ''' <summary>
    ''' From here the properties return the backing lists themselves, so a caller that changes them
    ''' changes this session's data.
    ''' </summary>
    Public Overridable ReadOnly Property PressureList() As IList
        Get
            Return m_pressureList
        End Get
    End Property

    Public Overridable ReadOnly Property MiddleSystemFlowList() As IList
        Get
            Return m_middleSystemFlowList
        End Get
    End Property

    Public Overridable ReadOnly Property BreathFlowList() As IList
        Get
            Return m_breathFlowList
        End Get
    End Property

    Public Overridable ReadOnly Property RelativeBreathVolumeList() As IList
        Get
            Return m_relativeBreathVolumeList
        End Get
    End Property

    ''' <summary>
    ''' Not Overridable, unlike most list properties, so the oxygen and pulse lists are always
    ''' exposed directly.
    ''' </summary>
    Public ReadOnly Property OxygenValueList() As IList
        Get
            Return Me.m_oxygenList
        End Get
    End Property
    Public ReadOnly Property OxygenDeviceStateList() As IList
        Get
            Return Me.m_oxygenDeviceStateList
        End Get
    End Property

    Public ReadOnly Property PulsList() As IList
        Get
            Return Me.m_pulsList
        End Get
    End Property

    Public Overridable ReadOnly Property FrequencyList() As IList
        Get
            Return Me.m_FrequencyList
        End Get
    End Property

    Public Overridable ReadOnly Property TidalVolumeList() As IList
        Get
            Return Me.m_TidalVolumeList
        End Get
    End Property

    ''' <summary>
    ''' Returns the live typed list; copyAllEventsInTimeRange replaces it with a new list object, so
    ''' a reference taken earlier then points to the old data.
    ''' </summary>
    Public Overridable ReadOnly Property ModeList() As List(Of TherapyDataEntry)
        Get
            Return Me.m_modeList
        End Get
    End Property

    ''' <summary>
    ''' copyAllEventsInTimeRange fills m_alignmentList, but this base property still returns a new
    ''' empty list. NormValueChangedList, BasePressureRunningList and PressureIncrementList below
    ''' behave the same way.
    ''' </summary>
    Public Overridable ReadOnly Property AlignmentList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property NormValueChangedList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property BasePressureRunningList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    Public Overridable ReadOnly Property PressureIncrementList() As IList
        Get
            Return New ArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list with the source entries that overlap startTime..endTime. Fully enclosed
    ''' entries are the same objects as in the source, while partly covered ones are clones clipped
    ''' to the range, marked Splitted and keeping their full span. An entry touching the range at
    ''' one point has zero overlap and is left out. On an exception the entries collected so far are
    ''' returned.
    ''' </summary>
    Public Shared Function getEventsInRange(ByVal srcTherapyEventList As IList, ByVal startTime As Date, ByVal endTime As Date) As IList
        Dim result As ArrayList = New ArrayList
        Dim therapyData As TherapyEventEntry = Nothing

        Try
            Dim searchTime As TimeRange = New TimeRange(startTime, endTime)
            For Each daten As TherapyEventEntry In srcTherapyEventList
                Dim therapyTime As New TimeRange(daten.StartTime, daten.EndTime)
                Dim restTime As TimeRange = searchTime.intersectedRange(therapyTime)
                ' For example, with a search range of 00:00-06:00, an entry from 23:00 to 01:00
                ' becomes a clone from 00:00 to 01:00 with an unsplit span of two hours.
                If (restTime.Span.TotalSeconds > 0) Then
                    If (Not searchTime.isEnclosing(therapyTime)) Then
                        therapyData = CType(daten.Clone(), TherapyEventEntry)
                        therapyData.StartTime = restTime.TimeFrom
                        therapyData.EndTime = restTime.TimeUntil
                        therapyData.Splitted = True
                        therapyData.UnSplittedTimeRange = therapyTime.Span
                    Else
                        therapyData = daten
                    End If
                Else
                    therapyData = Nothing
                    ' A non-overlapping entry for which searchTime <= therapyTime holds ends the
                    ' scan, so the entries after it are never checked.
                    If (searchTime <= therapyTime) Then
                        Exit For
                    End If
                End If
                If (Not therapyData Is Nothing) Then
                    result.Add(therapyData)
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error while get ranged data events, error: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Uses the same algorithm as getEventsInRange, applied to the typed mode list. The loop casts
    ''' each item to TherapyEventEntry, so an item of another type throws, and the exception ends
    ''' the scan with a partial result.
    ''' </summary>
    Protected Function getEventsInRangeE(ByVal srcTherapyEventList As List(Of TherapyDataEntry), ByVal startTime As Date, ByVal endTime As Date) As List(Of TherapyDataEntry)
        Dim result As List(Of TherapyDataEntry) = New List(Of TherapyDataEntry)
        Dim therapyData As TherapyEventEntry = Nothing

        Try
            Dim searchTime As TimeRange = New TimeRange(startTime, endTime)
            For Each daten As TherapyEventEntry In srcTherapyEventList
                Dim therapyTime As New TimeRange(daten.StartTime, daten.EndTime)
                Dim restTime As TimeRange = searchTime.intersectedRange(therapyTime)
                If (restTime.Span.TotalSeconds > 0) Then
                    If (Not searchTime.isEnclosing(therapyTime)) Then
                        therapyData = CType(daten.Clone(), TherapyEventEntry)
                        therapyData.StartTime = restTime.TimeFrom
                        therapyData.EndTime = restTime.TimeUntil
                        therapyData.Splitted = True
                        therapyData.UnSplittedTimeRange = therapyTime.Span
                    Else
                        therapyData = daten
                    End If
                Else
                    therapyData = Nothing
                    If (searchTime <= therapyTime) Then
                        Exit For
                    End If
                End If
                If (Not therapyData Is Nothing) Then
                    result.Add(therapyData)
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error while get ranged data events, error: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Replaces each of this session's lists with the part of the matching list of thera inside
    ''' startTime..endTime. StartTime, EndTime, Splitted and ID are left as they are. Enclosed
    ''' entries are shared objects between both sessions, so changing one in either session changes
    ''' it in the other.
    ''' </summary>
    Public Sub copyAllEventsInTimeRange(ByVal thera As Compliance, ByVal startTime As Date, ByVal endTime As Date)
        m_pressureList = Compliance.getEventsInRange(thera.PressureList, startTime, endTime)
        m_middleSystemFlowList = Compliance.getEventsInRange(thera.MiddleSystemFlowList, startTime, endTime)
        m_breathFlowList = Compliance.getEventsInRange(thera.BreathFlowList, startTime, endTime)
        m_relativeBreathVolumeList = Compliance.getEventsInRange(thera.RelativeBreathVolumeList, startTime, endTime)
        m_modeList = Me.getEventsInRangeE(thera.ModeList, startTime, endTime)
        m_pulsList = Compliance.getEventsInRange(thera.PulsList, startTime, endTime)
        m_oxygenList = Compliance.getEventsInRange(thera.OxygenValueList, startTime, endTime)
        m_oxygenDeviceStateList = Compliance.getEventsInRange(thera.OxygenDeviceStateList, startTime, endTime)
        m_FrequencyList = Compliance.getEventsInRange(thera.FrequencyList, startTime, endTime)
        m_TidalVolumeList = Compliance.getEventsInRange(thera.TidalVolumeList, startTime, endTime)
        m_alignmentList = Compliance.getEventsInRange(thera.AlignmentList, startTime, endTime)
        m_resistanceList = Compliance.getEventsInRange(thera.ResistanceList, startTime, endTime)
        Me.m_obstructiveHypopnoeList = Compliance.getEventsInRange(thera.ObstructiveHypopnoeList, startTime, endTime)
        m_commonArtefactList = Compliance.getEventsInRange(thera.CommonArtefactList, startTime, endTime)
        m_spontaneousBreathingList = Compliance.getEventsInRange(thera.SpontaneousBreathingList, startTime, endTime)
        m_ventilationList = Compliance.getEventsInRange(thera.VentilationList, startTime, endTime)
        m_leckageList = Compliance.getEventsInRange(thera.LeckageList, startTime, endTime)
        m_snoringList = Compliance.getEventsInRange(thera.SnoringList, startTime, endTime)
        m_hyperventilationList = Compliance.getEventsInRange(thera.HyperventilationList, startTime, endTime)
        m_mouthExpirationList = Compliance.getEventsInRange(thera.MouthExpirationList, startTime, endTime)
        m_centralApnoeList = Compliance.getEventsInRange(thera.CentralApnoeList, startTime, endTime)
        m_obstructiveApnoeList = Compliance.getEventsInRange(thera.ObstructiveApnoeList, startTime, endTime)
        m_mixedApnoeList = Compliance.getEventsInRange(thera.MixedApnoeList, startTime, endTime)
        m_hypopnoeList = Compliance.getEventsInRange(thera.HypopnoeList, startTime, endTime)
        m_apneaList = Compliance.getEventsInRange(thera.ApneaList, startTime, endTime)
        m_normValueChangedList = Compliance.getEventsInRange(thera.NormValueChangedList, startTime, endTime)
        m_basePressureRunningList = Compliance.getEventsInRange(thera.BasePressureRunningList, startTime, endTime)
        m_pressureIncrementList = Compliance.getEventsInRange(thera.PressureIncrementList, startTime, endTime)
    End Sub

    ''' <summary>
    ''' with this property an unsplitted time range of this therapy can be set
    ''' </summary>
    Public Property UnSplittedTimeRange() As TimeSpan
        Get
            ' An unsplit session computes its span live from StartTime and EndTime, while a split
            ' one reports the stored value. E.g. a 22:00-06:00 session cut to 00:00-06:00 with
            ' Splitted True and a stored value of 8 hours reports 8 hours, but reports 6 hours if
            ' Splitted is False.
            If (Not Me.Splitted) Then
                Return Me.EndTime.Subtract(Me.StartTime)
            Else
                Return Me.m_boundaryTimeRange
            End If
        End Get
        Set(ByVal value As TimeSpan)
            Me.m_boundaryTimeRange = value
        End Set
    End Property

    Public Property Splitted() As Boolean
        Get
            Return Me.m_splitted
        End Get
        Set(ByVal value As Boolean)
            Me.m_splitted = value
        End Set
    End Property

    ''' <summary>
    ''' Used for log output; the id tells apart sessions that have equal times.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        sb.AppendFormat(">compliance, start: {0}, end: {1}, id: {2}", Me.StartTime.ToString, Me.EndTime.ToString, Me.ID)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Two sessions are equal when their start times differ by less than one minute, because only
    ''' then are the Days, Hours and Minutes of the difference all zero. E.g. 10:00:50 and 10:01:20
    ''' differ by 30 seconds and are equal, while 10:00:00 and 10:01:00 are not. End times are
    ''' ignored, and an argument that is not a Compliance makes CType throw.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If (obj Is Nothing) Then : Return False : End If
        Dim other As Compliance = CType(obj, Compliance)
        Dim diff As TimeSpan = Me.StartTime.Subtract(other.StartTime)
        If (diff.Days = 0 And diff.Hours = 0 And diff.Minutes = 0) Then : Return True : End If
        Return False
    End Function

    ''' <summary>
    ''' to sort the therapy list
    ''' </summary>
    Public Function isYoungerThan(ByVal obj As Object) As Boolean
        ' True only when this session starts strictly later than other, so equal starts give
        ' False; the caller gets no separate ordering value for equal sessions.
        If (obj Is Nothing) Then : Return False : End If
        Dim other As Compliance = CType(obj, Compliance)
        Dim diff As TimeSpan = Me.StartTime.Subtract(other.StartTime)
        If (diff.Ticks > 0) Then : Return True : End If
        Return False
    End Function


    ''' <summary>
    ''' the session is equals when the start point is overlapping and when the end of comp has a little offset, 
    ''' i.e. 5 minutes. This comp is only inserted if the last therapy isn't longer than the equal comp! Only deleted if longer
    ''' </summary>
    Public Function EqualsWithAlittleOverlapping(ByVal obj As Object) As Boolean
        ' Nothing passes the cast and is caught by the next check. E.g. overlapping sessions
        ' ending at 06:00 and 06:05 differ by exactly 5 minutes and match, while ends at 06:00 and
        ' 06:05:30 do not.
        Dim other As Compliance = CType(obj, Compliance)
        If (other Is Nothing) Then : Return False : End If
        Dim diff As TimeSpan = other.EndTime.Subtract(Me.EndTime)
        If (IsOverlapping(other) And System.Math.Abs(diff.TotalMinutes) <= Compliance.END_TIME_DRIFT) Then : Return True : End If
        Return False
    End Function

    Public Function IsOverlapping(ByVal obj As Object) As Boolean
        Dim other As Compliance = CType(obj, Compliance)
        If (other Is Nothing) Then
            Return False
        End If
        Dim startDiff As TimeSpan
        Dim endDiff As TimeSpan
        ' Works from whichever session starts first, so startDiff is never negative and the result
        ' depends only on whether the earlier session ends after the later one starts. E.g.
        ' 22:00-06:00 and 05:00-07:00 give endDiff of 1 hour and overlap, while an end of exactly
        ' 05:00 gives 0 and does not. Equal starts take the Else branch.
        If (Me.StartTime.Ticks > other.StartTime.Ticks) Then
            startDiff = Me.StartTime.Subtract(other.StartTime)
            endDiff = other.EndTime.Subtract(Me.StartTime)
        Else
            startDiff = other.StartTime.Subtract(Me.StartTime)
            endDiff = Me.EndTime.Subtract(other.StartTime)
        End If
        ' it is assumed, that especially the start-timestamp is only lower one time but
        ' not more times. The same for end timestamps. Because the compliance start and
        ' end-timestamps comes from device.
        If (startDiff.Ticks >= 0 And endDiff.Ticks > 0) Then : Return True : End If
        Return False
    End Function

    Public ReadOnly Property ID() As String
        Get
            Return Me.m_id
        End Get
    End Property



End Class
End Namespace
