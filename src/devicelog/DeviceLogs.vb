Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports de.quateno.Util
Imports log4net

Namespace devicelog
''' <summary>
''' interpreted device logs
''' </summary>
Public Class DeviceLogs

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Shared lock used by clearMemoryLogs.
    ''' </summary>
    Private Shared ReadOnly mylock As New Object()

    Public Event LogsComplianceTherapyInterpreted As OnComplianceTherapyInterpretedDelegate
    Public Event FirstNewComplianceTherapyInterpreted As ComplianceTherapyInterpretedDelegate
    Public Event NextNewComplianceTherapyInterpreted As NextComplianceTherapyInterpretedDelegate
    Public Event ComplianceTherapyDelete As ComplianceTherapyDeleteDelegate
    Public Shared Event TherapyTimeFilterChanged As TherapyFilterDelegate
    Public Shared Event EventTimeFilterChanged As EventsFilterDelegate
    Public Event TherapyDaySelected As TherapyDaySelectedDelegate

    ''' <summary>
    ''' Shared across all instances. Set by StartProcess, cleared at the end of each interpret
    ''' method and by cancel.
    ''' </summary>
    Private Shared m_processRunning As Boolean
    Private Shared m_canceled As Boolean

    Private m_additionalComplianceDaysList As IList
    Private m_additionalTherapyDaysList As IList
    Private m_complianceList As IList
    Private m_RemovedCompliances As IList
    Private m_therapyList As IList
    Private m_complianceDaysList As IList
    Private m_MergedTherapyDaysList As IList
    Private m_THStherapyDaysList As IList
    Private m_PersistentMergedTherapyDaysList As IList
    Private m_EDSDayList As IList
    Private m_EDSaverageTable As Hashtable
    Private m_APCentryList As IList
    Private m_APC_ParameterOverview As Hashtable
    Private m_APC_CheckedStates As Hashtable
    ''' <summary>
    ''' -1 means nothing is selected.
    ''' </summary>
    Private m_selectedAPCEntryIndex As Integer = -1
    ''' <summary>
    ''' Path of the previous file call. It is attached to new persistent days that received
    ''' carried-over realtime entries.
    ''' </summary>
    Private m_PredecessorFilePath As String

    ''' <summary>
    ''' Realtime and oxygen entries that matched no therapy in the last call. They are tried once
    ''' more in the next call, then cleared.
    ''' </summary>
    Private m_openEzmPressureList As List(Of TherapyEventEntry)
    Private m_openEzmSystemFlowList As List(Of TherapyEventEntry)
    Private m_openEzmBreathFlowList As List(Of TherapyEventEntry)
    Private m_openEzmRelativeBreathVolumeList As List(Of TherapyEventEntry)
    Private m_openEzmOxygenList As List(Of TherapyEventEntry)
    Private m_openEzmPulseList As List(Of TherapyEventEntry)
    Private m_openEzmOxygenDeviceStateList As List(Of TherapyEventEntry)
    Private m_openEzmFrequencyList As List(Of TherapyEventEntry)
    Private m_openEzmModeList As List(Of TherapyEventEntry)
    Private m_openEzmTidalVolumeList As List(Of TherapyEventEntry)

    ''' <summary>
    ''' Therapy data in the ring buffer begins this many bytes after the start of the region.
    ''' </summary>
    Private Const FIRST_HEADER_INDEX As Integer = 10
    ''' <summary>
    ''' Size of a therapy header in bytes; also the step of the search for the oldest header.
    ''' </summary>
    Private Const THERAPY_HEADER_SIZE As Integer = 10
    Private Const COMPLIANCE_HEADER_SIZE As Integer = 8
    ''' <summary>
    ''' Size of one therapy event in bytes.
    ''' </summary>
    Private Const DATA_SIZE As Integer = 5
    Public Const THERAPY_MIN_SECONDS_NORMAL As Integer = 300
    ''' <summary>
    ''' Minimum therapy length in seconds under the INTERN therapy time filter.
    ''' </summary>
    Public Const THERAPY_MIN_SECONDS_DEBUG As Integer = 60
    Public Const EVENT_FIVE_SECONDS_FILTER As Integer = 5
    Public Const EVENT_TEN_SECONDS_FILTER As Integer = 10
    ''' <summary>
    ''' Minimum length in minutes for a therapy to be matched in filterComplianceList.
    ''' </summary>
    Private Const MINIMAL_COMPLIANCE_MINUTES As Integer = 5


    Public Sub New()
        m_complianceList = New ArrayList
        m_therapyList = New ArrayList
        m_complianceDaysList = New ArrayList
        m_RemovedCompliances = New ArrayList
        m_MergedTherapyDaysList = New ArrayList
        m_THStherapyDaysList = New ArrayList
        m_PersistentMergedTherapyDaysList = New ArrayList
        m_EDSDayList = New ArrayList
        m_EDSaverageTable = New Hashtable
        m_APCentryList = New ArrayList
        m_APC_ParameterOverview = New Hashtable
        m_APC_CheckedStates = New Hashtable
        m_additionalComplianceDaysList = New ArrayList
        m_additionalTherapyDaysList = New ArrayList
        m_openEzmPressureList = New List(Of TherapyEventEntry)
        m_openEzmSystemFlowList = New List(Of TherapyEventEntry)
        m_openEzmBreathFlowList = New List(Of TherapyEventEntry)
        m_openEzmRelativeBreathVolumeList = New List(Of TherapyEventEntry)
        m_openEzmOxygenList = New List(Of TherapyEventEntry)
        m_openEzmPulseList = New List(Of TherapyEventEntry)
        m_openEzmOxygenDeviceStateList = New List(Of TherapyEventEntry)
        m_openEzmFrequencyList = New List(Of TherapyEventEntry)
        m_openEzmModeList = New List(Of TherapyEventEntry)
        m_openEzmTidalVolumeList = New List(Of TherapyEventEntry)
        m_statisticModel = New TherapyStatistics(Me)
    End Sub

    Private m_parentDevice As ObdeRa.devicedef.BreathDevice
    Public ReadOnly Property Device() As ObdeRa.devicedef.BreathDevice
        Get
            Return m_parentDevice
        End Get
    End Property

    ''' <summary>
    ''' Returns the internal list itself.
    ''' </summary>
    Public ReadOnly Property ComplianceDaysList() As IList
        Get
            Return m_complianceDaysList
        End Get
    End Property

    Public ReadOnly Property EDS_DaysList() As IList
        Get
            Return m_EDSDayList
        End Get
    End Property

    Public ReadOnly Property APC_EntryList() As IList
        Get
            Return m_APCentryList
        End Get
    End Property

    Public ReadOnly Property APC_ParameterOverview() As Hashtable
        Get
            Return m_APC_ParameterOverview
        End Get
    End Property

    ''' <summary>
    ''' An empty table is refilled with all four kinds checked on the next read, including a table
    ''' set from outside.
    ''' </summary>
    Public Property APC_CheckedStates() As Hashtable
        Get
            If m_APC_CheckedStates.Count <= 0 Then
                m_APC_CheckedStates.Add(APC_Entry.APC_EventKind.AlertEntry, True)
                m_APC_CheckedStates.Add(APC_Entry.APC_EventKind.DeletedEntry, True)
                m_APC_CheckedStates.Add(APC_Entry.APC_EventKind.ParameterEntry, True)
                m_APC_CheckedStates.Add(APC_Entry.APC_EventKind.TimeChangeEntry, True)
            End If
            Return m_APC_CheckedStates
        End Get
        Set(ByVal value As Hashtable)
            m_APC_CheckedStates = value
        End Set
    End Property

    Public Property SelectedAPC_Index() As Integer
        Get
            Return m_selectedAPCEntryIndex
        End Get
        Set(ByVal value As Integer)
            m_selectedAPCEntryIndex = value
            ' Order matters: find the reference at or before the selection, rebuild the overview
            ' from it, then replay the value records up to the selection.
            Dim curAPC_referenceEventIndex As Integer = getCorrespondingLastReferenceEntry(m_selectedAPCEntryIndex)
            createAPCparameterOverview(curAPC_referenceEventIndex)
            updateAPC_ParameterOverview(curAPC_referenceEventIndex, m_selectedAPCEntryIndex)
        End Set
    End Property

    Public ReadOnly Property EDS_AverageTable() As Hashtable
        Get
            Return m_EDSaverageTable
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list on each call, holding only days that have therapies. The days are the
    ''' same objects, but changes to the list itself do not reach the internal list.
    ''' </summary>
    Public ReadOnly Property MergedTherapyDaysList() As IList
        Get
            Dim result As New ArrayList
            'copy days which having at least one valid therapy to the result list
            For Each aTherapyDay As TherapyDay In m_MergedTherapyDaysList
                If aTherapyDay.Therapies.Count > 0 Then
                    result.Add(aTherapyDay)
                End If
            Next
            Return result
        End Get
    End Property
    Public ReadOnly Property PersistentMergedTherapyDaysList() As IList
        Get
            Dim result As New ArrayList
            'copy days which having at least one valid therapy to the result list
            For Each aTherapyDay As TherapyDay In m_PersistentMergedTherapyDaysList
                If aTherapyDay.Therapies.Count > 0 Then
                    result.Add(aTherapyDay)
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property THStherapyDaysList() As IList
        Get
            Dim result As New ArrayList
            For Each aTherapyDay As TherapyDay In m_THStherapyDaysList
                If aTherapyDay.Therapies.Count > 0 Then
                    result.Add(aTherapyDay)
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property AdditionalTherapyDaysEntries() As IList
        Get
            Dim result As New ArrayList
            'copy days which having at least one valid therapy to the result list
            For Each aTherapyDay As TherapyDay In m_additionalTherapyDaysList
                If aTherapyDay.Therapies.Count > 0 Then
                    result.Add(aTherapyDay)
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property AdditionalComplianceDaysEntries() As IList
        Get
            ' Returns the internal list directly; getComplianceDaysList(False) empties it.
            Return m_additionalComplianceDaysList
        End Get
    End Property

    Public ReadOnly Property HasComplianceOrTherapyData() As Boolean
        Get
            Dim results As Boolean = False
            If Device IsNot Nothing Then
                ' PDB and SD devices count persistent therapy days, others the polling-merged
                ' days. Without a device the result is False.
                If Device.DataSource.ID = DeviceGroupId.PDB Or Device.DataSource.ID = DeviceGroupId.SD_Device Then
                    If PersistentMergedTherapyDaysList.Count > 0 Or ComplianceDaysList.Count > 0 Then
                        results = True
                    End If
                Else
                    If MergedTherapyDaysList.Count > 0 Or ComplianceDaysList.Count > 0 Then
                        results = True
                    End If
                End If
            End If
            Return results
        End Get
    End Property

    Public ReadOnly Property HasTherapyData() As Boolean
        Get
            ' Ignores the persistent list, even for PDB and SD devices.
            Return MergedTherapyDaysList.Count > 0
        End Get
    End Property


    ''' <summary>
    ''' Returns a new list with only the Selected days, taken from the same source list as
    ''' HasComplianceOrTherapyData. Without a device the list is empty.
    ''' </summary>
    Public ReadOnly Property SelectedTherapies() As IList
        Get
            If Device IsNot Nothing Then
                Dim result As New ArrayList
                If Device.DataSource.ID = DeviceGroupId.PDB Or Device.DataSource.ID = DeviceGroupId.SD_Device Then
                    For Each curDay As TherapyDay In PersistentMergedTherapyDaysList
                        If curDay.Selected Then
                            result.Add(curDay)
                        End If
                    Next
                Else
                    For Each curDay As TherapyDay In MergedTherapyDaysList
                        If curDay.Selected Then
                            result.Add(curDay)
                        End If
                    Next
                End If
                Return result
            Else
                Return New ArrayList
            End If
        End Get

    End Property

    ''' <summary>get the list of interpreted compliance days</summary>
    Function getComplianceDaysList(ByVal takeAllTherapies As Boolean) As IList
        Dim result As IList
        ' False reads the additional compliance days once: a copy is returned and the internal
        ' list is cleared.
        If takeAllTherapies Then
            result = ComplianceDaysList
        Else
            result = New ArrayList(AdditionalComplianceDaysEntries)
            AdditionalComplianceDaysEntries.Clear()
        End If
        Return result
    End Function


    ''' <summary>get the list of interpreted therapy days</summary>
    Function getTherapyDaysList(ByVal takeAllTherapies As Boolean) As IList
        ' Unlike the compliance counterpart, this does not clear the additional list.
        If takeAllTherapies Then
            Return MergedTherapyDaysList
        Else
            Return AdditionalTherapyDaysEntries
        End If
    End Function
    Function getPersistentTherapyDaysList(ByVal takeAllTherapies As Boolean) As IList
        If takeAllTherapies Then
            Return PersistentMergedTherapyDaysList
        Else
            Return AdditionalTherapyDaysEntries
        End If
    End Function

    Function getPostcalculatedTherapyDay(ByVal expectedDay As TherapyDay) As TherapyDay
        Dim result As TherapyDay = Nothing
        Try
            ' Returns Nothing for a day without file paths, or when the day is not found in
            ' m_MergedTherapyDaysList after loading. Exceptions are logged and also give Nothing.
            If expectedDay.FilePathList.Count <> 0 Then
                Call DeviceFileData.LoadUpSelectedTherapydata(CType(expectedDay.FilePathList, ArrayList))
                ' Looks in m_MergedTherapyDaysList, also for days from the persistent list.
                Dim indexOfDay As Integer = m_MergedTherapyDaysList.IndexOf(expectedDay)
                If indexOfDay <> -1 Then
                    result = CType(m_MergedTherapyDaysList(indexOfDay), TherapyDay)
                Else
                    result = Nothing
                End If
            Else
                result = Nothing
            End If

        Catch ex As Exception
            log.ErrorFormat("error in method getPostcalculatedTherapyDay " & ex.ToString, ex.StackTrace)
        End Try
        Return result
    End Function

    Public ReadOnly Property ComplianceTherapyData() As IList
        Get
            Dim ComplianceTherapyDataList As New ArrayList
            Try
                If HasComplianceOrTherapyData Then
                    Dim index As Integer
                    Dim oParDay As ComplianceDay
                    ' Newest day first: therapy records of all days, then compliance records of
                    ' all days.
                    If Device.DataSource.ID = DeviceGroupId.PDB Or Device.DataSource.ID = DeviceGroupId.SD_Device Then
                        For index = PersistentMergedTherapyDaysList.Count - 1 To 0 Step -1
                            oParDay = CType(PersistentMergedTherapyDaysList(index), ComplianceDay)
                            For Each oChild As Compliance In oParDay.Therapies
                                ComplianceTherapyDataList.Add(oChild)
                            Next
                        Next
                    Else
                        For index = MergedTherapyDaysList.Count - 1 To 0 Step -1
                            oParDay = CType(MergedTherapyDaysList(index), ComplianceDay)
                            For Each oChild As Compliance In oParDay.Therapies
                                ComplianceTherapyDataList.Add(oChild)
                            Next
                        Next
                    End If
                    For index = ComplianceDaysList.Count - 1 To 0 Step -1
                        oParDay = CType(ComplianceDaysList(index), ComplianceDay)
                        For Each oChild As Compliance In oParDay.Therapies
                            ComplianceTherapyDataList.Add(oChild)
                        Next
                    Next
                End If
            Catch ex As Exception
                log.ErrorFormat("error while prepare data list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            End Try
            Return ComplianceTherapyDataList
        End Get
    End Property

    Private Shared m_therapyTimeFilter As EnumTherapyTimeFilter = EnumTherapyTimeFilter.NORMAL
    Public Shared Property TherapyTimeFilter() As EnumTherapyTimeFilter
        Get
            Return m_therapyTimeFilter
        End Get
        Set(ByVal value As EnumTherapyTimeFilter)
            ' No event is raised when the value is unchanged or there is no current device. The
            ' property is Shared, so all instances and subscribers see the same filter.
            If m_therapyTimeFilter <> value Then
                log.InfoFormat("change therapy filter mode to: {0}", value.ToString)
                m_therapyTimeFilter = value
                If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    RaiseEvent TherapyTimeFilterChanged()
                End If
            End If
        End Set
    End Property

    Private Shared m_eventFilterMode As EnumEventTimeFilter = EnumEventTimeFilter.None
    Public Shared Property EventFilterMode() As EnumEventTimeFilter
        Get
            Return m_eventFilterMode
        End Get
        Set(ByVal value As EnumEventTimeFilter)
            If m_eventFilterMode <> value Then
                log.InfoFormat("change event filter mode to: {0}", value.ToString)
                m_eventFilterMode = value
                If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    RaiseEvent EventTimeFilterChanged()
                End If
            End If
        End Set
    End Property

    Private m_statisticModel As TherapyStatistics
    Public ReadOnly Property StatisticModel() As TherapyStatistics
        Get
            Return m_statisticModel
        End Get
    End Property

#Region "interpretation of the logs"

    Public Sub clearMemoryLogs()
        ' mylock is Shared, so clears on different instances are serialised as well.
        ' ComplianceTherapyDelete handlers run while the lock is held.
        SyncLock mylock
            ' The additional lists, APC data and removed compliance records are not cleared here.
            m_MergedTherapyDaysList.Clear()
            m_PersistentMergedTherapyDaysList.Clear()
            m_EDSDayList.Clear()
            m_EDSaverageTable.Clear()

            m_THStherapyDaysList.Clear()

            m_complianceDaysList.Clear()
            m_complianceList.Clear()
            m_therapyList.Clear()
            clearOpenEzmEntries()
            RaiseEvent ComplianceTherapyDelete()
        End SyncLock
    End Sub

    Private Sub clearOpenEzmEntries()
        m_openEzmPressureList.Clear()
        m_openEzmSystemFlowList.Clear()
        m_openEzmBreathFlowList.Clear()
        m_openEzmRelativeBreathVolumeList.Clear()
        m_openEzmOxygenList.Clear()
        m_openEzmPulseList.Clear()
        m_openEzmOxygenDeviceStateList.Clear()
        m_openEzmFrequencyList.Clear()
        m_openEzmModeList.Clear()
        m_openEzmTidalVolumeList.Clear()
    End Sub

    ''' <summary>Methode bereitet die APC-Daten fuer die APC-View auf</summary>
    ''' <remarks></remarks>
    Public Sub interpretAPCLogs(ByVal APCRawData() As Byte, _
        ByVal DATfilesParameterHistory As Hashtable)

        Dim lastAPC_Entry As APC_Entry = Nothing
        Dim previousAPC_Entry As APC_Entry
        Dim i As Integer
        i = 0

        ' The list is cleared and the overview reset before the input checks, so missing data
        ' leaves an empty APC view.
        m_APCentryList.Clear()
        ' Setting -1 clears the overview, because no reference entry is found.
        SelectedAPC_Index = -1

        If DeviceModel.getInstance.CurrentDevice Is Nothing Then Exit Sub
        If APCRawData Is Nothing Or DATfilesParameterHistory Is Nothing Then
            log.InfoFormat(">> No APC data available. Stop preparing.")
            Exit Sub
        Else
            If DATfilesParameterHistory.Count = 0 Then
                log.InfoFormat(">> No DAT-File History Data available. Stop preparing APC-Data.")
                Exit Sub
            Else
                log.InfoFormat(">> APC data is available. Start preparing.")
            End If
        End If

        Try
            If Not APCRawData Is Nothing Then
                Dim firstHistoryEntryFound As Boolean = False
                ' Records are 13 bytes; a trailing partial record is ignored. Example: 40 bytes
                ' give records at 0, 13 and 26, and byte 39 is ignored.
                For ixAPC As Integer = 0 To APCRawData.Length - 13 Step 13
                    ' Records whose first byte is 0, or whose ID isIDvalid rejects, are skipped.
                    If APCRawData(ixAPC) <> 0 Then 'and the first byte is not bogus for the search of a first entry id with a valid DAT file parameter reference
                        If APC_Entry.isIDvalid(APCRawData(ixAPC)) Then

                            'tmp List for the collection of Entry data of one event
                            Dim tmpList() As Byte = New Byte(12) {}
                            System.Array.Copy(APCRawData, ixAPC, tmpList, 0, 13)

                            ' A record whose first byte is 144 is handled as a DAT-file reference.
                            ' Its bytes 9..12 hold the key into DATfilesParameterHistory.
                            If tmpList(0) = 144 Then ' it must be the initialised entry then:
                                Dim DATfileHistoryaddress As Integer = _
                                    ByteTools.decodeByte(tmpList, 9, 4, True)

                                ' A reference whose key is not in the history is skipped. Value
                                ' records are then still kept only if an earlier reference
                                ' matched.
                                If Not DATfilesParameterHistory(DATfileHistoryaddress) Is Nothing Then
                                    firstHistoryEntryFound = True
                                    m_APCentryList.Add(New APC_DATreference_Entry(tmpList, CType(DATfilesParameterHistory(DATfileHistoryaddress), Byte())))
                                    'Checking if there could be missing a APC_Enty of Kind 'Artificial change'
                                    'when the first entry afer at least one change entry is a history entry; 
                                    'this would probably be the case (because DAT-File really exists) when APC is off and hence history entry found
                                    If m_APCentryList.Count > 1 Then
                                        ' Two references in a row, or a reference right after an
                                        ' ArtificialLog entry, get an ArtificialLog entry appended
                                        ' after the new reference, with that reference's
                                        ' timestamp.
                                        previousAPC_Entry = CType(m_APCentryList(m_APCentryList.Count - 2), APC_Entry)
                                        If ((TypeOf m_APCentryList(m_APCentryList.Count - 1) Is APC_DATreference_Entry) And _
                                            (TypeOf m_APCentryList(m_APCentryList.Count - 2) Is APC_DATreference_Entry Or previousAPC_Entry.CurAPC_ID = APC_Entry_ID.ArtificialLog)) Then

                                            m_APCentryList.Add(New APC_Entry(APC_Entry_ID.ArtificialLog, CDate(m_APCentryList(m_APCentryList.Count - 1).CurTimeStamp), 0, 1))

                                        End If
                                    End If
                                End If
                            Else 'otherwise insert only the entries after the first history entry
                                ' Value records before the first matched reference are dropped, so
                                ' every list entry has a reference at or before its index.
                                If firstHistoryEntryFound Then
                                    lastAPC_Entry = New APC_Entry(tmpList)
                                    m_APCentryList.Add(lastAPC_Entry)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Selects the last value record, or the last entry when there are only references.
            If m_APCentryList.Count > 0 Then
                If Not lastAPC_Entry Is Nothing Then
                    SelectedAPC_Index = m_APCentryList.IndexOf(lastAPC_Entry)
                Else
                    SelectedAPC_Index = m_APCentryList.Count - 1
                End If
            Else 'insert a history entry
                ' With no usable records, the entry for the highest history key is shown alone.
                ' Keys are read as Integers and i starts at 0, so only keys above 0 replace it.
                For Each lastHisEntry As Integer In DATfilesParameterHistory.Keys
                    If i < lastHisEntry Then
                        i = lastHisEntry
                    End If
                Next
                m_APCentryList.Add(New APC_DATreference_Entry(i, CType(DATfilesParameterHistory(i), Byte())))
                SelectedAPC_Index = m_APCentryList.Count - 1
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method interpretAPCLogs " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary> create the APC parameter overview hashtable</summary>
    ''' <remarks></remarks>
    Private Sub createAPCparameterOverview(ByVal curAPC_ReferenceEventIndex As Integer)
        Dim paraValue As Integer
        Dim paraValueText As String
        Dim curAPC_ID As APC_Entry_ID
        Dim reference_Entry As APC_DATreference_Entry
        Try
            ' Cleared first, so -1 or a failure leaves an empty overview.
            m_APC_ParameterOverview.Clear()
            If DeviceModel.getInstance.CurrentDevice Is Nothing Then Exit Sub
            If curAPC_ReferenceEventIndex = -1 Then Exit Sub
            ' The index comes from getCorrespondingLastReferenceEntry, so the cast to
            ' APC_DATreference_Entry holds.
            reference_Entry = CType(m_APCentryList(curAPC_ReferenceEventIndex), APC_DATreference_Entry)
            If reference_Entry Is Nothing Then Exit Sub


            ' A failing parameter is logged and skipped while the others continue. A duplicate ID
            ' makes Hashtable.Add throw and is skipped the same way.
            For Each curAPC_ID In APC_OverviewParameter.CollectionArrangement
                Try
                    paraValue = reference_Entry(curAPC_ID)
                    paraValueText = APC_Entry.getConvertedValueStr(curAPC_ID, paraValue)
                    m_APC_ParameterOverview.Add(curAPC_ID, New APC_OverviewParameter(curAPC_ID, paraValueText))
                Catch ex As Exception
                    log.ErrorFormat("Error while assigning parameter data for the APC-View." & ex.ToString, ex.StackTrace)
                End Try
            Next

            'Set the initial value for parameter availability/validity:
            setParaValidity(reference_Entry(APC_Entry_ID.Mode))

        Catch ex As Exception
            log.ErrorFormat("Error in method createAPCparameterOverview " & ex.ToString, ex.StackTrace)

        End Try
    End Sub
    ''' <summary> Set the initial value for parameter availability/validity:</summary>
    ''' <remarks>by device variation, device specific</remarks>
    Private Sub setParaValidity(ByVal curMode As Integer)
        ' Marks which overview parameters apply to the mode and the current device. All parameters
        ' are reset to invalid first, so each call fully replaces the previous state. It runs
        ' again for every Mode record replayed in updateAPC_ParameterOverview.
        Try
            'Reset validity of all parameters to false (e.g. for the following current mode)
            For Each curAPC_OverviewPara As APC_OverviewParameter In m_APC_ParameterOverview.Values
                curAPC_OverviewPara.isValid = False
            Next

            'Set validity of parameters for the current mode:
            setAPCoverviewParameterValidity(APC_Entry_ID.Mode, True)
            Select Case curMode
                Case DeviceMode.CPAP.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.TherapiePressCPAP, True)
                    ' An RCIprotocolVersion above 0 switches the flex display to the resistance
                    ' parameters.
                    If DeviceModel.getInstance.CurrentDevice.RCIprotocolVersion > 0 Then
                        setAPCoverviewParameterValidity(APC_Entry_ID.I_FLEX_RESISTANCE, True)
                        setAPCoverviewParameterValidity(APC_Entry_ID.E_FLEX_RESISTANCE, True)
                    End If

                Case DeviceMode.FPAP.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.TherapiePressFlex, True)
                    ' FPAP below software version 3 shows FlexLevel; from version 3 on, the I/E
                    ' flex parameters are chosen by protocol version.
                    If DeviceModel.getInstance.CurrentDevice.SoftwareVersion < 3.0F Then  'DeviceFirmware.VERSION_3_00
                        setAPCoverviewParameterValidity(APC_Entry_ID.FlexLevel, True)
                    Else
                        If DeviceModel.getInstance.CurrentDevice.RCIprotocolVersion > 0 Then
                            setAPCoverviewParameterValidity(APC_Entry_ID.I_FLEX_RESISTANCE, True)
                            setAPCoverviewParameterValidity(APC_Entry_ID.E_FLEX_RESISTANCE, True)
                        Else
                            setAPCoverviewParameterValidity(APC_Entry_ID.IFLEX, True)
                            setAPCoverviewParameterValidity(APC_Entry_ID.EFLEX, True)
                        End If
                    End If

                Case DeviceMode.APAP.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.TherapiePressAPAP, True)

                    setAPCoverviewParameterValidity(APC_Entry_ID.ThreapiePressMaxAPAP, True)
                    setAPCoverviewParameterValidity(APC_Entry_ID.ThreapiePressMinAPAP, True)
                    setAPCoverviewParameterValidity(APC_Entry_ID.PressureSteepness, True)
                    If DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= 3.0F Then  'DeviceFirmware.VERSION_3_00
                        If DeviceModel.getInstance.CurrentDevice.RCIprotocolVersion > 0 Then
                            setAPCoverviewParameterValidity(APC_Entry_ID.I_FLEX_RESISTANCE, True)
                            setAPCoverviewParameterValidity(APC_Entry_ID.E_FLEX_RESISTANCE, True)
                        Else
                            setAPCoverviewParameterValidity(APC_Entry_ID.IFLEX, True)
                            setAPCoverviewParameterValidity(APC_Entry_ID.EFLEX, True)
                        End If
                    End If
                Case DeviceMode.BIPAPS.Value, DeviceMode.BIPAPST.Value, DeviceMode.BIPAPT.Value, DeviceMode.BIPAPPCV.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.InspPressure, True)
                    setAPCoverviewParameterValidity(APC_Entry_ID.ExpPressure, True)

                    setAPCoverviewParameterValidity(APC_Entry_ID.ISlope, True)
                    setAPCoverviewParameterValidity(APC_Entry_ID.ESlope, True)

                    ' The first listed device group gets no trigger parameters; all other devices
                    ' get them by mode.
                    Select Case DeviceModel.getInstance.CurrentDevice.ID
                        Case ObdeRa.devicedef.AcceptedDevices.POINT2ST20.ID, ObdeRa.devicedef.AcceptedDevices.ATMOVITALST20.ID _
                            , ObdeRa.devicedef.AcceptedDevices.ATMOVITALS20.ID _
                            , ObdeRa.devicedef.AcceptedDevices.POINT2S20.ID, ObdeRa.devicedef.AcceptedDevices.POINT2ST25.ID _
                            , ObdeRa.devicedef.AcceptedDevices.ATMOVITALST25.ID
                        Case Else
                            Select Case curMode
                                Case DeviceMode.BIPAPS.Value, DeviceMode.BIPAPST.Value
                                    setAPCoverviewParameterValidity(APC_Entry_ID.ITrigger, True)
                                    setAPCoverviewParameterValidity(APC_Entry_ID.ETrigger, True)
                                Case DeviceMode.BIPAPT.Value
                                    setAPCoverviewParameterValidity(APC_Entry_ID.Trigger, True)
                                    setAPCoverviewParameterValidity(APC_Entry_ID.ITrigger, True)
                            End Select
                    End Select


                    ' The second listed group adds target volume and additional pressure in
                    ' bilevel S, ST and T modes.
                    If (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.CARATETIST30.ID) Or _
                          (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETIST30.ID) Or _
                          (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETST30.ID) Or _
                          (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.TREND2ST30.ID) Or _
                          (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.MELODY4ST30.ID) Or _
                          (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ICARATETIST30.ID) Or _
                          (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ATMOIVORYST30.ID) Then
                        Select Case curMode
                            Case DeviceMode.BIPAPS.Value, DeviceMode.BIPAPST.Value, DeviceMode.BIPAPT.Value
                                setAPCoverviewParameterValidity(APC_Entry_ID.TargetVolume, True)
                                setAPCoverviewParameterValidity(APC_Entry_ID.AdditionalPressure, True)
                                If curMode = DeviceMode.BIPAPS.Value Or curMode = DeviceMode.BIPAPST.Value Then
                                    setAPCoverviewParameterValidity(APC_Entry_ID.MinInspiTime, True)
                                    setAPCoverviewParameterValidity(APC_Entry_ID.MaxInspiTime, True)
                                End If

                        End Select
                    End If
            End Select


            ' Frequency display: backup frequency in BIPAPS, respiration frequency in ST, T and
            ' PCV. The first listed group shows an inspiration ratio instead of the inspiration
            ' time.
            Select Case curMode
                Case DeviceMode.BIPAPS.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.BackupFrequency, True)
                Case DeviceMode.BIPAPST.Value, DeviceMode.BIPAPT.Value, DeviceMode.BIPAPPCV.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.RespiFrequenz, True)
                    Select Case DeviceModel.getInstance.CurrentDevice.ID
                        Case ObdeRa.devicedef.AcceptedDevices.POINT2ST20.ID, ObdeRa.devicedef.AcceptedDevices.ATMOVITALST20.ID _
                            , ObdeRa.devicedef.AcceptedDevices.ATMOVITALS20.ID _
                            , ObdeRa.devicedef.AcceptedDevices.POINT2S20.ID, ObdeRa.devicedef.AcceptedDevices.POINT2ST25.ID _
                            , ObdeRa.devicedef.AcceptedDevices.ATMOVITALST25.ID
                            setAPCoverviewParameterValidity(APC_Entry_ID.Inspiration_Ratio, True)
                        Case Else
                            setAPCoverviewParameterValidity(APC_Entry_ID.InspirationTime, True)
                    End Select
            End Select

            If curMode = DeviceMode.BIPAPST.Value Then
                setAPCoverviewParameterValidity(APC_Entry_ID.LatencyTime, True)
            End If

            setAPCoverviewParameterValidity(APC_Entry_ID.SoftStartTime, True)

            ' Every mode other than CPAP, APAP and FPAP uses the bilevel soft-start pressure.
            Select Case curMode
                Case DeviceMode.CPAP.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.SoftstartPressCPAP, True)
                Case DeviceMode.APAP.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.SoftstartPressAPAP, True)
                Case DeviceMode.FPAP.Value
                    setAPCoverviewParameterValidity(APC_Entry_ID.SoftstartPressFlex, True)
                Case Else
                    setAPCoverviewParameterValidity(APC_Entry_ID.SoftstartPressBilevel, True)
            End Select


            ' The listed devices hide the mask alert pressure difference.
            Select Case DeviceModel.getInstance.CurrentDevice.ID
                Case ObdeRa.devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, ObdeRa.devicedef.AcceptedDevices.POINT2CPAP.ID _
                    , ObdeRa.devicedef.AcceptedDevices.PRUEFENPOINT2.ID, ObdeRa.devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOVITALCPAP.ID, ObdeRa.devicedef.AcceptedDevices.CARAAUTOCPAP.ID _
                    , ObdeRa.devicedef.AcceptedDevices.CARACPAP.ID, ObdeRa.devicedef.AcceptedDevices.POINT2ST20.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOVITALST20.ID, ObdeRa.devicedef.AcceptedDevices.POINT2S20.ID _
                    , ObdeRa.devicedef.AcceptedDevices.POINT2ST25.ID, ObdeRa.devicedef.AcceptedDevices.ATMOVITALST25.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOVITALS20.ID
                Case Else
                    setAPCoverviewParameterValidity(APC_Entry_ID.MaskAlertPressureDifference, True)
            End Select
            setAPCoverviewParameterValidity(APC_Entry_ID.MaskAlertTime, True)

            setAPCoverviewParameterValidity(APC_Entry_ID.AutomaticStatus, True)
            setAPCoverviewParameterValidity(APC_Entry_ID.AutomaticDelayTime, True)

            ' The same device group hides the automatic pressure thresholds.
            Select Case DeviceModel.getInstance.CurrentDevice.ID
                Case ObdeRa.devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, ObdeRa.devicedef.AcceptedDevices.POINT2CPAP.ID _
                    , ObdeRa.devicedef.AcceptedDevices.PRUEFENPOINT2.ID, ObdeRa.devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOVITALCPAP.ID, ObdeRa.devicedef.AcceptedDevices.CARAAUTOCPAP.ID _
                    , ObdeRa.devicedef.AcceptedDevices.CARACPAP.ID, ObdeRa.devicedef.AcceptedDevices.POINT2ST20.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOVITALST20.ID, ObdeRa.devicedef.AcceptedDevices.POINT2S20.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOVITALS20.ID, ObdeRa.devicedef.AcceptedDevices.POINT2ST25.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOVITALST25.ID
                Case Else
                    setAPCoverviewParameterValidity(APC_Entry_ID.AutomaticPressThresholdOn, True)
                    setAPCoverviewParameterValidity(APC_Entry_ID.AutomaticPressThresholdOff, True)
            End Select

            ' Mask type is shown only for the listed devices, and only in CPAP or APAP.
            Select Case DeviceModel.getInstance.CurrentDevice.ID
                Case ObdeRa.devicedef.AcceptedDevices.CARATETIAUTO.ID, ObdeRa.devicedef.AcceptedDevices.VECTORETIAUTO.ID _
                    , ObdeRa.devicedef.AcceptedDevices.VECTORETAUTO.ID, ObdeRa.devicedef.AcceptedDevices.TREND2AUTO.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ATMOIVORYAUTO.ID, ObdeRa.devicedef.AcceptedDevices.VIVA4AUTO.ID _
                    , ObdeRa.devicedef.AcceptedDevices.ICARATETIAUTO.ID
                    If curMode = DeviceMode.CPAP.Value Or curMode = DeviceMode.APAP.Value Then
                        setAPCoverviewParameterValidity(APC_Entry_ID.MaskType, True)
                    End If
            End Select

            If (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.CARATETIST30.ID) Or _
                  (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETIST30.ID) Or _
                  (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETST30.ID) Or _
                  (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.TREND2ST30.ID) Or _
                  (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.MELODY4ST30.ID) Or _
                  (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ICARATETIST30.ID) Or _
                  (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.ATMOIVORYST30.ID) Then
                Select Case curMode
                    Case DeviceMode.BIPAPS.Value
                        setAPCoverviewParameterValidity(APC_Entry_ID.ParaMaskWithoutAirOutletAlert, True)
                        setAPCoverviewParameterValidity(APC_Entry_ID.ParaLowTidalVolumeAlert, True)
                        setAPCoverviewParameterValidity(APC_Entry_ID.ParaApnoeAlert, True)
                    Case DeviceMode.BIPAPST.Value, DeviceMode.BIPAPT.Value
                        setAPCoverviewParameterValidity(APC_Entry_ID.ParaMaskWithoutAirOutletAlert, True)
                        setAPCoverviewParameterValidity(APC_Entry_ID.ParaLowTidalVolumeAlert, True)
                End Select
            End If


            setAPCoverviewParameterValidity(APC_Entry_ID.FilterCounterDeleted, True)

            ' The listed devices show OperationTimeDeleted only when ServiceMode is 2 or more; all
            ' other devices always show it.
            If Not (((DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETAUTO.ID) Or
                     (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETFLEX.ID) Or
                     (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETS20.ID) Or
                     (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETST20.ID) Or
                     (DeviceModel.getInstance.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.VECTORETST30.ID)) And ServiceMode < 2) Then
                setAPCoverviewParameterValidity(APC_Entry_ID.OperationTimeDeleted, True)
            End If

            setAPCoverviewParameterValidity(APC_Entry_ID.TurbineTimeDeleted, True)
            setAPCoverviewParameterValidity(APC_Entry_ID.TherapieTimeDeleted, True)

        Catch ex As Exception
            log.ErrorFormat("Error in method setParaVisibilityInRightView " & ex.ToString, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' IDs missing from the overview are ignored.
    ''' </summary>
    Private Sub setAPCoverviewParameterValidity(ByVal curID As APC_Entry_ID, ByVal validity As Boolean)
        Dim curParameter As APC_OverviewParameter
        Try
            curParameter = CType(m_APC_ParameterOverview(curID), APC_OverviewParameter)
            If Not curParameter Is Nothing Then
                curParameter.isValid = validity
            End If
        Catch ex As Exception
            log.ErrorFormat("error in method setAPCoverviewParameterVisibility " & ex.ToString, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the nearest reference at or before curAPCeventIndex, or -1 for an input
    ''' of -1 or when there is none. An index past the end of the list throws, is logged, and gives
    ''' -1.
    ''' </summary>
    Private Function getCorrespondingLastReferenceEntry(ByVal curAPCeventIndex As Integer) As Integer
        Try
            For j As Integer = curAPCeventIndex To 0 Step -1
                If TypeOf (m_APCentryList(j)) Is APC_DATreference_Entry Then
                    Return j
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error in method getCorrespondingLastReferenceEntry " & ex.ToString, ex.StackTrace)
        End Try
        Return -1
    End Function

    Private Sub updateAPC_ParameterOverview(ByVal curAPC_ReferenceEventIndex As Integer, _
ByVal selectedAPCeventIndex As Integer)

        Dim refEntry As APC_OverviewParameter
        Dim apcValueEntry As APC_Entry
        Try
            ' Records after the reference up to the selection are replayed in list order, so the
            ' newest value for an ID wins. With reference -1 the overview is empty and nothing
            ' changes.
            For i As Integer = curAPC_ReferenceEventIndex + 1 To selectedAPCeventIndex
                apcValueEntry = CType(m_APCentryList(i), APC_Entry)

                refEntry = CType(m_APC_ParameterOverview(apcValueEntry.CurAPC_ID), APC_OverviewParameter)
                If Not refEntry Is Nothing Then
                    refEntry.valueText = apcValueEntry.ValueActualStr
                    ' A Mode record re-runs setParaValidity, so the parameters shown follow the
                    ' mode in effect at the selection.
                    If apcValueEntry.CurAPC_ID = APC_Entry_ID.Mode Then
                        setParaValidity(apcValueEntry.ValueActual)
                    End If
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error in method updateAPC_ParameterOverview " & ex.ToString, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>start prehandling of device logs, decide, if ths/tds/cia device</summary>
    ''' <param name="afirstEntry"></param>
    ''' <param name="aPath"></param>
    ''' <param name="curDeviceRawData"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)>
    Public Sub interpretDeviceLogs(ByVal afirstEntry As Boolean, ByVal aPath As String, ByVal curDeviceRawData As DeviceRawData)
        ' MethodImplOptions.Synchronized locks this instance for the whole call, so concurrent
        ' interpretDeviceLogs calls on one DeviceLogs run one after another.
        If DeviceModel.getInstance().CurrentDevice Is Nothing Then Exit Sub
        Dim curDevice As ObdeRa.devicedef.BreathDevice = DeviceModel.getInstance().CurrentDevice
        ' The TDS path handles SD devices and PDB devices that neither record therapy data nor
        ' have an extended therapy range. All other devices use the THS path.
        If (curDevice.DataSource.ID = DeviceGroupId.PDB And Not curDevice.CanTherapyDataRecording And curDevice.ExtendedTherapyUsageRange.Max <= 0) Or _
        curDevice.DataSource.ID = DeviceGroupId.SD_Device Then  'Device has no RTC = TDS 
            interpret_TDSDeviceLogs(afirstEntry, aPath, curDeviceRawData)
        Else
            interpret_THSDeviceLogs(afirstEntry, aPath, curDeviceRawData)
        End If
        curDevice = Nothing
    End Sub

    ''' <summary>interprets the therapy/efd/compliance logs</summary>
    Public Sub interpret_THSDeviceLogs(ByVal firstEntry As Boolean, ByVal curPath As String, ByVal aDeviceRawData As DeviceRawData)
        log.InfoFormat(">> starting preparing THS/COS/ev. EDS  and ev. merged EZM data, firstEntry: " + firstEntry.ToString)
        Dim changedCompliances As Boolean
        Dim changedTherapies As Boolean
        Dim changedCompliancesList As IList
        Dim mergedCompliances As IList
        Dim curCompliance As Compliance
        Dim missingTherapyDay As ComplianceDay
        Dim mergedComplianceDay As ComplianceDay
        Dim additionalDaysCount As Integer
        Dim dayIndex As Integer
        Dim newestCompliancesList As IList
        Dim newestTherapiesList As IList
        Dim firstEntryChangeTime As Date
        Dim therapyDayIndex As Integer
        Dim MergedTherapyDay As TherapyDay
        Dim thsTherapyDay As TherapyDay
        Dim therapyFromAllTherapies As Therapy
        Dim therapyDayFromAllTherapyDays As TherapyDay
        ' StartProcess resets the cancel flag only on a first entry, so a cancel stays in effect
        ' for later calls of the same series.
        StartProcess(firstEntry)

        ' A first entry starts a new series: the lists are emptied and the current device is
        ' cloned, so Device stays fixed even if DeviceModel switches devices meanwhile.
        If firstEntry Then
            m_additionalTherapyDaysList.Clear()
            m_additionalComplianceDaysList.Clear()
            clearMemoryLogs()
            m_parentDevice = CType(DeviceModel.getInstance().CurrentDevice.Clone, ObdeRa.devicedef.BreathDevice)
        End If
        ' Canceled is only set by cancel(), which has already cleared m_processRunning.
        If Canceled Then Return
        Dim buildPersistentData As Boolean
        Try
            firstEntryChangeTime = Date.Now
            buildPersistentData = False

            ' A file path means file data: certain event IDs are ignored, pressure is reduced, and
            ' days go to the persistent list together with their file paths.
            If curPath IsNot Nothing Then
                buildPersistentData = True
            End If

            changedTherapies = False

            newestTherapiesList = getTherapyList(buildPersistentData, aDeviceRawData)
            ' Only therapies newer than those already known are kept.
            Dim newTherapiesList As IList = getNewestTherapiesList(newestTherapiesList)
            If newTherapiesList.Count > 0 Then
                If firstEntry Then
                    ' The first call takes over the list object itself.
                    m_therapyList = newTherapiesList
                Else
                    For therapyIndex As Integer = 0 To newTherapiesList.Count - 1
                        m_therapyList.Add(newTherapiesList(therapyIndex))
                    Next
                End If
                changedTherapies = True
            Else
                log.DebugFormat(">> no new therapy data interpreted")
            End If
            ' Exit Sub still runs the Finally, which raises no event because Canceled is set.
            If Canceled Then Exit Sub 'stop device file interpretation

            changedCompliances = False
            changedCompliancesList = getComplianceList(aDeviceRawData)

            newestCompliancesList = getNewestComplianceList(changedCompliancesList)
            ' Compliance records are trimmed against the full therapy list. filterComplianceList
            ' can also remove the first entry of m_therapyList.
            mergedCompliances = filterComplianceList(m_therapyList, newestCompliancesList)
            If mergedCompliances.Count > 0 Then
                For Each curCompliance In mergedCompliances
                    m_complianceList.Add(curCompliance)
                Next
                changedCompliances = True
            Else
                log.DebugFormat(">> no new compliance data interpreted")
            End If

            If changedCompliances Then  'if compliance data changed, rebuild compliance days list

                If firstEntry Then ' first IP-Call for THS/COS/EDS-Data
                    ' On a first entry the compliance day list is replaced.
                    m_complianceDaysList = combineCompliance(mergedCompliances)
                Else 'next n IP-Calls for THS/COS/EDS-Data
                    ' On later calls, days already known get the new records appended and are
                    ' taken out of the additional list. Unknown days are appended to the main list
                    ' and stay in the additional list. Afterwards the additional list holds only
                    ' new days.
                    m_additionalComplianceDaysList = combineCompliance(mergedCompliances)
                    'looking for the corresponding day of the associated therapies for the compliance days to merge (if already known)
                    additionalDaysCount = m_additionalComplianceDaysList.Count
                    dayIndex = 0
                    Do While dayIndex < additionalDaysCount
                        missingTherapyDay = CType(m_additionalComplianceDaysList(dayIndex), ComplianceDay)
                        therapyDayIndex = m_complianceDaysList.IndexOf(missingTherapyDay) ' -1 when not found
                        If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                            mergedComplianceDay = CType(m_complianceDaysList(therapyDayIndex), ComplianceDay)
                            'Also the therapy events contained by this day has to be re-analyzed
                            For Each curCompliance In missingTherapyDay.Therapies
                                mergedComplianceDay.add(curCompliance)
                            Next
                            m_additionalComplianceDaysList.RemoveAt(dayIndex)
                            ' Compensates for the increment below after RemoveAt; the count
                            ' shrinks with it.
                            dayIndex = dayIndex - 1 'to compensate inkrement afterwards
                            additionalDaysCount = additionalDaysCount - 1
                        Else 'append new day with the same date to the merged therapyday list
                            m_complianceDaysList.Add(missingTherapyDay)
                        End If
                        dayIndex = dayIndex + 1
                    Loop
                End If
            End If

            ' EDS data is read only for these save types.
            If (DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS) Or _
                (DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS) Then
                interpretEDSdata(firstEntry, aDeviceRawData)
            End If
            'determine all therapy days of the current file vs. the merged therapy days.
            'Also the events which are starting within the range overlapping to the merged day have to be appended to the merged day:
            Dim mergedTherapyDays As IList = combineTherapies(newTherapiesList)
            'fill THS days list:
            For Each therapyDayFromAllTherapyDays In mergedTherapyDays
                ' The THS day list is always filled, whatever the data source.
                therapyDayIndex = m_THStherapyDaysList.IndexOf(therapyDayFromAllTherapyDays) ' -1 when not found
                If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                    thsTherapyDay = CType(m_THStherapyDaysList(therapyDayIndex), TherapyDay)
                    'Also the therapy events contained by this day has to be re-analyzed
                    For Each therapyFromAllTherapies In therapyDayFromAllTherapyDays.Therapies
                        thsTherapyDay.add(therapyFromAllTherapies)
                    Next
                Else 'append new day with the same date to the merged therapyday list
                    m_THStherapyDaysList.Add(therapyDayFromAllTherapyDays)
                End If
            Next

            'Integrating DATAbox Oxygen-Values into the ThreapyEventEntryList for THS Devices without relying on any DATAbox-File:
            Dim successfulDataAssigmentFromLogs As Boolean = False
            'Only examine SpO2-DATAbox data if Therapy data datapoint-DDI-IDs are not supported by the device 
            'OR device can give oxygen data via the EZM-client interface and therapy data are derivated from TDS data (like the PDB):
            If (Device.DataSource.ID = DeviceGroup.PDB.ID And Device.UsedTherapyRange.Max > 0) _
            Or Device.ExtendedTherapyUsageRange.Max > 0 Then 'Realtime Therapy Data rebuildable with the EZM or the Oxygen SD Memory Band 
                log.Info("Try to assign DATAbox-Data to THS-Data")
                ' Its result decides whether the predecessor file path is attached below.
                successfulDataAssigmentFromLogs = assignRealtimeOxygenValues(aDeviceRawData, mergedTherapyDays, buildPersistentData, curPath)
            End If

            If buildPersistentData Then 'take out all pressure breaks if TDS Therapy Data is available
                ' Runs after the realtime assignment, so merged realtime pressure values are
                ' reduced as well.
                ReducePressureData(mergedTherapyDays)
            End If

            ' Where a day is new, the additional list shares its day objects with the merged
            ' lists.
            m_additionalTherapyDaysList = mergedTherapyDays


            ' Polling data is merged into m_MergedTherapyDaysList; file data into
            ' m_PersistentMergedTherapyDaysList with file paths.
            If Not buildPersistentData Then 'this function is called from an IP-interpretation method.
                'determine all therapy days of the current file vs. the merged therapy days.
                'Also the events which are starting within the range overlapping to the merged day have to be appended to the merged day:
                For Each therapyDayFromAllTherapyDays In m_additionalTherapyDaysList
                    ' IndexOf matches via TherapyDay.Equals. A matching existing day receives the
                    ' therapies, and the new day object is not added.
                    therapyDayIndex = m_MergedTherapyDaysList.IndexOf(therapyDayFromAllTherapyDays) ' -1 when not found
                    If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                        MergedTherapyDay = CType(m_MergedTherapyDaysList(therapyDayIndex), TherapyDay)
                        'Also the therapy events contained by this day has to be re-analyzed
                        For Each therapyFromAllTherapies In therapyDayFromAllTherapyDays.Therapies
                            MergedTherapyDay.add(therapyFromAllTherapies)
                        Next
                    Else 'append new day with the same date to the merged therapyday list
                        m_MergedTherapyDaysList.Add(therapyDayFromAllTherapyDays)
                    End If
                Next
            Else 'keep every entry of the therapydays list on its day it belongs to,
                'because every therapy is normally recorded in persistent therapy memory (TDS-DeviceGroupData, persistent memory)
                'and therefore, the therapies are original always complete.
                'Therefore no neccessity to reaanlyze TDS-Data.
                'Also the events which are starting within the range overlapping to the merged day have 
                'to be appended to the merged day, if the therapy data is obtained from TDS device group data:
                For Each therapyDayFromAllTherapyDays In m_additionalTherapyDaysList
                    therapyDayIndex = m_PersistentMergedTherapyDaysList.IndexOf(therapyDayFromAllTherapyDays) ' -1 when not found
                    If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                        MergedTherapyDay = CType(m_PersistentMergedTherapyDaysList(therapyDayIndex), TherapyDay)
                        'Also the therapy events contained by this day has to be re-analyzed
                        For Each therapyFromAllTherapies In therapyDayFromAllTherapyDays.Therapies
                            MergedTherapyDay.add(therapyFromAllTherapies)
                        Next
                        'associate the filepath of the just resent therapy therapy day, 
                        'if the therapy day already exists in the
                        'EEProm and had been sended previously from another .TDx file:
                        MergedTherapyDay.addFilePath(curPath)
                    Else 'append new day with the same date to the merged therapyday list
                        'if the expecting current therapy day was changed because of assignRealtimeOxygenValues,
                        'associate the filepath of the predecessor therapy therapy day from the EEProm with the just resent therapy therapy day:
                        If successfulDataAssigmentFromLogs Then
                            ' Carried-over entries from the previous file landed in this day, so
                            ' that file is recorded as a source too.
                            therapyDayFromAllTherapyDays.addFilePath(m_PredecessorFilePath)
                        End If
                        'associate the filepath of the just resent therapy therapy day.
                        therapyDayFromAllTherapyDays.addFilePath(curPath)
                        'add the the just recieved therapy day to the merged therapy day list:
                        m_PersistentMergedTherapyDaysList.Add(therapyDayFromAllTherapyDays)
                    End If
                Next
                'save the current filepath for the next IP-call
                m_PredecessorFilePath = curPath

            End If

            ' An event is raised only when something changed: FirstNew... on the first call of a
            ' series, NextNew... on later calls.
            If changedCompliances Or changedTherapies Then 'therapy or compliance increased
                If firstEntry Then 'first IP Call (time away from last data fetching)
                    log.InfoFormat(">> interpreted ths: {0}, cos: {1}", MergedTherapyDaysList.Count, ComplianceDaysList.Count)
                    If Not Canceled Then RaiseEvent FirstNewComplianceTherapyInterpreted()
                Else 'not first IP Call (standalone inside the last InsertionPoint Time (Polling or SD-Card reader))
                    log.InfoFormat(">> interpreted ths: {0}, cos: {1}", AdditionalTherapyDaysEntries.Count, AdditionalComplianceDaysEntries.Count)
                    If Not Canceled Then RaiseEvent NextNewComplianceTherapyInterpreted()
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("error while determine compliance / therapy memory, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            ' Raised after every run that is not cancelled, also after an exception or when
            ' nothing changed.
            If Not Canceled Then RaiseEvent LogsComplianceTherapyInterpreted()
        End Try

        ' Not reached on Exit Sub or on the early Return.
        m_processRunning = False 'allow next usage of the method interpret_THSDeviceLogs() 

    End Sub

    ''' <summary>interprets the therapy/efd/compliance logs</summary>
    Public Sub interpret_TDSDeviceLogs(ByVal firstEntry As Boolean, ByVal curPath As String, ByVal aDeviceRawData As DeviceRawData)
        log.InfoFormat(">> starting preparing TDS/COS/ev. EDS from SD-Device-Data,  firstEntry: " + firstEntry.ToString)
        Dim changedCompliances As Boolean
        Dim changedTherapies As Boolean
        Dim changedCompliancesList As IList
        Dim mergedCompliances As IList
        Dim curCompliance As Compliance
        Dim missingTherapyDay As ComplianceDay
        Dim mergedComplianceDay As ComplianceDay
        Dim additionalDaysCount As Integer
        Dim dayIndex As Integer
        Dim newestCompliancesList As IList
        Dim newestTherapiesList As IList
        Dim firstEntryChangeTime As Date
        Dim therapyDayIndex As Integer
        Dim MergedTherapyDay As TherapyDay
        Dim thsTherapyDay As TherapyDay
        Dim therapyFromAllTherapies As Therapy
        Dim therapyDayFromAllTherapyDays As TherapyDay
        StartProcess(firstEntry)

        If firstEntry Then
            ' Removed compliance records only live for one series.
            m_RemovedCompliances.Clear()
            m_additionalTherapyDaysList.Clear()
            m_additionalComplianceDaysList.Clear()
            clearMemoryLogs()
            m_parentDevice = CType(DeviceModel.getInstance().CurrentDevice.Clone, ObdeRa.devicedef.BreathDevice)
        End If

        If Canceled Then Return
        Dim buildPersistentData As Boolean
        Try
            firstEntryChangeTime = Date.Now
            buildPersistentData = False

            If curPath IsNot Nothing Then
                buildPersistentData = True
                log.DebugFormat(">> Start preparing therapylogs from filedata: " + curPath)
            End If

            changedTherapies = False
            ' All therapies from the realtime data are taken on every call; there is no
            ' newest-only selection as on the THS path.
            newestTherapiesList = getTherapyListFromEZMdata(buildPersistentData, aDeviceRawData)
            Dim newTherapiesList As IList = newestTherapiesList
            If newTherapiesList.Count > 0 Then
                If firstEntry Then
                    m_therapyList = newTherapiesList
                Else
                    For therapyIndex As Integer = 0 To newTherapiesList.Count - 1
                        m_therapyList.Add(newTherapiesList(therapyIndex))
                    Next
                End If
                changedTherapies = True
            Else
                log.DebugFormat(">> no new therapy data interpreted")
            End If
            If Canceled Then Exit Sub 'stop device file interpretation

            changedCompliances = False
            changedCompliancesList = getComplianceList(aDeviceRawData)

            newestCompliancesList = getNewestComplianceList(changedCompliancesList)
            ' TDS compliance filtering also remembers the removed records in m_RemovedCompliances.
            mergedCompliances = filterTDS_SDComplianceList(m_therapyList, newestCompliancesList, m_RemovedCompliances)

            If mergedCompliances.Count > 0 Then
                For Each curCompliance In mergedCompliances
                    m_complianceList.Add(curCompliance)
                Next
                changedCompliances = True
            Else
                log.DebugFormat(">> no new compliance data interpreted")
            End If

            If changedCompliances Then  'if compliance data changed, rebuild compliance days list

                If firstEntry Then ' first IP-Call for COS/EDS-Data
                    m_complianceDaysList = combineCompliance(mergedCompliances)
                Else 'next n IP-Calls for COS/EDS-Data
                    m_additionalComplianceDaysList = combineCompliance(mergedCompliances)
                    'looking for the corresponding day of the associated therapies for the compliance days to merge (if already known)
                    additionalDaysCount = m_additionalComplianceDaysList.Count
                    dayIndex = 0
                    Do While dayIndex < additionalDaysCount
                        missingTherapyDay = CType(m_additionalComplianceDaysList(dayIndex), ComplianceDay)
                        therapyDayIndex = m_complianceDaysList.IndexOf(missingTherapyDay) ' -1 when not found
                        If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                            mergedComplianceDay = CType(m_complianceDaysList(therapyDayIndex), ComplianceDay)
                            'Also the therapy events contained by this day has to be re-analyzed
                            For Each curCompliance In missingTherapyDay.Therapies
                                mergedComplianceDay.add(curCompliance)
                            Next
                            m_additionalComplianceDaysList.RemoveAt(dayIndex)
                            dayIndex = dayIndex - 1 'to compensate inkrement afterwards
                            additionalDaysCount = additionalDaysCount - 1
                        Else 'append new day with the same date to the merged therapyday list
                            m_complianceDaysList.Add(missingTherapyDay)
                        End If
                        dayIndex = dayIndex + 1
                    Loop
                End If
            End If

            If (DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS) Or _
                (DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS) Then
                interpretEDSdata(firstEntry, aDeviceRawData)
            End If


            'determine all therapy days of the current file vs. the merged therapy days.
            'Also the events which are starting within the range overlapping to the merged day have to be appended to the merged day:
            Dim mergedTherapyDays As IList = combineTherapies(newestTherapiesList)

            If buildPersistentData Then 'take out all pressure breaks if TDS Therapy Data is available
                ' On this path pressure is reduced before the THS list is filled, and no realtime
                ' or oxygen assignment takes place.
                ReducePressureData(mergedTherapyDays)
            End If

            'fill THS days list:
            For Each therapyDayFromAllTherapyDays In mergedTherapyDays
                therapyDayIndex = m_THStherapyDaysList.IndexOf(therapyDayFromAllTherapyDays) ' -1 when not found
                If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                    thsTherapyDay = CType(m_THStherapyDaysList(therapyDayIndex), TherapyDay)
                    'Also the therapy events contained by this day has to be re-analyzed
                    For Each therapyFromAllTherapies In therapyDayFromAllTherapyDays.Therapies
                        thsTherapyDay.add(therapyFromAllTherapies)
                    Next
                Else 'append new day with the same date to the merged therapyday list
                    m_THStherapyDaysList.Add(therapyDayFromAllTherapyDays)
                End If
            Next

            m_additionalTherapyDaysList = mergedTherapyDays
            'fill additional therapy list:
            If Not buildPersistentData Then 'this function is called from an IP-interpretation method.
                'determine all therapy days of the current file vs. the merged therapy days.
                'Also the events which are starting within the range overlapping to the merged day have to be appended to the merged day:
                For Each therapyDayFromAllTherapyDays In m_additionalTherapyDaysList
                    therapyDayIndex = m_MergedTherapyDaysList.IndexOf(therapyDayFromAllTherapyDays) ' -1 when not found
                    If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                        MergedTherapyDay = CType(m_MergedTherapyDaysList(therapyDayIndex), TherapyDay)
                        'Also the therapy events contained by this day has to be re-analyzed
                        For Each therapyFromAllTherapies In therapyDayFromAllTherapyDays.Therapies
                            MergedTherapyDay.add(therapyFromAllTherapies)
                        Next
                    Else 'append new day with the same date to the merged therapyday list
                        m_MergedTherapyDaysList.Add(therapyDayFromAllTherapyDays)
                    End If
                Next
            Else 'keep every entry of the therapydays list on its day it belongs to,
                'because every therapy is normally recorded in persistent therapy memory (TDS-DeviceGroupData, persistent memory)
                'and therefore, the therapies are original always complete.
                'Therefore no neccessity to reaanlyze TDS-Data.
                'Also the events which are starting within the range overlapping to the merged day have 
                'to be appended to the merged day, if the therapy data is obtained from TDS device group data:
                For Each therapyDayFromAllTherapyDays In m_additionalTherapyDaysList
                    therapyDayIndex = m_PersistentMergedTherapyDaysList.IndexOf(therapyDayFromAllTherapyDays) ' -1 when not found
                    If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                        MergedTherapyDay = CType(m_PersistentMergedTherapyDaysList(therapyDayIndex), TherapyDay)
                        'Also the therapy events contained by this day has to be re-analyzed
                        For Each therapyFromAllTherapies In therapyDayFromAllTherapyDays.Therapies
                            MergedTherapyDay.add(therapyFromAllTherapies)
                        Next
                        'associate the filepath of the just resent therapy therapy day:
                        MergedTherapyDay.addFilePath(curPath)

                    Else 'append new day with the same date to the merged therapyday list
                        'associate the filepath of the just resent therapy therapy day:
                        therapyDayFromAllTherapyDays.addFilePath(curPath)

                        m_PersistentMergedTherapyDaysList.Add(therapyDayFromAllTherapyDays)
                    End If
                Next
            End If
            If changedCompliances Or changedTherapies Then 'therapy or compliance increased
                If firstEntry Then 'first IP Call (time away from last data fetching)
                    log.InfoFormat(">> interpreted ths: {0}, cos: {1}", MergedTherapyDaysList.Count, ComplianceDaysList.Count)
                    If Not Canceled Then RaiseEvent FirstNewComplianceTherapyInterpreted()
                Else 'not first IP Call (standalone inside the last InsertionPoint Time (Polling or SD-Card reader))
                    log.InfoFormat(">> interpreted ths: {0}, cos: {1}", AdditionalTherapyDaysEntries.Count, AdditionalComplianceDaysEntries.Count)
                    If Not Canceled Then RaiseEvent NextNewComplianceTherapyInterpreted()
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("error while determine TDS/ compliance/ EDS memory, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not Canceled Then RaiseEvent LogsComplianceTherapyInterpreted()
        End Try

        m_processRunning = False 'allow next usage of the method interpret_TDSDeviceLogs() 
    End Sub
    ''' <summary>Reduces the pressure event data in TDS-Data</summary>
    Private Sub ReducePressureData(ByRef OriginalTherapyDayList As IList)
        ' Merges each therapy's pressure entries into blocks of at least 200 s. Each full block
        ' becomes one 3-minute entry starting at the block start. Its value is the mean of the
        ' entries (counted, not time-weighted), or the block maximum on RCI bilevel devices.
        Try
            Dim maxPressure As Integer
            Dim tmpList As New ArrayList
            Dim LastEvent As TherapyDataEntry
            Dim FirstEvent As TherapyDataEntry
            Dim finalEventsList As IList
            maxPressure = 0
            finalEventsList = New ArrayList
            Dim pressurEntry As TherapyDataEntry
            Dim NewEntry As TherapyDataEntry
            Dim EndEntry As TherapyDataEntry
            Dim tmpDate As Date
            Dim tmpSpan As TimeSpan
            Dim spanSeconds As Double
            Dim average As Integer
            Dim singleentry As TherapyDataEntry
            Dim singleevent As TherapyDataEntry
            ' tmpList, maxPressure and finalEventsList are reset after each therapy, so blocks
            ' never cross therapies.
            For Each iDay As TherapyDay In OriginalTherapyDayList
                For Each iTherapy As Therapy In iDay.Therapies
                    For Each pressurEntry In iTherapy.PressureList
                        tmpList.Add(pressurEntry)
                        If maxPressure < pressurEntry.Data Then maxPressure = pressurEntry.Data
                        ' The block runs from the start of the first entry in tmpList to the end
                        ' of the last.
                        FirstEvent = CType(tmpList(0), TherapyDataEntry)
                        LastEvent = CType(tmpList(tmpList.Count - 1), TherapyDataEntry)

                        tmpDate = LastEvent.EndTime
                        tmpSpan = tmpDate.Subtract(FirstEvent.StartTime)
                        spanSeconds = tmpSpan.TotalSeconds
                        ' A block closes as soon as it spans 200 s or more. Example: entries 0-60
                        ' s at 10, 60-120 s at 12 and 120-210 s at 14 close at 210 s with value
                        ' 12.
                        If spanSeconds >= 200 Then
                            average = 0
                            If DeviceModel.getInstance.CurrentDevice.IsRCI_BILEVEL Then
                                average = maxPressure
                            Else
                                For Each singleentry In tmpList
                                    average = average + singleentry.Data
                                Next
                                ' CType rounds half to even: 25 / 2 = 12.5 becomes 12, and 27 / 2
                                ' = 13.5 becomes 14.
                                average = CType(average / tmpList.Count, Integer)
                            End If
                            NewEntry = New TherapyDataEntry(FirstEvent.StartTime, EventType.PRESSURE, average)
                            ' The merged entry is always 3 minutes long, whatever the length of
                            ' the block.
                            NewEntry.EndTime = NewEntry.StartTime.AddMinutes(3)
                            finalEventsList.Add(NewEntry)
                            tmpList.Clear()
                            maxPressure = 0
                            ' The remainder past the 3 minutes keeps the last entry's value. In
                            ' the example above that is 180-210 s at 14.
                            If NewEntry.EndTime.Ticks < LastEvent.EndTime.Ticks Then
                                EndEntry = New TherapyDataEntry(NewEntry.EndTime, EventType.PRESSURE, LastEvent.Data)
                                EndEntry.EndTime = LastEvent.EndTime
                                tmpSpan = EndEntry.EndTime.Subtract(EndEntry.StartTime)
                                spanSeconds = tmpSpan.TotalSeconds
                                ' A remainder of 200 s or more stays as its own entry; a shorter
                                ' one starts the next block.
                                If spanSeconds >= 200 Then
                                    finalEventsList.Add(EndEntry)
                                Else
                                    tmpList.Add(EndEntry)
                                    maxPressure = EndEntry.Data
                                End If
                            End If
                        End If
                    Next
                    ' A leftover block at the end of a therapy keeps its real end time instead of
                    ' 3 minutes.
                    If tmpList.Count > 0 Then
                        FirstEvent = CType(tmpList(0), TherapyDataEntry)
                        LastEvent = CType(tmpList(tmpList.Count - 1), TherapyDataEntry)
                        average = 0
                        If DeviceModel.getInstance.CurrentDevice.IsRCI_BILEVEL Then
                            average = maxPressure
                        Else
                            For Each singleevent In tmpList
                                average = average + singleevent.Data
                            Next
                            average = CType(average / tmpList.Count, Integer)
                        End If
                        NewEntry = New TherapyDataEntry(FirstEvent.StartTime, EventType.PRESSURE, average)
                        NewEntry.EndTime = LastEvent.EndTime
                        finalEventsList.Add(NewEntry)
                    End If
                    tmpList.Clear()
                    maxPressure = 0
                    ' finalEventsList is the same list object for every therapy and is cleared
                    ' right after this hand-over.
                    iTherapy.ReplacePressureEventList(finalEventsList)
                    finalEventsList.Clear()
                Next
            Next
        Catch ex As Exception
            log.ErrorFormat("Error in method ReducePressureData, " & ex.ToString, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>method reads the EDS data from the raw device data and writes the result to public variable (ListCollection)</summary>
    Private Sub interpretEDSdata(ByVal firstEntry As Boolean, ByVal curDeviceRawData As DeviceRawData)
        ' A first entry replaces the day list; later calls merge via getNewestEDSList. readEDSData
        ' refreshes the average table either way.
        Try
            Dim newestEDSList As IList
            newestEDSList = readEDSData(curDeviceRawData)

            If firstEntry Then
                m_EDSDayList = newestEDSList
            Else
                m_EDSDayList = getNewestEDSList(newestEDSList)
            End If
        Catch ex As Exception
            log.ErrorFormat("error in method interpretEDSdata ", ex.ToString, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>interprets the therapy/efd/compliance logs</summary>
    Public Sub interpretPartialDeviceLogs(ByVal firstEntry As Boolean, ByVal aDeviceLogsData As DeviceRawData)
        If DeviceModel.getInstance().CurrentDevice Is Nothing Then Exit Sub
        Dim curDevice As ObdeRa.devicedef.BreathDevice = DeviceModel.getInstance().CurrentDevice
        ' Same TDS/THS choice as interpretDeviceLogs.
        If (curDevice.DataSource.ID = DeviceGroupId.PDB And Not curDevice.CanTherapyDataRecording And curDevice.ExtendedTherapyUsageRange.Max <= 0) Or _
        curDevice.DataSource.ID = DeviceGroupId.SD_Device Then  'Device has no RTC = TDS 
            interpretPartial_TDSDeviceLogs(firstEntry, aDeviceLogsData)
        Else
            interpretPartial_THSDeviceLogs(firstEntry, aDeviceLogsData)
        End If
        curDevice = Nothing
    End Sub

    ''' <summary>interprets the therapy/efd/compliance logs</summary>
    Public Sub interpretPartial_TDSDeviceLogs(ByVal firstEntry As Boolean, ByVal aDeviceLogsData As DeviceRawData)
        If DeviceModel.getInstance().CurrentDevice Is Nothing Then Exit Sub
        ' Partial interpretation raises no events and never builds file data.
        StartProcess(firstEntry)

        ' Only the merged list is reset on a first entry; the compliance, EDS and persistent lists
        ' stay untouched.
        If firstEntry Then m_MergedTherapyDaysList.Clear()

        Try

            Dim buildPersistentDate As Boolean
            Dim therapyDayIndex As Integer
            Dim existingTherapyDay As TherapyDay
            Dim TherapyDayFromAllTherapyDays As TherapyDay

            buildPersistentDate = False
            Dim newestTherapiesList As IList = getTherapyListFromEZMdata(buildPersistentDate, aDeviceLogsData)
            Dim mergedTherapyDays As IList = combineTherapies(newestTherapiesList)

            ' On the TDS path, oxygen data is only assigned for PDB devices.
            If Me.Device.DataSource.ID = DeviceGroup.PDB.ID Then
                log.Info("Try to assign SpO2-DATAbox-Data to EZM-Data")
                assignRealtimeOxygenValues(aDeviceLogsData, mergedTherapyDays, buildPersistentDate, String.Empty)
            End If

            For Each TherapyDayFromAllTherapyDays In mergedTherapyDays
                therapyDayIndex = m_MergedTherapyDaysList.IndexOf(TherapyDayFromAllTherapyDays) ' -1 when not found
                If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                    existingTherapyDay = CType(m_MergedTherapyDaysList(therapyDayIndex), TherapyDay)
                    'Also the therapy events contained by this day has to be re-analyzed
                    For Each therapyFromAllTherapies As Therapy In TherapyDayFromAllTherapyDays.Therapies
                        existingTherapyDay.add(therapyFromAllTherapies)
                    Next
                Else 'append new day with the same date to the merged therapyday list
                    m_MergedTherapyDaysList.Add(TherapyDayFromAllTherapyDays)
                End If
            Next

        Catch ex As Exception
            log.ErrorFormat("error while determine TDS/ compliance memory, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        m_processRunning = False 'allow next usage of the method interpret_TDSDeviceLogs() 
    End Sub

    ''' <summary>interprets the therapy/efd/compliance logs</summary>
    Public Sub interpretPartial_THSDeviceLogs(ByVal firstEntry As Boolean, ByVal aDeviceLogsData As DeviceRawData)
        If DeviceModel.getInstance().CurrentDevice Is Nothing Then Exit Sub
        StartProcess(firstEntry)

        If firstEntry Then m_MergedTherapyDaysList.Clear()

        Try
            Dim buildPersistentData As Boolean
            Dim therapyDayIndex As Integer

            Dim existingTherapyDay As TherapyDay
            Dim TherapyDayFromAllTherapyDays As TherapyDay
            buildPersistentData = False
            Dim newestTherapiesList As IList = getTherapyList(buildPersistentData, aDeviceLogsData)

            Dim mergedTherapyDays As IList = combineTherapies(newestTherapiesList)

            If Me.Device.DataSource.ID = DeviceGroup.PDB.ID And Me.Device.UsedTherapyRange.Max > 0 _
            Or Me.Device.ExtendedTherapyUsageRange.Max > 0 Then    'Realtime Therapy Data rebuildable with the EZM or the Oxygen SD Memory Band 
                log.Info("Try to assign DATAbox-Data to THS-Data")
                assignRealtimeOxygenValues(aDeviceLogsData, mergedTherapyDays, buildPersistentData, String.Empty)
            End If

            For Each TherapyDayFromAllTherapyDays In mergedTherapyDays
                therapyDayIndex = m_MergedTherapyDaysList.IndexOf(TherapyDayFromAllTherapyDays) ' -1 when not found
                If therapyDayIndex <> -1 Then 'there exists already a day with the same date in the merged therapyday list
                    existingTherapyDay = CType(m_MergedTherapyDaysList(therapyDayIndex), TherapyDay)
                    'Also the therapy events contained by this day has to be re-analyzed
                    For Each therapyFromAllTherapies As Therapy In TherapyDayFromAllTherapyDays.Therapies
                        existingTherapyDay.add(therapyFromAllTherapies)
                    Next
                Else 'append new day with the same date to the merged therapyday list
                    m_MergedTherapyDaysList.Add(TherapyDayFromAllTherapyDays)
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error while determine compliance / therapy memory, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        m_processRunning = False 'allow next usage of the method interpret_THSDeviceLogs() 
    End Sub

    ''' <summary>shows if the logs interpretation is running</summary>
    ''' <remarks>only needed to avoid two parallel calls of the comp/ther interpretation methods</remarks>
    Public Shared ReadOnly Property ProcessRunning() As Boolean
        Get
            'allow interpretation via polling if no other importing processes running:
            Return m_processRunning
        End Get
    End Property

    ''' <summary>canceling of the log interpretation; maybe obsolet when using background thread</summary>
    Public Shared ReadOnly Property Canceled() As Boolean
        Get
            Return m_canceled
        End Get
    End Property

    ''' <summary>canceling of the log interpretation; maybe obsolet when using background thread</summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)>
    Public Shared Sub cancel()
        ' Only acts while a run is marked as running. ProcessRunning reports False at once, before
        ' the running work sees Canceled.
        If m_processRunning Then
            m_canceled = True
            m_processRunning = False
        End If
    End Sub

    ''' <summary>start process: initialize variables</summary>
    ''' <param name="startFirst"></param>
    ''' <remarks></remarks>
    Private Sub StartProcess(ByVal startFirst As Boolean)
        If startFirst Then m_canceled = False
        ' m_processRunning and m_canceled are Shared, so one run or one cancel affects all
        ' instances.
        m_processRunning = True
    End Sub

#End Region

#Region "returns private variables"

    ''' <summary>search time span = time range of the given list</summary>
    Public Shared Function getTimeRangeOfListEntries(ByVal aList As List(Of TherapyEventEntry)) As TimeRange
        ' Returns the range from the first start to the last end. An empty list gives the default
        ' Date at both ends.
        Dim firstDate, lastDate As Date
        If aList.Count > 0 Then
            firstDate = aList(0).StartTime
            ' An open last entry (EndTime ticks = 0) is not used. The end of the entry before it
            ' is used instead, or the start for a single entry.
            If aList(aList.Count - 1).EndTime.Ticks > 0 Then
                lastDate = aList(aList.Count - 1).EndTime
            Else
                If aList.Count > 1 Then
                    lastDate = aList(aList.Count - 2).EndTime
                Else
                    lastDate = firstDate
                End If
            End If
        End If
        Return New TimeRange(firstDate, lastDate)
    End Function

    ''' <summary>informs the attached GUIs, that a new therapy day was selected in an instance</summary>
    Public Sub callTherapyDaySelectionEvent()
        RaiseEvent TherapyDaySelected()
    End Sub

    ''' <summary>search corresponding computed day in compliance-AND-therapy list and set its time to the therapy time</summary>
    Private Function getCorrespondingComplianceDay(ByVal aCompliance As Compliance) As ComplianceDay
        Dim result As ComplianceDay = Nothing
        Dim aCopliDay As ComplianceDay
        Dim curDate As Date
        ' Returns the compliance day whose Start equals the day date of the compliance start.
        ' Returns Nothing for a Nothing input or when there is no match.
        If aCompliance IsNot Nothing Then
            curDate = TherapyDay.getTherapyDaysDateOf(aCompliance.StartTime, True)
            For Each aCopliDay In ComplianceDaysList
                If aCopliDay.Start.Equals(curDate) Then
                    result = aCopliDay
                    Exit For
                End If
            Next
        End If
        Return result
    End Function
#End Region
#Region "holen der Therapie-, Compliance& EDS-Liste"
    ''' <summary> Integrating DATAbox Oxygen-Values into the ThreapyEventEntryList for THS Devices without relying on any DATAbox-File</summary>
    ''' <param name="realtimeOrOxygenLogs">Die DeviceRawData mit den Zeitdaten/Object No 8xH des MELODY</param>
    ''' <param name="newestTherapyDayList">The list with the Therapy days consisting from the Realtime,Therapy and Oxygen Logs to be updated</param>
    ''' <remarks>
    ''' Dirty code:<br></br>
    ''' The following code modifies first the Events of the newest therapy days (huge loops) and than appends the events to the internl lists 
    ''' m_openEzmPressureList,m_openEzmBreathFlowList and m_openEzmOxygenList, where the old events had been deleted and the code scrips again for each new
    ''' incoming therapy day. A future appoach could be, to modify always first the events in the internal list and only pipeline changes into the newestTherapyDayList.
    ''' According to the looping time of the code with handling proporly the findings in close sections without unwanted lock out of the GUI, it could not yet be finish,
    ''' but should be on a shorter roadmap.
    ''' </remarks>
    Private Function assignRealtimeOxygenValues(ByVal realtimeOrOxygenLogs As DeviceRawData, ByVal newestTherapyDayList As IList, ByVal buildPersistentData As Boolean, ByVal curPath As String) As Boolean
        ' Builds entry lists from realtime data (pressure, system flow, breath flow, relative
        ' breath volume, frequency, mode, tidal volume) and from oxygen data (oxygen, pulse,
        ' device state). It writes them into the overlapping therapies of newestTherapyDayList and
        ' keeps unmatched new entries for the next call. The result only says whether entries
        ' carried over from the previous call were written.
        Dim foundNewDatainEZM As Boolean = False
        Try
            If Canceled Then Return False 'Abort loading files immediately
            ' Each source is cut at its first 255 before parsing.
            Dim realTimePreSortedBytes As Byte() = getPresortedEzmOrOxygenData(realtimeOrOxygenLogs.RawRealTimeData)
            ' Realtime data supplies only the therapy kinds and oxygen data only the oxygen kinds.
            ' Other kinds in either source are ignored by the loops below.
            Dim interpretedEntrySet As IList = getInterpretedHeaderList(MemoryKind.THERAPY, realTimePreSortedBytes, buildPersistentData)

            Dim realTimePreSortedBytesSD As Byte() = getPresortedEzmOrOxygenData(realtimeOrOxygenLogs.RawOxygenData)
            Dim SDinterpretedEntrySet As IList = getInterpretedHeaderList(MemoryKind.THERAPY, realTimePreSortedBytesSD, buildPersistentData)

            'm_openEzmPressureList, m_openEzmBreathFlowList and m_openEzmOxygenList can contain 0,1 or maximum two events 
            'and therefore the count value refers to the index of the last list element
            'm_openEzmPressureList and m_openEzmBreathFlowList are only fed with the current SD Card data

            ' Previous oxygen device-state bit mask. It starts at 0, so the first state event
            ' opens every state it has set.
            Dim lastEventValue As Long = 0

            Dim NEWEZMpressureEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMSystemFlowEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMBreathFlowEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMRelativeBreathVolumeEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMOxygenEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMPulseEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMOxygenDeviceStateEntries As New List(Of TherapyEventEntry)

            Dim NEWEZMFrequencyEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMModeEntries As New List(Of TherapyEventEntry)
            Dim NEWEZMTidalVolumeEntries As New List(Of TherapyEventEntry)

            ' Entries are built in data order. Each new entry ends the previous entry of its kind
            ' at its own start time. The last entry of every list stays open until
            ' overwriteTHSdataWithEZMdata sets its end.
            For Each curTherHead As TherapyHeader In interpretedEntrySet
                For Each curEvent As IEvent In curTherHead.Events
                    If TypeOf curEvent Is DataEventEntry Then
                        Dim ezmDataEventEntry As DataEventEntry = CType(curEvent, DataEventEntry)

                        If ezmDataEventEntry.Kind = DataKind.MASK_PRESSURE Then
                            If NEWEZMpressureEntries.Count > 0 Then
                                'Assigure that the (StartTim of the just adding entry - EndTime of the entry of the ElementAdd to the list before) = 4 Seconds
                                'and adjust the .EndTime of the last added list entry otherwise 
                                Dim endPressureEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMpressureEntries(NEWEZMpressureEntries.Count - 1)
                                ' Example: samples at 0 s and 4 s give an entry 0-4 s and an open
                                ' entry from 4 s.
                                endPressureEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMpressureEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.PRESSURE, CInt(ezmDataEventEntry.Value)))
                        ElseIf ezmDataEventEntry.Kind = DataKind.MIDDLE_SYSTEM_FLOW Then
                            If NEWEZMSystemFlowEntries.Count > 0 Then
                                'Assigure that the (StartTim of the just adding entry - EndTime of the entry of the ElementAdd to the list before) = 4 Seconds
                                'and adjust the .EndTime of the last added list entry otherwise 
                                Dim endSystemFlowEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMSystemFlowEntries(NEWEZMSystemFlowEntries.Count - 1)
                                endSystemFlowEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMSystemFlowEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.MIDDLE_SYSTEM_FLOW, CInt(ezmDataEventEntry.Value)))
                        ElseIf ezmDataEventEntry.Kind = DataKind.EZM_BREATH_FLOW_CURRENT Then
                            If NEWEZMBreathFlowEntries.Count > 0 Then
                                Dim endEzmBreathFlowEntryBeforeNewAdd As TherapyEventEntry = NEWEZMBreathFlowEntries(NEWEZMBreathFlowEntries.Count - 1)
                                endEzmBreathFlowEntryBeforeNewAdd.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMBreathFlowEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.BREATH_FLOW, CInt(ezmDataEventEntry.Value)))

                        ElseIf ezmDataEventEntry.Kind = DataKind.EZM_RELATIVE_BREATH_VOLUME Then
                            If NEWEZMRelativeBreathVolumeEntries.Count > 0 Then
                                Dim endEZMrelBreathVolEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMRelativeBreathVolumeEntries(NEWEZMRelativeBreathVolumeEntries.Count - 1)
                                endEZMrelBreathVolEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMRelativeBreathVolumeEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.RELATIVE_BREATH_VOLUME, CInt(ezmDataEventEntry.Value)))
                        ElseIf ezmDataEventEntry.Kind = DataKind.EZM_FREQUENCY Then
                            If NEWEZMFrequencyEntries.Count > 0 Then
                                Dim endEZMfrequencyEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMFrequencyEntries(NEWEZMFrequencyEntries.Count - 1)
                                endEZMfrequencyEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMFrequencyEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.FREQUENCY, CInt(ezmDataEventEntry.Value)))

                        ElseIf ezmDataEventEntry.Kind = DataKind.EZM_MODE Then
                            If NEWEZMModeEntries.Count > 0 Then
                                Dim endEZMmodeEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMModeEntries(NEWEZMModeEntries.Count - 1)
                                endEZMmodeEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMModeEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.MODE, CInt(ezmDataEventEntry.Value)))

                        ElseIf ezmDataEventEntry.Kind = DataKind.EZM_TIDAL_VOLUME Then
                            If NEWEZMTidalVolumeEntries.Count > 0 Then
                                Dim endEZMtidalVolumeEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMTidalVolumeEntries(NEWEZMTidalVolumeEntries.Count - 1)
                                endEZMtidalVolumeEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMTidalVolumeEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.TIDAL_VOLUME, CInt(ezmDataEventEntry.Value)))

                        End If

                    End If
                Next
            Next

            For Each curTherHead As TherapyHeader In SDinterpretedEntrySet
                For Each curEvent As IEvent In curTherHead.Events
                    If TypeOf curEvent Is DataEventEntry Then
                        Dim ezmDataEventEntry As DataEventEntry = CType(curEvent, DataEventEntry)


                        If ezmDataEventEntry.Kind = DataKind.OXYGEN_VALUE_QUALITY Then
                            If NEWEZMOxygenEntries.Count > 0 Then
                                Dim endEZMOxygenEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMOxygenEntries(NEWEZMOxygenEntries.Count - 1)
                                endEZMOxygenEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMOxygenEntries.Add(New OxygenDataEntry(curEvent.Time, EventType.OXYGEN, CInt(ezmDataEventEntry.Value)))
                        ElseIf ezmDataEventEntry.Kind = DataKind.OXYGEN_PULS Then
                            If NEWEZMPulseEntries.Count > 0 Then
                                Dim endEZMpulseEntryBeforeNewAddOne As TherapyEventEntry = NEWEZMPulseEntries(NEWEZMPulseEntries.Count - 1)
                                endEZMpulseEntryBeforeNewAddOne.EndTime = ezmDataEventEntry.Time
                            End If
                            NEWEZMPulseEntries.Add(New TherapyDataEntry(curEvent.Time, EventType.PULS, CInt(ezmDataEventEntry.Value)))
                        ElseIf ezmDataEventEntry.Kind = DataKind.OXYGEN_DEVICE_STATE Then
                            ' The device state is a bit mask; its changes are turned into start
                            ' and end entries per state.
                            addOxygenStateEntries(ezmDataEventEntry, lastEventValue, NEWEZMOxygenDeviceStateEntries)
                            ' Must follow the call, because the next state event is compared
                            ' against this value.
                            lastEventValue = ezmDataEventEntry.Value
                        End If

                    End If
                Next
            Next
            log.InfoFormat(">> found new ezm entries from SD-Card; Count of: breath: {0}, oxygen: {1}, pressure: {2}, pulse: {3}, sf: {4}, rav: {5}, freuqenz: {6}, Mode: {7}, TidalVolume: {8}", NEWEZMBreathFlowEntries.Count, NEWEZMOxygenEntries.Count, NEWEZMpressureEntries.Count, NEWEZMPulseEntries.Count, NEWEZMSystemFlowEntries.Count, NEWEZMRelativeBreathVolumeEntries.Count, NEWEZMFrequencyEntries.Count, NEWEZMModeEntries.Count, NEWEZMTidalVolumeEntries.Count)

            'Beware: The following actions destroys eventEntries that should not appear eventually in hostel/clinic mode.
            If Me.Device.ExtendedTherapyUsageRange.Max > 0 Then
                'This deleting is done to achieve a consistent EZM/SDcard flowchart in the left therapy view
                For ithDayToClear As Integer = newestTherapyDayList.Count - 1 To 0 Step -1
                    ' Only with an extended therapy range: breath flow, pressure, relative breath
                    ' volume and system flow of all therapies are discarded first, so the realtime
                    ' values replace them instead of mixing.
                    Dim iDayToclear As TherapyDay = CType(newestTherapyDayList(ithDayToClear), TherapyDay)
                    For iTherapy As Integer = iDayToclear.Therapies.Count - 1 To 0 Step -1
                        Dim curTherapy As Therapy = CType(iDayToclear.Therapies(iTherapy), Therapy)
                        curTherapy.discardEventList(EventType.BREATH_FLOW)
                        curTherapy.discardEventList(EventType.PRESSURE)
                        curTherapy.discardEventList(EventType.RELATIVE_BREATH_VOLUME)
                        curTherapy.discardEventList(EventType.MIDDLE_SYSTEM_FLOW)
                    Next
                Next
            End If

            ' First pass uses the entries left open from the previous call. Its result is what
            ' this function returns, and it decides whether the predecessor file path is attached.
            foundNewDatainEZM = overwriteTHSdataWithEZMdata(newestTherapyDayList, m_openEzmBreathFlowList, m_openEzmOxygenList, _
m_openEzmOxygenDeviceStateList, _
m_openEzmPressureList, m_openEzmPulseList, m_openEzmRelativeBreathVolumeList, m_openEzmSystemFlowList, _
m_openEzmFrequencyList, m_openEzmModeList, m_openEzmTidalVolumeList)
            ' The second pass uses the new entries. Afterwards the carried-over lists are cleared,
            ' so carried entries are tried exactly once more.
            Dim SDdataMerged As Boolean = False

            'because Pressure Data of the previous memory call has been already assigned,
            'the calculation for the real time and the available SD memory band has to be repeated. 
            SDdataMerged = overwriteTHSdataWithEZMdata(newestTherapyDayList, _
    NEWEZMBreathFlowEntries, NEWEZMOxygenEntries, NEWEZMOxygenDeviceStateEntries, _
    NEWEZMpressureEntries, NEWEZMPulseEntries, NEWEZMRelativeBreathVolumeEntries, NEWEZMSystemFlowEntries, _
    NEWEZMFrequencyEntries, NEWEZMModeEntries, NEWEZMTidalVolumeEntries)
            'clear the already assigned therapy pressures to the therapy day list; otherwise they would 
            'overwrite the important SD pressure values with the free of consying realtime data
            clearOpenEzmEntries()

            'If overwriting of the realtime ezm values by the DATAbox/SD card data had been successful, 
            'the overlapping Parts are taken away from currentTherapyList otherwise they are stored for 
            'the next round to merge with more probable overlapping parts from the next SD Card/ DATA Box:
            If Not SDdataMerged Then
                ' New entries are kept only if none of them matched a therapy. If any kind
                ' matched, all new kinds are dropped.
                m_openEzmPressureList.AddRange(NEWEZMpressureEntries)
                m_openEzmSystemFlowList.AddRange(NEWEZMSystemFlowEntries)
                m_openEzmBreathFlowList.AddRange(NEWEZMBreathFlowEntries)
                m_openEzmRelativeBreathVolumeList.AddRange(NEWEZMRelativeBreathVolumeEntries)
                m_openEzmOxygenList.AddRange(NEWEZMOxygenEntries)
                m_openEzmPulseList.AddRange(NEWEZMPulseEntries)
                m_openEzmOxygenDeviceStateList.AddRange(NEWEZMOxygenDeviceStateEntries)

                m_openEzmFrequencyList.AddRange(NEWEZMFrequencyEntries)
                m_openEzmModeList.AddRange(NEWEZMModeEntries)
                m_openEzmTidalVolumeList.AddRange(NEWEZMTidalVolumeEntries)


            End If


        Catch ex As Exception
            log.ErrorFormat("Error in method assignRealtimeOxygenValues " & ex.ToString, ex.StackTrace)
        End Try
        ' Also False when cancelled, or on an exception before the first pass.
        Return foundNewDatainEZM
    End Function

    ''' <summary>Replaces the SD data events with the EZM data events in THS Data</summary>
    ''' <param name="newestTherapyDayList">The therapy day list which holds Therapy entries to rebuild with the realtime data</param>
    ''' <param name="curEzmOxygenList">List with Data Entry Events to feed the oxygene therapy data with. CAUTION: function does the adjustment of the timerange of the first and last item by itself!</param>
    ''' <param name="curEzmPressureList">List with Data Entry Events to feed the pressure therapy data with</param>
    ''' <param name="curEzmPulseList">List with Data Entry Events to feed the pulse rate therapy data with</param>
    ''' <returns>True, if the Therapy hat been overwriten with the EZM-Data, else False</returns>
    ''' <remarks>The timestamp of the first consumed value of curEzmOxygenList, which the method (consume one at a time) has to overwrite a SD-Card value, is expanded to the timestamp of the first SD-Card value</remarks>
    Private Function overwriteTHSdataWithEZMdata(ByVal newestTherapyDayList As IList, _
    ByVal curEzmBreathFlowList As List(Of TherapyEventEntry), ByVal curEzmOxygenList As List(Of TherapyEventEntry), ByVal curEzmOxygenDeviceStateList As List(Of TherapyEventEntry), _
    ByVal curEzmPressureList As List(Of TherapyEventEntry), ByVal curEzmPulseList As List(Of TherapyEventEntry), _
    ByVal curEzmRelativeBreathVolumeList As List(Of TherapyEventEntry), _
    ByVal curEzmSystemFlowList As List(Of TherapyEventEntry), ByVal curEzmFrequencyList As List(Of TherapyEventEntry), _
    ByVal curEzmModeList As List(Of TherapyEventEntry), ByVal curEzmTidalVolumeList As List(Of TherapyEventEntry) _
    ) As Boolean
        ' Writes each entry list into every therapy whose time range overlaps the list's range.
        ' Returns True if any list overlapped any therapy.
        Dim foundNewDatainEZM As Boolean = False
        Try

            ' An empty list gives a range from the default Date to the default Date.
            Dim breathFlowRange As TimeRange = getTimeRangeOfListEntries(curEzmBreathFlowList)
            Dim oxygenValueRange As TimeRange = getTimeRangeOfListEntries(curEzmOxygenList)
            Dim oxygenDeviceStateRange As TimeRange = getTimeRangeOfListEntries(curEzmOxygenDeviceStateList)
            Dim curEZMpressureRange As TimeRange = getTimeRangeOfListEntries(curEzmPressureList)
            Dim pulseRange As TimeRange = getTimeRangeOfListEntries(curEzmPulseList)
            Dim relativeBreathVolumenRange As TimeRange = getTimeRangeOfListEntries(curEzmRelativeBreathVolumeList)
            Dim systemFlowRange As TimeRange = getTimeRangeOfListEntries(curEzmSystemFlowList)

            Dim frequencyRange As TimeRange = getTimeRangeOfListEntries(curEzmFrequencyList)
            Dim modeRange As TimeRange = getTimeRangeOfListEntries(curEzmModeList)
            Dim tidalVolumeRange As TimeRange = getTimeRangeOfListEntries(curEzmTidalVolumeList)

            Dim curTherMergedDay As TherapyDay
            Dim curTher As Therapy

            Dim ezmBreathFlowEvent, ezmPressureEvent As TherapyEventEntry
            Dim ezmOxygenEvent As TherapyEventEntry
            Dim ezmOxygenDeviceStateEvent As TherapyEventEntry
            Dim curRange As TimeRange
            Dim ezmRelativeBreathVolumeEvent As TherapyEventEntry
            Dim ezmPulseEvent As TherapyEventEntry
            Dim ezmSystemFlowEvent As TherapyEventEntry

            Dim ezmFrequencyEvent As TherapyEventEntry
            Dim ezmModeEvent As TherapyEventEntry
            Dim ezmTidalVolumeEvent As TherapyEventEntry


            ' Days and therapies are visited newest first.
            For indexThersDay As Integer = newestTherapyDayList.Count - 1 To 0 Step -1
                curTherMergedDay = CType(newestTherapyDayList(indexThersDay), TherapyDay)
                For indexTher As Integer = curTherMergedDay.Therapies.Count - 1 To 0 Step -1

                    curTher = CType(curTherMergedDay.Therapies(indexTher), Therapy)
                    curRange = New TimeRange(curTher.StartTime, curTher.EndTime)

                    'Scan the last member of the EzmBreathFlowList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(breathFlowRange) Then
                        ' Only the last, still-open entry is adjusted: its end becomes the therapy
                        ' end, or its own start if it starts later. The entry is changed in place,
                        ' so each further overlapping therapy sets it again.
                        ezmBreathFlowEvent = CType(curEzmBreathFlowList(curEzmBreathFlowList.Count - 1), TherapyEventEntry)
                        ezmBreathFlowEvent.EndTime = IIf(ezmBreathFlowEvent.StartTime > curRange.TimeUntil, ezmBreathFlowEvent.StartTime, curRange.TimeUntil)
                        ' The whole list is passed, not only the part that overlaps this therapy.
                        curTher.overwriteEventEntries(curEzmBreathFlowList, EventType.BREATH_FLOW)
                        foundNewDatainEZM = True
                    End If

                    'Scan the last member of the EzmOxygenList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(oxygenValueRange) Then
                        ezmOxygenEvent = CType(curEzmOxygenList(curEzmOxygenList.Count - 1), TherapyEventEntry)
                        ezmOxygenEvent.EndTime = IIf(ezmOxygenEvent.StartTime > curRange.TimeUntil, ezmOxygenEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmOxygenList, EventType.OXYGEN)
                        foundNewDatainEZM = True
                    End If

                    'Scan the last member of the EzmOxygenStateList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(oxygenDeviceStateRange) Then
                        ezmOxygenDeviceStateEvent = CType(curEzmOxygenDeviceStateList(curEzmOxygenDeviceStateList.Count - 1), TherapyEventEntry)
                        ezmOxygenDeviceStateEvent.EndTime = IIf(ezmOxygenDeviceStateEvent.StartTime > curRange.TimeUntil, ezmOxygenDeviceStateEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmOxygenDeviceStateList, EventType.OXYGEN_DEVICE_STATE)
                        foundNewDatainEZM = True
                    End If

                    'Scan the last member of the EzmPressureList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(curEZMpressureRange) Then
                        ezmPressureEvent = CType(curEzmPressureList(curEzmPressureList.Count - 1), TherapyEventEntry)
                        ezmPressureEvent.EndTime = IIf(ezmPressureEvent.StartTime > curRange.TimeUntil, ezmPressureEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmPressureList, EventType.PRESSURE)
                        foundNewDatainEZM = True
                    End If

                    'Scan the last member of the EzmPulseList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(pulseRange) Then
                        ezmPulseEvent = CType(curEzmPulseList(curEzmPulseList.Count - 1), TherapyEventEntry)
                        ezmPulseEvent.EndTime = IIf(ezmPulseEvent.StartTime > curRange.TimeUntil, ezmPulseEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmPulseList, EventType.PULS)
                        foundNewDatainEZM = True
                    End If

                    'Scan the last member of the EzmRelativeBreathVolumenList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(relativeBreathVolumenRange) Then
                        ezmRelativeBreathVolumeEvent = CType(curEzmRelativeBreathVolumeList(curEzmRelativeBreathVolumeList.Count - 1), TherapyEventEntry)
                        ezmRelativeBreathVolumeEvent.EndTime = IIf(ezmRelativeBreathVolumeEvent.StartTime > curRange.TimeUntil, ezmRelativeBreathVolumeEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmRelativeBreathVolumeList, EventType.RELATIVE_BREATH_VOLUME)
                        foundNewDatainEZM = True
                    End If

                    'Scan the last member of the EzmSystemFlowList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(systemFlowRange) Then
                        ezmSystemFlowEvent = CType(curEzmSystemFlowList(curEzmSystemFlowList.Count - 1), TherapyEventEntry)
                        ezmSystemFlowEvent.EndTime = IIf(ezmSystemFlowEvent.StartTime > curRange.TimeUntil, ezmSystemFlowEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmSystemFlowList, EventType.MIDDLE_SYSTEM_FLOW)
                        foundNewDatainEZM = True
                    End If

                    'Scan the last member of the FrequencyList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(frequencyRange) Then
                        ezmFrequencyEvent = CType(curEzmFrequencyList(curEzmFrequencyList.Count - 1), TherapyEventEntry)
                        ezmFrequencyEvent.EndTime = IIf(ezmFrequencyEvent.StartTime > curRange.TimeUntil, ezmFrequencyEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmFrequencyList, EventType.FREQUENCY)
                        foundNewDatainEZM = True
                    End If
                    'Scan the last member of the ModeList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(modeRange) Then
                        ezmModeEvent = CType(curEzmModeList(curEzmModeList.Count - 1), TherapyEventEntry)
                        ezmModeEvent.EndTime = IIf(ezmModeEvent.StartTime > curRange.TimeUntil, ezmModeEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmModeList, EventType.MODE)
                        foundNewDatainEZM = True
                    End If
                    'Scan the last member of the tidalVolumeList if it starts in the therapy day entry and if so adjust its time range at the first end of the therapy day.
                    If curRange.isOverlapping(tidalVolumeRange) Then
                        ezmTidalVolumeEvent = CType(curEzmTidalVolumeList(curEzmTidalVolumeList.Count - 1), TherapyEventEntry)
                        ezmTidalVolumeEvent.EndTime = IIf(ezmTidalVolumeEvent.StartTime > curRange.TimeUntil, ezmTidalVolumeEvent.StartTime, curRange.TimeUntil)
                        curTher.overwriteEventEntries(curEzmTidalVolumeList, EventType.TIDAL_VOLUME)
                        foundNewDatainEZM = True
                    End If

                Next
            Next
        Catch ex As Exception
            log.ErrorFormat("Error in method overwriteTHSdataWithEZMdata " & ex.ToString, ex.StackTrace)
        End Try
        Return foundNewDatainEZM
    End Function
    ''' <summary>
    ''' Turns a device-state bit mask into entries. A bit that turns on opens an OxygenStateEntry; a
    ''' bit that turns off closes the newest open entry of that state.
    ''' </summary>
    Private Sub addOxygenStateEntries(ByVal dataEvent As DataEventEntry, ByVal lastOxygenState As Long, ByVal ezmOxygenDeviceStateList As List(Of TherapyEventEntry))
        ' Example: last 0101 and new 0110 give added 0010 and removed 0001.
        Dim addedValues As Long = dataEvent.Value And (Not lastOxygenState)
        Dim removedValues As Long = (lastOxygenState And (Not dataEvent.Value))
        ' Every OxygenState value is tested as a mask against the changed bits.
        For Each aValue As OxygenState In [Enum].GetValues(GetType(OxygenState))
            If (addedValues And aValue) <> 0 Then
                'insert start event for oxygen state
                ezmOxygenDeviceStateList.Add(New OxygenStateEntry(dataEvent.Time, EventType.OXYGEN_DEVICE_STATE, aValue))
            End If
            If (removedValues And aValue) <> 0 Then
                'search last event for oxygen state and set endtime
                For i As Integer = ezmOxygenDeviceStateList.Count - 1 To 0 Step -1
                    Dim stateEntry As OxygenStateEntry = CType(ezmOxygenDeviceStateList(i), OxygenStateEntry)
                    ' Open means EndTime ticks = 0. A removed bit without an open entry changes
                    ' nothing.
                    If stateEntry.KindOfDeviceState = aValue AndAlso stateEntry.EndTime.Ticks = 0 Then
                        stateEntry.EndTime = dataEvent.Time
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

#Region "get interpreted headerlist functions"

    Private Function getTherapyList(ByVal buildPersistentData As Boolean, ByVal aDeviceRawData As DeviceRawData) As IList
        Dim result As New ArrayList
        Try
            If Device Is Nothing Then Return result
            If aDeviceRawData.RawDeviceMemoryData Is Nothing Then Return result
            If aDeviceRawData.RawDeviceMemoryData.GetLength(0) = 0 Then Return result
            If Canceled Then Return result 'Abort loading files immediately

            Dim rawDataArray As Byte() = getPreSortedData(MemoryKind.THERAPY, aDeviceRawData)
            Dim headerList As IList = getInterpretedHeaderList(MemoryKind.THERAPY, rawDataArray, buildPersistentData)
            result = CType(getInterpretedTherapyList(headerList), ArrayList)
        Catch ex As Exception
            log.ErrorFormat("error while getting therapy list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

        Return result
    End Function


    Private Function getTherapyListFromEZMdata(ByVal buildPersistentData As Boolean, ByVal aDeviceRawData As DeviceRawData) As IList
        Dim result As New ArrayList
        Try
            If Device Is Nothing Then Return result
            If aDeviceRawData.RawRealTimeData Is Nothing Then Return result
            If aDeviceRawData.RawRealTimeData.GetLength(0) = 0 Then Return result
            If Canceled Then Return result
            Dim rawRealTimeDataArray As Byte() = getPresortedEzmOrOxygenData(aDeviceRawData.RawRealTimeData)
            Dim headerList As IList = getInterpretedHeaderList(MemoryKind.THERAPY, rawRealTimeDataArray, buildPersistentData)
            'because of the storage mode (index changing time) of the TDS/EZM Therapy Logs:
            If DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
                headerList = reworkEZM_TDSHeaderList(headerList)
            End If
            'normal workflow:
            result = CType(getInterpretedTherapyList(headerList), ArrayList)

        Catch ex As Exception
            log.ErrorFormat("error while getting therapy list from TDS-data, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Flattens the days into therapies, keeping only those with pressure entries.
    ''' </summary>
    Private Function getAdjustedTherapyList(ByVal aTherapyDayList As IList) As IList
        Dim result As New ArrayList
        Try
            For Each aTherapyDay As TherapyDay In aTherapyDayList
                For Each aTherapy As Therapy In aTherapyDay.Therapies
                    If aTherapy.PressureList.Count > 0 Then
                        result.Add(aTherapy)
                    End If
                Next
            Next
        Catch ex As Exception
            log.ErrorFormat("Error in method getAdjustedTherapyList, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Groups therapies into TherapyDay objects by getTherapyDaysDateOf and cuts therapies that run
    ''' past the next day boundary into one piece per day. The input must be in start order: a new
    ''' day is opened whenever a therapy's day differs from the previous therapy's, so unsorted
    ''' input yields repeated days.
    ''' </summary>
    Private Function combineTherapies(ByVal newestTherapyList As IList) As IList
        Dim lastDay, lastPlusOne As Date

        Dim overlappingDay As TherapyDay = Nothing
        Dim dayStartDate As Date
        Dim result As New ArrayList
        Dim diffToLastDay As TimeSpan
        Dim newTherapy As Therapy
        Dim tmpDayEntry As Date
        Dim dayOffset As Integer
        Dim tmpStartDate As Date
        Dim overlappingTherapy As Therapy
        Dim tmpTimeSpan As TimeSpan
        If Canceled Then Return result

        ' Writes the backing field, not EventFilterMode, so EventTimeFilterChanged is not raised.
        ' The filter is off while events are copied into pieces and is restored at the end.
        Dim savedEventFilterMode As EnumEventTimeFilter = EventFilterMode
        m_eventFilterMode = EnumEventTimeFilter.None

        Dim tmpDurationTs As TimeSpan
        For Each overlappingTherapy In newestTherapyList
            tmpDurationTs = overlappingTherapy.EndTime.Subtract(overlappingTherapy.StartTime)
            ' Therapies shorter than 60 s are dropped here, independent of TherapyTimeFilter.
            If tmpDurationTs.TotalSeconds >= 60 Then
                dayStartDate = TherapyDay.getTherapyDaysDateOf(overlappingTherapy.StartTime, True)
                diffToLastDay = lastDay.Subtract(dayStartDate)
                ' lastDay starts at the default Date, so the first kept therapy always opens a
                ' day.
                If diffToLastDay.Ticks <> 0 Then 'new therapy starts at a new day
                    'raise lastday, because of a new day
                    lastDay = dayStartDate
                    lastPlusOne = lastDay.AddDays(1)
                    overlappingDay = New TherapyDay(lastDay)
                    'append new day to combined therapy days list
                    result.Add(overlappingDay)
                End If

                'create new therapy object!
                If overlappingDay IsNot Nothing Then
                    ' lastPlusOne is the boundary of the current day: lastDay + 1 day.
                    tmpDayEntry = lastPlusOne
                    tmpTimeSpan = tmpDayEntry.Subtract(overlappingTherapy.EndTime)
                    ' Only a therapy ending after that boundary is split; one ending exactly on it
                    ' stays whole.
                    If tmpTimeSpan.Ticks < 0 Then
                        dayOffset = 0
                        tmpStartDate = overlappingTherapy.StartTime

                        'create new therapy splitted by day
                        Do While tmpTimeSpan.Ticks < 0
                            ' Each loop round cuts a piece from tmpStartDate to the next boundary.
                            ' Example: a therapy from B − 2 h to B + 4 h (B = lastPlusOne) gives
                            ' [B − 2 h, B) on the current day, then the final piece [B, B + 4 h)
                            ' on a new day.
                            newTherapy = New Therapy(tmpStartDate, Device)
                            newTherapy.EndTime = tmpDayEntry
                            newTherapy.Splitted = True
                            ' Every piece keeps the full unsplit duration.
                            newTherapy.UnSplittedTimeRange = overlappingTherapy.EndTime.Subtract(overlappingTherapy.StartTime)
                            newTherapy.copyAllEventsInTimeRange(overlappingTherapy, newTherapy.StartTime, newTherapy.EndTime)

                            'append a new therapy day if necessary
                            If dayOffset > 0 Then
                                ' Pieces after the first open their own day, starting at the
                                ' boundary time.
                                overlappingDay = New TherapyDay(tmpStartDate)
                                result.Add(overlappingDay)
                            End If

                            'append therapy to actual therapyDay
                            overlappingDay.add(newTherapy)
                            dayOffset = dayOffset + 1

                            'create new therapyDay 
                            tmpStartDate = tmpDayEntry
                            tmpDayEntry = lastPlusOne.AddDays(dayOffset)
                            tmpTimeSpan = tmpDayEntry.Subtract(overlappingTherapy.EndTime)
                        Loop

                        'append new therapy to actual therapyDay
                        tmpTimeSpan = tmpDayEntry.Subtract(overlappingTherapy.EndTime)
                        ' If the therapy ends exactly on a later boundary, the loop has already
                        ' produced the last piece and no empty piece is added.
                        If tmpTimeSpan.Ticks > 0 Then
                            overlappingDay = New TherapyDay(tmpStartDate)

                            'create last therapy for the last day
                            newTherapy = New Therapy(tmpStartDate, Device)
                            newTherapy.EndTime = overlappingTherapy.EndTime
                            newTherapy.Splitted = True
                            newTherapy.UnSplittedTimeRange = overlappingTherapy.EndTime.Subtract(overlappingTherapy.StartTime)
                            newTherapy.copyAllEventsInTimeRange(overlappingTherapy, newTherapy.StartTime, newTherapy.EndTime)
                            'append the last therapy to the last therapyDay.
                            overlappingDay.add(newTherapy)

                            result.Add(overlappingDay)
                            ' Later therapies are compared against this last day.
                            lastDay = tmpStartDate
                            lastPlusOne = tmpStartDate.AddDays(1)
                        End If
                    Else
                        'no day overlapping 
                        overlappingDay.add(overlappingTherapy)
                    End If 'different days

                End If
            End If
        Next
        ' The filter mode is restored here.
        m_eventFilterMode = savedEventFilterMode
        Return result
    End Function

    ''' <summary>
    ''' Returns the same object typed as the base class; nothing is copied.
    ''' </summary>
    Private Function TherapyDataToTherapyEventEntry(ByVal input As TherapyDataEntry) As TherapyEventEntry
        Return input
    End Function
#End Region

    ''' <summary>
    ''' Same day grouping and splitting as combineTherapies, applied to compliance records. The same
    ''' start-order rule applies.
    ''' </summary>
    Private Function combineCompliance(ByVal complianceList As IList) As IList
        Dim lastDay, lastPlusOne As Date
        Dim durationSec As Long
        Dim durationTS As TimeSpan
        Dim overlappingDay As ComplianceDay = Nothing
        Dim dayStartDate As Date
        Dim result As New ArrayList
        Dim diffToLastDay As TimeSpan
        Dim newCompliance As Compliance
        Dim tmpDayEntry As Date
        Dim dayOffset As Integer
        Dim tmpStartDate As Date
        Dim overlappingCompliance As Compliance
        Dim tmpTimeSpan As TimeSpan
        If Canceled Then Return result

        Dim savedEventFilterMode As EnumEventTimeFilter = EventFilterMode
        m_eventFilterMode = EnumEventTimeFilter.None

        For Each overlappingCompliance In complianceList
            durationTS = overlappingCompliance.EndTime.Subtract(overlappingCompliance.StartTime)
            ' Duration is rounded to whole seconds. CType rounds half to even, so 299.5 s becomes
            ' 300 and passes.
            durationSec = CType(durationTS.Ticks / (TimeSpan.TicksPerSecond), Long)
            ' Compliance records need THERAPY_MIN_SECONDS_NORMAL (300 s); therapies only need 60
            ' s.
            If durationSec >= THERAPY_MIN_SECONDS_NORMAL Then
                dayStartDate = TherapyDay.getTherapyDaysDateOf(overlappingCompliance.StartTime, True)
                diffToLastDay = lastDay.Subtract(dayStartDate)
                If diffToLastDay.Ticks <> 0 Then 'new therapy starts at a new day
                    'raise lastday, because of a new day
                    lastDay = dayStartDate
                    lastPlusOne = lastDay.AddDays(1)
                    overlappingDay = New ComplianceDay(lastDay)
                    'append new day to combined compliance days list
                    result.Add(overlappingDay)
                End If

                'create new therapy object!
                If overlappingDay IsNot Nothing Then
                    tmpDayEntry = lastPlusOne
                    tmpTimeSpan = tmpDayEntry.Subtract(overlappingCompliance.EndTime)
                    If tmpTimeSpan.Ticks < 0 Then
                        tmpStartDate = overlappingCompliance.StartTime
                        dayOffset = 0

                        'create new compliance splitted by day
                        Do While tmpTimeSpan.Ticks < 0
                            newCompliance = New Compliance(tmpStartDate, Device)
                            newCompliance.EndTime = tmpDayEntry
                            newCompliance.Splitted = True
                            newCompliance.UnSplittedTimeRange = overlappingCompliance.EndTime.Subtract(overlappingCompliance.StartTime)
                            newCompliance.copyAllEventsInTimeRange(overlappingCompliance, newCompliance.StartTime, newCompliance.EndTime)

                            'append a new therapy day if necessary
                            If dayOffset > 0 Then
                                overlappingDay = New ComplianceDay(tmpStartDate)
                                result.Add(overlappingDay)
                            End If

                            'append therapy to actual therapyDay
                            overlappingDay.add(newCompliance)
                            dayOffset = dayOffset + 1

                            'create new therapyDay 
                            tmpStartDate = tmpDayEntry
                            tmpDayEntry = lastPlusOne.AddDays(dayOffset)
                            tmpTimeSpan = tmpDayEntry.Subtract(overlappingCompliance.EndTime)
                        Loop

                        'append new therapy to actual therapyDay
                        tmpTimeSpan = tmpDayEntry.Subtract(overlappingCompliance.EndTime)
                        If tmpTimeSpan.Ticks > 0 Then
                            overlappingDay = New ComplianceDay(tmpStartDate)

                            'create last compliance for the last day
                            newCompliance = New Compliance(tmpStartDate, Device)
                            newCompliance.EndTime = overlappingCompliance.EndTime
                            newCompliance.Splitted = True
                            newCompliance.UnSplittedTimeRange = overlappingCompliance.EndTime.Subtract(overlappingCompliance.StartTime)
                            newCompliance.copyAllEventsInTimeRange(overlappingCompliance, newCompliance.StartTime, newCompliance.EndTime)
                            'append the last compliance to the last complianceDay.
                            overlappingDay.add(newCompliance)

                            result.Add(overlappingDay)
                            lastDay = tmpStartDate
                            lastPlusOne = tmpStartDate.AddDays(1)
                        End If
                    Else
                        'no day overlapping 
                        overlappingDay.add(overlappingCompliance)
                    End If 'different days

                End If
            End If
        Next
        m_eventFilterMode = savedEventFilterMode
        Return result
    End Function

    Private Function getComplianceList(ByVal aRawDeviceLogsData As DeviceRawData) As IList
        Dim result As New ArrayList
        If Device Is Nothing Then Return result
        If aRawDeviceLogsData.RawDeviceMemoryData Is Nothing Then Return result
        If aRawDeviceLogsData.RawDeviceMemoryData.GetLength(0) = 0 Then Return result
        If Canceled Then Return result 'Abort loading files immediately

        Try
            Dim rawDataArray As Byte() = getPreSortedData(MemoryKind.COMPLIANCE, aRawDeviceLogsData)
            result = CType(getInterpretedHeaderList(MemoryKind.COMPLIANCE, rawDataArray, False), ArrayList)
        Catch ex As Exception
            log.ErrorFormat("error while getting compliance list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Reads the EDS region: a dated block of per-day rows plus stored week, month, half-year and
    ''' year sums. As a side effect it refreshes m_EDSaverageTable.
    ''' </summary>
    Private Function readEDSData(ByVal aRawDeviceLogsData As DeviceRawData) As IList
        Dim result As IList = New ArrayList
        Dim rawDataArray As Byte() = aRawDeviceLogsData.RawDeviceMemoryData
        If Device Is Nothing Then Return result
        If rawDataArray Is Nothing Then Return result
        If rawDataArray.GetLength(0) = 0 Then Return result
        If Canceled Then Return result 'Abort loading files immediately
        Try
            Dim posX_Count_Start As Integer
            Dim dayOffset As Object 'day offset of the current EDS day entry
            Dim arrLstCurEDS, arrLstWD As ArrayList
            Dim posX_Date_Start As Integer, recordedDayCount As Integer
            Dim EDS_Entry_Year, EDS_Entry_HalfYear, EDS_Entry_Month, EDS_Entry_Week As EDS_Entry
            Dim firstDay As DateTime
            Dim myRange As Range
            Dim indexCur As Integer
            Dim endEEPROMrangeFound As Boolean
            Dim arrLength As Integer
            Dim posY_StartBasisEDS As Integer
            Dim posX_HalfYear_Start, posX_Month_Start, posX_Week_Start, posX_Year_Start As Integer
            Dim lastDayEntry As EDS_Entry
            Dim tmpEDSbyteArray() As Byte
            Dim weekAverage, weekDurationSum As Integer
            Dim monthAverage, monthDurationSum As Integer
            Dim halfYearAverage, halfYearDurationSum As Integer
            Dim yearAverage, yearDurationSum As Integer

            ' Offsets relative to Min: +0 date block (year in bytes 1-2, month 3, day 4); +5 count
            ' block (count in bytes 6-7); +8, +21, +34, +47 four 13-byte period blocks; +60 the
            ' day rows.
            myRange = Device.UsedEDSRange
            arrLength = rawDataArray.Length

            'start of the EDS data collection:
            ' only if EDS data are available
            If myRange.Count > arrLength Or arrLength <= myRange.Max Then
                ' Same size guard as the ring-buffer presort: the dump must contain the whole
                ' region.
                log.WarnFormat("EDS memory not found or size not as expected, current size: {0}, expected: {1}", arrLength, myRange)
                Return result
            End If

            'determine start of EDS day entries
            posY_StartBasisEDS = myRange.Min + 5 + 3 + 52

            ' The day rows start at Min + 60 = 5 + 3 + 4 period blocks of 13 bytes.
            indexCur = posY_StartBasisEDS 'first interpreted byte index
            arrLstCurEDS = New ArrayList
            arrLstWD = New ArrayList

            ' Rows before the first 255 marker go to arrLstCurEDS, rows after it go to arrLstWD.
            endEEPROMrangeFound = True
            ' The bound is inclusive: 363 rows of 7 bytes, the last one starting 7 * 362 bytes
            ' past the start.
            Do Until indexCur > posY_StartBasisEDS + (7 * 362)
                ' Only rows whose first byte is 0 are collected. Rows starting with anything other
                ' than 0 or 255 are skipped and take no date.
                If rawDataArray(indexCur) = 0 Then
                    tmpEDSbyteArray = New Byte(6) {}
                    Array.Copy(rawDataArray, indexCur, tmpEDSbyteArray, 0, 7)
                    If endEEPROMrangeFound Then
                        arrLstCurEDS.Add(tmpEDSbyteArray)
                    Else
                        arrLstWD.Add(tmpEDSbyteArray)
                    End If
                ElseIf rawDataArray(indexCur) = 255 Then
                    endEEPROMrangeFound = False
                End If
                indexCur = indexCur + 7

            Loop
            'End of EDS-Data collection

            posX_Date_Start = myRange.Min
            ' firstDay is the date given to the newest row, which is the last row before the
            ' marker.
            firstDay = New DateTime(ByteTools.decodeByte(rawDataArray, posX_Date_Start + 1, 2, True), rawDataArray(posX_Date_Start + 3), rawDataArray(posX_Date_Start + 4))


            ' This is the day offset of the oldest row: -(rows - 1). Example: 2 rows after and 3
            ' before the marker give -4, so the dates run firstDay-4 and -3 (after the marker),
            ' then -2, -1 and firstDay (before the marker).
            dayOffset = (arrLstCurEDS.Count + arrLstWD.Count - 1) * (-1)
            For Each row As Byte() In arrLstWD
                Dim dayDate As DateTime = firstDay.AddDays(dayOffset)
                ' Row layout: bytes 1-2, 3-4 and 5-6 are passed in the same positions as the
                ' count, duration and leakage of the period entries below. Bytes 3-4 are passed
                ' again as the average of the single day.
                Dim tmpDayEDS_Entry As New EDS_Entry(dayDate _
                        , ByteTools.decodeByte(row, 1, 2, True) _
                        , ByteTools.decodeByte(row, 3, 2, True) _
                        , ByteTools.decodeByte(row, 5, 2, True) _
                         , ByteTools.decodeByte(row, 3, 2, True))
                result.Add(tmpDayEDS_Entry)
                dayOffset = dayOffset + 1
            Next
            For Each row As Byte() In arrLstCurEDS
                Dim dayDate As DateTime = firstDay.AddDays(dayOffset)
                Dim tmpDayEDS_Entry As New EDS_Entry(dayDate _
                            , ByteTools.decodeByte(row, 1, 2, True) _
                            , ByteTools.decodeByte(row, 3, 2, True) _
                            , ByteTools.decodeByte(row, 5, 2, True) _
                             , ByteTools.decodeByte(row, 3, 2, True))
                result.Add(tmpDayEDS_Entry)
                dayOffset = dayOffset + 1
            Next


            posX_Count_Start = myRange.Min + 5
            ' Number of recorded days; it caps the averaging divisor below.
            recordedDayCount = ByteTools.decodeByte(rawDataArray, posX_Count_Start + 1, 2, True)

            'Day: last interpreted day entry
            If result.Count > 0 Then
                ' The newest day is added into every period sum below.
                lastDayEntry = CType(result(result.Count - 1), EDS_Entry)
            Else
                ' With no rows, the period sums start from EDS_Entry.Empty.
                lastDayEntry = EDS_Entry.Empty
            End If
            If Not m_EDSaverageTable(EDS_Entry.AverageEnum.Day) Is Nothing Then
                m_EDSaverageTable(EDS_Entry.AverageEnum.Day) = lastDayEntry
            Else
                m_EDSaverageTable.Add(EDS_Entry.AverageEnum.Day, lastDayEntry)
            End If

            ' Each 13-byte period block: byte 0 is 0 when the block holds data, then a 4-byte
            ' count at +1, duration at +5 and leakage at +9.
            posX_Week_Start = myRange.Min + 5 + 3
            posX_Month_Start = posX_Week_Start + 13
            posX_HalfYear_Start = posX_Month_Start + 13
            posX_Year_Start = posX_HalfYear_Start + 13

            'Week:
            If rawDataArray(posX_Week_Start) = 0 Then
                ' Period sum = newest day + stored period sum.
                weekDurationSum = lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_Week_Start + 5, 4, True)
                'calculate the number of days of the corresponding EDS range, on which the used hours are related for the average in [h] 
                If recordedDayCount > 0 And recordedDayCount < 7 Then
                    ' The divisor is the recorded day count, capped at the period length. Example:
                    ' count 4, stored 1500 plus day 300 gives 1800 / 4 = 450. A count of 0 falls
                    ' back to the period length.
                    weekAverage = CType(weekDurationSum / recordedDayCount, Integer)
                Else
                    weekAverage = CType(weekDurationSum / 7, Integer)
                End If
                EDS_Entry_Week = New EDS_Entry(firstDay _
                        , lastDayEntry.ApnoeHypopnoeCnt + ByteTools.decodeByte(rawDataArray, posX_Week_Start + 1, 4, True) _
                        , lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_Week_Start + 5, 4, True) _
                        , lastDayEntry.LeakageSum + ByteTools.decodeByte(rawDataArray, posX_Week_Start + 9, 4, True) _
                        , weekAverage)
            Else
                ' A block not flagged as present falls back to the newest day entry alone.
                EDS_Entry_Week = lastDayEntry
            End If
            If Not m_EDSaverageTable(EDS_Entry.AverageEnum.Week) Is Nothing Then
                m_EDSaverageTable(EDS_Entry.AverageEnum.Week) = EDS_Entry_Week
            Else
                m_EDSaverageTable.Add(EDS_Entry.AverageEnum.Week, EDS_Entry_Week)
            End If

            'Month:
            If rawDataArray(posX_Month_Start) = 0 Then
                monthDurationSum = lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_Month_Start + 5, 4, True)
                ' The month divisor is capped at 30 days.
                If recordedDayCount > 0 And recordedDayCount < 30 Then
                    monthAverage = CType(monthDurationSum / recordedDayCount, Integer)
                Else
                    monthAverage = CType(monthDurationSum / 30, Integer)
                End If
                EDS_Entry_Month = New EDS_Entry(firstDay _
                        , lastDayEntry.ApnoeHypopnoeCnt + ByteTools.decodeByte(rawDataArray, posX_Month_Start + 1, 4, True) _
                        , lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_Month_Start + 5, 4, True) _
                        , lastDayEntry.LeakageSum + ByteTools.decodeByte(rawDataArray, posX_Month_Start + 9, 4, True) _
                        , monthAverage)
            Else
                EDS_Entry_Month = lastDayEntry
            End If
            If Not m_EDSaverageTable(EDS_Entry.AverageEnum.Month) Is Nothing Then
                m_EDSaverageTable(EDS_Entry.AverageEnum.Month) = EDS_Entry_Month
            Else
                m_EDSaverageTable.Add(EDS_Entry.AverageEnum.Month, EDS_Entry_Month)
            End If

            'Half year:
            If rawDataArray(posX_HalfYear_Start) = 0 Then
                halfYearDurationSum = lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_HalfYear_Start + 5, 4, True)
                ' The half-year divisor is capped at 180 days.
                If recordedDayCount > 0 And recordedDayCount < 180 Then
                    halfYearAverage = CType(halfYearDurationSum / recordedDayCount, Integer)
                Else
                    halfYearAverage = CType(halfYearDurationSum / 180, Integer)
                End If
                EDS_Entry_HalfYear = New EDS_Entry(firstDay _
                        , lastDayEntry.ApnoeHypopnoeCnt + ByteTools.decodeByte(rawDataArray, posX_HalfYear_Start + 1, 4, True) _
                        , lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_HalfYear_Start + 5, 4, True) _
                        , lastDayEntry.LeakageSum + ByteTools.decodeByte(rawDataArray, posX_HalfYear_Start + 9, 4, True) _
                        , halfYearAverage)
            Else
                EDS_Entry_HalfYear = lastDayEntry
            End If
            If Not m_EDSaverageTable(EDS_Entry.AverageEnum.HalfYear) Is Nothing Then
                m_EDSaverageTable(EDS_Entry.AverageEnum.HalfYear) = EDS_Entry_HalfYear
            Else
                m_EDSaverageTable.Add(EDS_Entry.AverageEnum.HalfYear, EDS_Entry_HalfYear)
            End If

            'Year:
            If rawDataArray(posX_Year_Start) = 0 Then
                yearDurationSum = lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_Year_Start + 5, 4, True)
                ' The year divisor is capped at 360 days.
                If recordedDayCount > 0 And recordedDayCount < 360 Then
                    yearAverage = CType(yearDurationSum / recordedDayCount, Integer)
                Else
                    yearAverage = CType(yearDurationSum / 360, Integer)
                End If
                EDS_Entry_Year = New EDS_Entry(firstDay _
                        , lastDayEntry.ApnoeHypopnoeCnt + ByteTools.decodeByte(rawDataArray, posX_Year_Start + 1, 4, True) _
                        , lastDayEntry.DurationSum + ByteTools.decodeByte(rawDataArray, posX_Year_Start + 5, 4, True) _
                        , lastDayEntry.LeakageSum + ByteTools.decodeByte(rawDataArray, posX_Year_Start + 9, 4, True) _
                        , yearAverage)
            Else
                EDS_Entry_Year = lastDayEntry
            End If
            If Not m_EDSaverageTable(EDS_Entry.AverageEnum.Year) Is Nothing Then
                m_EDSaverageTable(EDS_Entry.AverageEnum.Year) = EDS_Entry_Year
            Else
                m_EDSaverageTable.Add(EDS_Entry.AverageEnum.Year, EDS_Entry_Year)
            End If

        Catch ex As Exception
            log.ErrorFormat("error while getting EDS-Data in readEDSData, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result
    End Function


#End Region
#Region "Files structure to determine the newest data"
    ''' <summary>get the newest EDS data from currentDevice device data, not contained in m_additionalEDSlist up to now</summary>
    Private Function getNewestEDSList(ByVal curEDSdayList As IList) As IList
        ' Keeps all stored days except the last, then appends every new day on or after the last
        ' stored day's date. If the new list is empty, the last stored day is kept. Example:
        ' stored days 1..5 and new days 3..7 give 1..4 followed by 5..7.
        Dim result As New ArrayList
        Dim tmpEDS_Entry As EDS_Entry
        ' On the first call the new list is returned as it is.
        If m_EDSDayList.Count = 0 Then
            'return all entries, because no retrieved data exists
            Return curEDSdayList
        End If
        Try
            'take highest day as account state
            If m_EDSDayList.Count > 1 Then
                'for safety add all other days, but last to result, because they probably have no changes
                For i As Integer = 0 To m_EDSDayList.Count - 2
                    tmpEDS_Entry = CType(m_EDSDayList(i), EDS_Entry)
                    result.Add(tmpEDS_Entry)
                Next
            End If
            'take last interpreted day to repair merge with last therapy entries
            tmpEDS_Entry = CType(m_EDSDayList(m_EDSDayList.Count - 1), EDS_Entry)

            'compare last interpreted day of rawData-structure with current last EDS day
            If curEDSdayList.Count = 0 Then
                'add last day
                result.Add(tmpEDS_Entry)
            Else
                For Each curEDS_Entry As EDS_Entry In curEDSdayList
                    'search all newer EDS_Entry after the last therapy day of the therapy list
                    'is add all newer EDS_Entry which are as new as the last interpreted day
                    If curEDS_Entry.StartDate - tmpEDS_Entry.StartDate >= TimeSpan.Zero Then
                        'EDS_Entry is at least as young as the last therapy day of the therapy list
                        result.Add(curEDS_Entry)
                    End If
                Next
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method getNewestEDSList " & ex.ToString, ex.StackTrace)
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Returns the raw records newer than the newest record already stored. Both lists are expected
    ''' in time order, newest last.
    ''' </summary>
    Private Function getNewestComplianceList(ByVal rawDataComplianceList As IList) As IList

        Dim newestStored, newestRaw As Compliance

        Dim result As ArrayList
        ' With nothing stored yet, the raw list itself is returned, not a copy.
        If m_complianceList.Count = 0 Then
            'return all entries, because no retrieved data exists
            Return rawDataComplianceList
        ElseIf rawDataComplianceList.Count = 0 Then
            Return New ArrayList
        Else
            'Therapy list should be not empty
            If Canceled Then Return New ArrayList
            result = New ArrayList
            Try
                newestRaw = CType(rawDataComplianceList(rawDataComplianceList.Count - 1), Compliance)
                newestStored = CType(m_complianceList(m_complianceList.Count - 1), Compliance)

                ' If the newest raw record is not newer than the stored one, nothing is new and
                ' the result stays empty.
                If newestRaw.isYoungerThan(newestStored) Then
                    Dim oldestRaw As Compliance
                    oldestRaw = CType(rawDataComplianceList(0), Compliance)
                    ' If even the oldest raw record is newer, the whole raw list is returned as it
                    ' is. Otherwise only the newer records are taken.
                    If Not oldestRaw.isYoungerThan(newestStored) Then
                        For Each ElementHeader As Compliance In rawDataComplianceList
                            If ElementHeader.isYoungerThan(newestStored) Then
                                result.Add(ElementHeader)
                            End If
                        Next
                    Else
                        Return rawDataComplianceList
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error while get newest compliance list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            End Try
            ' Empty if an exception occurred.
            Return result
        End If


    End Function
    ''' <summary>
    ''' Same selection for therapies, against m_therapyList.
    ''' </summary>
    Private Function getNewestTherapiesList(ByVal rawDataTHSList As IList) As IList

        Dim newestStored, newestRaw As Therapy

        Dim result As ArrayList
        If m_therapyList.Count = 0 Then
            'return all entries, because no retrieved data exists
            Return rawDataTHSList
        ElseIf rawDataTHSList.Count = 0 Then
            Return New ArrayList
        Else
            'rawDataTHSList list should be not empty
            If Canceled Then Return New ArrayList
            result = New ArrayList
            Try
                newestRaw = CType(rawDataTHSList(rawDataTHSList.Count - 1), Therapy)
                newestStored = CType(m_therapyList(m_therapyList.Count - 1), Therapy)

                If newestRaw.isYoungerThan(newestStored) Then
                    Dim oldestRaw As Therapy
                    oldestRaw = CType(rawDataTHSList(0), Therapy)
                    ' Filters when the stored newest therapy is newer than the oldest raw one;
                    ' otherwise the whole raw list is returned.
                    If newestStored.isYoungerThan(oldestRaw) Then

                        For Each ElementHeader As Therapy In rawDataTHSList
                            If ElementHeader.isYoungerThan(newestStored) Then
                                result.Add(ElementHeader)
                            End If
                        Next
                    Else
                        Return rawDataTHSList
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error while get newest therapy list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            End Try
            Return result
        End If
    End Function

    ''' <summary>
    ''' Drops new compliance records that were removed in earlier calls. It also removes the first
    ''' and the last new record if it overlaps the last or second-to-last therapy. Removed records
    ''' are appended to RemovedCompliances, which must stay in time order for the early exit below.
    ''' </summary>
    Private Function filterTDS_SDComplianceList(ByVal therapyList As IList, ByVal unknownCompliances As IList, ByRef RemovedCompliances As IList) As IList
        Dim tmpCompliances As IList
        Dim tmpComplianceLast As Compliance
        Dim tmpTherapyLast As Therapy
        Dim tmpComplianceCurrent As Compliance
        Dim beforeCompliance As Compliance
        Dim comparedCompliance As Compliance, tmpTherapyBeforeLast As Therapy
        Dim isRemoved As Boolean
        Dim indexRemovedCompliance As Integer


        ' If either list is empty, or there is no removed list, the input is returned unchanged.
        If therapyList.Count = 0 Or unknownCompliances.Count = 0 Then Return unknownCompliances
        If RemovedCompliances Is Nothing Then Return unknownCompliances
        tmpCompliances = New ArrayList

        Try
            For Each tmpComplianceCurrent In unknownCompliances
                isRemoved = False
                ' Removed records are scanned newest first.
                For indexRemovedCompliance = RemovedCompliances.Count - 1 To 0 Step -1
                    comparedCompliance = CType(RemovedCompliances(indexRemovedCompliance), Compliance)
                    'dyscard compliance entries which appare in the removeList
                    If tmpComplianceCurrent.Equals(comparedCompliance) Then
                        isRemoved = True
                    End If
                    ' Exit if the compliance entries are older than the following removed entries
                    If tmpComplianceCurrent.isYoungerThan(comparedCompliance) Then
                        ' Stops at the first removed record that is older than the current one;
                        ' anything older cannot match.
                        Exit For
                    End If
                Next
                'keep the compliance entries which do not appare in the removeList
                If Not isRemoved Then tmpCompliances.Add(tmpComplianceCurrent)
            Next

            'dyscard compliance entries which overlaps with the last therapy entry in the normal therapy list
            If tmpCompliances.Count = 0 Then Return tmpCompliances 'no elements in the result
            ' Only the newest and the oldest remaining record are tested against therapies; the
            ' records in between are kept.
            tmpComplianceLast = CType(tmpCompliances(tmpCompliances.Count - 1), Compliance)
            tmpTherapyLast = CType(therapyList(therapyList.Count - 1), Therapy)
            beforeCompliance = CType(tmpCompliances(0), Compliance)

            tmpTherapyBeforeLast = Nothing 'set to empty before testing
            If therapyList.Count > 1 Then
                tmpTherapyBeforeLast = CType(therapyList(therapyList.Count - 2), Therapy)
            End If

            ' The last therapy is checked first; the one before it only when the last does not
            ' overlap.
            If tmpTherapyLast.IsOverlapping(tmpComplianceLast) Then
                RemovedCompliances.Add(tmpComplianceLast)
                tmpCompliances.RemoveAt(tmpCompliances.Count - 1)
            ElseIf tmpTherapyBeforeLast IsNot Nothing Then
                'search for possible therapy overlapping one before last two elements are examined, if the midnight doubles is not regarded any more
                'if just the compliance start before the last day but has overlapps with the day before last then the just before complianc was
                'missed during the last analysis and has to be discared now
                If tmpTherapyBeforeLast.IsOverlapping(tmpComplianceLast) Then
                    RemovedCompliances.Add(tmpComplianceLast)
                    tmpCompliances.RemoveAt(tmpCompliances.Count - 1)
                End If
            End If

            'search for possible therapy overlapping if further entries are available
            If tmpCompliances.Count = 0 Then Return tmpCompliances

            ' With one record left, beforeCompliance is that same record and is tested again.
            If tmpTherapyLast.IsOverlapping(beforeCompliance) Then
                RemovedCompliances.Add(beforeCompliance)
                tmpCompliances.RemoveAt(0)
            ElseIf tmpTherapyBeforeLast IsNot Nothing Then
                'search for possible therapy overlapping one before last two elements are examined, if the midnight doubles is not regarded any more
                'if just the compliance start before the last day but has overlapps with the day before last then the just before complianc was
                'missed during the last analysis and has to be discared now
                If tmpTherapyBeforeLast.IsOverlapping(beforeCompliance) Then
                    RemovedCompliances.Add(beforeCompliance)
                    tmpCompliances.RemoveAt(0)
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method filterTDS_SDComplianceList, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        Return tmpCompliances
    End Function

    ''' <summary>
    ''' Trims new compliance records against the therapy list. Both unknownCompliances and
    ''' therapyList are changed in place, and the returned list is unknownCompliances itself.
    ''' </summary>
    Private Function filterComplianceList(ByVal therapyList As IList, ByVal unknownCompliances As IList) As IList
        Dim beforeLastTherapieIndex As Integer
        Dim tmpTherapyList As ArrayList
        Dim lastTherapieElement As Therapy
        Dim curCompliance As Compliance
        Dim complianceIndex As Integer
        Dim therapyRange As TimeRange
        Dim compRange As TimeRange
        Dim intersectionRange As TimeRange
        Dim THS_intersectionCompliance As Compliance = Nothing
        Dim complianceStartIndex As Integer
        Dim tmpTimeSpan As TimeSpan
        Dim tmpTherapy As Therapy
        Try
            ' If either list is empty, the compliance list is returned unchanged.
            If therapyList.Count = 0 Then Return unknownCompliances
            If unknownCompliances.Count = 0 Then Return unknownCompliances
            If Canceled Then Return unknownCompliances 'Abort loading files immediately

            tmpTherapyList = New ArrayList
            'extract last therapy list entries which are longer than MINIMAL_COMPLIANCE_MINUTES and do not find the two oldest entries
            For Each tmpTherapy In therapyList
                tmpTimeSpan = tmpTherapy.EndTime.Subtract(tmpTherapy.StartTime)

                ' Only therapies of at least MINIMAL_COMPLIANCE_MINUTES (5) count, and only the
                ' first two such therapies in list order.
                If tmpTimeSpan.TotalMinutes >= MINIMAL_COMPLIANCE_MINUTES Then
                    tmpTherapyList.Add(tmpTherapy)
                    If tmpTherapyList.Count = 2 Then Exit For
                End If
            Next

            complianceStartIndex = -1
            If tmpTherapyList.Count = 0 Then Return unknownCompliances 'no therapy long enough to cover a compliance record
            ' lastTherapieElement is the second of those therapies, or the only one.
            lastTherapieElement = CType(tmpTherapyList(tmpTherapyList.Count - 1), Therapy)
            If tmpTherapyList.Count > 0 Then

                ' Stops at the first compliance equal to that therapy, or at the first one whose
                ' range has a part before the therapy.
                For complianceIndex = 0 To unknownCompliances.Count - 1
                    curCompliance = CType(unknownCompliances(complianceIndex), Compliance)
                    ' check if compliance is identical to last (=youngest) therapy element and with this the last compliance element of the list
                    If lastTherapieElement.Equals(curCompliance) Then
                        complianceStartIndex = complianceIndex
                        Exit For
                    Else
                        therapyRange = New TimeRange(lastTherapieElement.StartTime, lastTherapieElement.EndTime)
                        compRange = New TimeRange(curCompliance.StartTime, curCompliance.EndTime)
                        'search for compliances which have an overlapp with the last therapy entry
                        intersectionRange = compRange.leadingRangeOutOfIntersectionTo(therapyRange)
                        ' For such an overlap, a new compliance is made from the compliance start
                        ' to the end of that leading part.
                        If Not intersectionRange Is Nothing Then
                            'if an overlapp with the last therapy entry is found, create a new compliance entry for 
                            'the not overlapping leading part
                            THS_intersectionCompliance = New Compliance(curCompliance.StartTime, curCompliance.Device)
                            'append the found not overlapping compliance part in front of the last element on the matching therapy-list 
                            THS_intersectionCompliance.EndTime = intersectionRange.TimeUntil
                            complianceStartIndex = complianceIndex
                            Exit For
                        End If
                    End If
                Next
            End If
            ' A match at index 0 and no match (-1) both clear the whole list.
            If complianceStartIndex > 0 Then
                If tmpTherapyList.Count > 1 Then
                    'physically delete a found overlapping compliance entry with an therapy entry when older complience entries exists
                    'if this is not done, then incorrect call overs may appear if two new compliances from two different months not sorted by time appear
                    'the just found overlapping compliance entry is deleted
                    If CType(unknownCompliances(complianceStartIndex - 1), Compliance).Equals(tmpTherapyList(0)) Then
                        ' If the record before the match equals the first therapy, the match moves
                        ' back one and the trimmed piece is dropped.
                        complianceStartIndex = complianceStartIndex - 1
                        THS_intersectionCompliance = Nothing
                    Else 'remove the eldest compliance of the matching compliance- and therapie lists
                        ' Otherwise the first entry of the caller's therapy list is removed; on
                        ' the THS path that is m_therapyList.
                        therapyList.RemoveAt(0)
                    End If
                End If
                'keep every entry of the compliance list index complianceStartIndex
                For beforeLastTherapieIndex = unknownCompliances.Count - 1 To complianceStartIndex Step -1
                    ' Removes the matched record and everything after it, so only the records
                    ' before it remain.
                    unknownCompliances.RemoveAt(beforeLastTherapieIndex)
                Next

                'append the found overlapping compliance part in front of the last element 
                'on the matching therapy-list (the compliance part which do not intersect with the therapy )
                If THS_intersectionCompliance IsNot Nothing Then
                    ' The trimmed piece is appended at the end.
                    unknownCompliances.Add(THS_intersectionCompliance)
                End If
            Else
                'no new therapy or previous therapies found in the matching therapy list
                unknownCompliances.Clear()
            End If

        Catch ex As Exception
            log.ErrorFormat("error while filter compliance list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

        Return unknownCompliances
    End Function

    ''' <summary>
    ''' For SD devices: leading events of a header whose Milliseconds exceed 16383500 are added to
    ''' the previous kept header. Returns a new list and empties the input list.
    ''' </summary>
    Private Function reworkEZM_TDSHeaderList(TDSHeaderList As IList) As IList
        Dim cur_TDS_headerList As New ArrayList
        Dim o_prevTherapyHeader As TherapyHeader = Nothing
        Try
            'Rework TDS_headerList: unmix all entries with the highest possible time-counts (>16000s) from the events of the previous day
            For Each o_TDS_Header As TherapyHeader In TDSHeaderList
                ' Only leading events are checked. After the first event at or below the limit,
                ' the loop leaves the header and its later events are not inspected.
                For Each aTmpEvent As IEvent In o_TDS_Header.Events
                    If aTmpEvent.Milliseconds > 16383500 Then 'enter the event into the first TDS-day as a leading event
                        ' Such events before any kept header are dropped.
                        If Not o_prevTherapyHeader Is Nothing Then
                            ' The event is added to the previous header without being taken out of
                            ' this one.
                            o_prevTherapyHeader.AddEvent(aTmpEvent)
                        End If
                    Else 'search and find the first (apnoe-)event with a lower Timestamp; save this part of the new correct TDS_header day.
                        ' A header with no events, or only events above the limit, is not kept.
                        o_prevTherapyHeader = o_TDS_Header
                        cur_TDS_headerList.Add(o_TDS_Header)
                        Exit For
                    End If
                Next
            Next

        Catch ex As Exception
            log.ErrorFormat("Error in method reworkRealtimeHeaderList " & ex.ToString, ex.StackTrace)
        End Try

        'reuse the old TDSHeaderList for saving the result entries
        TDSHeaderList.Clear()
        Return cur_TDS_headerList

    End Function

    ''' <summary>
    ''' Cuts the header events into Therapy objects using the start and end state events, then runs
    ''' the interpretation passes over all therapies.
    ''' </summary>
    Private Function getInterpretedTherapyList(ByVal headerList As IList) As IList
        Dim tmpStateEvent As StateEventEntry
        Dim result As New ArrayList
        Dim curInTherapy As Boolean = False
        Dim curTherapy As Therapy = Nothing

        If Canceled Then Return result 'Abort loading files immediately

        For Each rawDataHeader As TherapyHeader In headerList
            For Each aEvent As IEvent In rawDataHeader.Events
                ' A start while a therapy is open is ignored, and so is an end while none is open.
                If TypeOf (aEvent) Is StateEventEntry Then
                    tmpStateEvent = CType(aEvent, StateEventEntry)
                    ' code StateEventEntries to HZM Therapy and End-index
                    If Not curInTherapy And tmpStateEvent.isTherapyStart Then
                        'reference therapy-start flag (new Therapy needed)
                        curInTherapy = True
                        ' The start event itself is added to the therapy below. The end event is
                        ' not, because curInTherapy is already False by then.
                        curTherapy = New Therapy(tmpStateEvent.Time, Device)
                        result.Add(curTherapy)
                    Else
                        If tmpStateEvent.isTherapyEnd Then
                            'reference therapy-end flag
                            If curInTherapy Then
                                If curTherapy IsNot Nothing Then
                                    curTherapy.EndTime = tmpStateEvent.Time
                                End If
                            End If
                            curInTherapy = False

                        End If
                    End If
                End If
                ' Events outside a therapy are dropped; a therapy continues across header
                ' boundaries.
                If curInTherapy Then
                    'add event data to the curTherapy
                    curTherapy.addRawEvent(aEvent)

                End If
            Next
        Next

        ' On SD devices, a therapy still open at the end of the data ends at its last event.
        If DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
            If curInTherapy Then
                If curTherapy IsNot Nothing Then
                    If curTherapy.RawEvents.Count <> 0 Then
                        curTherapy.EndTime = CType(curTherapy.RawEvents(curTherapy.RawEvents.Count - 1), IEvent).Time

                    End If
                End If
            End If
        End If



        For indx As Integer = result.Count - 1 To 0 Step -1
            curTherapy = CType(result(indx), Therapy)
            ' Therapies whose EndTime lies before their StartTime are removed.
            If curTherapy.EndTime.Subtract(curTherapy.StartTime).Ticks < 0 Then
                result.RemoveAt(indx)

            End If

        Next

        For Each myTherapy As Therapy In result
            ' Sorts by time, then by EventIndex. Events after the therapy end are removed next.
            CType(myTherapy.RawEvents, ArrayList).Sort(RawEventComparer.instance)


            'The circumstnace that events could start after the end of the therapy could appear in caption mode
            ' with missing BRAS events until now or later with EZM data, but not with persitently merged TDS data.
            'discard therapy events which are started after the therapy end, 
            'in case of the therapy which starts in the evening of the last of the previose day an ends this day (early morning)
            'a later also for therapy_id = 5 more age news entry could appears


            Dim discardList As New ArrayList()
            For Each aRawEvent As IEvent In myTherapy.RawEvents
                If aRawEvent.Time.Ticks > myTherapy.EndTime.Ticks Then
                    discardList.Add(aRawEvent)

                End If
            Next
            For Each aRawEvent As IEvent In discardList
                myTherapy.RawEvents.Remove(aRawEvent)

            Next

        Next


        ' Each pass runs over all therapies before the next pass starts. EraseRawEvents comes
        ' last, after all passes.
        For Each interpretedTherapy As Therapy In result
            interpretedTherapy.interpretEvents()

        Next

        For Each correctedTherapy As Therapy In result
            correctedTherapy.correctHypopnoen()

        Next

        For Each apnoeTherapy As Therapy In result
            apnoeTherapy.interpretApnoen()

        Next

        For Each erasedTherapy As Therapy In result
            erasedTherapy.EraseRawEvents()

        Next

        Return result
    End Function

    ''' <summary>
    ''' Builds event-less therapies spanning each compliance record's start and end.
    ''' </summary>
    Private Function getArtificialTHS_List(ByVal aComplianceList As IList) As IList

        Dim result As New ArrayList
        Dim newTherapy As Therapy
        Try
            For Each aCompliance As Compliance In aComplianceList
                newTherapy = New Therapy(aCompliance.StartTime, aCompliance.Device)
                newTherapy.EndTime = aCompliance.EndTime
                result.Add(newTherapy)

            Next
        Catch ex As Exception
            log.ErrorFormat("error in method  getArtificialTHS_List, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result
    End Function

#End Region
#Region "CI-rawdata-Interpretation"
    ''' <summary>
    ''' Decodes 8-byte CI compliance records. A record whose byte 0 has bit &amp;H10 set starts a
    ''' compliance; any other valid record sets the end time of the most recent start.
    ''' </summary>
    Private Function getInterpretedCIHeaderList(ByVal rawData As Byte()) As IList
        Dim curCIelem As Integer
        Dim result As New ArrayList, isInComplianceStart As Boolean
        Dim uboundVal As Integer
        Dim tmpCompliance As Compliance = Nothing
        Dim tmpDate As Date
        Dim minuten, year, stunden, tag, monat As Integer
        Try
            uboundVal = UBound(rawData)
            ' UBound 0 is the one-byte {0} that the presort returns on failure.
            If uboundVal = 0 Then
                Return result
            End If
            If Canceled Then Return result 'Abort loading files immediately

            ' Each step reads up to curCIelem + 7, so the array length must be a multiple of 8.
            ' The presort always delivers 1536 bytes.
            For curCIelem = 0 To uboundVal Step 8
                ' Bytes 6 and 7 must both be non-zero; records failing this are skipped.
                If rawData(curCIelem + 6) > 0 And rawData(curCIelem + 7) > 0 Then
                    ' Bytes 1 to 5 hold hour, minute, day, month and year.
                    isInComplianceStart = (rawData(curCIelem + 0) And &H10) <> 0
                    ' The date fields are BCD: the hex text of the byte is read as decimal, so
                    ' 0x23 becomes 23. A byte with a nibble above 9, such as 0x1A, makes CInt
                    ' throw. The catch is outside the loop, so all remaining records are lost.
                    year = CInt(Hex(rawData(curCIelem + 5))) + 2000
                    monat = CInt(Hex(rawData(curCIelem + 4)))
                    tag = CInt(Hex(rawData(curCIelem + 3)))
                    stunden = CInt(Hex(rawData(curCIelem + 1)))
                    minuten = CInt(Hex(rawData(curCIelem + 2)))
                    ' A month or day of 0 skips the record. Other out-of-range values make the
                    ' Date constructor throw and end the loop.
                    If monat > 0 And tag > 0 Then
                        tmpDate = New Date(year, monat, tag, stunden, minuten, 0)

                        If isInComplianceStart Then
                            tmpCompliance = New Compliance(tmpDate, Device)
                            result.Add(tmpCompliance)
                        Else
                            ' An end record before any start is ignored. If two end records follow
                            ' one start, the later one wins.
                            If Not tmpCompliance Is Nothing Then
                                'Assign the EndTime and create the Reference between the EndTime and the correct previously pre-created compliance including the StartTime
                                tmpCompliance.EndTime = tmpDate
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            log.ErrorFormat("error while getting interpreted ci compliance list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

        Return result
    End Function
#End Region
#Region "get Interpreted THSheader list"
    ''' <summary>
    ''' Walks the pre-sorted bytes and returns TherapyHeader objects with their events (THERAPY) or
    ''' Compliance objects (COMPLIANCE). Events are attached to the last header that was built
    ''' successfully.
    ''' </summary>
    Private Function getInterpretedHeaderList(ByVal kind As MemoryKind, ByVal rawData As Byte(), ByVal buildPersistentData As Boolean) As IList

        Dim curCompliance As Compliance
        Dim curElem As Integer
        Dim result As IList = New ArrayList
        Dim headerSizeCur As Integer


        Dim headerIsCorrect As Boolean
        Dim curTHSheader As TherapyHeader = Nothing
        Dim algorithmusEvent As AlgorithmusEventEntry = Nothing
        Dim stateEvent As StateEventEntry = Nothing
        Dim dataEvent As DataEventEntry = Nothing
        Dim tmpDate As Date
        Try
            If Me.Device Is Nothing Then Return result
            If Canceled Then Return result 'Abort loading files immediately
            ' CI-protocol devices only have compliance records, which are decoded with a different
            ' layout.
            If Device.IsCIProtocoll Then

                If kind = MemoryKind.COMPLIANCE Then
                    Return getInterpretedCIHeaderList(rawData) 'CI-Data interpretation
                Else
                    Return result
                End If
            End If

            Dim indexMax As Integer = UBound(rawData)

            Do While curElem <= indexMax
                ' Default step is 8 per compliance record and 5 per therapy event; a therapy
                ' header widens it to 10 below.
                If kind = MemoryKind.COMPLIANCE Then
                    headerSizeCur = COMPLIANCE_HEADER_SIZE
                Else
                    headerSizeCur = DATA_SIZE
                End If
                ' Only a 0 byte triggers a header check. For other bytes headerIsCorrect keeps the
                ' result of the last check, so one good header keeps the walk in step.
                If rawData(curElem) = 0 Then
                    'Correct Header is expected 0-255 check is ommitted
                    headerIsCorrect = isCorrectHeader(kind, rawData, curElem)
                Else
                    ' A non-header entry that would run past the end of the data stops the walk.
                    If indexMax < curElem + headerSizeCur - 1 Then
                        Exit Do
                    End If
                End If
                ' Until the first valid header is found, entries are skipped in default-size
                ' steps.
                If headerIsCorrect Then
                    Select Case rawData(curElem)
                        Case 0
                            If kind = MemoryKind.THERAPY Then
                                'startwert 0 Header for THS-Logs
                                Try
                                    ' A header that fails to build leaves curTHSheader Nothing, so
                                    ' its events are dropped until the next valid header.
                                    curTHSheader = New TherapyHeader(rawData, curElem)
                                    result.Add(curTHSheader)
                                Catch ex As Exception
                                    curTHSheader = Nothing
                                    log.ErrorFormat("error while create therapy header year: {1}, month: {2}, day: {3}, hour: {4}, minute: {5}, second: {6}, exception: {0}", _
                                    ex, rawData(curElem + 6), rawData(curElem + 5), rawData(curElem + 4), rawData(curElem + 3), rawData(curElem + 2), rawData(curElem + 1))
                                End Try
                                headerSizeCur = THERAPY_HEADER_SIZE
                            Else  'Compliance interpretation()
                                ' Compliance header layout: bytes 1 to 5 are minute, hour, day,
                                ' month and year (offset from 2000).
                                Try
                                    'startwert 0 Header for COS-Logs
                                    tmpDate = New Date(rawData(curElem + 6 - 1) + 2000, CInt(rawData(curElem + 5 - 1)), CInt(rawData(curElem + 4 - 1)), _
                                                       CInt(rawData(curElem + 3 - 1)), CInt(rawData(curElem + 2 - 1)), 0)

                                    ' The duration in minutes is 2 bytes starting at byte 6.
                                    ' Example: 480 gives an EndTime 8 hours after the start.
                                    Dim duration As Integer = ByteTools.decodeByte(rawData, curElem + COMPLIANCE_HEADER_SIZE - 2, 2, True)
                                    curCompliance = New Compliance(tmpDate, Device)
                                    curCompliance.EndTime = tmpDate.AddMinutes(duration)

                                    result.Add(curCompliance)

                                Catch ex As Exception
                                    log.ErrorFormat("error while create compliance, {0}", ex)
                                End Try
                                headerSizeCur = COMPLIANCE_HEADER_SIZE
                            End If
                        ' Event IDs are only kept while a therapy header is open. In compliance
                        ' memory curTHSheader stays Nothing, so any match there is built and
                        ' discarded.
                        Case &H10
                            algorithmusEvent = New AlgorithmusEventEntry(rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(algorithmusEvent)
                            End If
                        Case &H11
                            stateEvent = New StateEventEntry(rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(stateEvent)
                            End If
                        Case &H12
                            dataEvent = New DataEventEntry(DataKind.MASK_PRESSURE, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        ' VB evaluates "&H13 And Not buildPersistentData" as a bitwise value: &H13
                        ' when the flag is False, 0 when it is True. Case 0 above already takes 0,
                        ' so for file data these IDs reach Case Else and are skipped. The same
                        ' holds for every "And Not buildPersistentData" case below.
                        Case &H13 And Not buildPersistentData 'ignore Exhal Flow in tds files
                            dataEvent = New DataEventEntry(DataKind.MIDDLE_SYSTEM_FLOW, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H14 And Not buildPersistentData 'add mode only in ths files
                            dataEvent = New DataEventEntry(DataKind.MODE, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H50 And Not buildPersistentData 'ignore apnoe hypopnoe duration events in tds files
                            algorithmusEvent = New AlgorithmusEventEntry(rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(algorithmusEvent)
                            End If
                        Case &H51
                            stateEvent = New StateEventEntry(rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(stateEvent)
                            End If
                        ' &H52 yields the same kind as &H12, and &H54 the same as &H13.
                        Case &H52
                            dataEvent = New DataEventEntry(DataKind.MASK_PRESSURE, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H53 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_BREATH_FLOW_CURRENT, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H54 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.MIDDLE_SYSTEM_FLOW, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H55
                            dataEvent = New DataEventEntry(DataKind.EZM_MASK_PRESSURE_ACTUAL, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H56 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_RELATIVE_BREATH_VOLUME, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H57 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_RESISTANCE_SHORT, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H58 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_RESISTANCE_LONG, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H59 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_SNORE_LEVEL_CURRENT, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H5A And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_SNORE_LEVEL, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H80 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.OXYGEN_VALUE_QUALITY, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H81 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.OXYGEN_PULS, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H82 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.OXYGEN_DEVICE_STATE, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H5C And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_FREQUENCY, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H5F And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_TIDAL_VOLUME, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If
                        Case &H5B And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            dataEvent = New DataEventEntry(DataKind.EZM_MODE, rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                curTHSheader.AddEvent(dataEvent)
                            End If

                        Case &H60 And Not buildPersistentData 'ignore EZM Details flowdata in tds files
                            algorithmusEvent = New AlgorithmusEventEntry(rawData, curElem)
                            If Not curTHSheader Is Nothing Then
                                Call curTHSheader.AddEvent(algorithmusEvent)
                            End If
                        ' Unknown IDs are stepped over by the default size without creating
                        ' anything.
                        Case Else
                            'Header kollektion weitermachen
                    End Select
                Else
                    log.Debug("Debug: no correct header found at position: " + curElem.ToString)
                End If
                ' The step is 10 only after a therapy header. A failed header check still advances
                ' by the default size, which is how the walk resynchronises.
                curElem = curElem + headerSizeCur
            Loop

        Catch ex As Exception
            log.ErrorFormat("error while get therapy list entries, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

        Return result
    End Function
#End Region
#Region "Private Presortierung functions: selects correct blocks out of the overwritten EEPROM blocks"
    ''' <summary>returns ordered Array of logs, analysis of the memory</summary>
    Private Function getPresortedCIComplianceData(ByVal aRawDeviceLogsData As DeviceRawData) As Byte()
        ' Returns the 1536-byte CI compliance block, rotated so that it starts at the offset
        ' stored in the dump. The dump needs at least 1920 bytes. A shorter dump of 208 bytes or
        ' more throws while copying; the exception is logged and {0} is returned.
        Dim secondCopy As Byte() = New Byte(95) {}
        Dim startValue As Integer, secondInterpretedEntrySet As Byte()
        Dim i As Integer
        Dim tmpByteCIData() As Byte = {0}
        Dim arrLength As Integer

        If Canceled Then Return tmpByteCIData 'Abort loading files immediately
        Try

            ' Fewer than 208 bytes returns {0}, which getInterpretedCIHeaderList reads as empty
            ' (UBound 0).
            arrLength = aRawDeviceLogsData.RawDeviceMemoryData.Length
            'If only one entry in ciCompliance then headerIsCorrect also in this case, 
            'if 2 elements or more exist, then should contain at least an ending position != 0 inside the first element
            If arrLength < 208 Then
                'no correct ci-data assumed
                Return tmpByteCIData
            End If

            ' Copies bytes 208..303 (96 bytes). Only bytes 29 and 30 of this copy are read below.
            For i = 0 To 95
                secondCopy(i) = aRawDeviceLogsData.RawDeviceMemoryData(208 + i)
            Next

            secondInterpretedEntrySet = New Byte(1535) {}

            ' Bytes 384..1919 form the record block: 1536 bytes, which is 192 records of 8 bytes.
            For i = 384 To 1919
                secondInterpretedEntrySet(i - 384) = aRawDeviceLogsData.RawDeviceMemoryData(i)
            Next


            ' Byte 29 is the high part and byte 30 the low part of a 16-bit value; subtracting
            ' 33152 gives the rotation offset. Example: 0x81, 0xA0 = 33184 gives 32.
            startValue = (CInt(secondCopy(30)) + CInt(secondCopy(29)) * 256) - 33152

            ' An offset outside 0..1535 makes the copy below throw. The exception is logged and
            ' this buffer is returned partly filled or all zero.
            tmpByteCIData = New Byte(1535) {}
            ' The bytes from the offset to the end of the block go first.
            For i = startValue To 1535
                tmpByteCIData(i - startValue) = secondInterpretedEntrySet(i)
            Next

            ' The bytes before the offset are appended after them. Example with offset 32: source
            ' 32..1535 fills 0..1503, and source 0..31 fills 1504..1535.
            If startValue > 0 Then
                For i = 0 To startValue - 1
                    tmpByteCIData(1536 - startValue + i) = secondInterpretedEntrySet(i)
                Next
            End If

        Catch ex As Exception
            log.ErrorFormat("error while get presorted ci compliance data, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

        Return tmpByteCIData
    End Function

    ''' <summary>
    ''' For EZM and Oxygen: Take out the filled-in part of the ring puffer (removes trailing bytes having the value 0xFF at the end)
    ''' and return it as a new byte-array.
    ''' </summary>
    Private Function getPresortedEzmOrOxygenData(ByVal rawData() As Byte) As Byte()
        Dim rawDataIndex As Integer = 0, lastThvalidByteIndex As Integer
        Dim result() As Byte
        Dim correctHeaderFound As Boolean = False
        Dim increment As Integer
        Dim uboundIndex As Integer

        ' This single zero byte is returned if the copy fails. A Nothing input returns an empty
        ' array instead.
        result = New Byte(0) {}

        If rawData Is Nothing Then Return New Byte() {}

        uboundIndex = UBound(rawData)
        lastThvalidByteIndex = uboundIndex

        'begin of interpretation loop
        'do loop until end of last complete event and after the last event before 0xFF
        If Canceled Then Return rawData 'Abort loading files immediately
        Try
            ' Same stepping as the ring-buffer scan: 5 bytes per event and 10 per header. Header
            ' checks run only on 0 bytes and their result is latched.
            Do While rawDataIndex <= uboundIndex
                increment = 5 'eventSize is normally 5 except for THS-Header

                If rawData(rawDataIndex) = 0 Then 'A correct Header is expected 0-255 check is ommitted
                    'If rawData and headerIndex are not synchronus, therefore the synchronisation check is needed
                    correctHeaderFound = isCorrectHeader(MemoryKind.THERAPY, rawData, rawDataIndex)
                End If

                ' Before the first valid header nothing is interpreted, so a 255 there does not
                ' end the data.
                If correctHeaderFound Then
                    Select Case rawData(rawDataIndex)
                        Case 0
                            '(THS) Therapy Header
                            increment = 10
                        Case 255
                            ' The first 255 in an entry position after a valid header ends the
                            ' recorded part; with no such byte the whole array is kept. Example:
                            ' header at 0, events at 10 and 15, and 255 at 20 give bytes 0..19.
                            lastThvalidByteIndex = rawDataIndex - 1
                            Exit Do 'finish do/loop jump to next Interpretation routine
                        Case Else
                    End Select
                End If
                rawDataIndex += increment
            Loop
            'resize the result Byte-Array to the size needed for the detected memory dump since last restart:
            ReDim result(lastThvalidByteIndex)
            ' Copies into a new array; the input array is left as it is.
            Array.Copy(rawData, result, lastThvalidByteIndex + 1)

        Catch ex As Exception
            log.ErrorFormat("error while get presorted ezm/oxygen data, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the therapy or compliance ring buffer of the raw dump into one array, with the
    ''' oldest entry first. Every early exit returns the one-byte array {0}.
    ''' getInterpretedHeaderList turns that into an empty list, because no full header fits into it.
    ''' </summary>
    Private Function getPreSortedData(ByVal kind As MemoryKind, ByVal aDeviceRawData As DeviceRawData) As Byte()
        ' This is the result of every failure path, so callers never get Nothing.
        Dim result As Byte() = {0}
        Dim arrayInfo As String
        Dim writeCursorIndex As Integer, indexOfEndOfLastHeader As Integer
        Dim headerFound As Boolean
        Dim overwriteFlag As Boolean
        Dim restArrayLength As Integer, tmpRange As Range, memIndex As Integer, increment As Integer
        Dim firstValidDataframeByteIndex As Integer, incFristValidDataFrame As Integer, oldestHeaderIndex As Integer
        Dim tmpNumberOfBytes As Integer
        Dim tmpID As Byte

        If Device Is Nothing Then Return result
        If Canceled Then Return result 'Abort loading files immediately

        Try
            Select Case kind
                Case MemoryKind.THERAPY
                    'Try to recieve usedTherapyRange for THS, COS, TDS, CIA
                    tmpRange = Device.UsedTherapyRange
                    ' A device without a UsedTherapyRange (Max = 0) falls back to its
                    ' ExtendedTherapyUsageRange for therapy memory.
                    If tmpRange.Max = 0 Then 'search for ExtendedTherapyUsageRange if UsedTherapyRange not defined
                        tmpRange = Device.ExtendedTherapyUsageRange
                    End If
                Case MemoryKind.COMPLIANCE
                    'Try to recieve usedCompilanceRange for THS, COS, TDS, CIA
                    'Ranges are assummed to be filled
                    tmpRange = Device.UsedComplianceRange
                Case Else 'not used yet
                    'Ranges are assummed to be reseted to 0-0
                    tmpRange = New Range(0, 0)
            End Select
            ' Max = 0 means the device defines no memory region for this kind, so there is nothing
            ' to read.
            If tmpRange.Max = 0 Then Return result

            ' CI-protocol devices keep compliance in a fixed block layout, handled by
            ' getPresortedCIComplianceData. They have no therapy ring buffer here.
            If Device.IsCIProtocoll Then
                If kind = MemoryKind.COMPLIANCE Then
                    Return getPresortedCIComplianceData(aDeviceRawData) 'CI-Data interpretation
                Else
                    Return result
                End If
            End If

            restArrayLength = aDeviceRawData.RawDeviceMemoryData.Length
            ' The dump must contain the whole region: Count must fit and Max must be a valid
            ' index. Example: Max 2047 needs at least 2048 bytes.
            If tmpRange.Count > restArrayLength Or restArrayLength <= tmpRange.Max Then
                log.WarnFormat("ths/cos memory size not as expected, current size: {0}, expected: {1}", restArrayLength, tmpRange)
                Return result
            End If

            ' -1 means the write cursor has not been found yet. It is tested by the loop and again
            ' after it.
            writeCursorIndex = -1
            memIndex = tmpRange.Min

            'Step 1: Look for the ring buffer ending (after the last recorded data) 
            ' and write the position to the writeCursorIndex variable
            Do Until writeCursorIndex <> -1 Or memIndex > tmpRange.Max
                'look for correct header
                If aDeviceRawData.RawDeviceMemoryData(memIndex) = 0 Then
                    ' headerFound is only re-evaluated on a 0 byte and otherwise keeps its last
                    ' value. Once a valid header has been seen, the following non-zero bytes are
                    ' read as entries in step with it.
                    headerFound = isCorrectHeader(kind, aDeviceRawData.RawDeviceMemoryData, memIndex)
                End If
                ' Therapy memory advances 5 bytes per event and 10 per header. Compliance memory
                ' advances 8 bytes per record.
                If kind = MemoryKind.THERAPY Then 'IDs and eventSize different
                    increment = 5
                Else ' must be COMPLIANCE_HEADER_SIZE = 8
                    increment = 8
                End If

                If headerFound Then
                    If kind = MemoryKind.THERAPY Then
                        tmpID = aDeviceRawData.RawDeviceMemoryData(memIndex)

                        Select Case tmpID
                            Case 0
                                increment = 10
                            ' In therapy memory, a 255 in an entry position is taken as the write
                            ' cursor. A 0 (header) widens the step to 10.
                            Case 255
                                'the write cursor of the cyclic recording buffer
                                writeCursorIndex = memIndex
                        End Select
                    Else
                        ' Compliance records have no ID byte, so the first record starting with
                        ' 255 is the write cursor.
                        If aDeviceRawData.RawDeviceMemoryData(memIndex) = 255 Then
                            'the write cursor of the cyclic recording buffer
                            writeCursorIndex = memIndex
                        End If

                    End If

                End If
                memIndex = memIndex + increment
            Loop

            ' Without a cursor the order of the buffer cannot be determined, so the whole region
            ' is discarded.
            If writeCursorIndex = -1 Then
                log.WarnFormat(">> Have not found the expected unfilled byte (0xFF) at the end of the {0} memory or the expected Header at the beginning of the memory.", kind.ToString)
                log.WarnFormat("Discard the readed {0} memory.", kind.ToString)
                Return result
            End If


            'Step 2: search overwritten end of ths/therapy/THSevents memory; the oldest entry is behind the ring buffer ending 

            If kind = MemoryKind.THERAPY Then
                ' A cursor index that is a multiple of 10 is stepped over by a full header size,
                ' any other index by one event size. Example: cursor 120 gives 130, and cursor 125
                ' also gives 130.
                If writeCursorIndex Mod THERAPY_HEADER_SIZE = 0 Then
                    'the direct overwrite starts at the top of the ring buffer
                    indexOfEndOfLastHeader = writeCursorIndex + THERAPY_HEADER_SIZE
                Else
                    'the ring buffer overwrite start after the ending of a therapy event
                    indexOfEndOfLastHeader = writeCursorIndex + 5
                End If
            Else
                ' Compliance records all have the same size, so the next one starts 8 bytes after
                ' the cursor.
                indexOfEndOfLastHeader = writeCursorIndex + COMPLIANCE_HEADER_SIZE
            End If

            If kind = MemoryKind.THERAPY Then
                increment = THERAPY_HEADER_SIZE
            Else
                increment = COMPLIANCE_HEADER_SIZE
            End If
            ' Only meaningful once overwriteFlag becomes True; it then holds the index of the
            ' oldest header.
            oldestHeaderIndex = increment

            overwriteFlag = False
            memIndex = indexOfEndOfLastHeader

            ' Scans in header-size steps from just behind the cursor up to Max. The first 0 byte
            ' is taken as the oldest header of a buffer that has wrapped. If none is found, the
            ' buffer has not wrapped and only the part before the cursor is used.
            Do While memIndex < tmpRange.Max
                'take the first header behind the write cursor (oldest entry of a full ring buffer)
                If aDeviceRawData.RawDeviceMemoryData(memIndex) = 0 Then
                    overwriteFlag = True
                    oldestHeaderIndex = memIndex
                    Exit Do
                End If

                memIndex = memIndex + increment
            Loop

            If kind = MemoryKind.THERAPY Then
                arrayInfo = "therapy memory"
            Else
                arrayInfo = "compliance memory"
            End If

            'Step 3 : Take the part of the oldest header until the end of the ring buffer and 
            '               the part of the beginning of the ring buffer until the end of the last recorded byte and
            '               write it into the result buffer-Logs-array  
            log.DebugFormat("{0}, full: {1}, write cursor position: {2}, position of oldest header in ringbuffer: {3}", _
            arrayInfo, overwriteFlag, writeCursorIndex, oldestHeaderIndex)

            ' Therapy data begins FIRST_HEADER_INDEX (10) bytes after Min. Compliance data begins
            ' at Min itself.
            firstValidDataframeByteIndex = tmpRange.Min + FIRST_HEADER_INDEX
            If kind = MemoryKind.COMPLIANCE Then firstValidDataframeByteIndex = tmpRange.Min  ' no ID in CircleDataBuffer used
            ' Number of bytes from the first data frame up to the cursor. The copies below add 1,
            ' so the cursor byte (255) ends the result. Example: first frame 110 and cursor 250
            ' give 140, and the 141 bytes 110..250 are copied.
            incFristValidDataFrame = writeCursorIndex - firstValidDataframeByteIndex

            ' For a wrapped buffer the result is the oldest part (oldest header .. Max) followed
            ' by the newest part (first frame .. cursor).
            If overwriteFlag Then
                'oldestHeaderIndex - ranges.max = length from the oldest header until the end of the cyclic rec.buffer
                tmpNumberOfBytes = tmpRange.Max - oldestHeaderIndex
                ' Both source spans must lie inside the dump; otherwise the default {0} is
                ' returned. Example: Max 1000, oldest header 400, first frame 110 and cursor 250
                ' give 601 + 141 = 742 bytes.
                If oldestHeaderIndex + tmpNumberOfBytes + 1 <= aDeviceRawData.RawDeviceMemoryData.Length And _
                firstValidDataframeByteIndex + incFristValidDataFrame + 1 < aDeviceRawData.RawDeviceMemoryData.Length Then
                    'Build a two part buffer
                    ReDim result(tmpNumberOfBytes + incFristValidDataFrame + 1)
                    'fill the oldest part into the first part of the result buffer
                    Array.Copy(aDeviceRawData.RawDeviceMemoryData, oldestHeaderIndex, result, 0, tmpNumberOfBytes + 1)
                    'fill the rest of the byte array from the beginning of the cyclic data buffer to the write cursor
                    Array.Copy(aDeviceRawData.RawDeviceMemoryData, firstValidDataframeByteIndex, result, tmpNumberOfBytes + 1, incFristValidDataFrame + 1)
                Else
                    log.WarnFormat("logs memory size: {0} isn't that expected: {1}", aDeviceRawData.RawDeviceMemoryData.Length, tmpRange.Max)
                End If
                'nothig is overwiten
            Else
                ' For an unwrapped buffer only the span from the first frame to the cursor is
                ' taken.
                If firstValidDataframeByteIndex + incFristValidDataFrame + 1 <= aDeviceRawData.RawDeviceMemoryData.Length Then
                    ReDim result(writeCursorIndex - firstValidDataframeByteIndex)
                    'take only the recorded part of the data until the write cursor
                    Array.Copy(aDeviceRawData.RawDeviceMemoryData, firstValidDataframeByteIndex, result, 0, incFristValidDataFrame + 1)
                Else
                    log.WarnFormat("logs memory size: {0}, isn't that expected: {1}", aDeviceRawData.RawDeviceMemoryData.Length, tmpRange.Max)
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("error while get raw memory data, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
        Return result
    End Function

    ''' <summary>search the cyclic buffer from Min to Max and identify, if a valid header begins at this location or not</summary>
    ''' <remarks>if kind is THERAPY then change of the headerSize    </remarks>
    Private Shared Function isCorrectHeader(ByVal memKind As MemoryKind, ByVal rawData() As Byte, ByVal startIndex As Integer) As Boolean
        ' Plausibility check for a header at startIndex. It does not test the ID byte itself;
        ' callers only call it on a 0 byte.
        Dim timeCorrect As Boolean
        Dim yearByte As Integer
        Dim jahre As Integer
        'The header structur is the same for several kind of logs especially therapy und compliance)

        If memKind = MemoryKind.THERAPY Then
            ' Returns False when a full header would run past the end.
            If rawData.GetLength(0) > startIndex + THERAPY_HEADER_SIZE - 1 Then
                ' Therapy header layout: byte 1 seconds, 2 minutes, 3 hours, 4 day, 5 month. Byte
                ' 6 (THERAPY_HEADER_SIZE - 4) must be 0..99; it is logged as the year when the
                ' header is built.
                yearByte = rawData(startIndex + THERAPY_HEADER_SIZE - 4)
                'allow sec < 60, min < 60, 0 <= hours < 24, 0 < day < 32, 0 < month < 13, year 0..99
                timeCorrect = ((rawData(startIndex + 1) >= 0 And rawData(startIndex + 1) < 60) And
                                     (rawData(startIndex + 2) >= 0 And rawData(startIndex + 2) < 60) And
                                     (rawData(startIndex + 3) >= 0 And rawData(startIndex + 3) < 24) And
                                     (rawData(startIndex + 4) > 0 And rawData(startIndex + 4) < 32) And
                                     (rawData(startIndex + 5) > 0 And rawData(startIndex + 5) < 13)) And
                                    (yearByte >= 0 And yearByte <= 99)

                If timeCorrect Then Return True Else Return False
            End If
        Else
            ' Compliance header layout: byte 1 minutes, 2 hours, 3 day, 4 month, 5 year 0..99.
            ' There are no seconds.
            If rawData.GetLength(0) > startIndex + COMPLIANCE_HEADER_SIZE - 1 Then
                jahre = rawData(startIndex + 6 - 1)
                'allow min < 60, 0 <= hours < 24, 0 < day < 32, 0 < month < 13, year 0..99
                timeCorrect = ((rawData(startIndex + 2 - 1) >= 0 And rawData(startIndex + 2 - 1) < 60) And
                                     (rawData(startIndex + 3 - 1) >= 0 And rawData(startIndex + 3 - 1) < 24) And
                                     (rawData(startIndex + 4 - 1) > 0 And rawData(startIndex + 4 - 1) < 32) And
                                     (rawData(startIndex + 5 - 1) > 0 And rawData(startIndex + 5 - 1) < 13)) And
                                    (jahre >= 0 And jahre <= 99)

                If timeCorrect Then Return True Else Return False
            End If
        End If

        ' Reached when the data is too short for a full header.
        Return False

    End Function
#End Region
#Region "sorting classes"
    ''' <summary>compares raw events by time and, at equal time, by event index</summary>
    Private NotInheritable Class RawEventComparer
        Implements IComparer

        Private Shared m_instance As RawEventComparer = Nothing
        Private Sub New()

        End Sub

        Public Shared Function instance() As RawEventComparer
            If m_instance Is Nothing Then
                m_instance = New RawEventComparer
            End If
            Return m_instance
        End Function

        ''' <summary>
        ''' Nothing sorts after every event. Equal times are ordered by EventIndex.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim ev1 As IEvent = CType(x, IEvent)
            Dim ev2 As IEvent = CType(y, IEvent)

            If ev1 Is Nothing And ev2 Is Nothing Then
                Return 0
            ElseIf ev1 Is Nothing Then
                Return 1
            ElseIf ev2 Is Nothing Then
                Return -1
            Else
                If ev1.Time.Equals(ev2.Time) Then
                    Return ev1.EventIndex.CompareTo(ev2.EventIndex)
                Else
                    Return ev1.Time.CompareTo(ev2.Time)
                End If
            End If
        End Function
    End Class


#End Region


End Class
End Namespace
