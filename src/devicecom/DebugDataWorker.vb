' Runs a device debug session on a worker thread. It reads the device's parameter block and writes
' a copy with the automatic, pressure changeover and turbine bytes cleared. It then writes a
' second copy that sets a mode chosen by device ID, puts the requested pressure into every
' pressure field the block can hold and sets the turbine byte. At 115200 baud or above it requests
' debug output, reads the reply byte by byte into checksummed 18-byte frames, filters turbine
' jumps and reports an averaged DeviceDebugData through the DeviceCommunicator once per 50
' accepted frames. The Finally block writes the original parameters back whenever they were read,
' releases the port and sets the reset event that a following worker waits on.
Imports log4net
Imports log4net.Repository.Hierarchy
Imports de.quateno.Util
Imports ObdeRa.hid
Imports System.Threading
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports System.Text
Imports System.Reflection

Namespace devicecom
''' <summary>
''' Event arguments carrying one DeviceDebugData; ToString delegates to it, so calling it with a
''' Nothing payload throws.
''' </summary>
Public Class DebugDataEvent
    Inherits EventArgs
    Private m_debugData As DeviceDebugData
    Public Sub New(ByVal aDebugData As DeviceDebugData)
        m_debugData = aDebugData
    End Sub
    Public ReadOnly Property DebugData() As DeviceDebugData
        Get
            Return m_debugData
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return m_debugData.ToString()
    End Function
