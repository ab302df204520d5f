' Stands in for the RCI side of a therapy device (framed protocol): identify, parameters, patient
' data, realtime values, therapy memory (sequential, addressed and pipelined "Uni III" reads),
' memory delete, the debug stream and the calibration/service subcommands; its updater (update
' mode: flash read, erase and write, restart into the application the flash holds).
'
' Request: 01 CMD' SEQ LEN [payload] CHK     (CMD' = CMD for SEQ 0, CMD + 1 after; CHK = byte sum)
' Answer:  01 ECHO SEQ LEN STATUS [data(LEN-1)] CHK
' STATUS 0 = OK, 1 = no more data (end of a multi-sequence read), 2 checksum wrong, 4 data count
' wrong, 8 data range wrong, 32 subcommand unknown, 64 command impossible.

Namespace DeviceStandIn

    Public Class RciDevice

        Private Const STATUS_OK As Byte = 0
        Private Const STATUS_END As Byte = 1
        Private Const STATUS_CHECKSUM As Byte = 2
        Private Const STATUS_COUNT As Byte = 4
        Private Const STATUS_SUBCOMMAND_UNKNOWN As Byte = 32
        Private Const STATUS_IMPOSSIBLE As Byte = 64

        Private ReadOnly m_state As DeviceState
        Private ReadOnly m_line As SerialLink

        ' Sequence tracking: the wire carries SEQ mod 256, transfers can be longer.
        Private m_lastCommand As Integer = -1
        Private m_lastIndex As Integer

        ' Therapy memory read: start address and chunk size of the running transfer.
        Private m_memoryBase As Integer
        Private m_memoryChunk As Integer = 128

        ' Writes in progress: index -> offset into the block.
        Private ReadOnly m_writeOffsets As New Dictionary(Of Integer, Integer)
        Private m_writeBuffer As Byte()

        ' Service state (kept while the stand-in runs).
        Private m_motorState As Integer = 0          ' 0 running/idle, 1 ramping ("failed" until settled), 2 succeed
        Private m_motorStart As DateTime
        Private m_opState As Integer                 ' overpressure calibration state
        Private m_opResult As Integer
        Private m_opStart As DateTime
        Private m_opRunning As Boolean
        Private m_micState As Integer
        Private m_micStart As DateTime
        Private m_micRunning As Boolean
        ' The air outlet (flow resistor) the technician closes for the tests: air_outlet=open in
        ' device.ini plays one left open, so the device sees a flow where none should be. Read
        ' again at each test start, so that a tester may open or close it while the stand-in runs.
        Private m_outletOpen As Boolean
        Private ReadOnly m_service As New SortedDictionary(Of String, String)
        Private ReadOnly m_answerDelay As Integer
        Private m_debugThread As Threading.Thread
        Private m_debugRunning As Boolean
        ''' <summary>The updater runs instead of the application (0xA0 until 0xFC).</summary>
        Private m_updateMode As Boolean

        Public Sub New(ByVal state As DeviceState, ByVal line As SerialLink)
            m_state = state
            m_line = line
            m_opState = state.SettingInt("overpressure_state", 6)      ' Ready
            m_opResult = state.SettingInt("overpressure_result", 1)    ' Successful
            m_answerDelay = state.SettingInt("answer_delay_ms", 5)
        End Sub

        ''' <summary>Reads frames forever; bytes that start no valid frame are ignored.</summary>
        Public Sub Run()
            While True
                Dim first As Integer = m_line.TakeByte(-1)
                If first <> 1 Then Continue While
                Dim header(3) As Integer
                header(0) = 1
                Dim ok As Boolean = True
                For i As Integer = 1 To 3
                    header(i) = m_line.TakeByte(300)
                    If header(i) < 0 Then ok = False : Exit For
                Next
                If Not ok Then Continue While
                Dim cmd As Integer = header(1)
                Dim seq As Integer = header(2)
                Dim length As Integer = header(3)
                Dim payload(length - 1) As Byte
                For i As Integer = 0 To length - 1
                    Dim b As Integer = m_line.TakeByte(300)
                    If b < 0 Then ok = False : Exit For
                    payload(i) = CByte(b)
                Next
                If Not ok Then Continue While
                Dim checksum As Integer = m_line.TakeByte(300)
                If checksum < 0 Then Continue While
                Dim sum As Integer = 1 + cmd + seq + length + payload.Sum(Function(x) CInt(x))
                If (sum And &HFF) <> checksum Then
                    If IsKnownCommand(cmd And &HFE) Then
                        Program.Log("request {0:x2} seq {1}: checksum wrong", cmd, seq)
                        Answer(cmd, seq, STATUS_CHECKSUM, Nothing)
                    End If
                    Continue While
                End If
                Try
                    SyncLock m_state.SyncRoot
                        Handle(cmd, seq, payload)
                    End SyncLock
                Catch ex As Exception
                    Program.Log("error on request {0:x2}: {1}", cmd, ex)
                End Try
            End While
        End Sub

        Private Shared Function IsKnownCommand(ByVal cmd As Integer) As Boolean
            Select Case cmd
                Case &H0, &H10, &H20, &H30, &H40, &H50, &H60, &H70, &H80, &HD0
                    Return True
                Case &HA0, &HE4, &HF0, &HF4, &HFC
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Sends 01 ECHO SEQ LEN STATUS data CHK, after the device's processing time
        ''' (answer_delay_ms, default 5 ms; therapy memory packages are served at once, so that
        ''' pipelined requests do not pile up).
        ''' </summary>
        Private Sub Answer(ByVal echo As Integer, ByVal seq As Integer, ByVal status As Byte, ByVal data As Byte())
            If data Is Nothing Then data = New Byte() {}
            If (echo And &HFE) <> &H20 AndAlso m_answerDelay > 0 Then Threading.Thread.Sleep(m_answerDelay)
            Dim frame(5 + data.Length) As Byte
            frame(0) = 1
            frame(1) = CByte(echo)
            frame(2) = CByte(seq And &HFF)
            frame(3) = CByte(data.Length + 1)
            frame(4) = status
            data.CopyTo(frame, 5)
            Dim sum As Integer = 0
            For i As Integer = 0 To frame.Length - 2
                sum += frame(i)
            Next
            frame(frame.Length - 1) = CByte(sum And &HFF)
            m_line.Send(frame)
        End Sub

        ''' <summary>
        ''' Turns the wire's SEQ (mod 256) into the index within the running transfer: a request
        ''' with CMD starts a transfer, one with CMD + 1 (all after the first) continues the
        ''' running transfer of that command, however late it comes (pipelined requests wait while
        ''' the answers before them are sent); a repeated SEQ gives the same index again.
        ''' </summary>
        Private Function TransferIndex(ByVal cmd As Integer, ByVal seq As Integer) As Integer
            Dim command As Integer = cmd And &HFE
            Dim index As Integer
            If command = m_lastCommand AndAlso (cmd And 1) = 1 Then
                Dim delta As Integer = (seq - (m_lastIndex And &HFF) + 256) And &HFF
                If delta > 128 Then delta -= 256
                index = Math.Max(0, m_lastIndex + delta)
            Else
                index = seq
            End If
            m_lastCommand = command
            m_lastIndex = index
            Return index
        End Function

        Private Sub Handle(ByVal cmd As Integer, ByVal seq As Integer, ByVal payload As Byte())
            Dim command As Integer = cmd And &HFE
            Dim index As Integer = TransferIndex(cmd, seq)
            If m_updateMode OrElse command = &HA0 OrElse command = &HFC Then
                Updater(cmd, seq, index, payload)
                Return
            End If

            Select Case command
                Case &H50
                    ' Identify; an identify also ends a running debug stream.
                    StopDebugStream()
                    If index = 0 Then
                        If payload.Length >= 2 Then
                            Program.Log("identify, asked to switch to {0} baud", (CInt(payload(0)) Or (CInt(payload(1)) << 8)) * 300)
                        End If
                        Answer(cmd, seq, STATUS_OK, m_state.Identity())
                    Else
                        Answer(cmd, seq, STATUS_END, Nothing)
                    End If

                Case &H0
                    If index = 0 Then m_state.UpdateClock()
                    ReadBlock(cmd, seq, index, m_state.Parameters, m_state.ParameterBlocks)

                Case &H10
                    WriteBlock(cmd, seq, index, payload, m_state.Parameters, m_state.ParameterBlocks, "parameters.bin")
                    ' New parameters end a finished (accepted or rejected) motor calibration.
                    If Not (m_motorState = 1 AndAlso m_motorStart <> DateTime.MinValue) Then
                        m_motorState = 0
                        m_motorStart = DateTime.MinValue
                    End If

                Case &H70
                    ReadBlock(cmd, seq, index, m_state.Patient, m_state.PatientBlocks)

                Case &H80
                    WriteBlock(cmd, seq, index, payload, m_state.Patient, m_state.PatientBlocks, "patient.bin")

                Case &H40
                    If index = 0 Then
                        Answer(cmd, seq, STATUS_OK, Realtime())
                    Else
                        Answer(cmd, seq, STATUS_END, Nothing)
                    End If

                Case &H20
                    ReadMemory(cmd, seq, index, payload)

                Case &H30
                    If index = 0 OrElse payload.Length > 0 Then
                        If index = 0 Then
                            MemoryImages.EraseRciImage(m_state.Memory)
                            m_state.Save("memory.bin", m_state.Memory)
                            Program.Log("therapy memory deleted")
                        End If
                        Answer(cmd, seq, STATUS_OK, Nothing)
                    Else
                        Answer(cmd, seq, STATUS_END, Nothing)
                    End If

                Case &H60
                    If payload.Length = 1 AndAlso payload(0) = &H88 Then
                        StartDebugStream()
                    Else
                        Answer(cmd, seq, STATUS_IMPOSSIBLE, Nothing)
                    End If

                Case &HD0
                    SubCommand(cmd, seq, index, payload)

                Case Else
                    ' AIB/PDB/remote modules, updater and flash commands: not in this device.
                    Program.Log("request {0:x2} seq {1}: command not supported", cmd, seq)
                    Answer(cmd, seq, STATUS_IMPOSSIBLE, Nothing)
            End Select
        End Sub

        ''' <summary>Sequence k carries block k of the sizes given; after the last, status 1.</summary>
        Private Sub ReadBlock(ByVal cmd As Integer, ByVal seq As Integer, ByVal index As Integer, ByVal block As Byte(), ByVal sizes As Integer())
            If index >= sizes.Length Then
                Answer(cmd, seq, STATUS_END, Nothing)
                Return
            End If
            Dim offset As Integer = 0
            For i As Integer = 0 To index - 1
                offset += sizes(i)
            Next
            Dim data(sizes(index) - 1) As Byte
            Array.Copy(block, offset, data, 0, Math.Max(0, Math.Min(data.Length, block.Length - offset)))
            Answer(cmd, seq, STATUS_OK, data)
        End Sub

        ''' <summary>
        ''' Sequence k carries the bytes behind what sequence k-1 carried; a repeated sequence
        ''' carries the same place again. The received bytes are collected and applied when the
        ''' block is complete, then the block is saved into the state folder before the last
        ''' sequence is acknowledged. Parameter and patient blocks are applied field by field
        ''' (DeviceState.ApplyParameterWrite, ApplyPatientWrite): a field holding the "not changed"
        ''' marker keeps its value.
        ''' </summary>
        Private Sub WriteBlock(ByVal cmd As Integer, ByVal seq As Integer, ByVal index As Integer, ByVal payload As Byte(),
                               ByVal block As Byte(), ByVal sizes As Integer(), ByVal fileName As String)
            If payload.Length = 0 Then
                Answer(cmd, seq, If(index > 0, STATUS_END, STATUS_COUNT), Nothing)
                Return
            End If
            If index = 0 Then
                m_writeOffsets.Clear()
                m_writeBuffer = New Byte(block.Length - 1) {}
            End If
            If m_writeBuffer Is Nothing OrElse m_writeBuffer.Length <> block.Length Then
                Answer(cmd, seq, STATUS_COUNT, Nothing)
                Return
            End If
            Dim offset As Integer
            If Not m_writeOffsets.TryGetValue(index, offset) Then
                offset = 0
                For i As Integer = 0 To index - 1
                    If i < sizes.Length Then offset += sizes(i)
                Next
                m_writeOffsets(index) = offset
            End If
            If offset + payload.Length > block.Length Then
                Program.Log("write {0:x2} seq {1}: {2} bytes at {3} do not fit the {4}-byte block", cmd, seq, payload.Length, offset, block.Length)
                Answer(cmd, seq, STATUS_COUNT, Nothing)
                Return
            End If
            payload.CopyTo(m_writeBuffer, offset)
            m_writeOffsets(index + 1) = offset + payload.Length
            ' The last sequence is acknowledged once the block is applied and kept.
            If offset + payload.Length = block.Length Then
                If block Is m_state.Parameters Then
                    m_state.ApplyParameterWrite(m_writeBuffer)
                Else
                    m_state.ApplyPatientWrite(m_writeBuffer)
                End If
                m_state.Save(fileName, block)
                Program.Log("{0} written by the program ({1} bytes)", fileName, block.Length)
            End If
            Answer(cmd, seq, STATUS_OK, Nothing)
        End Sub

        ''' <summary>
        ''' Therapy memory: SEQ 0 with a 2-byte payload starts at that 64-byte package and answers
        ''' 64-byte packages (addressed reads, also used pipelined by the "Uni III" reader); SEQ 0
        ''' without payload starts at address 0, with 64-byte packages from software 2 on and
        ''' 128-byte frames before. Past the end of the memory: status 1.
        ''' </summary>
        Private Sub ReadMemory(ByVal cmd As Integer, ByVal seq As Integer, ByVal index As Integer, ByVal payload As Byte())
            If seq = 0 AndAlso index = 0 Then
                If payload.Length >= 2 Then
                    m_memoryBase = (CInt(payload(0)) Or (CInt(payload(1)) << 8)) * 64
                    m_memoryChunk = 64
                Else
                    m_memoryBase = 0
                    m_memoryChunk = If(m_state.SoftwareVersion >= 2, 64, 128)
                End If
            End If
            Dim address As Long = m_memoryBase + CLng(index) * m_memoryChunk
            If address >= m_state.Memory.Length Then
                Answer(cmd, seq, STATUS_END, Nothing)
                Return
            End If
            Dim data(CInt(Math.Min(m_memoryChunk, m_state.Memory.Length - address)) - 1) As Byte
            Array.Copy(m_state.Memory, address, data, 0, data.Length)
            Answer(cmd, seq, STATUS_OK, data)
        End Sub

