' Keeps the form's selected therapy day, its navigation controls and its diagram data lists in
' step with the device model. Setting CurTherapyDaysCursor resolves an entry of
' m_selectedTherapyDaysList into m_CurrentTherapyDay and refreshes the controls.
' prepareDiagramDataLists then rebuilds every curve and bar list from that day, while
' prepareRealtimeDataList appends live samples to the same lists. Model and port events may arrive
' on other threads, so each handler re-posts itself to the UI thread with BeginInvoke before
' touching controls or lists. getCurrentResourceStrings fills the localized texts used for labels
' and the EZM button caption, and must run before those texts are shown.
Imports System.Drawing.Drawing2D
Imports ObdeRa.common
Namespace gui
Partial Public Class FrmTherapyInformations
    Inherits Form


#Region "curve data"

    'current therapy day displayed by the diagrams
    Private Property CurrentTherapyDay() As devicelog.ComplianceDay
        Get
            Return m_CurrentTherapyDay
        End Get
        Set(value As devicelog.ComplianceDay)
            ' Writing here skips the cursor setter, so no lookup in m_selectedTherapyDaysList and
            ' no GUI refresh happen.
            m_CurrentTherapyDay = value
        End Set
    End Property

    'current therapy day cursor, displayed by the diagramm
    Private Property CurTherapyDaysCursor() As Integer
        Get
            Return m_currentTherapyDayCursor
        End Get
        Set(value As Integer)
            m_currentTherapyDayCursor = value
            ' A negative cursor means no day is selected: m_CurrentTherapyDay becomes Nothing and
            ' the GUI refresh below disables zoom and navigation.
            If m_currentTherapyDayCursor >= 0 Then
                Dim currentDevice As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
                ' For PDB and SD_Device data sources the list entry is treated as a TherapyDay and
                ' replaced by the postcalculated day from DeviceLogs. For other sources the entry
                ' itself is cast to ComplianceDay. Example: cursor 2 reads
                ' m_selectedTherapyDaysList(2) in either branch.
                If currentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB _
                    Or currentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device Then
                    m_CurrentTherapyDay = currentDevice.DeviceLogs.getPostcalculatedTherapyDay(CType(m_selectedTherapyDaysList(value),  _
                                                                                                         devicelog.TherapyDay))
                Else
                    m_CurrentTherapyDay = CType(m_selectedTherapyDaysList(value), devicelog.ComplianceDay)
                End If

            Else
                m_CurrentTherapyDay = Nothing
            End If
            ' GUI update
            updateGUIforTheraDayCursorChanging(m_currentTherapyDayCursor)
        End Set
    End Property

    ''' <summary>
    ''' Derives the enabled state of the day combo, zoom and navigation buttons from
    ''' m_CurrentTherapyDay and the cursor. Call it after m_CurrentTherapyDay has been updated, as
    ''' the cursor setter does.
    ''' </summary>
    Private Sub updateGUIforTheraDayCursorChanging(ByVal curTherapyDayCursor As Integer)
        Try
            If Not m_CurrentTherapyDay Is Nothing Then
                ' Sets the combo index only when the cursor is within the combo's items, so a
                ' combo with fewer items than the list is not given an invalid index.
                If comboTherapyDays.Items.Count - 1 >= curTherapyDayCursor Then
                    ' The handler is detached while the index is set from code, so this selection
                    ' change does not run comboTherapyDays_SelectedValueChanged. It is attached
                    ' again right after.
                    RemoveHandler comboTherapyDays.SelectedValueChanged, AddressOf comboTherapyDays_SelectedValueChanged
                    comboTherapyDays.SelectedIndex = curTherapyDayCursor
                    AddHandler comboTherapyDays.SelectedValueChanged, AddressOf comboTherapyDays_SelectedValueChanged
                End If
                comboZoom.Enabled = True
                btnZoomIn.Enabled = True
                btnZoomOut.Enabled = True
                ' While the realtime view runs, the day combo stays locked even though a day is
                ' loaded.
                If IsRealtimeViewActivated Then
                    comboTherapyDays.Enabled = False
                Else
                    comboTherapyDays.Enabled = True
                End If
                ' Example with three selected days: cursor 0 disables First and Previous, cursor 2
                ' disables Next and Last, and cursor 1 enables all four. With a single day, cursor
                ' 0 disables all four.
                If curTherapyDayCursor = 0 Then
                    btnFirstTherapy.Enabled = False
                    btnPreviousTherapy.Enabled = False
                Else
                    btnFirstTherapy.Enabled = True
                    btnPreviousTherapy.Enabled = True
                End If
                If curTherapyDayCursor = m_selectedTherapyDaysList.Count - 1 Then
                    btnLastTherapy.Enabled = False
                    btnNextTherapy.Enabled = False
                Else
                    btnLastTherapy.Enabled = True
                    btnNextTherapy.Enabled = True
                End If
            Else
                ' No current day, for example after a negative cursor: every zoom and navigation
                ' control is disabled.
                comboZoom.Enabled = False
                comboTherapyDays.Enabled = False
                btnZoomIn.Enabled = False
                btnZoomOut.Enabled = False
                btnFirstTherapy.Enabled = False
                btnPreviousTherapy.Enabled = False
                btnNextTherapy.Enabled = False
                btnLastTherapy.Enabled = False
            End If
        Catch ex As Exception
            ' Failures are only logged, so the controls may keep a partly updated state.
            log.ErrorFormat("error in method updateGUIforTheraDayCursorChanging, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ' a time limit to identifying adjacent EZM (EZ = 'Einzel Zyklus Datum') values as belonging to the same group or different ones
    Private ReadOnly Property TimeLimitForEZMvalues() As Integer
        Get

            ' Integer default 0 is what the property returns when there is no current device,
            ' because the Else branch below assigns nothing.
            Dim theTimeLimit As Integer

            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then

                Dim l_currentDevice As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
                Select Case l_currentDevice.ID
                    ' AUTOTREND devices are split by software version: below 1.305 they get the
                    ' slow tolerance, from 1.305 on the fast one. The literal is converted to
                    ' Single before the comparison.
                    Case devicedef.AcceptedDevices.AUTOTREND.ID
                        If l_currentDevice.SoftwareVersion < Convert.ToSingle(1.305) Then
                            theTimeLimit = TIME_TOLERANCE_BETWEEN_EZMVALUES_SLOW
                        Else
                            theTimeLimit = TIME_TOLERANCE_BETWEEN_EZMVALUES_FAST

                        End If
                    ' CALYPSO and TRENDLIFE always get the extra-slow tolerance, whatever their
                    ' version or port speed.
                    Case devicedef.AcceptedDevices.CALYPSO.ID, devicedef.AcceptedDevices.TRENDLIFE.ID
                        theTimeLimit = TIME_TOLERANCE_BETWEEN_EZMVALUES_EXTRASLOW
                    Case Else
                        ' for CPAP type (PRO, Mobile and +)
                        If devicelog.DeviceModel.getInstance().PortCommunication.BaudrateOfOpenPort = 9600 Then
                            theTimeLimit = TIME_TOLERANCE_BETWEEN_EZMVALUES_SLOW
                        Else
                            theTimeLimit = TIME_TOLERANCE_BETWEEN_EZMVALUES_FAST

                        End If

                End Select
            Else
                ' !!!!!!suppose IPC Patientenschlüssel have been selected and therefore the user cannot start the realtime view.
            End If
            ' Returns one of the three tolerance constants, or 0 when no current device exists.
            Return theTimeLimit
        End Get
    End Property
#End Region

#Region "events handlig"

    ''' <summary>
    ''' register the listener to the events from other modules
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub registerListener()
        ' The handlers are added without being removed first. Run this once per form instance,
        ' because a second call makes each handler fire twice per event.
        AddHandler devicelog.DeviceModel.getInstance().TherapyTimeFilterChanged, AddressOf OnTherapyTimeFilterChanged
        AddHandler devicelog.DeviceModel.getInstance().EventTimeFilterChanged, AddressOf OnEventTimeFilterChanged
        AddHandler devicelog.DeviceModel.getInstance().TherapyDaySelected, AddressOf OnTherapyDaysSelected
    End Sub

    Public Sub registerDevicePortListener()
        ' Removing before adding keeps exactly one subscription per handler, however often this is
        ' called. RemoveHandler on a handler that is not attached does nothing.
        RemoveHandler devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.Realtime, AddressOf OnRealtime
        RemoveHandler devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.RealtimeStarted, AddressOf OnRealtimeStarted
        RemoveHandler devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.RealtimeStopped, AddressOf OnRealtimeStopped
        AddHandler devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.Realtime, AddressOf OnRealtime
        AddHandler devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.RealtimeStarted, AddressOf OnRealtimeStarted
        AddHandler devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.RealtimeStopped, AddressOf OnRealtimeStopped
    End Sub

    ''' <summary>
    ''' this event handler is called when the device lost the open request from the TrendSystem after an user has selected some therapy days in FrmDeviceLogInforamtions
    ''' </summary>
    ''' <remarks>Prepare informations for displaying in the informations form: therapy days and events at this days</remarks>
    Private Sub OnTherapyDaysSelected()
        Try
            ' Standard marshalling: on a worker thread the same handler is queued with
            ' BeginInvoke, and on the UI thread InvokeRequired is false so the body runs. The only
            ' effect is clearing m_ShowEZMview.
            If Not pnlTherapyInformations.InvokeRequired Then
                m_ShowEZMview = False
            Else
                Dim aDelegate As New devicelog.TherapyDaySelectedDelegate(AddressOf OnTherapyDaysSelected)
                Me.BeginInvoke(aDelegate, New Object() {})
            End If
        Catch ex As Exception
            log.ErrorFormat("error while catched TherapyDaysSelected event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' this event handler is called when RegularyDataProvider has sent new data
    ''' </summary>
    ''' <remarks>takes new realtime data and put it to to the corresponding list which are presenetd latter in the diagram</remarks>
    Private Sub OnRealtime()
        Try
            ' Samples that arrive while the connection check runs are dropped before any thread
            ' switch, so they never reach the diagram lists.
            If devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsConnectionCheckRunning Then
                Return
            End If
            If Not pnlTherapyInformations.InvokeRequired Then

                log.InfoFormat(">> FrmTherapyInformations, event 'Realtime' was catched ")

                ' Order matters: the lists get the new samples first, then the zoom combo and
                ' scrollbar adapt to the grown data, and paintAllViews draws last so it sees
                ' everything updated.
                prepareRealtimeDataList()

                updateZoomComboForRealtime()
                'slider actualization
                UpdateScrollBar()
                paintAllViews()

            Else
                ' BeginInvoke returns at once, so the requester's thread does not wait for the
                ' painting.
                Dim aDelegate As New devicecom.RealtimeDelegate(AddressOf OnRealtime)
                Me.BeginInvoke(aDelegate, New Object() {})
            End If

        Catch ex As Exception
            log.ErrorFormat("error while catched realtime event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' called when the current device started the realtime view
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnRealtimeStarted()
        If Not pnlTherapyInformations.InvokeRequired Then

            ' Only the EZM button caption changes here. m_textStopEzm must already have been
            ' loaded by getCurrentResourceStrings, or the caption becomes whatever that field
            ' holds.
            log.InfoFormat(">> FrmTherapyInformations, event 'RealtimeStarted' was catched ")
            ' set button title for stop EZM view
            btnEzm.Text = m_textStopEzm
        Else
            Dim aDelegate As New devicecom.RealtimeStartedDelegate(AddressOf OnRealtimeStarted)
            Me.BeginInvoke(aDelegate, New Object() {})
        End If

    End Sub

    ''' <summary>
    ''' called when the current device stopped the realtime view
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnRealtimeStopped()

        ' Mirror of OnRealtimeStarted: switches the caption back to m_textRunEzm. Unlike
        ' OnRealtime, neither handler is wrapped in Try/Catch.
        If Not pnlTherapyInformations.InvokeRequired Then

            log.InfoFormat(">> FrmTherapyInformations, event 'RealtimeStopped' was catched ")
            ' set button title for start EZM view
            btnEzm.Text = m_textRunEzm
        Else
            Dim aDelegate As New devicecom.RealtimeStoppedDelegate(AddressOf OnRealtimeStopped)
            Me.BeginInvoke(aDelegate, New Object() {})
        End If

    End Sub

    ''' <summary>
    ''' event is catched when the language of TS is changed, repaint the view
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnLanguageChanged()
        'repaint the form after language was changed
        If Not pnlTherapyInformations.InvokeRequired Then

            log.InfoFormat(">> FrmTherapyInformations, event 'LanguageChanged' was catched ")

            ' Strings are reloaded first so that prepareMaxLabelWidth works on the new language's
            ' texts. Invalidate then repaints the panel with them.
            getCurrentResourceStrings()
            prepareMaxLabelWidth()
            pnlTherapyInformations.Invalidate()

        Else
            Dim aDelegate As New LanguageChangedDelegate(AddressOf OnLanguageChanged)
            Me.BeginInvoke(aDelegate, New Object() {})
        End If

    End Sub

    ''' <summary>
    ''' the event handler is called when the event filter was changed, the diagrams(except therapengine Diagramm) should be updated according
    ''' to new param
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnEventTimeFilterChanged()
        If Not pnlTherapyInformations.InvokeRequired Then

            log.InfoFormat(">> event 'OnEventsFiltered' was catched ")

            ' A hidden form ignores the filter change. Its lists stay as they were until the next
            ' rebuild, for example the next OnEventTimeFilterChanged while visible.
            If Me.Visible Then
                ' Rebuilds all curve and bar lists from CurrentTherapyDay, not only the event
                ' bars, then repaints and refreshes the event limit label.
                prepareDiagramDataLists()
                pnlTherapyInformations.Invalidate()
                'actualize label with the current event max limit
                actualizeEventLimitLabel()
            End If
        Else
            Dim aDelegate As New devicelog.EventsFilterDelegate(AddressOf OnEventTimeFilterChanged)
            Me.BeginInvoke(aDelegate, New Object() {})
        End If


    End Sub

    ''' <summary>
    ''' this event handler is called when the therapy filter was changed. Actualize the presentation of the form if necessary, this means
    ''' if a change of an therapy value is visible for the user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnTherapyTimeFilterChanged()
        If Not pnlTherapyInformations.InvokeRequired Then
            log.InfoFormat(">> event 'OnTherapyFiltered' was catched ")

            ' The therapy filter only triggers a repaint; no list is rebuilt here.
            pnlTherapyInformations.Invalidate()
        Else
            Dim aDelegate As New devicelog.TherapyFilterDelegate(AddressOf OnTherapyTimeFilterChanged)
            Me.BeginInvoke(aDelegate, New Object() {})
        End If
    End Sub
#End Region

    ''' <summary>
    ''' retrieval of resource strings which depends from a current language
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getCurrentResourceStrings()
        Try
            'used for displaying of some data in the curve and scrollbar diagramm
            m_textPressure = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 20)
            m_textBreathFlow = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 17)
            ' Some labels are joined from two resource entries with a space, and frequency and
            ' tidal volume get their unit appended in brackets.
            m_textSystemFlow = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 26) & " " & _
                                                    ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 27)
            m_textRelativeBreathVolume = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 14) & " " & _
                                                                ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 15)
            m_textOxygen = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 33)
            m_textPulse = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 34)
            m_textFrequency = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DeviceLng, 46, "Frequency") & " [bpm]"
            m_textTidalVolume = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 40, "Tidal Volume") & " [ml]"
            m_textCentralApnoe = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 4)
            m_textObstructiveApnoe = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 5)
            m_textMixedApnoe = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 6, "Mixed Sleep Apnea")
            m_textHypopnoe = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 7, "Hypopnea")
            ' For the CPAP device IDs listed, m_textHypopnoe is overwritten with entry 42. All
            ' other devices keep entry 7, the same entry as m_textObstructiveHypopnoe below, so
            ' only for the listed devices do the two labels differ.
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID, _
                        devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID, _
                        devicedef.AcceptedDevices.PRUEFENPOINT2.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                        devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.POINT2ST20.ID, _
                        devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.POINT2S20.ID, _
                        devicedef.AcceptedDevices.POINT2ST25.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, _
                        devicedef.AcceptedDevices.ATMOVITALS20.ID
                        'all CPAP devices can not recognised central Hypopnea (=Hyponeoe)
                        m_textHypopnoe = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 42, "Central Hypopnea")
                End Select
            End If
            m_textObstructiveHypopnoe = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 7, "Hypopnea")
            m_textResistance = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 13, "Airway Constriction")
            m_textCommonArtefact = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 37, "Common Artefact")
            m_textSnore = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 8)
            'used for displaying of some data in the bar diagramm
            m_textDeviceState = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 28)
            m_textLeckage = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 25)
            m_textBasePressureRunning = ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 79, "Base Pressure")
            m_textAlignment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 29, "Adjustment")
            m_textMouthExpiration = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 30)
            m_textHyperventilation = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 31)
            m_textSpontaneousBreathing = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 38, "Spontaneous Breathing")
            m_textVentilation = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 39, "Ventilation")
            m_textMode = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DeviceLng, 9)
            m_textApnea = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 18, "Apnea")
            'used for the button for starting of the EZM view
            m_textRunEzm = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 24)
            'used for the button for stoping of the EZM view
            m_textStopEzm = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 35)
            'used for the combobox informations presentation
            m_textTherapyDay = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 32)
            m_textZoom = ResourceTools.getResourceString(Deklarationen.PRFrmMain.DataLng, 36)
            'used for the info field by the realtime data: no realtim data label
            m_textOfflineMsg = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 7)
            m_textDeviceSerachQuestion = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 25)

            ' get strings for filtering (show / hide) items events
            m_textShowEventLimitSettings = ResourceTools.getResourceString(Deklarationen.PRFrmMain.MnuLng, 27, "Displayed Events")
            m_textCurEventLimitSettingsZero = ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 94, "Current 0 sec")
            m_textCurEventLimitSettingsTen = ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 95, "Current 10 sec")


        Catch ex As Exception
            ' On an exception, fields assigned before the failing call keep their new text and the
            ' remaining ones keep their previous value.
            log.ErrorFormat("Error in method getCurrentResourceStrings " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub


#Region "curve and bar data"

    ''' <summary>
    ''' Rebuilds every diagram list for the current therapy day: curve ranges are reset, all lists
    ''' are emptied, then each therapy of the day is appended. CurrentTherapyDay must be set through
    ''' CurTherapyDaysCursor first. If it is Nothing, the loop throws, the Catch logs it, and the
    ''' lists stay empty. Nothing happens without a current device.
    ''' </summary>
    Private Sub prepareDiagramDataLists()
        Try
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then

                ' set curve range to default value (can be changed later depending on data value)
                setCurveRangesToDefault()

                ' delete old prepared values for diagramms
                clearDiagramDataLists()

                ' therapy days
                Dim theCurrentTherapyDay As devicelog.ComplianceDay = CurrentTherapyDay
                ' Each therapy appends to the same lists, so a day with several therapies yields
                ' lists filled in the order of Therapies.
                For Each theCurrentTherapy As devicelog.Compliance In theCurrentTherapyDay.Therapies
                    'fill curves lists
                    ' pressure
                    addTherapyCurveValue(m_diagramPressureList, theCurrentTherapy, KindOfCurveView.Pressure)
                    'breathflow
                    addTherapyCurveValue(m_diagramBreathFlowList, theCurrentTherapy, KindOfCurveView.BreathFlow)
                    ' system flow
                    addTherapyCurveValue(m_diagramSystemFlowList, theCurrentTherapy, KindOfCurveView.SystemFlow)
                    ' relative breath volume
                    addTherapyCurveValue(m_diagramRelativeBreathVolumeList, theCurrentTherapy, KindOfCurveView.RelativeBreathVolume)
                    ' oxygen
                    addTherapyCurveValue(m_diagramOxygenList, theCurrentTherapy, KindOfCurveView.Oxygen)
                    ' pulse
                    addTherapyCurveValue(m_diagramPulseList, theCurrentTherapy, KindOfCurveView.Pulse)
                    'frequency
                    addTherapyCurveValue(m_diagramFrequencyList, theCurrentTherapy, KindOfCurveView.Frequency)
                    'tidal volume
                    addTherapyCurveValue(m_diagramTidalVolumeList, theCurrentTherapy, KindOfCurveView.TidalVolume)
                    'fill curves oxygen device state list
                    If theCurrentTherapy.OxygenDeviceStateList.Count > 0 Then
                        ' Oxygen device state entries are copied as they are, not wrapped like the
                        ' bar data.
                        m_diagramOxygenDeviceStateList.AddRange(theCurrentTherapy.OxygenDeviceStateList)
                    End If

                    'fill bar lists
                    ' mode
                    addTherapyBarData(m_diagramModeList, theCurrentTherapy, BarViewDataRefinement.Mode)
                    ' alignment
                    addTherapyBarData(m_diagramAlignmentList, theCurrentTherapy, BarViewDataRefinement.Alignment)
                    ' pressure
                    addTherapyBarData(m_diagramBasePressureRunningList, theCurrentTherapy, BarViewDataRefinement.BasePressureOn)
                    ' leckage
                    addTherapyBarData(m_diagramLeckageList, theCurrentTherapy, BarViewDataRefinement.Leckage)

                    'hyperventilation
                    addTherapyBarData(m_diagramHyperventilationList, theCurrentTherapy, BarViewDataRefinement.Hyperventilation)
                    ' mouth expiration
                    addTherapyBarData(m_diagramMouthExpirationList, theCurrentTherapy, BarViewDataRefinement.MouthExpiration)
                    ' resistance
                    addTherapyBarData(m_diagramResistanceList, theCurrentTherapy, BarViewDataRefinement.Resistance)
                    ' Common Artefact
                    addTherapyBarData(m_diagramCommonArtefactList, theCurrentTherapy, BarViewDataRefinement.CommonArtefact)
                    ' spontanous breathing; ventilation
                    addTherapyBarData(m_diagramVentilationList, theCurrentTherapy, BarViewDataRefinement.Ventilation)
                    ' snoring
                    addTherapyBarData(m_diagramSnoringList, theCurrentTherapy, BarViewDataRefinement.Snore)
                    ' ApnoeUnknowingStart
                    addTherapyBarData(m_diagramCentralApnoeList, theCurrentTherapy, BarViewDataRefinement.CentralApnoe)
                    ' Each apnoea and hypopnoea kind has its own list. A therapy without entries
                    ' of a kind adds nothing to that list.
                    addTherapyBarData(m_diagramObstructiveApnoeList, theCurrentTherapy, BarViewDataRefinement.ObstructiveApnoe)
                    addTherapyBarData(m_diagramMixedApnoeList, theCurrentTherapy, BarViewDataRefinement.MixedApnoe)
                    addTherapyBarData(m_diagramHypopnoeList, theCurrentTherapy, BarViewDataRefinement.Hypopnoe)
                    addTherapyBarData(m_diagramObstructiveHypopnoeList, theCurrentTherapy, BarViewDataRefinement.ObstructiveHypopnoe)

                    ' Apnea 
                    addTherapyBarData(m_diagramApneaList, theCurrentTherapy, BarViewDataRefinement.Apnea)

                Next

            End If

        Catch ex As Exception
            ' Errors are logged only, so after a failure the lists may hold the data of the
            ' therapies processed so far.
            log.ErrorFormat("error while prepare data list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every curve and bar list of the diagrams (the lists created in New), so they can be
    ''' refilled for another therapy day or for realtime data.
    ''' </summary>
    Private Sub clearDiagramDataLists()
        ' The add methods only append, so this must run before any refill. The
        ' m_Previously*EZMValue fields used by the realtime bars are not reset here.
        m_diagramPressureList.Clear()
        m_diagramBreathFlowList.Clear()
        m_diagramSystemFlowList.Clear()
        m_diagramRelativeBreathVolumeList.Clear()
        m_diagramOxygenList.Clear()
        m_diagramPulseList.Clear()
        m_diagramFrequencyList.Clear()
        m_diagramTidalVolumeList.Clear()
        m_diagramAlignmentList.Clear()
        m_diagramBasePressureRunningList.Clear()
        m_diagramResistanceList.Clear()
        m_diagramCommonArtefactList.Clear()
        m_diagramSpontaneousBreathingList.Clear()
        m_diagramVentilationList.Clear()
        m_diagramLeckageList.Clear()
        m_diagramSnoringList.Clear()
        m_diagramHyperventilationList.Clear()
        m_diagramMouthExpirationList.Clear()
        m_diagramCentralApnoeList.Clear()
        m_diagramObstructiveApnoeList.Clear()
        m_diagramMixedApnoeList.Clear()
        m_diagramHypopnoeList.Clear()
        m_diagramModeList.Clear()
        m_diagramApneaList.Clear()
        m_diagramOxygenDeviceStateList.Clear()
        m_diagramObstructiveHypopnoeList.Clear()
    End Sub

    ''' <summary>
    ''' Appends the requester's latest Data to the lists without clearing them first, so realtime
    ''' samples accumulate across Realtime events. Only four curves and a subset of the bar kinds
    ''' are fed here. The m_diagramSpontaneousBreathingList is filled only here, because
    ''' prepareDiagramDataLists feeds the ventilation refinement instead.
    ''' </summary>
    Private Sub prepareRealtimeDataList()
        Try
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then

                ' writing realtime data to the corresponding lists
                With devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester
                    ' realtime corresponding values for pressure
                    addRealtimeCurveValue(m_diagramPressureList, .Data, KindOfCurveView.Pressure)
                    ' realtime corresponding values for Breath flow
                    addRealtimeCurveValue(m_diagramBreathFlowList, .Data, KindOfCurveView.BreathFlow)
                    ' realtime corresponding values for Systen flow
                    addRealtimeCurveValue(m_diagramSystemFlowList, .Data, KindOfCurveView.SystemFlow)
                    ' realtime corresponding values for relative breath volume
                    addRealtimeCurveValue(m_diagramRelativeBreathVolumeList, .Data, KindOfCurveView.RelativeBreathVolume)

                    ' realtime corresponding values for bars
                    ' mode
                    m_PreviouslyModeEZMValue = addRealtimeBarValue(m_diagramModeList, .Data, BarViewDataRefinement.Mode, m_PreviouslyModeEZMValue)
                    ' resistance
                    m_PreviouslyResistanceEZMValue = _
                               addRealtimeBarValue(m_diagramResistanceList, .Data, BarViewDataRefinement.Resistance, m_PreviouslyResistanceEZMValue)
                    ' Common Artefact
                    m_PreviouslyCommonArtefactEZMValue = _
                               addRealtimeBarValue(m_diagramCommonArtefactList, .Data, BarViewDataRefinement.CommonArtefact, m_PreviouslyCommonArtefactEZMValue)
                    ' spontanous breathing
                    m_PreviouslySpontaneousBreathingEZMValue = _
                               addRealtimeBarValue(m_diagramSpontaneousBreathingList, .Data, BarViewDataRefinement.SpontaneousBreathing, m_PreviouslySpontaneousBreathingEZMValue)
                    ' Snore
                    m_PreviouslySnoreEZMValue = addRealtimeBarValue(m_diagramSnoringList, .Data, BarViewDataRefinement.Snore, m_PreviouslySnoreEZMValue)
                    ' alignment adjustment
                    m_PreviouslyAlignmentEZMValue = addRealtimeBarValue(m_diagramAlignmentList, .Data, BarViewDataRefinement.Alignment, m_PreviouslyAlignmentEZMValue)
                    ' pressure
                    m_PreviouslyPressureIncreasedEZMValue = _
                               addRealtimeBarValue(m_diagramBasePressureRunningList, .Data, BarViewDataRefinement.BasePressureOn, m_PreviouslyPressureIncreasedEZMValue)
                    ' leckage
                    m_PreviouslyLeckageEZMValue = addRealtimeBarValue(m_diagramLeckageList, .Data, BarViewDataRefinement.Leckage, m_PreviouslyLeckageEZMValue)
                    ' hyperventilation
                    m_PreviouslyHyperventilationEZMValue = _
                               addRealtimeBarValue(m_diagramHyperventilationList, .Data, BarViewDataRefinement.Hyperventilation, m_PreviouslyHyperventilationEZMValue)
                    ' mouth expiration
                    m_PreviouslyMouthExpirationEZMValue = _
                               addRealtimeBarValue(m_diagramMouthExpirationList, .Data, BarViewDataRefinement.MouthExpiration, m_PreviouslyMouthExpirationEZMValue)
                    ' ObstructiveHypopnea
                    m_PreviouslyObstructiveHypopnoeEZMValue = addRealtimeBarValue(m_diagramObstructiveHypopnoeList, .Data, BarViewDataRefinement.ObstructiveHypopnoe, m_PreviouslyObstructiveHypopnoeEZMValue)
                End With
            End If


        Catch ex As Exception
            log.ErrorFormat("error while prepare realtime data list, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one therapy's entries for one bar kind into diagram items, read from
    ''' getTherapyListOfBar. Example: a day with two therapies, the first with three snore entries
    ''' and the second with none, leaves m_diagramSnoringList with one element that holds three
    ''' BarDiagramData items.
    ''' </summary>
    Private Sub addTherapyBarData(ByVal thDayList As IList, ByVal aTherapy As devicelog.Compliance, _
                                      ByVal aBarView As BarViewDataRefinement)
        ' The Count check below requires this to return a list, never Nothing.
        Dim theListOfBarData As IList = getTherapyListOfBar(aTherapy, aBarView)
        If theListOfBarData.Count > 0 Then
            'fill bar lists
            Dim theListOfBarDataArray As New ArrayList
            ' Each entry becomes one item spanning its StartTime to EndTime.
            For Each anEntry As devicelog.TherapyEventEntry In theListOfBarData
                ' Mode && Resistance are constructed differently than the other datas
                If aBarView = BarViewDataRefinement.Mode Then
                    ' Only the Mode kind takes this branch. Its entries must be TherapyDataEntry
                    ' objects, otherwise CType throws, because their Data value is carried into
                    ' BarDiagramModeData.
                    Dim theDataEntry As devicelog.TherapyDataEntry = CType(CObj(anEntry), devicelog.TherapyDataEntry)
                    theListOfBarDataArray.Add(New BarDiagramModeData(theDataEntry.Data, New ObdeRa.common.TimeRange(anEntry.StartTime, anEntry.EndTime), aBarView, Me))
                Else
                    theListOfBarDataArray.Add(New BarDiagramData(New ObdeRa.common.TimeRange(anEntry.StartTime, anEntry.EndTime), aBarView, Me))
                End If

            Next
            ' The whole inner ArrayList is added as a single element, so thDayList holds one inner
            ' list per therapy that has entries of this kind.
            thDayList.Add(theListOfBarDataArray)
        End If

    End Sub
#End Region
 
End Class
End Namespace