End Class
''' <summary>
''' DebugData Reader
''' </summary>
Public Class DebugDataWorker : Inherits ThreadWorker
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Buffer reused for each complete frame: ReDim to the queue count of 18 gives 19 elements
    ''' because VB upper bounds are inclusive; indexes 0 to 17 hold the frame and index 17 is its
    ''' checksum byte.
    ''' </summary>
    Private m_rawDebugData() As Byte
    Private m_blockingStartIndex As Int32 = -1
    Private m_currentBlockCursor As Int32 = -1
    Private m_deviceReader As DeviceCommunicator
    ''' <summary>
    ''' Target pressure, split into two bytes by ByteTools.getBytes and written into every pressure
    ''' field the parameter block is long enough to hold.
    ''' </summary>
    Private m_pressure As Int32
    ''' <summary>
    ''' Konstruktor
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal isBackround As Boolean, ByVal forerunner As ThreadWorker, ByVal devReader As DeviceCommunicator, ByVal pressure As Int32)
        ' The forerunner is kept by the base class; doWork blocks on its ResetEvent before
        ' touching the port.
        MyBase.New(name, isBackround, forerunner)
        Me.m_deviceReader = devReader
        Me.m_pressure = pressure
    End Sub
    Public Overrides Sub doWork()
        If Not (Forerunner Is Nothing) Then
            ' Serializes workers: this one starts only after the preceding worker sets its reset
            ' event, just as this worker's own Finally sets m_resetEvent for the next one.
            Forerunner.ResetEvent.WaitOne()
        End If
        'engage port
        DeviceModel.getInstance().PortCommunication.engageCurPort()
        log.InfoFormat("starting debug session to pressure: {0}", m_pressure)
        Dim originalBytesOfParameter As Byte() = Nothing
        Dim canceledParameter As Byte() = Nothing
        Dim writtenBytesOfParameter As Byte() = Nothing
        Dim msgBuilder As StringBuilder = New StringBuilder()
        Dim writeMask As Byte() = Nothing
        Dim ommitCounter As Int32 = 0
        Try
            ' These exits are inside the Try, so Finally runs: with nothing written it skips the
            ' restore, and it disengages the port and sets the reset event.
            If (DeviceModel.getInstance().CurrentDevice Is Nothing) Then
                Exit Sub
            End If
            If (DeviceModel.getInstance().CurrentDevice.IsCIProtocoll) Then
                Exit Sub
            End If
            ' A Nothing result ends the session before any write, so the Finally block has nothing
            ' to restore and only logs that.
            originalBytesOfParameter = m_deviceReader.getAllParameterRCI()
            If (originalBytesOfParameter Is Nothing) Then
                Exit Sub
            End If
            '-------------------------
            canceledParameter = New Byte(originalBytesOfParameter.Length() - 1) {}
            originalBytesOfParameter.CopyTo(canceledParameter, 0)
            '------------------------
            writtenBytesOfParameter = New Byte(originalBytesOfParameter.Length() - 1) {}
            originalBytesOfParameter.CopyTo(writtenBytesOfParameter, 0)
            ' First write: built from the original block, then AutomaticActive and DeviceTurbineOn
            ' are cleared; PressureChangeOver only when the block is long enough to contain its
            ' index.
            DeviceParameters.prepareChangedDevicePara(originalBytesOfParameter, writtenBytesOfParameter, True)
            writtenBytesOfParameter(RCIParameterDefinition.AutomaticActive.DataIndex()) = 0
            If writtenBytesOfParameter.Length > RCIParameterDefinition.PressureChangeOver.DataIndex() Then
                writtenBytesOfParameter(RCIParameterDefinition.PressureChangeOver.DataIndex()) = 0
            End If
            writtenBytesOfParameter(RCIParameterDefinition.DeviceTurbineOn.DataIndex()) = 0
            '-----------------------------
            writeMask = DeviceModel.getInstance().CurrentDevice.getParameterBlocksWritingSize(RCIcommand.PARAMETER_WRITE_CPAP)
            Dim fbdebug As Integer = m_deviceReader.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue(), writtenBytesOfParameter, writeMask)
            '----------------------------
            writtenBytesOfParameter = New Byte(originalBytesOfParameter.Length() - 1) {}
            originalBytesOfParameter.CopyTo(writtenBytesOfParameter, 0)
            DeviceParameters.prepareChangedDevicePara(originalBytesOfParameter, writtenBytesOfParameter, True)
            Dim commandID As String = DeviceModel.getInstance().CurrentDevice.ID
            Dim selectedDeviceMode As Integer = DeviceMode.CPAP.Value
            ' Picks the mode byte from the device ID; an ID matching no case keeps the CPAP
            ' default assigned above.
            Select Case commandID
                Case AcceptedDevices.TREND_EVENT.ID, AcceptedDevices.POINT.ID, _
                        AcceptedDevices.VIVA2.ID, AcceptedDevices.VECTORETIS20.ID, _
                        AcceptedDevices.VECTORETS20.ID, AcceptedDevices.VECTORETST20.ID, _
                        AcceptedDevices.CARATETIS20.ID, AcceptedDevices.CARATETIST20.ID, _
                        AcceptedDevices.TREND2S20.ID, AcceptedDevices.TREND2ST20.ID, _
                        AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.MELODY4ST20.ID, _
                        AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIST20.ID, _
                        AcceptedDevices.POINTS20.ID, AcceptedDevices.VECTORETST30.ID, _
                        AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.TREND2ST30.ID, _
                        AcceptedDevices.MELODY4ST30.ID, AcceptedDevices.ICARATETIST30.ID, _
                        AcceptedDevices.CARATETIST30.ID, AcceptedDevices.POINT2CPAP.ID, _
                        AcceptedDevices.CARACPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, _
                         AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, _
                        AcceptedDevices.ATMOIVORYST30.ID, AcceptedDevices.ATMOVITALCPAP.ID, _
                         AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.POINT2S20.ID, _
                        AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID
                    selectedDeviceMode = DeviceMode.CPAP.Value
                Case AcceptedDevices.AUTOTREND.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VECTORETAUTO.ID, _
                    AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.VIVA4AUTO.ID, _
                     AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, _
                     AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOIVORYAUTO.ID
                    selectedDeviceMode = DeviceMode.APAP.Value
                Case AcceptedDevices.FLEXTREND.ID, AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETFLEX.ID, _
                    AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.ATMOIVORYFLEX.ID
                    selectedDeviceMode = DeviceMode.FPAP.Value
                Case AcceptedDevices.PRISMA2.ID, AcceptedDevices.MELODY2.ID
                    selectedDeviceMode = DeviceMode.BIPAPS.Value
            End Select
            writtenBytesOfParameter(RCIParameterDefinition.Mode.DataIndex()) = selectedDeviceMode
            ' Each pressure field below takes byte 0 of this array at its DataIndex and byte 1 at
            ' DataIndex + 1.
            Dim bytesOfPressure As Byte() = ByteTools.getBytes(m_pressure, 2)
            ' A field is written only if the block has room for both bytes, so Length must exceed
            ' DataIndex + 1: a field at index 40 needs a block of at least 42 bytes.
            If originalBytesOfParameter.Length > RCIParameterDefinition.PressureSetPointCpap.DataIndex() + 1 Then
                'CPAP-Druck
                writtenBytesOfParameter(RCIParameterDefinition.PressureSetPointCpap.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.PressureSetPointCpap.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.SoftStartPressureCpap.DataIndex() + 1 Then
                'Softstartdruck CPAP
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureCpap.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureCpap.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.PressureMinimumAuto.DataIndex() + 1 Then
                'APAP Untergrenze
                writtenBytesOfParameter(RCIParameterDefinition.PressureMinimumAuto.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.PressureMinimumAuto.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.PressureMaximumAuto.DataIndex() + 1 Then
                'APAP Obergrenze
                writtenBytesOfParameter(RCIParameterDefinition.PressureMaximumAuto.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.PressureMaximumAuto.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.PressureStartAuto.DataIndex() + 1 Then
                'APAP startdruck
                writtenBytesOfParameter(RCIParameterDefinition.PressureStartAuto.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.PressureStartAuto.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.SoftStartPressureAuto.DataIndex() + 1 Then
                'APAP softstartdruck
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureAuto.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureAuto.DataIndex() + 1) = bytesOfPressure(1)
            End If
            '---------------------------------
            If originalBytesOfParameter.Length > RCIParameterDefinition.PressureBaseFlex.DataIndex() + 1 Then
                'FPAP basisdruck
                writtenBytesOfParameter(RCIParameterDefinition.PressureBaseFlex.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.PressureBaseFlex.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.SoftStartPressureFlex.DataIndex() + 1 Then
                'FPAP softstart
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureFlex.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureFlex.DataIndex() + 1) = bytesOfPressure(1)
            End If
            '---------------------------
            If originalBytesOfParameter.Length > RCIParameterDefinition.Ipap.DataIndex() + 1 Then
                'BIPAPIPAP
                writtenBytesOfParameter(RCIParameterDefinition.Ipap.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.Ipap.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.Epap.DataIndex() + 1 Then
                'BIPAPEPAP
                writtenBytesOfParameter(RCIParameterDefinition.Epap.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.Epap.DataIndex() + 1) = bytesOfPressure(1)
            End If
            If originalBytesOfParameter.Length > RCIParameterDefinition.SoftStartPressureBipap.DataIndex() + 1 Then
                'BIPAPsoftstart
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureBipap.DataIndex()) = bytesOfPressure(0)
                writtenBytesOfParameter(RCIParameterDefinition.SoftStartPressureBipap.DataIndex() + 1) = bytesOfPressure(1)
            End If
            '---------------------------
            'MASKTEST
            writtenBytesOfParameter(RCIParameterDefinition.MaskTestTime.DataIndex()) = 0
            '---------------------------
            'SOFTSTARTTIME
            writtenBytesOfParameter(RCIParameterDefinition.SoftStartTime.DataIndex()) = 0
            'AUTOMATIC
            writtenBytesOfParameter(RCIParameterDefinition.AutomaticActive.DataIndex()) = 0
            ' Unlike the first write, the turbine byte is set to 1 here, after mask test time,
            ' soft start time and automatic start were cleared.
            writtenBytesOfParameter(RCIParameterDefinition.DeviceTurbineOn.DataIndex()) = 1

            fbdebug = m_deviceReader.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue(), writtenBytesOfParameter, writeMask)
            ' Below 115200 baud the session ends once the parameters are set; Finally still
            ' restores the original block.
            If m_deviceReader.BaudrateOfOpenPort < 115200 Then
                Exit Sub
            End If
            ' Debug-read request with one data byte; byte 5 is recomputed after byte 4 is changed
            ' so the checksum matches the edited request.
            Dim command As Byte() = RCI.getRequestHeader(RCIcommand.DEBUG_READ.CmdValue(), 1, False, 0)
            command(4) = 136
            command(5) = ByteTools.calculateExpectedCheckSum(command, 0, command.GetLength(0) - 1)
            Me.m_deviceReader.write(command)
            ' Accepted frames since the last report; it reaches 50 only after a report, and that
            ' resets it and clears the port input buffer.
            Dim count As Int32 = 0
            ' A value of -1 means no frame accepted yet, so the first frame with a positive
            ' turbine value passes the drift filter unconditionally.
            Dim lastTurbineValue As Int32 = -1
            Dim curQueue As Queue = New Queue()
            Dim turbineHistoryQueue As Queue = New Queue()
            Dim snoreHistoryQueue As Queue = New Queue()
            Dim resistenceHistoryQueue As Queue = New Queue()
            ' Reported value: the same instance is passed on every report and updated in place
            ' before the next one.
            Dim curDebugData As DeviceDebugData = New DeviceDebugData()
            ' Each iteration reads one byte into ReceivedBuffer(0); the loop ends when Read
            ' returns False or the worker is cancelled.
            While (m_deviceReader.Read(1))
                If (Me.IsCanceled()) Then
                    log.Info("close debugsession with ID-request")
                    m_deviceReader.identifyRCIDevice(0)
                    Exit While
                End If
                ' After each report the input buffer is dropped; any partial frame left in
                ' curQueue is then realigned by the checksum sliding window below.
                If (count >= 50) Then
                    count = 0
                    m_deviceReader.ClearInputBuffer()
                End If
                ' Frame assembly: bytes are queued until 18 are held; the byte read in the
                ' iteration that finds 18 is not queued yet and is used below either to slide the
                ' window or to start the next frame.
                If (curQueue.Count < 18) Then
                    curQueue.Enqueue(m_deviceReader.ReceivedBuffer(0))
                Else
                    ReDim Me.m_rawDebugData(curQueue.Count())
                    curQueue.CopyTo(Me.m_rawDebugData, 0)
                    Dim chksum As Byte = ByteTools.calculateExpectedCheckSum(m_rawDebugData, 0, 17)
                    Dim packageCheck As Byte = m_rawDebugData(17)
                    ' A mismatch means the window is not aligned on a frame start: drop the oldest
                    ' byte and append the new one, shifting one byte at a time until a valid frame
                    ' appears.
                    If (chksum <> packageCheck) Then
                        curQueue.Dequeue()
                        curQueue.Enqueue(m_deviceReader.ReceivedBuffer(0))
                        Continue While
                    End If
                    Dim debugData As DeviceDebugData = New DeviceDebugData(Me.m_rawDebugData, 0)
                    curQueue.Clear()
                    ' The byte read in this iteration becomes the first byte of the next frame.
                    curQueue.Enqueue(m_deviceReader.ReceivedBuffer(0))
                    ' Frames with a turbine value of 0 or less are ignored entirely: not counted,
                    ' not averaged and without effect on lastTurbineValue.
                    If (debugData.TurbineValue > 0) Then
                        Dim addPackage As Boolean = False
                        If (lastTurbineValue = -1) Then
                            addPackage = True
                        Else
                            ' Drift is relative to the last accepted value: last 1000 and new 1150
                            ' give 15 percent and pass; new 1300 gives 30 percent and is rejected.
                            Dim relativeDiff As Int32 = System.Math.Abs((lastTurbineValue - debugData.TurbineValue))
                            Dim driftInPercent As Single = (100 * relativeDiff) / lastTurbineValue
                            addPackage = System.Math.Abs(driftInPercent) <= 20
                            If (Not addPackage) Then
                                log.DebugFormat("turbineValue: {0} not in range", debugData.TurbineValue)
                                ommitCounter += 1
                                ' ommitCounter counts consecutive rejections; the 11th in a row is
                                ' accepted so the filter can follow a lasting level change, and
                                ' any frame that passes the filter resets it.
                                If (ommitCounter > 10) Then
                                    log.DebugFormat(">> more than OMMITCNTPACKAGE packets not in range, take current {0} as default", debugData.TurbineValue)
                                    ommitCounter = 0
                                    addPackage = True
                                End If
                            Else
                                ommitCounter = 0
                            End If
                        End If
                        If (addPackage) Then
                            'hier wird der average erstellt
                            If (turbineHistoryQueue.Count >= 1000) Then
                                turbineHistoryQueue.Dequeue()
                            End If
                            If (resistenceHistoryQueue.Count >= 2000) Then
                                resistenceHistoryQueue.Dequeue()
                            End If
                            If (snoreHistoryQueue.Count >= 1000) Then
                                snoreHistoryQueue.Dequeue()
                            End If
                            turbineHistoryQueue.Enqueue(debugData.TurbineValue)
                            resistenceHistoryQueue.Enqueue(debugData.Resistance)
                            snoreHistoryQueue.Enqueue(debugData.Snore)
                            Dim averageDebugData As DeviceDebugData = New DeviceDebugData()
                            ' Averages are built and reported only when count is 49, before its
                            ' increment, which is the 50th accepted frame since the last reset.
                            If (count = 49) Then
                                averageDebugData.TurbineValue = averageOfQueue(turbineHistoryQueue)
                                averageDebugData.Snore = averageOfQueue(snoreHistoryQueue)
                                averageDebugData.Resistance = averageOfQueue(resistenceHistoryQueue)
                                ' Each reported field keeps its previous value while it stays
                                ' within 3 of the new average and takes the average otherwise:
                                ' previous 100 with average 102 stays 100, with average 104
                                ' becomes 104.
                                Dim turbineDrift As Boolean = DriftInRange(curDebugData.TurbineValue, averageDebugData.TurbineValue, 3)
                                Dim resistenceDrift As Boolean = DriftInRange(curDebugData.Resistance, averageDebugData.Resistance, 3)
                                Dim snoreDrift As Boolean = DriftInRange(curDebugData.Snore, averageDebugData.Snore, 3)
                                If Not turbineDrift Then
                                    curDebugData.TurbineValue = averageDebugData.TurbineValue
                                End If
                                If Not resistenceDrift Then
                                    curDebugData.Resistance = averageDebugData.Resistance
                                End If
                                If Not snoreDrift Then
                                    curDebugData.Snore = averageDebugData.Snore
                                End If
                                m_deviceReader.OnDebugDataInterpreted(curDebugData)
                            End If
                            ' lastTurbineValue follows every accepted frame, including one forced
                            ' through by ommitCounter, so later drift is measured from that new
                            ' level.
                            lastTurbineValue = debugData.TurbineValue
                            count = count + 1
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            log.ErrorFormat("error while device debug session, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
            ' On any error the device is sent an identify request, as on cancel, before Finally
            ' restores the parameters.
            m_deviceReader.identifyRCIDevice(0)
        Finally
            ' Runs on every exit path, including the early Exit Sub statements and after errors.
            Thread.Sleep(200)
            If (writtenBytesOfParameter Is Nothing) Then
                log.ErrorFormat("couldn't set back original device parameter")
            Else
                ' Restore: the block is rebuilt from the untouched copy and written with
                ' AutomaticActive cleared; it is then prepared again from the copy, without
                ' clearing that byte again, and written a second time.
                DeviceParameters.prepareChangedDevicePara(canceledParameter, writtenBytesOfParameter, False)
                If writtenBytesOfParameter(RCIParameterDefinition.AutomaticActive.DataIndex()) > 0 Then
                    writtenBytesOfParameter(RCIParameterDefinition.AutomaticActive.DataIndex()) = 0
                End If
                Dim fb As Int32 = m_deviceReader.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue(), writtenBytesOfParameter, writeMask)
                DeviceParameters.prepareChangedDevicePara(canceledParameter, writtenBytesOfParameter, False)
                fb = m_deviceReader.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue(), writtenBytesOfParameter, writeMask)
            End If
            ' Status refresh, port release and the reset event follow the restore, so a waiting
            ' worker starts only after the original parameters were written back.
            PRFrmMain.catchParameterChangedStatus()
            DeviceModel.getInstance().PortCommunication.disengageCurPort()
            m_resetEvent.Set()
            m_running = False
            ' Notification comes last, after m_running is cleared.
            m_deviceReader.OnDebugDataWorkerFinished()
        End Try
    End Sub
    ''' <summary>
    ''' True only when curValue lies strictly within range of predesessor: 100 and 102 give True,
    ''' 100 and 103 give False. A predesessor of 0 always gives False, so a zero reported value is
    ''' always replaced by the average; on an exception the function logs and returns False, the
    ''' Boolean default.
    ''' </summary>
    Private Function DriftInRange(ByVal predesessor As Int32, ByVal curValue As Int32, ByVal range As Single) As Boolean
        Try
            If predesessor = 0 Then
                Return False
            End If
            Dim resistenceDiff As Int32 = System.Math.Abs(predesessor - curValue)
            Return System.Math.Abs(resistenceDiff) < range
        Catch e As Exception
            log.ErrorFormat("error in Method DriftInRange" & e.ToString(), e.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Converts each boxed entry to Single, sums them and divides by the count; Math.Round rounds
    ''' halves to even, so 10 and 11 average to 10.5 and return 10. The callers here pass only
    ''' queues that have just received an item.
    ''' </summary>
    Private Function averageOfQueue(ByVal curQueue As Queue) As Int32
        Try
            Dim sum As Single = 0
            For Each measureObject As Single In curQueue
                sum += measureObject
            Next
            Return System.Math.Round(sum / curQueue.Count())
        Catch e As Exception
            log.ErrorFormat("Error in Method averageOfQueue " & e.ToString(), e.StackTrace)
        End Try
    End Function
End Class
End Namespace