#Region "Updater (0xA0, 0x50, 0xF0, 0xE4, 0xF4, 0xFC)"

        Private Const FLASH_SECTOR As Integer = 4096
        Private Const FLASH_BLOCK As Integer = 128
        Private Const STATUS_RANGE As Byte = 8

        ''' <summary>
        ''' 0xA0 starts the updater (the application stops; each sequence is answered OK). In
        ''' update mode: 0x50 answers the updater's identity and then the application's (with the
        ''' version its flash image holds), 0xF0 reads the flash in 128-byte frames, 0xE4 erases one
        ''' 4096-byte sector per sequence (status 1 when all are erased), 0xF4 programs one 128-byte
        ''' block per sequence (flash bits only go from 1 to 0; what does not read back as written
        ''' gets status 8). 0xFC (also from the application) restarts into the application when the
        ''' image's checksum is right, else status 64. Other commands get status 64.
        ''' </summary>
        Private Sub Updater(ByVal cmd As Integer, ByVal seq As Integer, ByVal index As Integer, ByVal payload As Byte())
            Dim flash As Byte() = m_state.Flash
            Select Case cmd And &HFE
                Case &HA0
                    If Not m_updateMode Then Program.Log("updater started")
                    m_updateMode = True
                    Answer(cmd, seq, STATUS_OK, Nothing)
                Case &H50
                    If index = 0 Then
                        Dim boot(63) As Byte
                        Encoding.ASCII.GetBytes("UPDATER").CopyTo(boot, 0)
                        BitConverter.GetBytes(1000).CopyTo(boot, 29)    ' updater version 1.000
                        Answer(cmd, seq, STATUS_OK, boot)
                    ElseIf index = 1 Then
                        Dim application As Byte() = m_state.Identity()
                        Array.Copy(flash, flash.Length - 8, application, 29, 3)
                        Answer(cmd, seq, STATUS_OK, application)
                    Else
                        Answer(cmd, seq, STATUS_END, Nothing)
                    End If
                Case &HF0
                    If index * FLASH_BLOCK >= flash.Length Then
                        Answer(cmd, seq, STATUS_END, Nothing)
                    Else
                        Dim data(FLASH_BLOCK - 1) As Byte
                        Array.Copy(flash, index * FLASH_BLOCK, data, 0, FLASH_BLOCK)
                        Answer(cmd, seq, STATUS_OK, data)
                    End If
                Case &HE4
                    If index * FLASH_SECTOR >= flash.Length Then
                        Answer(cmd, seq, STATUS_END, Nothing)
                    Else
                        For i As Integer = index * FLASH_SECTOR To Math.Min(flash.Length, (index + 1) * FLASH_SECTOR) - 1
                            flash(i) = &HFF
                        Next
                        m_state.Save("flash.bin", flash)
                        Program.Log("flash sector {0} erased", index)
                        Answer(cmd, seq, STATUS_OK, Nothing)
                    End If
                Case &HF4
                    Dim address As Integer = index * FLASH_BLOCK
                    If payload.Length <> FLASH_BLOCK Then
                        Answer(cmd, seq, STATUS_COUNT, Nothing)
                    ElseIf address + FLASH_BLOCK > flash.Length Then
                        Answer(cmd, seq, STATUS_RANGE, Nothing)
                    Else
                        Dim verified As Boolean = True
                        For i As Integer = 0 To FLASH_BLOCK - 1
                            flash(address + i) = flash(address + i) And payload(i)
                            If flash(address + i) <> payload(i) Then verified = False
                        Next
                        m_state.Save("flash.bin", flash)
                        If Not verified Then Program.Log("flash block {0}: verify failed (not erased)", index)
                        Answer(cmd, seq, If(verified, STATUS_OK, STATUS_RANGE), Nothing)
                    End If
                Case &HFC
                    If m_state.FlashValid() Then
                        m_updateMode = False
                        m_state.SoftwareVersion = m_state.FlashVersion() / 1000
                        Program.Log("application started, software {0:0.000}", m_state.SoftwareVersion)
                        Answer(cmd, seq, STATUS_OK, Nothing)
                    Else
                        Program.Log("restart refused: the flash image's checksum is wrong")
                        Answer(cmd, seq, STATUS_IMPOSSIBLE, Nothing)
                    End If
                Case Else
                    Program.Log("request {0:x2} seq {1}: not served by the updater", cmd, seq)
                    Answer(cmd, seq, STATUS_IMPOSSIBLE, Nothing)
            End Select
        End Sub

#End Region

        ''' <summary>
        ''' Realtime record (22 bytes, little-endian u16: algorithm, state, display pressure, breath
        ''' flow (signed), system flow, mask pressure, relative volume, resistance short/long, snore
        ''' current/level; 20 bytes with 1-byte algorithm and state when realtime_size=20). The blower
        ''' runs (state 16 therapy) when the parameter deviceTurbineOn is set, else standby (2).
        ''' </summary>
        Private Function Realtime() As Byte()
            Dim running As Boolean = m_state.ReadField("deviceTurbineOn") <> 0
            Dim seconds As Double = DateTime.Now.TimeOfDay.TotalSeconds
            ' The pressure the blower holds: CPAP set point (mode 0), the automatic minimum (APAP,
            ' 1), the flex base pressure (2), EPAP/IPAP by breath phase (bilevel modes 3..6).
            Dim mode As Integer = m_state.ReadField("mode")
            Dim inspiration As Boolean = Math.Sin(seconds * 2 * Math.PI / 4.0) > 0
            Dim setPressure As Integer = m_state.ReadField("pressureSetPointCpap")
            If mode = 1 AndAlso m_state.ReadField("pressureMinimumAuto") > 0 Then
                setPressure = m_state.ReadField("pressureMinimumAuto")
            ElseIf mode = 2 AndAlso m_state.ReadField("pressureBaseFlex") > 0 Then
                setPressure = m_state.ReadField("pressureBaseFlex")
            ElseIf mode >= 3 AndAlso m_state.ReadField("epap") > 0 Then
                setPressure = If(inspiration, m_state.ReadField("ipap"), m_state.ReadField("epap"))
            End If
            Dim breath As Integer = 0, systemFlow As Integer = 0, mask As Integer = 0, display As Integer = 0
            Dim state As Integer = 2
            If running Then
                state = 16
                breath = CInt(300 * Math.Sin(seconds * 2 * Math.PI / 4.0))
                systemFlow = 350 + CInt(20 * Math.Sin(seconds / 7.0))
                mask = setPressure + CInt(15 * Math.Sin(seconds * 2 * Math.PI / 4.0))
                display = setPressure
            End If
            Dim values As Integer() = {0, state, display, breath, systemFlow, mask, If(running, 60, 0), If(running, 12, 0), If(running, 15, 0), 0, 0}
            Dim result As New List(Of Byte)
            If m_state.RealtimeSize = 20 Then
                result.Add(CByte(values(0)))
                result.Add(CByte(values(1)))
                For i As Integer = 2 To values.Length - 1
                    result.Add(CByte(values(i) And &HFF))
                    result.Add(CByte((values(i) >> 8) And &HFF))
                Next
            Else
                For Each value As Integer In values
                    result.Add(CByte(value And &HFF))
                    result.Add(CByte((value >> 8) And &HFF))
                Next
            End If
            Return result.ToArray()
        End Function

#Region "Subcommands (0xD0): protocol version, calibration, tests"

        Private Sub SubCommand(ByVal cmd As Integer, ByVal seq As Integer, ByVal index As Integer, ByVal payload As Byte())
            If payload.Length = 0 Then
                Answer(cmd, seq, STATUS_COUNT, Nothing)
                Return
            End If
            ' Every subcommand answer is one frame; the request for the next sequence ends it.
            If index > 0 Then
                Answer(cmd, seq, STATUS_END, Nothing)
                Return
            End If
            Dim subcommand As Integer = payload(0)
            If payload.Length >= 2 Then subcommand = CInt(payload(0)) Or (CInt(payload(1)) << 8)
            Dim data As Byte() = Nothing
            Select Case subcommand
                Case &H2
                    ' RCI protocol version, u16 little-endian.
                    data = New Byte() {CByte(m_state.ProtocolVersion And &HFF), CByte((m_state.ProtocolVersion >> 8) And &HFF)}
                Case &H3
                    m_outletOpen = OutletOpen()
                    m_opRunning = True
                    m_opStart = DateTime.Now
                    m_opResult = 0
                    Program.Log("overpressure calibration started")
                    data = New Byte() {}
                Case &H4
                    UpdateOverpressure()
                    data = New Byte() {CByte(m_opState), CByte(m_opResult)}
                Case &H5
                    ' Barometer: state (1 = value ok), pressure and temperature as Int32 little-endian.
                    Dim pressure As Integer = m_state.SettingInt("baro_pressure", 101325)
                    Dim temperature As Integer = m_state.SettingInt("baro_temperature", 2150)
                    data = New Byte(8) {}
                    data(0) = 1
                    BitConverter.GetBytes(pressure).CopyTo(data, 1)
                    BitConverter.GetBytes(temperature).CopyTo(data, 5)
                Case &H6
                    m_outletOpen = OutletOpen()
                    m_micRunning = m_state.ReadField("deviceTurbineOn") = 0
                    m_micState = If(m_micRunning, 0, 12)
                    m_micStart = DateTime.Now
                    Program.Log("microphone test started")
                    data = New Byte() {}
                Case &H7
                    UpdateMic()
                    data = New Byte() {CByte(m_micState)}
                Case &H100
                    UpdateMotor()
                    Dim actual As Integer = MotorActual()
                    data = New Byte() {CByte(m_motorState), CByte(actual And &HFF), CByte((actual >> 8) And &HFF),
                                       CByte(MotorDemand() And &HFF), CByte((MotorDemand() >> 8) And &HFF)}
                Case &H101
                    m_outletOpen = OutletOpen()
                    m_motorState = 1
                    m_motorStart = DateTime.Now
                    Program.Log("motor voltage calibration started")
                    data = New Byte() {}
                Case &H200
                    m_motorState = 2
                    Record("motor_calibration", MotorDemand().ToString())
                    Program.Log("motor voltage calibration accepted")
                    data = New Byte() {}
                Case &H300
                    m_motorState = 1
                    m_motorStart = DateTime.MinValue
                    Record("motor_calibration", "rejected")
                    Program.Log("motor voltage calibration rejected")
                    data = New Byte() {}
                Case Else
                    Answer(cmd, seq, STATUS_SUBCOMMAND_UNKNOWN, Nothing)
                    Return
            End Select
            ' From protocol version 1 on (and always for the version read itself) the answer starts
            ' with the echo of the subcommand's first byte.
            If m_state.ProtocolVersion > 0 OrElse subcommand = &H2 Then
                Dim echoed(data.Length) As Byte
                echoed(0) = payload(0)
                data.CopyTo(echoed, 1)
                data = echoed
            End If
            Answer(cmd, seq, STATUS_OK, data)
        End Sub

        ''' <summary>
        ''' Overpressure calibration: Cal_Start(1) → Cal_Run_1(2) → Cal_Wait_Flow(3) → Cal_Run_2(4)
        ''' → Cal_Finishing(5), one second each, then Ready(6) with result Successful(1). With the
        ''' air outlet open, the run without flow (2) ends in Not_Calibrated(0) with
        ''' Flow_Detected_TimeOut(2). The state reached is kept in service.txt.
        ''' </summary>
        Private Sub UpdateOverpressure()
            If Not m_opRunning Then Return
            Dim stepNumber As Integer = CInt(Math.Floor((DateTime.Now - m_opStart).TotalSeconds)) + 1
            If m_outletOpen AndAlso stepNumber > 2 Then
                m_opState = 0
                m_opResult = 2
            ElseIf stepNumber <= 5 Then
                m_opState = stepNumber
                m_opResult = 0
                Return
            Else
                m_opState = 6
                m_opResult = 1
            End If
            m_opRunning = False
            Record("overpressure_state", m_opState.ToString())
            Record("overpressure_result", m_opResult.ToString())
        End Sub

        ''' <summary>
        ''' Microphone test: INIT(1) … OPEN_RUN(5), one second each, then COMPLETE(6). With the air
        ''' outlet open the run with closed outlet (3) ends in ERROR_FLOW_DETECTED(7); started while
        ''' the blower runs (therapy) it answers ERROR_THERAPY_RUN(12). The state reached is kept in
        ''' service.txt.
        ''' </summary>
        Private Sub UpdateMic()
            If Not m_micRunning Then
                If m_micState = 12 Then Record("mic_test", "12")
                Return
            End If
            Dim stepNumber As Integer = CInt(Math.Floor((DateTime.Now - m_micStart).TotalSeconds)) + 1
            If m_outletOpen AndAlso stepNumber >= 3 Then
                m_micState = 7
            ElseIf stepNumber <= 5 Then
                m_micState = stepNumber
                Return
            Else
                m_micState = 6
            End If
            m_micRunning = False
            Record("mic_test", m_micState.ToString())
        End Sub

        ''' <summary>
        ''' Motor voltage calibration: after the start the blower ramps up for 1.5 s (state 1), then
        ''' it holds the demand value (state 0) until the program accepts (0x200, the demand is kept
        ''' as motor_calibration in service.txt) or rejects (0x300). With the air outlet open the
        ''' blower runs free while ramping (a value above 10000: flow).
        ''' </summary>
        Private Sub UpdateMotor()
            If m_motorState = 1 AndAlso m_motorStart <> DateTime.MinValue AndAlso (DateTime.Now - m_motorStart).TotalSeconds >= 1.5 Then
                m_motorState = 0
            End If
        End Sub

        Private Function MotorActual() As Integer
            If m_motorStart = DateTime.MinValue OrElse m_state.ReadField("deviceTurbineOn") = 0 Then Return 0
            Dim elapsed As Double = (DateTime.Now - m_motorStart).TotalSeconds
            If m_motorState = 1 AndAlso m_outletOpen Then Return 5 * MotorDemand()
            If m_motorState = 1 Then Return CInt(MotorDemand() * Math.Min(1.0, elapsed / 1.5))
            Return MotorDemand() + CInt(10 * Math.Sin(elapsed * 3))
        End Function

        ''' <summary>The motor value that holds the CPAP pressure set (2400 at 600 Pa).</summary>
        Private Function MotorDemand() As Integer
            Return 1200 + 2 * m_state.ReadField("pressureSetPointCpap")
        End Function

        Private Function OutletOpen() As Boolean
            Dim line As String = File.ReadAllLines(Path.Combine(m_state.Folder, "device.ini")).LastOrDefault(Function(l) l.StartsWith("air_outlet="))
            Return If(line Is Nothing, m_state.Setting("air_outlet", ""), line.Substring(11)).Trim() = "open"
        End Function

        ''' <summary>Keeps a result of the service tests in the state folder (service.txt, key=value).</summary>
        Private Sub Record(ByVal key As String, ByVal value As String)
            m_service(key) = value
            File.WriteAllLines(Path.Combine(m_state.Folder, "service.txt"), m_service.Select(Function(p) p.Key & "=" & p.Value).ToArray())
        End Sub

#End Region

#Region "Debug stream (0x60 0x88)"

        ''' <summary>
        ''' Streams 18-byte packets every 20 ms until the next identify: bytes 4..5 turbine value (the
        ''' motor value of the CPAP pressure set while the blower runs, in 10-bit AD steps of
        ''' 6 × 5000/1024, before software 2 6 × 4096/1024),
        ''' 6..7 resistance, 8..9 snore (big-endian), byte 17 = sum of bytes 0..16.
        ''' </summary>
        Private Sub StartDebugStream()
            StopDebugStream()
            m_debugRunning = True
            Dim lsb As Double = 6 * If(m_state.SoftwareVersion >= 2, 5000, 4096) / 1024.0
            m_debugThread = New Threading.Thread(
                Sub()
                    Dim count As Integer = 0
                    While m_debugRunning
                        Dim packet(17) As Byte
                        Dim t As Double = count * 0.02
                        Dim turbine As Integer = If(m_state.ReadField("deviceTurbineOn") = 0, 0, CInt((MotorDemand() + 30 * Math.Sin(t)) / lsb))
                        Dim resistance As Integer = 100 + CInt(10 * Math.Sin(t * 2 * Math.PI / 4))
                        Dim snore As Integer = If((count \ 250) Mod 4 = 0, 40, 5)
                        packet(0) = CByte(count And &HFF)
                        packet(4) = CByte(turbine >> 8) : packet(5) = CByte(turbine And &HFF)
                        packet(6) = CByte(resistance >> 8) : packet(7) = CByte(resistance And &HFF)
                        packet(8) = CByte(snore >> 8) : packet(9) = CByte(snore And &HFF)
                        Dim sum As Integer = 0
                        For i As Integer = 0 To 16
                            sum += packet(i)
                        Next
                        packet(17) = CByte(sum And &HFF)
                        m_line.Send(packet)
                        count += 1
                        Threading.Thread.Sleep(20)
                    End While
                End Sub)
            m_debugThread.IsBackground = True
            m_debugThread.Start()
            Program.Log("debug stream started")
        End Sub

        Private Sub StopDebugStream()
            If m_debugThread Is Nothing Then Return
            m_debugRunning = False
            m_debugThread.Join()
            m_debugThread = Nothing
            Threading.Thread.Sleep(30)
            Program.Log("debug stream stopped")
        End Sub

#End Region

    End Class

End Namespace
