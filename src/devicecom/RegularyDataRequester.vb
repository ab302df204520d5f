' Polls the current device on a timer, either for realtime data (EZM) or as a periodic connection
' check, and turns each reply into device state and events. start sets the request kind and
' interval and starts the timer; each tick runs interpretData, which disables the timer, reads via
' DeviceModel's port communication, stores the parsed data and raises events, then re-enables the
' timer unless the kind has become NONE. stopTimer drops an EZM session back to a connection
' check; stopComplete ends any session. Ticks run on thread-pool threads, so the running flag,
' kind and stored data are written under mylock.
Imports log4net
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Namespace devicecom
Public Class RegularyDataRequester
    ''' <summary>
    ''' NONE means no session: once the kind is NONE, the Finally block of interpretData no longer
    ''' re-arms the timer, so the polling cycle ends.
    ''' </summary>
    Public Enum RequestType
        NONE
        EZM
        CONNECTION
    End Enum
    Private m_timer As Timers.Timer
    ''' <summary>
    ''' Gate checked at the top of every tick; setToIdle and setToBusy toggle it without stopping
    ''' the timer or changing the kind.
    ''' </summary>
    Private m_running As Boolean = False
    Private m_currentRegularyRequesterKind As RequestType = RequestType.NONE
    ''' <summary>
    ''' Last parsed reading. In CI mode each new reading is compared against it through a late-bound
    ''' IsChanged call, since the field is typed Object. The stop methods never clear it.
    ''' </summary>
    Private m_data As Object
    Private mylock As New Object
    ''' <summary>
    ''' Both intervals are in milliseconds: 500 ms for realtime polling, and 1000 ms for connection
    ''' checks and for realtime on one accepted device ID.
    ''' </summary>
    Private Const EZM_INTERVAL As Integer = 500
    Private Const CONNECTION_INTERVAL As Integer = 1000
    ''' <summary>
    ''' Counts failed realtime reads; at 3 the session ends and the count goes back to 0. A
    ''' successful read does not clear it, so failures add up across the session.
    ''' </summary>
    Private m_ezmTrials As Integer
    ''' <summary>
    ''' Counts failed CI connection-check reads. Each successful read resets it to 0.
    ''' </summary>
    Private m_connectionTrials As Integer
    ''' <summary>
    ''' Counts RCI connection-check ticks; every fifth tick also re-identifies the device, and the
    ''' count then returns to 0.
    ''' </summary>
    Private m_connectionCounter As Integer
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Event ConnectionCheckStop As ConnectionCheckStopDelegate
    Public Event ConnectionCheckStart As ConnectionCheckStartDelegate
    Public Event RealtimeStarted As RealtimeStartedDelegate
    Public Event Realtime As RealtimeDelegate
    Public Event RealtimeStopped As RealtimeStartedDelegate
    Public Event ConnectionLose As ConnectionLoseDelegate
    Public Event DeviceConnectionChanged As DeviceConnectionChangedDelegate
    Public Event ParameterChanged As ParameterChangedDelegate
    Public Event WrongRealtimeData As WrongRealtimeDataDelegate

    ''' <summary>
    ''' The handler is wired here, but the timer stays stopped until start is called.
    ''' </summary>
    Public Sub New()
        m_timer = New Timers.Timer
        AddHandler m_timer.Elapsed, AddressOf Me.interpretData
    End Sub
    Private ReadOnly Property IsRunning() As Boolean
        Get
            Return m_running
        End Get
    End Property
    ''' <summary>
    ''' True only while running in EZM mode; after setToIdle this reports False even though the kind
    ''' is still EZM.
    ''' </summary>
    Public ReadOnly Property IsRealtimeRunning() As Boolean
        Get
            Return IsRunning And Me.CurrentRequestKind = RequestType.EZM
        End Get
    End Property
    Public ReadOnly Property IsConnectionCheckRunning() As Boolean
        Get
            Return IsRunning And Me.CurrentRequestKind = RequestType.CONNECTION
        End Get
    End Property
    Public ReadOnly Property CurrentRequestKind() As RequestType
        Get
            Return Me.m_currentRegularyRequesterKind
        End Get
    End Property
    Public ReadOnly Property Data() As Object
        Get
            Return Me.m_data
        End Get
    End Property
    ''' <summary>
    ''' Does nothing unless a current device exists, its data source is in the CPAP group and it is
    ''' online. The kind is set first so the log and the interval choice use it. m_running is set
    ''' just before the timer starts, so the first tick passes the IsRunning gate.
    ''' </summary>
    Public Sub start(ByVal aRequestKind As RequestType, ByVal withNotification As Boolean)
        If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
            If DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroup.CPAP.ID And DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE Then
                SyncLock mylock
                    Me.m_currentRegularyRequesterKind = aRequestKind
                End SyncLock
                log.InfoFormat(">> start {0} regulary session", Me.CurrentRequestKind.ToString)
                Select Case aRequestKind
                    Case RequestType.CONNECTION
                        Me.m_timer.Interval = CONNECTION_INTERVAL
                        If withNotification Then
                            RaiseEvent ConnectionCheckStart()
                        End If
                    Case RequestType.EZM
                        ' This one device ID is polled at the slower 1000 ms rate even for
                        ' realtime data.
                        If DeviceModel.getInstance.CurrentDevice.ID.Equals(AcceptedDevices.CALYPSO.ID) Then
                            Me.m_timer.Interval = CONNECTION_INTERVAL
                        Else
                            Me.m_timer.Interval = EZM_INTERVAL
                        End If
                        If withNotification Then
                            RaiseEvent RealtimeStarted()
                        End If
                End Select
                SyncLock mylock
                    Me.m_running = True
                End SyncLock
                Me.m_timer.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stops ticks from doing work without stopping the timer. interpretData keeps the timer
    ''' disabled while a tick is running, so the loop waits for that tick to finish. It sleeps 100
    ''' ms per turn and gives up at 5000 ms, which is 50 turns. If the timer is disabled for any
    ''' other reason, the full 5 s passes.
    ''' </summary>
    Public Sub setToIdle()
        Try
            Dim waitCounter As Integer
            If Me.m_running Then
                SyncLock mylock
                    Me.m_running = False
                End SyncLock
                Do While Me.m_timer.Enabled = False
                    Threading.Thread.Sleep(100)
                    waitCounter += 100
                    If waitCounter >= 5000 Then
                        Exit Do
                    End If
                Loop
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method setToIdle " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Undoes setToIdle under the same device conditions as start. It neither starts the timer nor
    ''' sets the kind, so ticks resume only if the timer is still running with a kind set.
    ''' </summary>
    Public Sub setToBusy()
        Try

            SyncLock mylock
                If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    If DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroup.CPAP.ID And DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE Then
                        Me.m_running = True
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            log.ErrorFormat("Error in Method setToBusy " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Handles each Elapsed event on a thread-pool thread. It branches on the kind (EZM or
    ''' connection check) and on the protocol (CI or RCI).
    ''' </summary>
    Private Sub interpretData(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        ' ignore new timer ticks when still working 
        m_timer.Enabled = False
        Try
            ' Exit Sub still runs the Finally block, so when these gates fail the timer is
            ' re-armed and ticks keep arriving idle.
            If Not IsRunning Then Exit Sub
            If DeviceModel.getInstance.CurrentDevice Is Nothing Then Exit Sub
            If Not (DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroup.CPAP.ID And DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE) Then Exit Sub

            log.InfoFormat("regulary requester make next data request to kind: {0}", Me.CurrentRequestKind.ToString)
            If CurrentRequestKind = RequestType.EZM Then               ' realtime data handling case
                ' A fresh one-element byte array is placed in PortCommunication.Data before every
                ' request.
                Dim realtimeBuf(0) As Byte
                DeviceModel.getInstance.PortCommunication.Data = realtimeBuf
                If DeviceModel.getInstance.CurrentDevice.IsCIProtocoll Then                                             ' handle ci
                    ' A Nothing result is counted as a failed read rather than parsed.
                    Dim nextData As Byte() = DeviceModel.getInstance.PortCommunication.getAllParameterCI
                    If nextData IsNot Nothing Then                                                                          ' setup actual ezm data
                        Dim ihData As New CIParameter(nextData)
                        ' When nothing has been stored yet, the first reading is published without
                        ' a change check.
                        If m_data Is Nothing Then
                            SyncLock mylock
                                Me.m_data = ihData
                            End SyncLock
                            DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = Not CType(Me.Data, CIRealtimeData).IsStandby
                            RaiseEvent Realtime()
                        Else
                            ' On a detected change, the new reading replaces the old one, but only
                            ' ParameterChanged is raised: the blower state is not updated and
                            ' Realtime is not raised.
                            If m_data.IsChanged(ihData.RawReadingData) Then                                                 ' check for changed parameter on ci device
                                log.WarnFormat(">> parameter change on ci device while ezm session")
                                SyncLock mylock
                                    Me.m_data = ihData
                                End SyncLock
                                RaiseEvent ParameterChanged()
                            Else                                                                                            ' set data and get standby parameter (important!)
                                SyncLock mylock
                                    Me.m_data = ihData
                                End SyncLock
                                DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = Not CType(Me.Data, CIRealtimeData).IsStandby
                                RaiseEvent Realtime()
                            End If
                        End If
                    Else                                                                                                    ' connection lose while ezm session
                        ' Example: failures on ticks 2, 5 and 9 end the session at tick 9, even
                        ' with successful reads in between. stopComplete sets the kind to NONE, so
                        ' the timer is not re-armed, and it sleeps 100 ms on this timer thread.
                        Threading.Interlocked.Increment(Me.m_ezmTrials)
                        If Me.m_ezmTrials >= 3 Then
                            log.WarnFormat(">> connection lose or wrong data received while ezm session on ci device")
                            DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = False                                   ' connection lose maybe power off the device - set blower status OFF
                            Threading.Interlocked.Exchange(Me.m_ezmTrials, 0)
                            Me.stopComplete(True)
                            RaiseEvent WrongRealtimeData()
                        End If
                    End If
                Else                                                                                                        ' handle rci
                    Dim nextData As Byte() = DeviceModel.getInstance.PortCommunication.getRealtimeData
                    If nextData IsNot Nothing Then
                        Dim ihData As New RCIRealtimeData(nextData)
                        ' For RCI, the change flag comes from the reading itself, and m_data keeps
                        ' the previous reading when the flag is set.
                        If ihData.IsParameterChange Then                                                                    ' check for changed parameter on rci device
                            log.WarnFormat(">> parameter change on rci device while ezm session")
                            RaiseEvent ParameterChanged()
                        Else
                            SyncLock mylock
                                Me.m_data = ihData
                            End SyncLock
                            DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = Not CType(Me.Data, CIRealtimeData).IsStandby
                            RaiseEvent Realtime()
                        End If
                    Else                                                                                                    ' connection lose while ezm session
                        Threading.Interlocked.Increment(Me.m_ezmTrials)
                        If Me.m_ezmTrials >= 3 Then
                            log.WarnFormat(">> connection lose or wrong data received while ezm session on rci device")
                            DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = False                                   ' connection lose maybe power off the device - set blower status OFF
                            Threading.Interlocked.Exchange(Me.m_ezmTrials, 0)
                            Me.stopComplete(True)
                            RaiseEvent WrongRealtimeData()
                        End If
                    End If
                End If
            Else                                                                                           ' connection check case

                Dim realtimeBuf(0) As Byte
                DeviceModel.getInstance.PortCommunication.Data = realtimeBuf
                If DeviceModel.getInstance.CurrentDevice.IsCIProtocoll Then                                                ' handle ci
                    Dim nextData As Byte() = DeviceModel.getInstance.PortCommunication.getAllParameterCI
                    If nextData IsNot Nothing Then
                        ' Every successful connection-check read also publishes the raw bytes to
                        ' Deklarationen.CurrentValues.
                        Deklarationen.CurrentValues = nextData
                        Threading.Interlocked.Exchange(Me.m_connectionTrials, 0)
                        Dim ihData As New CIParameter(nextData)
                        If m_data Is Nothing Then
                            SyncLock mylock
                                Me.m_data = ihData
                            End SyncLock
                            DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = Not CType(Me.Data, CIRealtimeData).IsStandby
                            RaiseEvent Realtime()
                        Else
                            If m_data.IsChanged(ihData.RawReadingData) Then
                                log.WarnFormat(">> parameter changed while connection check on ci device")
                                SyncLock mylock
                                    Me.m_data = ihData
                                End SyncLock
                                RaiseEvent ParameterChanged()
                            Else
                                SyncLock mylock
                                    Me.m_data = ihData
                                End SyncLock
                                DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = Not CType(Me.Data, CIRealtimeData).IsStandby
                                RaiseEvent Realtime()
                            End If
                        End If
                    Else                                                                                                    ' connection lose while connection check
                        Threading.Interlocked.Increment(Me.m_connectionTrials)
                        ' Because a success resets the count, this fires after three failures in a
                        ' row. Mod 3 still works when a count of 3 was left over from an earlier
                        ' stop: the next trigger comes at 6.
                        If Me.m_connectionTrials Mod 3 = 0 Then
                            log.WarnFormat(">> connection lose while connection check on ci device")
                            DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = False                                   ' connection lose maybe power off the device - set blower status OFF
                            ' In CONNECTION mode stopTimer sets the kind to NONE and raises
                            ' ConnectionCheckStop before ConnectionLose. The Finally block then
                            ' leaves the timer off.
                            Me.stopTimer(True)
                            RaiseEvent ConnectionLose()
                            Exit Sub
                        End If
                    End If
                Else                                                                                                        ' handle rci
                    ' The count goes up before the read, so ticks that leave early on a parameter
                    ' change still count toward the five.
                    Threading.Interlocked.Increment(Me.m_connectionCounter)
                    Dim nextData As Byte() = DeviceModel.getInstance.PortCommunication.getRealtimeData
                    If nextData IsNot Nothing Then
                        Deklarationen.CurrentValues = nextData
                        Dim ihData As New RCIRealtimeData(nextData)
                        If ihData.IsParameterChange Then                                                                    ' check for changed parameter on rci device
                            log.WarnFormat(">> parameter changed while connection check on rci device")
                            RaiseEvent ParameterChanged()
                            Exit Sub
                        Else
                            SyncLock mylock
                                Me.m_data = ihData
                            End SyncLock
                            DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = Not CType(Me.Data, CIRealtimeData).IsStandby
                            ' Only the RCI connection check copies the calibration flag to the
                            ' device.
                            DeviceModel.getInstance.CurrentDevice.IsCalibrationRunning = CType(Me.Data, RCIRealtimeData).IsCalibrationRunning
                            RaiseEvent Realtime()
                        End If
                    Else                                                                                                    ' connection lose while connection check
                        ' Unlike the CI branch, one failed RCI read ends the connection check at
                        ' once.
                        log.WarnFormat(">> connection lose while connection check on rci device")
                        DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = False
                        DeviceModel.getInstance.CurrentDevice.IsCalibrationRunning = False
                        Me.stopTimer(True)
                        RaiseEvent ConnectionLose()
                        Exit Sub
                    End If
                    ' Example: ticks 1 to 4 only poll; tick 5 also calls identifyRCIDevice and
                    ' resets the count. If the result does not fully equal the current device, the
                    ' check stops. A Nothing result raises ConnectionLose, and any other result
                    ' raises DeviceConnectionChanged.
                    If Me.m_connectionCounter Mod 5 = 0 Then                                                                ' check every 5. time the device onlinestate
                        Threading.Interlocked.Exchange(Me.m_connectionCounter, 0)
                        Dim checkDevice As BreathDevice = DeviceModel.getInstance.PortCommunication.identifyRCIDevice
                        If Not DeviceModel.getInstance.CurrentDevice.EqualsComplete(checkDevice) Then
                            Me.stopTimer(True)
                            If checkDevice IsNot Nothing Then
                                log.WarnFormat(">> device changed while connection check on rci device")
                                RaiseEvent DeviceConnectionChanged()
                            Else
                                log.WarnFormat(">> connection lose while connection check on rci device")
                                RaiseEvent ConnectionLose()
                            End If
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed so the Finally block can still re-arm the timer.
            log.ErrorFormat("error while get real time data, error: {0}, stacktrace: {1}", ex.Message, ex.StackTrace)
        Finally
            ' This is the single point that decides whether polling continues: any path that
            ' leaves the kind at NONE ends it.
            If Me.m_timer IsNot Nothing AndAlso Me.CurrentRequestKind <> RequestType.NONE Then
                Me.m_timer.Enabled = True
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Stopping is two-level. An EZM session switches to a connection check through start, which
    ''' raises ConnectionCheckStart and applies its own device checks, so the switch happens only
    ''' when those hold. Any other kind stops fully, and the kind becomes NONE.
    ''' </summary>
    Public Sub stopTimer(ByVal withNotification As Boolean)
        log.InfoFormat(">> stop {0} regulary session", Me.CurrentRequestKind.ToString)
        If Me.CurrentRequestKind = RequestType.EZM Then
            If withNotification Then
                RaiseEvent RealtimeStopped()
            End If
            start(RequestType.CONNECTION, True)
        Else
            SyncLock mylock
                Me.m_running = False
                Me.m_currentRegularyRequesterKind = RequestType.NONE
            End SyncLock
            Me.m_timer.Stop()
            If withNotification Then
                RaiseEvent ConnectionCheckStop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends any session at once. The kind is captured before it is reset, so the matching stop
    ''' event can still be chosen. It then blocks the caller for 100 ms; from interpretData that
    ''' caller is the timer thread.
    ''' </summary>
    Public Sub stopComplete(ByVal withNotification As Boolean)
        log.InfoFormat(">> stop {0} regulary session >complete<", Me.CurrentRequestKind.ToString)
        Dim lastKind As RequestType = Me.CurrentRequestKind
        SyncLock mylock
            Me.m_running = False
            Me.m_currentRegularyRequesterKind = RequestType.NONE
        End SyncLock
        Me.m_timer.Stop()
        If withNotification Then
            If lastKind = RequestType.EZM Then
                RaiseEvent RealtimeStopped()
            Else
                RaiseEvent ConnectionCheckStop()
            End If
        End If
        Threading.Thread.Sleep(100)
    End Sub
    ''' <summary>
    ''' Only disposes the timer. It does not clear the running flag or the kind.
    ''' </summary>
    Public Sub dispose()
        log.InfoFormat("free regular requester resources")
        m_timer.Dispose()
    End Sub
    ''' <summary>
    ''' Replaces the stored reading. The next CI tick compares against this value, so a reading
    ''' equal to it raises Realtime rather than ParameterChanged.
    ''' </summary>
    Public Sub updateEzmData(ByVal ezmData As CIParameter)
        SyncLock mylock
            Me.m_data = ezmData
        End SyncLock
    End Sub
End Class
End Namespace
