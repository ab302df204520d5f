Imports de.quateno.Util

Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports log4net

Namespace devicecom

    Public Class DeviceCommunicator : Implements IDisposable

        Public Delegate Sub RaiseProgressBarEventHandler()
        Public Delegate Sub SetProgressViewToIdleEventHandler(isIdle As Boolean)
        Public Delegate Sub DebugDataInterpretedDelegate(sender As Object, aDebugDataEvent As DebugDataEvent)

        ''' <summary>
        ''' Time in milliseconds after which a device at a raised rate is taken to have dropped back
        ''' to 9600. It is also the wait used before probing again at the lower rate.
        ''' </summary>
        Public Const DEFAULT_BAUDRATE_FAULT_BACK_TIMEOUT As Integer = 2000

        Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#Region "members"
        Private m_cancel As Boolean

        ' the current used communication interface
        Private m_communication As ICommunication

        Private m_currentCommand As Byte
        Private m_debugWriter As IO.StreamWriter
        Private m_debuggingCanceled As Boolean
        Private locker As New Object

        Private m_debugDataWorker As DebugDataWorker
        Private m_regularRequester As RegularyDataRequester

#End Region

#Region "Events"

        Public Event UpdateInfoChange As UpdateInfoChangeDelegate

        Public Event DebugDataInterpreted As DebugDataInterpretedDelegate

        Public Event SetProgressComment As SetProgressCommentDelegate

        ''' <summary>
        ''' event is raised to indicate the progress in the view
        ''' </summary>
        ''' <remarks></remarks>
        Public Event RaiseProgressBar As RaiseProgressBarEventHandler

        Public Event SetProgressViewToIdle As SetProgressViewToIdleEventHandler

        ''' <summary>
        ''' after a reading/writing job the event will be raised
        ''' to indicate the end of reference from the user interface
        ''' to the debug data worker
        ''' </summary>
        ''' <remarks></remarks>
        Public Event DebugDataWorkerDone As DebugDataWorkerFinishedDelegate

#End Region

        ''' <summary>
        ''' Erstellt ein neues Objekt des Typs "DeviceCommunicator".
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            '' register to events
            m_regularRequester = New RegularyDataRequester()

            registerListener()
        End Sub

        ''' <summary>
        ''' doing some Event registration
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub registerListener()
            ' ParameterChanged shares the start handler, so a parameter change also clears Cancel.
            AddHandler RegularRequester.ConnectionCheckStop, AddressOf OnCheckConnectionStop
            AddHandler RegularRequester.ConnectionCheckStart, AddressOf OnCheckConnectionStart
            AddHandler RegularRequester.ParameterChanged, AddressOf OnCheckConnectionStart
        End Sub

        ''' <summary>
        ''' Ruft den Wert "Cancel" ab oder legt ihn fest.
        ''' </summary>
        ''' <value>true/false</value>
        ''' <returns>Ein Wert des Typs "Boolean"</returns>
        ''' <remarks></remarks>
        Public Property Cancel() As Boolean
            Get
                Return m_cancel
            End Get
            Set(ByVal cancelValue As Boolean)
                m_cancel = cancelValue
            End Set
        End Property

        ''' RegularRequester
        ''' <summary>
        ''' Ruft den Wert "RegularRequester" ab.
        ''' </summary>
        ''' <returns>Ein Wert des Typs "RegularyDataRequester"</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RegularRequester() As RegularyDataRequester
            Get
                Return Me.m_regularRequester
            End Get
        End Property

        ''' OnDebugDataInterpreted
        ''' <summary>
        ''' raises the <see cref="OnDebugDataInterpreted ">OnDebugDataInterpreted </see> event
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub OnDebugDataInterpreted(aDebugData As DeviceDebugData)
            Dim eventArg As New DebugDataEvent(aDebugData)
            RaiseEvent DebugDataInterpreted(Me, eventArg)
        End Sub

        ''' OnDebugDataWorkerFinished
        ''' <summary>
        ''' raises the <see>
        ''' <cref>DebugDataWorkerFinishedEvent</cref>
        ''' </see> event
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub OnDebugDataWorkerFinished()
            RaiseEvent DebugDataWorkerDone()
        End Sub

        ''' <summary>
        ''' Setting Cancel stops ReadData, WriteFlashData and getAllParameterCI at their next check.
        ''' ConnectionCheckStart, ParameterChanged and Open clear it again.
        ''' </summary>
        Private Sub OnCheckConnectionStop()
            log.InfoFormat(">> catched event ConnectionCheckStop")
            ' cancel current running communication job
            Me.Cancel = True
        End Sub

        Private Sub OnCheckConnectionStart()
            log.InfoFormat(">> catched event ConnectionCheckStart/ParameterChanged")
            ' cancel current running communication job
            Me.Cancel = False
        End Sub

        ''' <summary>
        ''' updates the communication interface on base of the current communication device
        ''' if there is already an open communication interface and the type of the new one
        ''' is different --> close interface and force a reopen
        ''' </summary>
        ''' <param name="aCommInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function updateCommInterface(ByVal aCommInfo As CommDevice) As Boolean
            ' Returns True when the caller must open the port: this is the first interface, the
            ' interface type changed, a different interface object (by Equals) was passed, or the
            ' same interface is closed. The old interface is closed before it is replaced. Returns
            ' False when the same interface is still open, and on any exception.
            Dim result As Boolean = False
            Try
                Dim comInterface As ICommunication = CommFactory.getCommInterface(aCommInfo)
                If m_communication IsNot Nothing Then
                    Dim classOfCommInterface As BaseCommunication = CType(m_communication, BaseCommunication)
                    Dim typeOfactualComInterface As Type = classOfCommInterface.GetType()
                    Dim typeOfnewComInterface As Type = CType(comInterface, BaseCommunication).GetType()

                    If Not typeOfactualComInterface.Equals(typeOfnewComInterface) Then
                        ' close current communication interface
                        close()
                        m_communication = comInterface
                        result = True
                        log.InfoFormat(">> changed current communication interface to: {0}", CType(m_communication, BaseCommunication).ToString())
                    ElseIf Not classOfCommInterface.Equals(comInterface) Then

                        ' close current communication interface
                        close()

                        m_communication = comInterface
                        result = True

                        log.InfoFormat(">> changed current communication interface to: {0}", CType(m_communication, BaseCommunication).ToString())

                    ElseIf Not m_communication.IsOpen Then
                        ' just reopen the communication interface
                        result = True
                    End If
                Else
                    m_communication = comInterface
                    result = True

                    log.InfoFormat(">> initialized current communication interface to: {0}", CType(m_communication, BaseCommunication).ToString())
                End If
            Catch ex As Exception
                log.ErrorFormat("error while update communication interface, err:{0}, stack: {1}", ex.Message, ex.StackTrace)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' open communication to device with serial no on specified com port
        ''' </summary>
        ''' <param name="aComInfo">port to open</param>
        ''' <param name="aBaudRate">baudrate</param>
        ''' <param name="aDataBit">data bits</param>
        ''' <param name="aParity">parity</param>
        ''' <param name="aStopBit">stop bit</param>
        ''' <param name="aLatency">latency...only needed by Silabs Bulkdevice</param>
        ''' <returns>true if successful</returns>
        ''' <remarks>
        ''' </remarks>
        Public Function Open(ByVal aComInfo As CommDevice, ByVal aBaudRate As Integer, ByVal aDataBit As CommBits, ByVal aParity As System.IO.Ports.Parity, ByVal aStopBit As System.IO.Ports.StopBits, aLatency As Integer) As Integer
            ' The port is opened only when updateCommInterface asks for it. An unchanged interface
            ' that is already open counts as success without reopening. Opening clears Cancel, so
            ' a stop raised earlier does not abort the next job.
            Dim result As Boolean

            '' update the communication interface, eventually reopen it, under certain circumstances...
            Dim updateSuccess As Boolean = updateCommInterface(aComInfo)

            If updateSuccess Then
                '' open the communication interface, now
                If m_communication IsNot Nothing Then
                    ' communication interface can be nothing in the moment
                    result = m_communication.open(aComInfo.Serial, aBaudRate, aDataBit, aParity, aStopBit, aLatency, aComInfo.Index)
                    Me.Cancel = False
                Else
                    result = False
                End If
            Else
                result = True
            End If

            Return CInt(result)
        End Function

        ''' <summary>
        ''' Schließt die Verbindung
        ''' </summary>
        ''' <returns>
        ''' true wenn Vergang ordnungsgemäß abgeschlossen wurde.
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Function close() As Boolean
            ' The port is logged only when IsOpen actually changed. The 100 ms pause follows every
            ' close of an existing interface.
            Dim result As Boolean = False
            Try
                If m_communication IsNot Nothing Then
                    Dim statusBefore As Boolean = Me.IsOpen
                    result = m_communication.close()
                    Dim statusAfter As Boolean = Me.IsOpen
                    If statusBefore <> statusAfter Then
                        log.InfoFormat("<< port closed: {0}", Port)
                    End If
                    Threading.Thread.Sleep(100)
                End If
            Catch ex As Exception
                log.ErrorFormat("error while close port: {0} err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Serielles Senden von Befehlen...
        ''' </summary>
        ''' <param name="buffer"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function write(ByVal buffer() As Byte) As Boolean
            Dim resultOk As Boolean = False
            Try
                writeDebugCommunication(False, buffer)
                resultOk = m_communication.write(buffer)
            Catch ex As Exception
                log.ErrorFormat("error while write data on Port:{0},  {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try
            Return resultOk
        End Function

        ''' <summary>
        ''' writing a string buffer
        ''' </summary>
        ''' <param name="buffer">string that has to be written</param>
        ''' <returns>true in success case else false</returns>
        ''' <remarks></remarks>
        Public Function write(ByVal buffer As String) As Boolean
            ' Code page 1252 maps each character to one byte, so "?" is sent as a single byte.
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
            Dim outBuffer() As Byte = enc.GetBytes(buffer)
            Return write(outBuffer)
        End Function

        Public Function readAll() As Boolean

            Dim retValue As Boolean = False
            Try
                retValue = m_communication.readAll()

                ' Only readAll logs the received buffer here. Callers of Read log their bytes
                ' themselves through writeDebugCommunication.
                writeDebugCommunication(True, ReceivedBuffer)
            Catch ex As Exception
                log.ErrorFormat("error while read all data on Port: {0}, {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            Return retValue

        End Function

        Public Function Read(size As Integer) As Boolean
            Dim retValue As Boolean = False
            Try
                retValue = m_communication.read(size)
            Catch ex As Exception
                log.ErrorFormat("error while read dataon Port: {0}, {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try
            Return retValue
        End Function

        Public Sub ClearInputBuffer()

            ' Nothing is purged while the port is closed.
            If IsOpen Then
                m_communication.purge(PurgeType.Receive)
            End If

        End Sub

        ''' <summary>
        ''' data to write
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        Public Property Data() As Byte()
            Get
                Return m_communication.Data
            End Get
            Set(ByVal value As Byte())
                m_communication.Data = value
            End Set
        End Property

        ''' <summary>
        ''' Gibt den Wert "BufferReceived" zurück.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ReceivedBuffer() As Byte()
            Get
                If m_communication IsNot Nothing Then
                    Return m_communication.ReceivedBuffer
                Else
                    log.ErrorFormat("Error: Com-Device is not open: no device communication available.")
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' name of serial port, this call is only available, 
        ''' when calling open().
        ''' when connection is closed, there should be an empty string 
        '''</summary>
        ''' <returns>Serial name of either the COM or the bulk interface</returns>
        ''' <remarks>
        ''' </remarks>
        Public ReadOnly Property Port() As String
            Get
                ' Returns an empty string when there is no interface or no port info, so it can be
                ' used in log text at any time.
                If m_communication IsNot Nothing Then
                    If m_communication.Port IsNot Nothing Then
                        Return m_communication.Port.Serial
                    Else
                        Return String.Empty
                    End If
                Else
                    log.WarnFormat("Com-Device is not open: no device communication available.")
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' returns <see cref="m_port">m_port</see>
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PortInfo() As CommDevice
            Get
                If m_communication IsNot Nothing Then
                    Return m_communication.Port
                Else
                    log.InfoFormat("Com-Device is not open: no device communication available.")
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Ruft den Wert "Timeout" ab oder legt ihn fest.
        ''' </summary>
        ''' <value>
        ''' Der Wert der Zeit, die in Millisekunden gewartet werden soll, bevor die nächste Bytefolge
        ''' an die Applikation übergeben wird.
        ''' </value>
        ''' <returns>Ein Wert des Typs "Integer"</returns>
        ''' <remarks></remarks>
        Public Property Timeout() As Integer
            Get
                If m_communication IsNot Nothing Then
                    Return m_communication.Timeout
                Else
                    log.ErrorFormat("Error: Com-Device is not open: no device communication available.")
                    Return 0
                End If
            End Get
            Set(ByVal timeoutValue As Integer)
                ' The setter needs an interface to exist. Unlike the getter, it has no Nothing
                ' check.
                m_communication.Timeout = timeoutValue
            End Set
        End Property

        ''' <summary>
        ''' Ruft den Wert "Baudrate" ab oder legt ihn fest.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Ein Wert des Typs "Integer"</returns>
        ''' <remarks>Es ist darauf zu achten, dass es je nach unterstützter Baudrate beim CI nichtnown ist,
        ''' eine Baudraten herunterzusetzen, ohne das Gerät aus Ihrem Power On Reset zurückzusetzen</remarks>
        Public Property BaudrateOfOpenPort() As Integer
            Get
                If m_communication IsNot Nothing Then
                    Return m_communication.Baudrate
                Else
                    log.ErrorFormat("Error: Com-Device is not open: no device communication available.")
                    Return 0
                End If
            End Get
            Set(ByVal baudrateValue As Integer)
                ' The setter needs an interface to exist. getCiDeviceType, getMainParametersCI and
                ' getAllParameterCI change this rate temporarily and restore it afterwards.
                Me.m_communication.Baudrate = baudrateValue
            End Set
        End Property

        ''' <summary>
        ''' Ruft den Wert "ComOpen" ab.
        ''' </summary>
        ''' <returns>Ein Wert des Typs "Boolean"</returns>
        ''' IsOpen
        ''' <remarks></remarks>
        Public ReadOnly Property IsOpen() As Boolean
            Get
                If m_communication IsNot Nothing Then
                    Return m_communication.IsOpen
                Else
                    log.ErrorFormat("Error: Com-Device is not open: no device communication available.")
                    Return False
                End If
            End Get
        End Property

        ''' EngageCurPort
        ''' <summary>
        ''' stop all current processes which requests the current communication object
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub engageCurPort()
            ' Call this before a long transfer and pair it with disengageCurPort afterwards. The
            ' regular requester is set to idle for the duration of the transfer.
            Me.m_regularRequester.setToIdle()
            RaiseEvent SetProgressViewToIdle(False)

            log.DebugFormat("Current Port: {0} engaged for data transfer.", Port)
        End Sub

        ''' DisengageCurPort
        ''' <summary>
        ''' stop all current process which want to use the current communication object for standard requests
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub disengageCurPort()
            RaiseEvent SetProgressViewToIdle(True)

            Me.m_regularRequester.setToBusy()

            log.DebugFormat("Current Port: {0} disengaged for regular data requests.", Port)
        End Sub

        ''' ReadSequence
        ''' <summary>
        ''' reads one sequence with the length of max. 128 byte
        ''' </summary>
        ''' <param name="sequence"></param>
        ''' <param name="command"></param>
        ''' <returns>
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Function ReadSequence(ByVal sequence As Long, ByVal command As DeviceCommand, ByVal subCommand As RCISubCommand) As RCI.ErrorCodes
            ' Reads one RCI answer frame: start byte 1, the command echoed as the command value or
            ' that value + 1, the low byte of the sequence, a length byte of at most 129, a status
            ' byte, length - 1 data bytes and a checksum byte. Data bytes are added to
            ' m_communication.Data, so the caller must reset Data to its one-byte placeholder
            ' before the first sequence of a transfer. Sequences read after that are appended
            ' behind the earlier ones.
            Dim returnCode As RCI.ErrorCodes = RCI.ErrorCodes.OK
            Dim datasize As Integer
            Dim expected_checksum As Long
            Dim received_checksum As Long
            Dim headerIndex As Integer
            Dim index As Integer = 0
            Dim returnStatusParam(0) As Byte
            Dim anyError As Boolean = False
            Dim sequenceReadedData As New List(Of Byte)
            Dim data_calculation_offset As Integer

            Try
                index = 0
                headerIndex = 0
                ' A byte that fits none of the expected header positions is counted and skipped,
                ' so the parser can get back in step after noise or a leftover answer. After 10
                ' such bytes the frame is given up. A read timeout ends the loop at once with
                ' APP_NO_DATA_RECEIVED.
                While headerIndex <= 4 And returnCode = RCI.ErrorCodes.OK And index < 10
                    If Read(1) Then

                        sequenceReadedData.Add(m_communication.ReceivedBuffer(0))
                        If headerIndex = 0 And m_communication.ReceivedBuffer(0) = 1 Then
                            ReDim Preserve returnStatusParam(headerIndex)
                            returnStatusParam(headerIndex) = m_communication.ReceivedBuffer(0)
                            headerIndex += 1
                        ElseIf headerIndex = 1 And (m_communication.ReceivedBuffer(0) = CType(command.CmdValue, Byte) Or m_communication.ReceivedBuffer(0) = CType(command.CmdValue + 1, Byte)) Then
                            ReDim Preserve returnStatusParam(headerIndex)
                            returnStatusParam(headerIndex) = m_communication.ReceivedBuffer(0)
                            headerIndex += 1
                        ElseIf headerIndex = 2 And m_communication.ReceivedBuffer(0) = CType(sequence Mod 256, Byte) Then
                            ReDim Preserve returnStatusParam(headerIndex)
                            returnStatusParam(headerIndex) = m_communication.ReceivedBuffer(0)
                            headerIndex += 1
                        ElseIf headerIndex = 3 And m_communication.ReceivedBuffer(0) <= 129 Then
                            ReDim Preserve returnStatusParam(headerIndex)
                            returnStatusParam(headerIndex) = m_communication.ReceivedBuffer(0)
                            headerIndex += 1
                            datasize = CType(m_communication.ReceivedBuffer(0), Integer)
                        ElseIf headerIndex = 4 Then
                            ' A non-zero status byte is returned as the RCI error code. The
                            ' following byte is read only for the debug log. The non-OK code then
                            ' ends the header loop and skips the data part.
                            If m_communication.ReceivedBuffer(0) <> 0 Then
                                ' it can be assumed, that data > 0 contains an RCI Error
                                returnCode = CType(m_communication.ReceivedBuffer(0), RCI.ErrorCodes)
                                If returnCode <> RCI.ErrorCodes.SEQUENZ_UNKNOWN Then
                                    log.InfoFormat(Port & ": received RCI-error message: {0} ", returnCode.ToString())
                                End If
                            End If
                            ReDim Preserve returnStatusParam(headerIndex)
                            returnStatusParam(headerIndex) = m_communication.ReceivedBuffer(0)
                            headerIndex += 1
                            If m_communication.ReceivedBuffer(0) <> 0 Then
                                If Read(1) Then
                                    sequenceReadedData.Add(m_communication.ReceivedBuffer(0))
                                End If
                            End If
                        Else
                            index += 1
                        End If
                    Else
                        ' no data received within timeout interval
                        returnCode = RCI.ErrorCodes.APP_NO_DATA_RECEIVED

                        log.ErrorFormat(Port & ":  Error, no data received.", returnCode.ToString())
                    End If
                End While

                ' wrong parameter setting
                If index >= 10 Then
                    returnCode = RCI.ErrorCodes.APP_RECEIVING_ERROR

                    log.ErrorFormat(Port & ":  Error, unknown header information received: ", returnCode.ToString())

                    ' The pause lets the rest of the unreadable frame arrive, so clearing the
                    ' input buffer before the next request removes it.
                    System.Threading.Thread.Sleep(500)
                End If

                If returnCode = RCI.ErrorCodes.OK Then
                    ' The checksum covers the five header bytes plus every data byte. It is
                    ' reduced modulo 256 before it is compared with the trailing checksum byte.
                    expected_checksum = ByteTools.calculateExpectedCheckSum(returnStatusParam, 0, returnStatusParam.GetLength(0))

                    ' impossible to check data which do not exist

                    If datasize > 1 Then
                        ' If Data holds only the one-byte placeholder (upper bound 0), the new
                        ' bytes overwrite it from index 0. Otherwise they are appended after the
                        ' last byte. Example: a 10-byte Data (upper bound 9) and a length byte of
                        ' 5 grow Data to 14 bytes, filled at indexes 10 to 13. From the
                        ' placeholder, the same frame gives 4 bytes at indexes 0 to 3.
                        data_calculation_offset = UBound(m_communication.Data, 1)
                        Dim temp_length As Integer = data_calculation_offset
                        If temp_length > 0 Then
                            ' increment necessary because the functions
                            ' reference the last byte +1
                            temp_length += 1
                        End If
                        ReDim Preserve m_communication.Data(temp_length + datasize - 2)
                        For i As Integer = 0 To datasize - 2
                            If Read(1) Then

                                sequenceReadedData.Add(m_communication.ReceivedBuffer(0))
                                ReDim Preserve returnStatusParam(returnStatusParam.Length)
                                returnStatusParam(returnStatusParam.Length - 1) = m_communication.ReceivedBuffer(0)
                                m_communication.Data(i + temp_length) = m_communication.ReceivedBuffer(0)
                                expected_checksum += m_communication.Data(i + temp_length)
                            Else
                                anyError = True
                                returnCode = RCI.ErrorCodes.APP_TRANSFER_ERROR
                                Exit For
                            End If
                        Next
                    ElseIf datasize = 0 Then
                        ' A length of 0 leaves no room even for the status byte, so it is reported
                        ' as a transfer error.
                        returnCode = RCI.ErrorCodes.APP_TRANSFER_ERROR

                        log.ErrorFormat(Port & ":  Error, no rawdata content received on port: {0}", Port, returnCode.ToString())
                    End If

                    expected_checksum = expected_checksum Mod 256
                    ' After a transfer error the checksum byte is not read, because the frame is
                    ' already lost.
                    If returnCode <> RCI.ErrorCodes.APP_TRANSFER_ERROR Then
                        ' load total checksum
                        If Read(1) Then

                            sequenceReadedData.Add(m_communication.ReceivedBuffer(0))
                            ReDim Preserve returnStatusParam(returnStatusParam.Length)
                            returnStatusParam(returnStatusParam.Length - 1) = m_communication.ReceivedBuffer(0)

                            received_checksum = m_communication.ReceivedBuffer(0)

                            If received_checksum <> expected_checksum Then
                                anyError = True
                                returnCode = RCI.ErrorCodes.APP_CHECKSUM_WRONG
                            End If
                        Else
                            anyError = True
                            returnCode = RCI.ErrorCodes.APP_TRANSFER_ERROR
                        End If
                    End If

                    ' cut away the subcommand 
                    If Not subCommand Is Nothing Then
                        ' The subcommand echo is the first data byte, index 5 after the five
                        ' header bytes. It must equal the first byte of the subcommand value or
                        ' that byte + 1.
                        Dim comparisonByte As Byte
                        If subCommand.CmdType Is GetType(Short) Then
                            comparisonByte = CType(ByteTools.getBytes(subCommand.CmdValue, 1)(0), Byte)
                        Else
                            comparisonByte = CType(subCommand.CmdValue, Byte)
                        End If

                        If returnStatusParam(5) <> comparisonByte And returnStatusParam(5) <> comparisonByte + 1 Then
                            returnCode = RCI.ErrorCodes.APP_COMMAND_IMPOSSIBLE

                            log.ErrorFormat(Port & ":  Error, wrong subcommand echo received", returnCode.ToString())
                        Else
                            ' On a matching echo, the first byte of Data is removed so that
                            ' callers see only the payload.
                            Dim temporaryData(m_communication.Data.Length - 2) As Byte
                            Array.Copy(m_communication.Data, 1, temporaryData, 0, temporaryData.Length)
                            m_communication.Data = temporaryData
                        End If
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat(Port & ":  Error while load block, {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
            Finally
                ' aus invalid data ein sequence vollständig gelesen wurde (zum debugging)
                writeDebugCommunication(True, sequenceReadedData.ToArray())

                ' On a checksum or data timeout failure, Data is cut back to the upper bound it
                ' had before this sequence. This drops the partly appended bytes, so a retry of
                ' the same sequence appends at the same place.
                If anyError Then

                    log.ErrorFormat(Port & ":  Error in checksum inspection occurred, decrease para array to {0}", data_calculation_offset)

                    ReDim Preserve m_communication.Data(data_calculation_offset)
                End If
            End Try

            Return returnCode
        End Function

        ''' <summary>
        ''' Ließt den angeforderten Datenblock vom Poti ein
        ''' </summary>
        ''' <param name="i">Der Block nummer</param>
        ''' <returns>
        ''' Returns the ErrorCode, which occured or 0 if successful.
        '''<br/>[Error Code || cause]
        ''' <br/>0 || != error
        ''' <br/>1030 || checksum error
        ''' <br/>1040 || timeout: kein Datenempfang
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Function LoadBlock(ByVal i As Long, ByVal amountOfData As Integer) As Integer
            ' Reads a raw CI block of amountOfData bytes, followed by a checksum equal to the
            ' plain byte sum modulo 256. Example: bytes 0x80, 0x90 and 0x10 sum to 0x120, so the
            ' checksum is 0x20. Returns 0 on success, 1040 when nothing arrives, and 1050 on a
            ' checksum mismatch.
            Dim errorcode As Integer = 1040
            Dim ret As Integer = 0
            Dim recBuffer As Byte() = Nothing
            Dim data_calculation_offset As Integer
            Try
                ' impossible check of data which do not exist
                If amountOfData > 1 Then
                    ' This follows the same append rule as ReadSequence: the one-byte placeholder
                    ' is overwritten, and any longer Data is appended to. recBuffer mirrors Data's
                    ' indexes only for the debug log.
                    data_calculation_offset = UBound(m_communication.Data, 1)
                    If data_calculation_offset > 0 Then
                        ' increment necessary because the functions
                        ' reference the last byte +1
                        data_calculation_offset += 1
                    End If
                    ReDim Preserve m_communication.Data(data_calculation_offset + amountOfData - 1)
                    ReDim Preserve recBuffer(data_calculation_offset + amountOfData - 1)
                    For j As Integer = 0 To amountOfData - 1
                        If Read(1) Then
                            errorcode = 0
                            'store only the data
                            recBuffer(j + data_calculation_offset) = m_communication.ReceivedBuffer(0)
                            m_communication.Data(j + data_calculation_offset) = m_communication.ReceivedBuffer(0)
                            ret = ret + CInt(m_communication.Data(j + data_calculation_offset))
                        Else
                            errorcode = 1040
                            Exit For
                        End If
                    Next
                End If

                Dim writeChecksum As Integer
                ret = ret Mod 256
                If Read(1) Then
                    ReDim Preserve recBuffer(recBuffer.Length)
                    recBuffer(recBuffer.Length - 1) = m_communication.ReceivedBuffer(0)
                    errorcode = 0
                    'prüfung der Checksumme
                    writeChecksum = m_communication.ReceivedBuffer(0)

                    If writeChecksum <> ret Then
                        errorcode = 1050
                    End If
                End If

            Catch ex As Exception
                log.ErrorFormat(Port & ":  Error while loading block, {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
            Finally
                ' write all received data of this sequence to the file (for debugging)
                writeDebugCommunication(True, recBuffer)
            End Try

            Return errorcode
        End Function

        ''' <summary>
        ''' Checks, if the device is a pressure meter
        ''' </summary>
        ''' <returns>true, if it is else false</returns>
        ''' <remarks></remarks>
        Public Function isPressureMeterConnected() As Boolean
            ' Detects the meter from its own output; nothing is written to the device. After
            ' clearing the input, it waits 1 s, reads 36 bytes, and looks for byte 46 followed,
            ' after one byte that is not checked, by one of two fixed byte patterns. A short read
            ' or an exception returns False.
            Dim startIndex As Integer
            Try
                ClearInputBuffer()
                Threading.Thread.Sleep(1000)

                If Not Read(36) Then
                    Return False
                End If
                For index As Integer = 0 To m_communication.ReceivedBuffer.Length - 1
                    If m_communication.ReceivedBuffer(index) = 46 Then
                        startIndex = index

                        ' The bounds check keeps the pattern inside the received window. A marker
                        ' at index 30 of 36 bytes leaves 6 bytes and is skipped.
                        If m_communication.ReceivedBuffer.Length - index >= 11 Then
                            If m_communication.ReceivedBuffer(startIndex + 2) = 32 And
                                    m_communication.ReceivedBuffer(startIndex + 3) = 32 And
                                    m_communication.ReceivedBuffer(startIndex + 4) = 32 And
                                    m_communication.ReceivedBuffer(startIndex + 5) = 112 And
                                    m_communication.ReceivedBuffer(startIndex + 6) = 97 And
                                    m_communication.ReceivedBuffer(startIndex + 7) = 32 And
                                    m_communication.ReceivedBuffer(startIndex + 8) = 32 And
                                    m_communication.ReceivedBuffer(startIndex + 9) = 13 And
                                    m_communication.ReceivedBuffer(startIndex + 10) = 10 Then
                                Return True
                            End If
                        End If

                        If m_communication.ReceivedBuffer.Length - index >= 10 Then
                            If m_communication.ReceivedBuffer(startIndex + 2) = 32 And
                                            m_communication.ReceivedBuffer(startIndex + 3) = 108 And
                                            m_communication.ReceivedBuffer(startIndex + 4) = 47 And
                                            m_communication.ReceivedBuffer(startIndex + 5) = 109 And
                                            m_communication.ReceivedBuffer(startIndex + 6) = 105 And
                                            m_communication.ReceivedBuffer(startIndex + 7) = 110 And
                                            m_communication.ReceivedBuffer(startIndex + 8) = 13 And
                                            m_communication.ReceivedBuffer(startIndex + 9) = 10 Then
                                Return True
                            End If
                        End If
                    End If

                Next
            Catch ex As Exception
                log.ErrorFormat("error in method isPressureMeterConnected " & ex.ToString(), ex.StackTrace)
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Reads data from the device in CI protocol
        ''' </summary>
        ''' <returns>Returns the CIDevice, which was read</returns>
        ''' <remarks></remarks>
        Public Function getCiDevice() As devicedef.BreathDevice
            ' CI identification. First a "?" probe is sent; its single answer byte marks ST-type
            ' data and is kept as kind. Then the CI type check runs and the full parameter block
            ' is read, from which model, processor, version and serial are derived. Any exception
            ' leaves result Nothing.
            Dim kind As String = ""
            Dim PType As devicedef.ProcessorType = ObdeRa.devicedef.ProcessorType.unimportant

            Dim serial As String

            Dim status As Integer = 0
            Dim isSTData As Boolean = False
            Dim modelCode As Integer
            Dim softwareVersion As Single
            Dim versionHighByte As Byte
            Dim versionLowByte As Byte
            Dim alles As Byte() = Nothing

            Dim result As ObdeRa.devicedef.BreathDevice

            Dim ciType As CIDeviceType
            Try
                log.DebugFormat(Port & ": >> get ci identity to baudrate: {0}", BaudrateOfOpenPort)

                status = 0
                isSTData = False

                RaiseEvent RaiseProgressBar()
                Threading.Thread.Sleep(1000)
                ClearInputBuffer()

                write("?")

                Threading.Thread.Sleep(100)
                If Read(1) Then
                    Dim answerByte As Byte = ReceivedBuffer(0)
                    writeDebugCommunication(True, New Byte() {answerByte})

                    ' kind holds the answer as a character. The case-166 branch below compares it
                    ' with "Y" and "L".
                    If answerByte.Equals(CType(89, Byte)) Or answerByte.Equals(CType(76, Byte)) Then
                        ' case of CTM Device
                        isSTData = True

                        kind = Chr(answerByte)
                    End If

                End If

                RaiseEvent RaiseProgressBar()
                ciType = getCiDeviceType()
                If ciType <> CIDeviceType.Undefined Then
                    Dim x As Byte() = getAllParameterCI()
                    If x IsNot Nothing Then
                        RaiseEvent RaiseProgressBar()
                        alles = ReceivedBuffer
                        If alles(42) >= 128 Then
                            ' case of Brilla
                            status = 1
                        End If

                        ' Byte 8 holds the version in tenths, so 48 gives 4.8. The comparisons
                        ' below with CSng(4.8) and CSng(5.8) depend on this conversion to Single.
                        softwareVersion = alles(8) / 10.0  'Version
                        versionHighByte = alles(37)
                        versionLowByte = alles(38)

                        ' A value of 128 or more in byte 23 selects bilevel software. modelCode is a local
                        ' model code chosen from that flag and the version.
                        If alles(23) >= 128 Then

                            If softwareVersion < 5 Then
                                modelCode = 155 ' case bilevel software
                            Else
                                ' cPRISMA LED
                                modelCode = 180 ' case bilevel ST software
                            End If
                        Else
                            modelCode = 166
                        End If
                    End If

                    RaiseEvent RaiseProgressBar()

                    ' Bit 0 of byte 28 selects the processor type.
                    If (alles(28) And 1) = 1 Then
                        PType = ObdeRa.devicedef.ProcessorType.Atmel
                    Else
                        PType = ObdeRa.devicedef.ProcessorType.Motorola
                    End If
                    Select Case modelCode
                        Case 166 ''####################### mono, viva
                            If isSTData Then
                                If kind = "Y" Then  'ST normal
                                    result = devicedef.AcceptedDevices.CALYPSO
                                ElseIf kind = "L" Then
                                    result = devicedef.AcceptedDevices.TRENDLIFE
                                End If

                                ' For ST data, the version comes from bytes 37 and 38 as a 16-bit
                                ' value in thousandths: 0x05 and 0xDC give 1500, which is 1.5. The
                                ' value 2590 is reported as 1.101 instead.
                                If versionHighByte * 256 + versionLowByte = 2590 Then
                                    softwareVersion = 1.101
                                Else
                                    softwareVersion = (versionHighByte * 256 + versionLowByte) / 1000.0
                                End If
                            Else
                                If status = 0 Then ' keine vivamitte mehr nur noch Monolevel und Viva
                                    If softwareVersion = CSng(4.8) Then
                                        result = devicedef.AcceptedDevices.VIVA
                                    Else
                                        result = devicedef.AcceptedDevices.MONOLEVEL
                                    End If
                                Else
                                    result = devicedef.AcceptedDevices.VIVA
                                End If
                            End If
                        Case 155 ''####################### prisma
                            If status = 0 Then
                                If softwareVersion = CSng(4.8) Then
                                    result = devicedef.AcceptedDevices.PRISMA
                                Else
                                    result = devicedef.AcceptedDevices.BILEVEL
                                End If
                            Else
                                result = devicedef.AcceptedDevices.PRISMA
                            End If

                        ' With status 0, the range of byte 8 picks the variant: 50 to 59, 60 to 69
                        ' or 70 to 79. A value outside these ranges does not set result here.
                        Case 180 ''########################### bicore
                            ''here prisma LED is the device to believe
                            If status = 0 Then
                                'mit SW 5.8 ist das Design anders ...
                                If alles(8) < 60 And alles(8) >= 50 Then
                                    If softwareVersion = CSng(5.8) Then
                                        result = devicedef.AcceptedDevices.MELODY
                                    Else
                                        result = devicedef.AcceptedDevices.BILEVELST20
                                    End If
                                End If

                                If alles(8) < 70 And alles(8) >= 60 Then
                                    result = devicedef.AcceptedDevices.BILEVELST33
                                End If

                                If alles(8) < 80 And alles(8) >= 70 Then
                                    result = devicedef.AcceptedDevices.BILEVELST25
                                End If

                            Else
                                result = devicedef.AcceptedDevices.MELODY
                            End If

                    End Select

                    If PType = devicedef.ProcessorType.Atmel Then
                        result.ProcessorType = devicedef.ProcessorType.Atmel
                    ElseIf PType = devicedef.ProcessorType.Motorola Then
                        result.ProcessorType = devicedef.ProcessorType.Motorola
                    End If

                    serial = String.Empty
                    ' The serial is the 8 bytes starting at offset 56.
                    serial = ByteTools.getString(alles, 56, 8, False)
                    result.SerialNumber = New devicedef.SerialNumber(serial)

                    result.SoftwareVersion = softwareVersion

                End If
            Catch ex As Exception
                log.ErrorFormat("error while determine ci device type on port: {0}, err: {1}, stack: {2}", Port, ex.Message, ex.StackTrace)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' reads regarding of a RCI device the supported baudrate from the Comdevice 
        ''' and when possible it adjust the baudrate for the device and for the Comdevice
        ''' </summary>
        ''' <param name="curPort"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getRCIDeviceWithBaudrateNegotiation(ByVal curPort As CommDeviceInfo) As devicedef.BreathDevice
            ' Tries the RS232 device at 115200 first, then at 9600. A device that answers only at
            ' 9600 is asked to switch to 115200 and is then probed at that rate. If it stops
            ' answering, the method waits for the device to fall back to 9600, first for 2 s and
            ' then until about 5.5 s after the failure. It returns Nothing when no probe succeeds.
            ' The port is then left at 9600 if the fallback waits failed, or at 115200 if nothing
            ' answered at either rate.
            Dim bufferdDevice As ObdeRa.devicedef.BreathDevice
            Dim lowGateTimer As DateTime
            Dim OverlapGateTimer As DateTime

            If curPort.Type = CommFactory.CommType.RS232 Then

                log.InfoFormat(curPort.Serial & ": >> Try to find device with BAUD 115200.")

                BaudrateOfOpenPort = 115200
                bufferdDevice = getRciDevice(0)
                If bufferdDevice Is Nothing Then

                    log.InfoFormat(curPort.Serial & ": >> No device found with BAUD 115200. Try to find device with BAUD 9600.")

                    BaudrateOfOpenPort = 9600
                    bufferdDevice = getRciDevice(0)
                    If bufferdDevice IsNot Nothing Then

                        log.InfoFormat(curPort.Serial & ": >> RCI device with baudrate adjustment possibility found.")
                        log.InfoFormat(curPort.Serial & ": >> Try to raise BAUDrate at CPAP to BAUD 115200 and read ID with BAUD 115200.")

                        ' The switch request goes out at 9600. Its reply is discarded, and only
                        ' the probe below at 115200 counts.
                        bufferdDevice = getRciDevice(115200)

                        ' test comm with the device in the higher baudrate
                        BaudrateOfOpenPort = 115200
                        bufferdDevice = Nothing
                        bufferdDevice = getRciDevice(0)
                        If (bufferdDevice Is Nothing) Then

                            log.InfoFormat(curPort.Serial & ": >> No communication is possible with BAUD 115200. Try to go back to the lower baudrate ...")
                            log.InfoFormat(curPort.Serial & ": >> Wait 2 seconds in order to go back to default baudrate of 9600 on device.")

                            ' lowGateTimer marks the moment the higher rate failed. The second
                            ' wait is measured from this point, not from the end of the 9600
                            ' probe.
                            lowGateTimer = Now
                            ' wait, because device loses connection when it is lowered to device default baudrate
                            ' one second is needed to get back to power on reset and some more for listening on RS232
                            Threading.Thread.Sleep(DEFAULT_BAUDRATE_FAULT_BACK_TIMEOUT)

                            ' test comm with the device in the lower baudrate
                            BaudrateOfOpenPort = 9600
                            bufferdDevice = getRciDevice(0)
                            If (bufferdDevice Is Nothing) Then

                                log.InfoFormat(curPort.Serial & ": >> Wait till 5 seconds past all in all, in order to go back to default baudrate of 9600 on device.")

                                OverlapGateTimer = Now
                                Dim intervalMeasure As TimeSpan = New TimeSpan(OverlapGateTimer.Ticks - lowGateTimer.Ticks)

                                ' This sleeps the remainder of 5500 ms since lowGateTimer.
                                ' Example: if the 2 s wait and the 9600 probe took 3200 ms
                                ' together, it waits another 2300 ms.
                                Threading.Thread.Sleep(CInt(Math.Max(0, 5500 - intervalMeasure.TotalMilliseconds)))

                                bufferdDevice = getRciDevice(0)
                                If bufferdDevice IsNot Nothing Then

                                    log.InfoFormat(curPort.Serial & ": >> Bad Connection, Device could be found with Baudrate 9600 after 5 seconds fallback waiting.")

                                Else
                                    log.InfoFormat(curPort.Serial & ": >> Error, no device found with BAUD 9600 after 5 seconds fallback waiting.")
                                End If
                            Else
                                log.InfoFormat(curPort.Serial & ": >> Bad Connection, Device could be found with Baudrate 9600 after 2 seconds fallback waiting.")
                            End If
                        Else

                            log.InfoFormat(curPort.Serial & ": >> Device found with negotiated Baudrate 115200.")

                        End If
                    Else

                        log.InfoFormat(curPort.Serial & ": >> No device found with BAUD 115200 and with BAUD 9600 to. Set BAUD rate back to 115200...")

                        ' When nothing answered at either rate, the port is set back to 115200 for
                        ' the next attempt.
                        BaudrateOfOpenPort = 115200
                    End If
                Else

                    log.InfoFormat(curPort.Serial & ": >> Device found with BAUD 115200.")

                End If
            Else
                ' Non-RS232 interfaces are probed once, at whatever rate is already set.
                log.InfoFormat(curPort.Serial & ": >> No RS232 Port. Don't need to negotiate the Baudrate.")

                bufferdDevice = getRciDevice(0)
            End If
            Return bufferdDevice
        End Function

        Public Sub ReadAndSetRCIprotocolVersion(ByVal curBreathDevice As ObdeRa.devicedef.BreathDevice)
            Dim rcI_ProtocolVersion As Integer

            ' Only firmware 3 and above is asked. On -1 the device keeps its previous
            ' RCIprotocolVersion, while a version of 0 is stored.
            If curBreathDevice Is Nothing Then Exit Sub
            If curBreathDevice.SoftwareVersion < 3 Then
                log.Debug("Don't read RCI-protocol version because firmware version is older than 3.000. Current version: " & curBreathDevice.SoftwareVersion.ToString())
                Exit Sub
            End If

            rcI_ProtocolVersion = readRCIprotocolVersion()

            Select Case rcI_ProtocolVersion
                Case -1
                    log.ErrorFormat("Error: RCI-Protocol version reading failed in method ReadAndSetRCIprotocolVersion. ")
                Case Is >= 0
                    curBreathDevice.RCIprotocolVersion = rcI_ProtocolVersion
            End Select
        End Sub

        ''' <summary>
        ''' its assumed that the specific device baudrate can be adjust
        ''' </summary>
        ''' <param name="BaudrateToAdjustTo">baudrate which was negotiated with the COM device baudrate adjustment possibility</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function getRciDevice(ByVal BaudrateToAdjustTo As Integer) As devicedef.BreathDevice
            ' As a Static local, counter survives across calls on this instance and nothing resets
            ' it. An "UPDATER" identity therefore gets one retry after the 2 s wait in this
            ' object's lifetime; any later one returns Nothing.
            Static counter As Integer
            Dim identifiedDevice As ObdeRa.devicedef.BreathDevice
            Dim result As ObdeRa.devicedef.BreathDevice = Nothing

            Try


                identifiedDevice = identifyRCIDevice(BaudrateToAdjustTo)

                If identifiedDevice IsNot Nothing Then
                    If identifiedDevice.DeviceName.Equals("UPDATER") Then
                        ' an updater layer was found
                        ' force error on updater layer because the normal layer can be accessed again 
                        ' what should further on check

                        ' fallbackwaiting, we assume that the device is STILL on the lower baudrate again
                        Threading.Thread.Sleep(DEFAULT_BAUDRATE_FAULT_BACK_TIMEOUT)

                        counter += 1
                        ' in stress situation the updater can be occurred more than once at the first try
                        If counter > 1 Then
                            Return result
                        Else
                            ' The retry keeps the same adjustment baudrate, so a switch request is
                            ' sent again.
                            Return getRciDevice(BaudrateToAdjustTo)
                        End If
                    Else
                        result = identifiedDevice
                    End If
                End If


            Catch ex As Exception
                log.DebugFormat("error while get rci device type on port: {0}, err: {1}, stack: {2}", Port, ex.Message, ex.StackTrace)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Reads data from the device in RCI protocol
        ''' </summary>
        ''' <param name="cmd">The command to use</param>
        ''' <returns>
        ''' Returns the ErrorCode, which occured or 0 if successful.<br/><br/>
        '''Error Code || cause <br/>
        '''0 || != error <br/>
        '''1030 || checksum error <br/>
        '''1040 || timeout: kein Datenempfang <br/>
        ''' </returns>
        '''<remarks>
        ''' </remarks>
        Public Function ReadData(ByVal cmd As Byte, subCommand As RCISubCommand) As Integer
            ' Reads all sequences of one RCI command into Data. Every OK sequence advances the
            ' sequence number and resets both counters. The loop ends when ReadSequence returns 1
            ' (no more data), which is then mapped to 0. It also ends after 5 errors other than
            ' 2222 since the last OK, after 11 results of 2222 since the last OK, on Cancel, or on
            ' a user cancel of THERAPY_READ. The return value is 0, the last error code, 1070 when
            ' the connection check fails, or 1111 when cancelled.
            Const TIMEOUT_VALUE As Integer = 1070
            Dim readResult As Integer
            Dim ret As Integer = TIMEOUT_VALUE
            Dim retry_count As Byte = 0
            Dim loose As Integer = 0
            Dim occurredRCIError As Boolean = False
            Dim delayAfterWrite As Boolean = False
            Dim sequence As Integer

            Try
                '   change on communication at run time
                Dim dc As DeviceCommand
                dc = DeviceCommands.getCommand(cmd, DeviceProtocoll.RCI)

                RaiseEvent SetProgressComment(dc.CmdComment)

                log.InfoFormat(Port & ": read data to {0},  Baudrate: {1}", IIf(Not dc Is Nothing, dc.ToString(), cmd.ToString("x2")), BaudrateOfOpenPort.ToString())

                m_currentCommand = cmd

                If Not IsConnectionAlive() Then
                    ' no reading possible while update is in progress
                    Return TIMEOUT_VALUE
                End If

                ' workaround for autotrend cach, because of reading problems 
                ' with bigfoot BAUDrate on autotrend with softwareversion 1.290 and under
                If cmd = RCIcommand.THERAPY_READ.CmdValue Then
                    If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                        If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2 Then
                            ' bigfoot 3th Generation
                            ' read out per Memory access
                            ' reading of therapy AND compliance (corresponding timestamps are read together) 
                            ' with changed memory access scheme
                            ret = readUniIIIdeviceMemory()
                        Else
                            If DeviceModel.getInstance().CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.AUTOTREND.ID _
                               And DeviceModel.getInstance().CurrentDevice.SoftwareVersion < CSng(1.305) Then

                                ' AUTOTREND below 1.305 gets a 50 ms pause after each request
                                ' write.
                                delayAfterWrite = True
                                occurredRCIError = True
                            Else
                                occurredRCIError = True
                            End If
                        End If
                    Else
                        occurredRCIError = True
                    End If
                Else
                    occurredRCIError = True
                End If

                ' occurredRCIError only selects the plain sequence loop. It stays False only on
                ' the memory-access path above, where readUniIIIdeviceMemory has already filled
                ' Data.
                If occurredRCIError Then
                    sequence = 0
                    ' Data starts as a one-byte placeholder, which ReadSequence overwrites with
                    ' the first sequence.
                    Dim cmda(0) As Byte
                    m_communication.Data = cmda

                    While readResult <> 1 And retry_count <= 4 And loose <= 10
                        If Me.Cancel Then
                            ' stop current communication job
                            log.WarnFormat(Port & ": >> stop current communication job")

                            ret = RCI.ErrorCodes.APP_CANCEL
                            Exit While
                        End If

                        ' bufferinhalt löschen
                        ClearInputBuffer()

                        Dim senddata() As Byte

                        If Not subCommand Is Nothing Then
                            ' The subcommand bytes go in at offset 4, and the checksum in the last
                            ' byte is recomputed after they are copied in.
                            senddata = RCI.getRequestHeader(cmd, subCommand.CmdSize, False, sequence)

                            Dim subCommandData() As Byte = ByteTools.getBytes(subCommand.CmdValue, subCommand.CmdSize)
                            subCommandData.CopyTo(senddata, 4)

                            senddata(senddata.Length - 1) = ByteTools.calculateExpectedCheckSum(senddata, 0, senddata.Length - 1)
                        Else
                            senddata = RCI.getRequestHeader(cmd, 0, True, sequence)
                        End If

                        ' Sequence senden
                        write(senddata)
                        If delayAfterWrite Then
                            Threading.Thread.Sleep(50)
                        End If

                        ' The subcommand echo is checked and stripped only when reading the
                        ' protocol version itself, or when the device reported a protocol version
                        ' above 0. In every other case Nothing is passed, so no echo is expected.
                        If subCommand Is RCISubCommand.RCI_PROTOCOLVERSION_READ Then
                            readResult = ReadSequence(sequence Mod 256, dc, subCommand)
                        Else

                            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                                If DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion > 0 Then
                                    readResult = ReadSequence(sequence Mod 256, dc, subCommand)
                                Else
                                    readResult = ReadSequence(sequence Mod 256, dc, Nothing)
                                End If
                            Else
                                readResult = ReadSequence(sequence Mod 256, dc, Nothing)
                            End If
                        End If

                        If (readResult = 0) Then
                            sequence += 1
                            retry_count = 0
                            loose = 0
                            ret = 0
                        ElseIf readResult = RCI.ErrorCodes.APP_NO_DATA_RECEIVED Then
                            ' do nothing within errors in the sent header
                            ret = readResult
                            loose += 1
                        Else
                            ' if there are errors set the retrycount higher
                            ' and build the following sequences and pass in return
                            ' value the errorcode
                            retry_count = CType(retry_count + 1, Byte)
                            ret = readResult
                        End If

                        ' Counting request of bigfoot
                        If sequence > 1 Then
                            ' This lets pending window messages, including a user cancel, be
                            ' handled between sequences. LoadingCanceledByUser is checked right
                            ' after.
                            Application.DoEvents()
                        End If

                        ' in case of this get saved and reaches updater
                        If readResult = 0 Then
                            RaiseEvent RaiseProgressBar()
                        End If

                        If cmd = RCIcommand.THERAPY_READ.CmdValue Then
                            If Deklarationen.PRFrmMain.LoadingCanceledByUser Then
                                ret = RCI.ErrorCodes.APP_CANCEL
                                log.Info(Port & ": >> communication job cancelled by user")
                                Exit While
                            End If
                        End If
                    End While

                    ' On 2222 or 1040, with a device known and the port at 115200, the device is
                    ' taken to have fallen back to 9600. The port switches, waits 5 s,
                    ' re-identifies and repeats the whole read. The nested call starts at 9600, so
                    ' this branch is not taken again unless the rate was raised in between.
                    If ret = RCI.ErrorCodes.APP_NO_DATA_RECEIVED Or ret = RCI.ErrorCodes.APP_TRANSFER_ERROR Then
                        ' raise communication error only if no updating is in progress
                        If Not DeviceModel.getInstance().Updater.IsUpdateInProgress Then
                            With DeviceModel.getInstance()
                                If .CurrentDevice IsNot Nothing Then

                                    ' when a low baudrate device is connected (e.g. Melody) and but the communication baudrate is not
                                    ' set to this device baudrate, then the not established communication with the device can be interpreted as an error
                                    If BaudrateOfOpenPort = 115200 Then
                                        ' only retry if communication baudrate is still not corrected set 
                                        BaudrateOfOpenPort = 9600

                                        Threading.Thread.Sleep(5000)
                                        log.Debug("Wait 5 seconds till the device is definitively in the lower BAUD rate 9600.")

                                        ' if device get removed during the change or if there are any problems
                                        ' tries to connect shouldn't be ended
                                        Dim currentDevice As ObdeRa.devicedef.BreathDevice = getRciDevice(0)
                                        If currentDevice IsNot Nothing Then
                                            ret = ReadData(cmd, subCommand)
                                        End If
                                    End If

                                End If

                            End With
                        End If
                    End If

                End If

            Catch ex As Exception
                log.ErrorFormat("error while reading data from COM: {0}, err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            If ret = 1 Then ret = 0 ' Datenstruktur konnte noch nicht gelesen werden, da noch nicht vollständig (siehe fehlerliste)

            ' After a cancel, Data goes back to the one-byte placeholder so that no partial
            ' payload is handed on.
            If ret = RCI.ErrorCodes.APP_CANCEL Then
                Dim cmda(0) As Byte
                m_communication.Data = cmda
            End If

            log.DebugFormat(Port & ":  result of ReadData to cmd: {0} is {1}", cmd.ToString("x2"), ret)

            Return ret
        End Function

        ''' <summary>
        ''' Decides whether a request may be sent now. During an update, or a running update of PDB
        ''' or TRENDREMOTE, it answers True without touching the rate. At 115200, if more than
        ''' DEFAULT_BAUDRATE_FAULT_BACK_TIMEOUT passed since the last acknowledge, the device is
        ''' taken to be back at 9600 and the rate is negotiated again. A last acknowledge 2.5 s ago
        ''' triggers this; one 1.5 s ago does not. An exception leaves the result False.
        ''' </summary>
        Private Function IsConnectionAlive() As Boolean
            Dim result As Boolean
            Try
                If DeviceModel.getInstance.Updater.IsUpdateInProgress Then
                    log.DebugFormat(Port & ": >> Don't negotiate baudrate because update in progress.")
                    Return True
                End If

                With DeviceModel.getInstance
                    If .Updater IsNot Nothing Then
                        If .Updater.IsUpdateRunning Then
                            If .Updater.CurrentDevice IsNot Nothing Then
                                If .Updater.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.PDB.ID Or .Updater.CurrentDevice.ID = ObdeRa.devicedef.AcceptedDevices.TRENDREMOTE.ID Then
                                    log.DebugFormat(Port & ": >> Don't negotiate baudrate because update in progress.")
                                    Return True
                                End If
                            End If
                        End If
                    End If

                End With

                Dim reactivateBaudrate As Boolean = False

                ' At 9600 no time check is made, and the result is True.
                If BaudrateOfOpenPort = 115200 Then
                    Dim elapsed As TimeSpan
                    Dim actualTime As DateTime
                    actualTime = DateTime.Now()
                    elapsed = actualTime.Subtract(m_communication.TimeOfLastAcknowledge)

                    If elapsed.TotalMilliseconds > DEFAULT_BAUDRATE_FAULT_BACK_TIMEOUT Then
                        ' Baudrate returns to being back to normal for Melody and bilevel ST Devices Device default baudrate
                        reactivateBaudrate = True
                    Else
                        ' baudrate does not return to being back to normal
                    End If
                End If


                If reactivateBaudrate Then
                    log.InfoFormat(Port & ": >> fault back time elapsed at device. Try to negotiate baudrate with device again")

                    ' try to negotiate the baudrate again
                    Dim rCiDevice As ObdeRa.devicedef.BreathDevice = getRCIDeviceWithBaudrateNegotiation(m_communication.Port)
                    If rCiDevice Is Nothing Then
                        ' don't even try to send
                        log.InfoFormat(Port & ": >> Baudrate negotiation failed. No device is connected.")
                        result = False
                    Else
                        result = True
                    End If
                Else
                    result = True
                End If
            Catch ex As Exception
                log.ErrorFormat("Error in Method IsConnectionAlive " & ex.ToString, ex.StackTrace)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' reading of first sequence
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReadDataFirstSEQ(ByVal cmd As Byte) As Boolean
            ' Requests only sequence 0. A 2222 result is retried, up to 3 attempts in all; any
            ' other error ends the loop at once. Returns True for 0 or 100.
            Dim result As Boolean = False
            Dim ret As Integer = -1
            Dim cmddev As DeviceCommand
            cmddev = DeviceCommands.getCommand(cmd, DeviceProtocoll.RCI)

            log.DebugFormat(Port & ": read first sequence data to {0}", IIf(Not cmddev Is Nothing, cmddev.ToString(), cmd.ToString("x2")))

            Try

                If Not IsConnectionAlive() Then
                    ' no reading possible while update is in progress
                    Return result
                End If

                Dim sequence As Integer = 0

                Dim cmda(0) As Byte
                m_communication.Data = cmda

                ' bufferinhalt löschen
                ClearInputBuffer()

                Dim senddata() As Byte = RCI.getRequestHeader(cmd, 0, True, sequence)

                Dim retry_count As Integer = 0
                Dim loosed As Integer = 0
                While (ret <> 0 And retry_count <= 2 And loosed <= 0)
                    ' Sequence senden
                    write(senddata)
                    ret = ReadSequence(sequence, cmddev, Nothing)

                    If ret = 0 Then
                        retry_count = 0
                        loosed = 0
                    ElseIf ret = RCI.ErrorCodes.APP_NO_DATA_RECEIVED Then
                        retry_count += 1
                    Else
                        loosed += 1
                    End If
                End While

                If ret = 0 Or ret = 100 Then
                    result = True
                End If

            Catch ex As Exception
                log.ErrorFormat("error while reading first data from COM: {0}, err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Starts the unit in update mode
        ''' </summary>
        ''' <returns>
        ''' Returns the ErrorCode, which occured or 0 if successful.
        '''<br/>
        '''Error Code || cause <br/>
        '''0 || != error <br/>
        '''1030 || checksum error <br/>
        '''1040 || timeout: kein Datenempfang <br/>
        ''' </returns>
        ''' <remarks></remarks>
        Public Function startInUpdateMode(ByVal cmd As Byte) As Integer
            ' Sends the command twice, as sequences 0 and 1. Success (0) needs both answers to be
            ' OK; otherwise the result is 1070.
            Dim result As Integer
            Dim TIMEOUT_VALUE As Integer = 1070
            Dim ret11, ret21 As Integer
            Dim sequence As Integer = 0

            Try
                ' change on communication at run time
                Dim dc As DeviceCommand
                dc = DeviceCommands.getCommand(cmd, DeviceProtocoll.RCI)

                log.DebugFormat("start update mode to {0}", IIf(Not dc Is Nothing, dc.ToString(), cmd.ToString("x2")))

                Dim cmda(0) As Byte
                m_communication.Data = cmda

                ClearInputBuffer()

                'sendedata
                Dim senddata() As Byte
                senddata = RCI.getRequestHeader(cmd, 0, True, sequence)
                write(senddata)
                ret11 = ReadSequence(sequence Mod 256, dc, Nothing)

                ' bufferinhalt löschen
                ClearInputBuffer()

                sequence += 1
                senddata = RCI.getRequestHeader(cmd, 0, True, sequence)
                write(senddata)
                ret21 = ReadSequence(sequence Mod 256, dc, Nothing)

                With DeviceModel.getInstance
                    If .Updater IsNot Nothing Then
                        If .Updater.IsUpdateRunning Then
                            If .Updater.CurrentDevice IsNot Nothing Then

                                If .Updater.CurrentDevice.ID <> ObdeRa.devicedef.AcceptedDevices.PDB.ID Then
                                    ' additional as workaround for sw updates on bigfoot

                                    ' the device already left the baudrate 1 Mb
                                    ' and was restarted with a lower baudrate of maximum 115200
                                    BaudrateOfOpenPort = 115200
                                End If
                            End If
                        End If
                    End If
                End With


                If ret11 = 0 And ret21 = 0 Then
                    TIMEOUT_VALUE = 0
                End If
            Catch ex As Exception
                log.ErrorFormat("error while starting device in update mode on port: {0}: err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            result = TIMEOUT_VALUE

            Return result
        End Function

        ''' <summary>
        ''' Starts the unit in applicationmode
        ''' </summary>
        ''' <returns>
        ''' Returns the ErrorCode, which occured or 0 if successful.
        '''<br/>[Error Code || cause]
        ''' <br/>0 || != error
        ''' <br/>1030 || checksum error
        ''' <br/>1040 || timeout: kein Datenempfang
        ''' </returns>
        ''' <remarks></remarks>
        Public Function startApplication(ByVal DataArray As Byte()) As Integer
            ' DataArray must hold exactly two bytes. The header is sized from its length, but only
            ' bytes 0 and 1 are copied, and the checksum is written to index 6. The frame is sent
            ' as sequences 0 and 1 with the timeout at 100 ms, and the old timeout is restored in
            ' Finally even after an exception.
            Dim TIMEOUT_VALUE As Integer = 1070
            Dim ret11, ret21 As Integer
            Dim sequence As Integer = 0
            Dim oldTimeout As Integer = 0

            ' change on communication at run time
            oldTimeout = Timeout

            Dim dc As DeviceCommand
            dc = RCIcommand.PROCESSOR_RESTART_IN_APPLICATION
            log.DebugFormat("start application mode to {0}", dc.ToString())
            Try
                Dim cmda(0) As Byte
                m_communication.Data = cmda

                ClearInputBuffer()

                'sendedata
                Timeout = 100
                Dim senddata() As Byte
                senddata = RCI.getRequestHeader(CType(dc.CmdValue, Byte), DataArray.GetLength(0), False, sequence)
                senddata(4) = DataArray(0)
                senddata(5) = DataArray(1)
                senddata(6) = ByteTools.calculateExpectedCheckSum(senddata, 0, senddata.GetLength(0) - 1)
                write(senddata)
                ret11 = ReadSequence(sequence Mod 256, dc, Nothing)

                ' bufferinhalt löschen
                ClearInputBuffer()

                sequence += 1

                senddata = RCI.getRequestHeader(CType(dc.CmdValue, Byte), DataArray.GetLength(0), False, sequence)
                senddata(4) = DataArray(0)
                senddata(5) = DataArray(1)
                senddata(6) = ByteTools.calculateExpectedCheckSum(senddata, 0, senddata.GetLength(0) - 1)
                write(senddata)
                ret21 = ReadSequence(sequence Mod 256, dc, Nothing)

                If ret11 = 0 And ret21 = 0 Then
                    TIMEOUT_VALUE = 0
                End If
            Catch ex As Exception
                log.ErrorFormat("error while starting device in application mode: err: {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
            Finally
                Timeout = oldTimeout
            End Try

            Return TIMEOUT_VALUE
        End Function

        ''' <summary>
        ''' Reads data from the device in RCI protocol
        ''' </summary>
        ''' <param name="startSequence">the sequence number the device should start with</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' This method will not be documented 'cause it works technically different and is not part of the RCI protocol
        ''' </remarks>
        Public Function ReadMemoryData(ByVal startSequence As Integer) As Integer
            ' The first request (sequence 0) carries startSequence as a two-byte payload, so the
            ' device begins reading there. Later requests carry only their sequence number. The
            ' loop ends on result 1, after 3 errors other than 2222 since the last OK, after 11
            ' results of 2222, or on a user cancel.
            Const TIMEOUT_VALUE As Integer = 1070
            Dim readResult As Integer
            Dim ResultValue As Integer = TIMEOUT_VALUE
            Dim retry_count As Byte = 0
            Dim sequence As Integer = 0
            Dim lose As Integer = 0

            Try
                Dim sendData() As Byte

                Dim progressComment As String
                progressComment = ResourceTools.getResourceString(If(Deklarationen.PRFrmMain IsNot Nothing, Deklarationen.PRFrmMain.IniLng, Nothing), 17, "Reading Device Memory")
                RaiseEvent SetProgressComment(progressComment)

                Dim cmda(0) As Byte
                m_communication.Data = cmda

                While readResult <> 1 And retry_count <= 2 And lose <= 10
                    ' bufferinhalt löschen
                    ClearInputBuffer()

                    If sequence = 0 Then
                        sendData = RCI.getRequestHeader(CType(RCIcommand.THERAPY_READ.CmdValue, Byte), 2, False, 0)

                        Dim startSequenceData() As Byte = ByteTools.getBytes(startSequence, 2)
                        sendData(4) = startSequenceData(0)
                        sendData(5) = startSequenceData(1)
                        sendData(6) = ByteTools.calculateExpectedCheckSum(sendData, 0, sendData.Length - 1)
                    Else
                        sendData = RCI.getRequestHeader(CType(RCIcommand.THERAPY_READ.CmdValue, Byte), 0, True, sequence)
                    End If

                    write(sendData)

                    readResult = ReadSequence(sequence Mod 256, RCIcommand.THERAPY_READ, Nothing)

                    Select Case readResult
                        Case 0
                            sequence += 1
                            retry_count = 0
                            lose = 0
                            ResultValue = 0
                        Case RCI.ErrorCodes.APP_NO_DATA_RECEIVED
                            'do nothing within errors in the sent header
                            ResultValue = readResult
                            lose += 1
                        Case Else
                            ' if there are errors of the specified type, set 
                            ' the retrycount higher and build the following 
                            ' sequences and pass in return value the errorcode
                            retry_count = CType(retry_count + 1, Byte)
                            ResultValue = readResult
                    End Select

                    ' Counting reuests of bigfoot

                    If sequence > 1 Then
                        Application.DoEvents()
                    End If

                    ' in case of this get saved and reaches updater
                    If readResult = 0 Then
                        RaiseEvent RaiseProgressBar()
                    End If

                    If Deklarationen.PRFrmMain IsNot Nothing AndAlso Deklarationen.PRFrmMain.LoadingCanceledByUser() Then
                        ResultValue = RCI.ErrorCodes.APP_CANCEL
                        Exit While
                    End If

                End While

            Catch ex As Exception
                log.ErrorFormat("error while read therapy data on port: {0},  err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            ' 1 = Datenstruktur konnte noch nicht gelesen werden, da noch nicht vollständig
            ' 2 = Timeout beim Empfang (Gerät hat keine Verbindung)
            If ResultValue = 1 Then ResultValue = 0 ' Datenstruktur konnte noch nicht gelesen werden, da noch nicht vollständig (siehe fehlerliste)

            If ResultValue = RCI.ErrorCodes.APP_CANCEL Then
                Dim cmda(0) As Byte
                m_communication.Data = cmda
            End If
            Return ResultValue
        End Function

        ''' <summary>
        ''' Reads Data from the device
        ''' </summary>
        ''' <param name="cmd">The Command to be send to the device in order to receive the requested data</param>
        ''' <param name="Number">the amount of requested sets</param>
        ''' <returns>
        ''' Returns the ErrorCode, which occured or 0 if successful.<br/>[Error Code || cause]<br/>0 || != error <br/>1030 || checksum error <br/>1040 || timeout: kein Datenempfang
        ''' </returns>
        ''' <remarks></remarks>
        Public Function ReadData(ByVal cmd As Byte, ByVal Number As Integer) As Integer
            Dim ret As Integer = 1

            Dim buf As Integer
            Dim cmdBuffer(0) As Byte

            Dim index As Integer
            Try
                Dim cmda(0) As Byte
                m_communication.Data = cmda

                ' change on communication at run time
                Dim dc As DeviceCommand
                dc = DeviceCommands.getCommand(cmd, DeviceProtocoll.CI)

                log.InfoFormat(Port & ": read data to {0}", IIf(Not dc Is Nothing, dc.ToString(), cmd.ToString("x2")))

                RaiseEvent SetProgressComment(dc.CmdComment)

                ClearInputBuffer()

                ' CI reads come in 128-byte blocks. Number 256 gives CInt(2) = 2, and since 256
                ' Mod 2 = 0 this drops to 1, so blocks 0 and 1 are read. Number 128 gives one
                ' block. Below 128, a single block of exactly Number bytes is read.
                Dim amountOf128ByteData As Integer
                If Number >= 128 Then
                    amountOf128ByteData = CInt(Number / 128)
                    If Number Mod amountOf128ByteData = 0 Then
                        amountOf128ByteData = amountOf128ByteData - 1
                    End If
                    '128byte Blöcke erzwingen
                    Number = 128
                Else
                    amountOf128ByteData = 0
                End If

                cmdBuffer(0) = cmd

                RaiseEvent RaiseProgressBar()

                ' set Data 
                write(cmdBuffer)

                ret = 4

                For index = 0 To amountOf128ByteData
                    buf = LoadBlock(index, Number)
                    Select Case buf

                        Case 0
                            If amountOf128ByteData > 0 Then
                                ' Byte 6 acknowledges a good block and asks for the next one. With
                                ' a single block, no acknowledgement is sent.
                                cmdBuffer(0) = 6
                                write(cmdBuffer)
                            End If
                            ret = 0

                        Case Else
                            ret = buf
                            Exit For
                    End Select

                    If buf = 0 Then RaiseEvent RaiseProgressBar()

                    'Counter während Ausgabe
                    If amountOf128ByteData > 1 Then
                        Application.DoEvents()
                    End If
                Next

            Catch ex As Exception
                log.ErrorFormat("error while read ci data on port: {0}, err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            Return ret
        End Function


        ''' <summary>
        ''' Writes Data to the device
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <param name="paraSend"></param>
        ''' <param name="dataSizes"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function WriteData(ByVal cmd As Integer, ByVal paraSend() As Byte, dataSizes As Byte()) As RCI.ErrorCodes
            ' dataSizes(k) is the payload length of sequence k, taken in order from paraSend.
            ' Example: dataSizes {4, 2} sends paraSend bytes 0 to 3 as sequence 0 and bytes 4 to 5
            ' as sequence 1, so paraSend must hold at least the sum. A failed sequence is resent
            ' from the same offset. The loop ends after all sequences are sent, after 3 errors
            ' other than 2222 since the last OK, or after 10 results of 2222. An empty dataSizes
            ' sends no frame and returns APP_TRANSFER_ERROR.
            Dim returnCode As RCI.ErrorCodes = RCI.ErrorCodes.APP_TRANSFER_ERROR
            Dim sequence As Integer = 0
            Dim retry_count As Byte = 0
            Dim offSet As Integer = 0
            Dim ResultValue As Integer = 0
            Dim loose As Integer = 0

            Try
                Dim amountOfSubCommands As Integer = dataSizes.Length

                ' change on communication at run time
                Dim dc As DeviceCommand
                dc = DeviceCommands.getCommand(cmd, DeviceProtocoll.RCI)

                log.InfoFormat(Port & ": write data to {0}", IIf(Not dc Is Nothing, dc.ToString(), cmd.ToString("x2")))

                If Not IsConnectionAlive() Then
                    ' no reading/writing possible while update is in progress
                    Return returnCode
                End If

                While sequence < amountOfSubCommands And retry_count < 3 And loose < 10
                    ClearInputBuffer()

                    Dim datasize As Byte = dataSizes(sequence)
                    Dim outBuffer() As Byte = RCI.getRequestHeader(CType(cmd, Byte), datasize, False, sequence)
                    Array.Copy(paraSend, offSet, outBuffer, 4, datasize)
                    outBuffer(outBuffer.Length - 1) = ByteTools.calculateExpectedCheckSum(outBuffer, 0, outBuffer.Length - 1)

                    write(outBuffer)
                    ResultValue = ReadSequence(sequence, dc, Nothing)

                    RaiseEvent RaiseProgressBar()

                    If ResultValue = 0 Then
                        returnCode = RCI.ErrorCodes.OK
                        offSet += datasize
                        retry_count = 0
                        loose = 0
                        sequence += 1
                    ElseIf ResultValue = RCI.ErrorCodes.APP_NO_DATA_RECEIVED Then
                        returnCode = CType(ResultValue, RCI.ErrorCodes)
                        loose += 1
                    Else
                        returnCode = CType(ResultValue, RCI.ErrorCodes)
                        retry_count = CType(retry_count + 1, Byte)
                    End If
                End While

            Catch ex As Exception
                log.ErrorFormat("error while write rci data on port: {0}, err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            Return returnCode
        End Function

        ''' <summary>
        ''' Writes Data to the Device
        ''' </summary>
        ''' <param name="cmd">the cmd to which the data should be written</param>
        ''' <param name="ParaS">the cmd should be performed with this data</param>
        ''' <returns>
        ''' Returns the ErrorCode, which occured or 0 if successful.
        '''<br/>[Error Code || cause]
        ''' <br/>0 || != error
        ''' <br/>1030 || checksum error
        ''' <br/>1040 || timeout: kein Datenempfang
        ''' </returns>
        ''' <remarks></remarks>
        Public Function WriteData(ByVal cmd As Integer, ByVal ParaS() As Byte) As Integer
            ' CI write handshake: send the command byte, and the device acknowledges with 1
            ' (anything else gives 1030). Then the payload and one checksum byte are sent, and the
            ' device answers 6 for success (anything else gives 8). A missing answer gives 1040.
            Dim ret As Integer = 1040
            Dim answer As Byte
            Dim Checksum As Long
            Dim ValueOut() As Byte

            Try
                ' bufferinhalt löschen
                ClearInputBuffer()

                ' Cmd senden
                write(New Byte() {CType(cmd, Byte)})

                If Read(1) Then
                    answer = m_communication.ReceivedBuffer(0)
                    writeDebugCommunication(True, New Byte() {answer})
                    If answer <> 1 Then Return 1030
                Else
                    Return 1040
                End If

                ReDim ValueOut(UBound(ParaS) + 1)

                Checksum = 0

                For j As Integer = 0 To UBound(ParaS)
                    Checksum += ParaS(j)
                    ValueOut(j) = ParaS(j)
                Next

                ' The checksum is the plain byte sum modulo 256: payload bytes 200 and 100 sum to
                ' 300, so the checksum is 44.
                ValueOut(UBound(ValueOut)) = CType(Checksum Mod 256, Byte)

                ' ' Einstellungen senden, max 254 Byte
                If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                    Dim isCalypso As Boolean = (DeviceModel.getInstance().CurrentDevice.ID.Equals(ObdeRa.devicedef.AcceptedDevices.CALYPSO.ID) Or DeviceModel.getInstance().CurrentDevice.ID.Equals(ObdeRa.devicedef.AcceptedDevices.TRENDLIFE.ID))
                    If isCalypso And (cmd = 65 Or cmd = 80) Then
                        ' delay is necessary in case of antibaby and savingparameters because of error messages
                        Threading.Thread.Sleep(300)
                    End If

                    write(ValueOut)
                    RaiseEvent RaiseProgressBar()

                    If isCalypso Then

                        Select Case cmd
                            Case 65
                                ' special debug long AND needed delay because of end false return value. Calypso should answer: 6
                                Threading.Thread.Sleep(9000)
                            Case 80
                                ' needed delay because of error messages. Calypso should answer: 6
                                Threading.Thread.Sleep(500)
                        End Select
                    Else
                        Threading.Thread.Sleep(300)
                    End If
                End If

                If Read(1) Then
                    ret = 0
                    answer = m_communication.ReceivedBuffer(0)
                    writeDebugCommunication(True, New Byte() {answer})

                    If answer <> 6 Then ret = 8
                Else
                    ret = 1040
                End If
            Catch ex As Exception
                log.ErrorFormat("error while write ci data on port: {0}, err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Löscht den Flash entsprechend der gewählten Sektoren.
        ''' </summary>
        ''' <returns>
        ''' Returns the ErrorCode, which occured or 0 if successful.
        '''<br/>[Error Code || cause] 
        '''<br/>1030 || checksum error
        '''<br/>1040 || timeout: kein Datenempfang
        ''' </returns>
        ''' <remarks></remarks>
        Public Function DeleteFlash() As Integer
            ' Erasing runs as a stream of sequences. Each OK answer is followed by a request for
            ' the next sequence, until the device returns 1 (done), which is mapped to 0. Three
            ' errors since the last OK end the erase.
            Dim readResult As Integer
            Dim oldTimeout As Integer
            Dim sequence As Integer = 0
            Dim retry_count As Byte = 0
            Dim ret As Integer = 1040

            oldTimeout = Timeout

            Try

                Dim cmda(0) As Byte
                m_communication.Data = cmda

                ClearInputBuffer()

                Dim request() As Byte = RCI.getRequestHeader(CType(RCIcommand.FLASH_DELETE.CmdValue, Byte), 0, True, sequence)
                write(request)

                '   !!!!!!!change on communication at run time
                Timeout = 4500
                ' The timeout stays at 4500 ms while the device erases, and is restored in
                ' Finally.
                While readResult <> 1 And retry_count <= 2
                    ' Sequence senden
                    readResult = ReadSequence(sequence Mod 256, RCIcommand.FLASH_DELETE, Nothing)
                    log.DebugFormat("delete data, block: {0}, error: {1}", sequence, readResult)

                    ClearInputBuffer()

                    If readResult = 0 Then
                        sequence += 1
                        retry_count = 0
                        ret = 0
                    Else
                        retry_count = CType(retry_count + 1, Byte)
                        ret = readResult
                    End If

                    ' The next request is written after every answer, including the last one,
                    ' before the loop condition is checked.
                    request = RCI.getRequestHeader(CType(RCIcommand.FLASH_DELETE.CmdValue, Byte), 0, True, sequence)
                    write(request)

                    ' Counting reuests of bigfoot
                    If readResult = 0 Then
                        Application.DoEvents()
                    End If
                End While

            Catch ex As Exception
                log.ErrorFormat("error while delete flash: {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
            Finally
                Timeout = oldTimeout
            End Try

            If ret = 1 Then ret = 0 ' Datenstruktur konnte noch nicht gelesen werden, da noch nicht vollständig (siehe fehlerliste)

            Return ret
        End Function

        ''' <summary>
        ''' Writes fpara in 128-byte sequences with the timeout at 1000 ms. Only whole blocks are
        ''' counted: 1000 bytes give 7 blocks, and bytes 896 to 999 are not sent.
        ''' </summary>
        Public Function WriteFlashData(ByVal fpara() As Byte) As Integer

            Dim sequence As Integer = 0
            Dim retry_count As Integer = 0
            Dim ret As Integer = 1040
            Dim oldTimeout As Integer = 0
            Dim percent As Integer

            ' change on communication at run time
            oldTimeout = Timeout

            Try
                Dim offSet As Integer = 0
                Dim length As Integer = fpara.Length
                Dim sektorLength As Integer = length \ 128

                Timeout = 1000

                RaiseEvent UpdateInfoChange("0 %  ", Updater.ChangingInfo.start)

                While sequence < sektorLength And retry_count < 3
                    ' Progress is raised only on even percentages: block 10 of 40 gives 25 and is
                    ' skipped, while block 20 gives 50. The finish event reports the last computed
                    ' value, which is taken before the block is written.
                    percent = CInt((sequence / sektorLength) * 100)

                    If percent Mod 2 = 0 Then
                        RaiseEvent UpdateInfoChange(percent.ToString & " %  ", Updater.ChangingInfo.changing)
                    End If

                    ' bufferinhalt löschen
                    ClearInputBuffer()

                    ' Cancel is checked before each block. A stop gives 1111 and leaves the flash
                    ' partly written.
                    If Me.Cancel Then
                        ' stop current communication job
                        log.WarnFormat(">> stop current communication job")

                        ret = RCI.ErrorCodes.APP_CANCEL
                        Exit While
                    End If

                    Dim request() As Byte = RCI.getRequestHeader(CType(RCIcommand.FLASH_WRITE.CmdValue, Byte), 128, False, sequence)

                    Array.Copy(fpara, offSet, request, 4, 128)
                    request(request.Length - 1) = ByteTools.calculateExpectedCheckSum(request, 0, request.GetLength(0) - 1)

                    log.DebugFormat("write flash, block: {0}, offset: {1}", sequence, offSet)

                    ' Sequence senden
                    write(request)

                    ret = ReadSequence(CType(sequence Mod 256, Byte), RCIcommand.FLASH_WRITE, Nothing)
                    log.DebugFormat("error: {0} after flash writing", ret)

                    If ret = 0 Then
                        ' ERROR spec 1.3.07 no more checking on updater device
                        ret = 0
                        offSet += 128
                        ' Blocks are handled in even/odd pairs. retry_count is reset only after
                        ' the odd block of a pair succeeds.
                        If sequence Mod 2 <> 0 Then
                            retry_count = 0
                        End If
                        sequence += 1
                    Else
                        ' A failure on an odd block rewinds to the even block of its pair, so the
                        ' whole pair is written again. Three failures without a completed pair end
                        ' the transfer with the last error.
                        If sequence Mod 2 <> 0 Then
                            sequence -= 1
                            offSet -= 128
                        End If
                        retry_count += 1
                        ret = ret
                    End If
                End While

            Catch ex As Exception
                log.ErrorFormat("error while write flash data: {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
            Finally
                Timeout = oldTimeout

                RaiseEvent UpdateInfoChange(percent.ToString & " %  ", Updater.ChangingInfo.finish)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' CI identification always runs at 9600, and the previous rate is restored in Finally.
        ''' After a 1 s wait it expects exactly three bytes: two type letters and a terminating 13.
        ''' Anything else leaves the result Undefined.
        ''' </summary>
        Public Function getCiDeviceType() As ObdeRa.devicedef.CIDeviceType
            Dim previousBaudrate As Integer = BaudrateOfOpenPort
            BaudrateOfOpenPort = 9600

            Dim cmda(0) As Byte
            m_communication.Data = cmda

            ' bufferinhalt löschen
            ClearInputBuffer()
            getCiDeviceType = CIDeviceType.Undefined

            Try

                Dim anz As Integer
                Dim cmdBuffer(2) As Byte
                Dim index As Integer

                anz = 0 ' was gelesen wurde

                write(New Byte() {CType(CiCommand.DEVICE_KIND_IDENTITY.CmdValue, Byte)})
                Threading.Thread.Sleep(1000)

                For index = 0 To 2
                    If m_communication.read(1) Then
                        anz += 1
                        cmdBuffer(index) = m_communication.ReceivedBuffer(0)
                    End If
                Next
                writeDebugCommunication(True, cmdBuffer)

                If anz = 3 Then
                    Dim s As String = ByteTools.getString(cmdBuffer, 0, 2, False)

                    If cmdBuffer(2) = 13 Then
                        If s.StartsWith("ML") Then
                            getCiDeviceType = CIDeviceType.Monolevel
                        ElseIf s.StartsWith("BL") Then
                            getCiDeviceType = CIDeviceType.Bilevel
                        ElseIf s.StartsWith("ST") Then
                            getCiDeviceType = CIDeviceType.ST
                        End If
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error while get ci device type on Port: {0}, err: {1}, stack: {2}", Port, ex.Message, ex.StackTrace)
            Finally
                BaudrateOfOpenPort = previousBaudrate
            End Try
        End Function


        ''' <summary>
        ''' Die Hauptparameter des CPAP, BPAP, CPAP/VPAP Adapt werden initiiert. 
        ''' </summary>
        ''' <param name="withMoreTime"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getMainParametersCI(ByVal withMoreTime As Boolean) As ObdeRa.devicedef.CI_CPAP_BIPAPMainParameters
            ' Runs at 9600, and the previous rate is restored in Finally. The last received byte
            ' is the checksum of all bytes before it. With no answer or a mismatch, mainParams
            ' stays Nothing and is still passed to the constructor.
            Dim previousBaudrate As Integer = BaudrateOfOpenPort
            BaudrateOfOpenPort = 9600
            Dim mainParams() As Byte
            Dim paraI2C_Checksum As Byte

            Dim cmda(0) As Byte
            m_communication.Data = cmda

            ' bufferinhalt löschen
            ClearInputBuffer()

            Try
                write(New Byte() {112})
                'this process takes to long ...
                If withMoreTime Then Threading.Thread.Sleep(500)

                If readAll() Then
                    paraI2C_Checksum = ByteTools.calculateExpectedCheckSum(ReceivedBuffer, 0, ReceivedBuffer.Length - 1)
                    If paraI2C_Checksum = ReceivedBuffer(ReceivedBuffer.Length - 1) Then
                        ReDim mainParams(ReceivedBuffer.Length - 2)
                        Array.Copy(ReceivedBuffer, mainParams, mainParams.Length)
                    End If
                End If

            Finally
                BaudrateOfOpenPort = previousBaudrate

            End Try

            Return New ObdeRa.devicedef.CI_CPAP_BIPAPMainParameters(mainParams)
        End Function


        ''' <summary>
        ''' Liest alle Parameter
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getAllParameterCI() As Byte()
            ' Runs at 9600, and the previous rate is restored in Finally. Cancel is checked before
            ' sending and again after the 1 s wait. A stop at either point returns Nothing.
            Dim previousBaudrate As Integer = BaudrateOfOpenPort
            BaudrateOfOpenPort = 9600
            Dim allParams() As Byte = Nothing

            Dim cmda(0) As Byte
            m_communication.Data = cmda

            ' bufferinhalt löschen
            ClearInputBuffer()
            Try
                If Not Me.Cancel Then
                    write(New Byte() {97})
                Else
                    ' stop current communication job
                    log.WarnFormat(Port & ": >> stop current communication job")
                End If

                Threading.Thread.Sleep(1000)

                If Not Me.Cancel Then
                    If readAll() Then
                        allParams = ReceivedBuffer
                    End If
                Else
                    ' stop current communication job
                    log.WarnFormat(Port & ": >> stop current communication job")
                End If


            Finally
                BaudrateOfOpenPort = previousBaudrate
            End Try

            Return allParams
        End Function

        ''' <summary>
        ''' delivers the parameters of the rci device
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getAllParameterRCI() As Byte()
            Dim ret As Integer = ReadData(CByte(RCIcommand.PARAMETER_READ_CPAP.CmdValue), RCISubCommand.EMPTY_COMMAND)
            Dim daten() As Byte = Nothing

            If ret = 0 Or ret = 1 Then
                daten = Data
            End If

            Return daten
        End Function


        ''' <summary>
        ''' read the realtimedata
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getRealtimeData() As Byte()
            Dim ret As Integer = ReadData(CByte(RCIcommand.REALTIME_READ.CmdValue), RCISubCommand.EMPTY_COMMAND)

            Dim daten() As Byte

            If ret = 0 Then
                daten = Data
            End If

            Return daten
        End Function


        ''' <summary>
        ''' Liefert die Daten eines RCI Devices
        ''' </summary>
        ''' <returns>
        ''' </returns>
        ''' <remarks></remarks>
        Public Function identifyRCIDevice(ByVal AdjustmentBaudrate As Integer) As devicedef.BreathDevice
            ' Sends DEVICE_IDENTITY as sequence 0. With a non-zero AdjustmentBaudrate, the request
            ' carries a two-byte payload asking the device to switch to that rate. The answer to
            ' this request is read at the port's current rate.
            Dim ret As Integer = -1
            Dim result As ObdeRa.devicedef.BreathDevice = Nothing

            Try
                Dim identifyRCIDeviceBaudrateLog As String
                identifyRCIDeviceBaudrateLog = String.Format(Port & ": >> get rci identity to baudrate: {0}", BaudrateOfOpenPort)
                If Not AdjustmentBaudrate = 0 Then
                    identifyRCIDeviceBaudrateLog += String.Format(" and negotiate a baudrate of {0}", AdjustmentBaudrate)
                End If
                log.InfoFormat(identifyRCIDeviceBaudrateLog)

                Dim sequence As Integer = 0

                Dim cmda(0) As Byte
                m_communication.Data = cmda

                Dim outbuffer() As Byte
                If AdjustmentBaudrate = 0 Then
                    ' request command without data (normal condition)
                    outbuffer = RCI.getRequestHeader(CByte(RCIcommand.DEVICE_IDENTITY.CmdValue), 0, True, sequence)
                Else
                    ' request command with baudrate set
                    outbuffer = RCI.getRequestHeader(CByte(RCIcommand.DEVICE_IDENTITY.CmdValue), 2, False, sequence)

                    ' The rate is sent in units of 300 baud: 115200 \ 300 = 384 and 9600 \ 300 =
                    ' 32. Byte order follows ByteTools.getBytes.
                    Dim AdjustmentBaudrateArray As Byte() = ByteTools.getBytes(AdjustmentBaudrate \ 300, 2)
                    outbuffer(4) = AdjustmentBaudrateArray(0)
                    outbuffer(5) = AdjustmentBaudrateArray(1)
                    outbuffer(6) = ByteTools.calculateExpectedCheckSum(outbuffer, 0, outbuffer.Length - 1)
                End If

                Dim retry_count As Integer = 0
                Dim timeoutCount As Integer = 0
                Dim amountOfTries As Integer = 2

                If m_communication.Baudrate = 9600 Then
                    ' the 2000 is the maximum timeout to give back the connection 
                    ' to that baudrate for identity
                    amountOfTries = 20
                End If

                ' A 2222 result (header error) is retried, up to amountOfTries + 1 attempts: 21 at
                ' 9600, 3 otherwise. Any other error ends the loop after its first occurrence,
                ' because timeoutCount must stay 0. Only the port rate decides the retry budget,
                ' not AdjustmentBaudrate.
                While ret <> 0 And retry_count <= amountOfTries And timeoutCount <= 0

                    ClearInputBuffer()

                    write(outbuffer)

                    ' identification with the old protocolversion if START is not taking to much time
                    ret = ReadSequence(sequence, RCIcommand.DEVICE_IDENTITY, Nothing)

                    If ret = 0 Then
                        retry_count = 0
                        timeoutCount = 0
                    ElseIf ret = RCI.ErrorCodes.APP_NO_DATA_RECEIVED Then
                        'do nothing within errors in the sent header
                        retry_count += 1
                    Else
                        ' if there are other errors count them, this ends the loop
                        timeoutCount += 1
                    End If

                    RaiseEvent RaiseProgressBar()
                End While

                If ret = 0 Then
                    result = getInterpretedDeviceIdentity()
                End If
            Catch ex As Exception
                log.ErrorFormat("error while identify rci device with adjustable baudrate on port: {0}, err: {1}, stacktrace: {2}: ", Port, ex.Message, ex.StackTrace)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Returns the highest BCD CPAP Protocol Version
        ''' </summary>
        ''' <returns>RCI_Protocol_version as unsigned long OR
        ''' -1 if the ReadData method returned not 0 (ok)
        ''' </returns>
        ''' <remarks></remarks>
        Public Function readRCIprotocolVersion() As Integer
            ' The first two bytes of Data are read as a UInt16 in machine byte order, which is
            ' little-endian on x86: bytes 03 01 give 259. Returns 0 on DATA_COUNT_WRONG or an
            ' exception, and -1 on any other error.
            Dim result As Integer = 0
            Try
                Dim response As RCI.ErrorCodes = CType(ReadData(CByte(RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue), RCISubCommand.RCI_PROTOCOLVERSION_READ), RCI.ErrorCodes)

                If response = RCI.ErrorCodes.OK Then
                    result = BitConverter.ToUInt16(Data, 0)
                    ' only devices with firmware version >= 3 upload an information about the protocolversion because of its adjusted command specification in version 1.3.07
                ElseIf response = RCI.ErrorCodes.DATA_COUNT_WRONG Then
                    ' in this special case CPAP is UI III for UI I
                    result = 0
                Else
                    result = -1
                End If
            Catch ex As Exception
                log.ErrorFormat("Error while reading RCI protocol version." & ex.ToString(), ex.StackTrace)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Liefert die Daten eines RCI Devices
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function identifyRCIDevice() As ObdeRa.devicedef.BreathDevice
            Dim ret As Integer
            Dim result As ObdeRa.devicedef.BreathDevice = Nothing

            Try
                ret = ReadData(CByte(RCIcommand.DEVICE_IDENTITY.CmdValue), RCISubCommand.EMPTY_COMMAND)

                If ret = 0 Then
                    result = getInterpretedDeviceIdentity()
                End If
            Catch ex As Exception
                log.ErrorFormat("error while identify rci device on port: {0}, error: {1}, stack: {2}", Port, ex.Message, ex.StackTrace)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Interprets the returned data with the given device identity structure
        ''' </summary>
        ''' <returns>the identified BreathDevice entry</returns>
        ''' <remarks>ErrorHandling with <c>Nothing</c>, if no valid data could be responsed 
        ''' from the comdevice
        ''' </remarks>
        Private Function getInterpretedDeviceIdentity() As devicedef.BreathDevice
            Dim result As ObdeRa.devicedef.BreathDevice = Nothing
            Dim dataLen As Integer

            Dim serial As String
            Dim devid As String
            Dim swversion As Single

            Try
                ' Identity layout in Data: bytes 0 to 28 hold the device id text, bytes 29 to 31
                ' the software version in thousandths, and bytes 32 to 63 the serial text. Fewer
                ' than 64 bytes is logged and gives Nothing.
                dataLen = Data.Length

                If dataLen > 63 Then
                    serial = String.Empty

                    ' while send sn of ddm, no valid ascii data is sent
                    devid = ByteTools.getString(Data, 0, 29, False)

                    ' A decoded value of 2140 gives version 2.14. Byte order and width are up to
                    ' ByteTools.decodeByte.
                    swversion = ByteTools.decodeByte(Data, 29, 3, True) / 1000

                    serial = ByteTools.getString(Data, 32, 32, False)

                    ' If getAcceptedDevice returns Nothing, serial and version are not applied and
                    ' Nothing is returned.
                    result = devicedef.AcceptedDevices.getAcceptedDevice(devid)
                    If result IsNot Nothing Then
                        ' serial number
                        result.SerialNumber = New devicedef.SerialNumber(serial)

                        ' software revision
                        result.SoftwareVersion = swversion
                    End If
                Else
                    log.ErrorFormat("received byte data of identity not of expected length: {0}", RCI.bytesToString(Data, 0, dataLen))
                End If

            Catch ex As Exception
                log.ErrorFormat("error while get interpreted device identity on port:{0}, error: {1}, stack: {2}", Port, ex.Message, ex.StackTrace)
            End Try
            Return result
        End Function

#Region "Debugging"

        ''' <summary>
        ''' Stoppt das aktuelle Debugging
        ''' </summary>
        '''<remarks></remarks>
        Public Sub StopDebugging()
            If Not m_debugDataWorker Is Nothing Then
                m_debugDataWorker.cancel()
            End If
        End Sub

        ''' <summary>
        ''' Ruft den Wert "IsDeviceDebuggingRunning" der aktuell laufenen Debuganfrage ab
        ''' </summary>
        ''' <value>
        ''' true, if a debugging process is running, else false
        ''' </value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDeviceDebuggingRunning() As Boolean
            Get
                If m_debugDataWorker Is Nothing Then
                    Return False
                Else
                    Return m_debugDataWorker.IsRunning
                End If
            End Get
        End Property

        ''' <summary>
        ''' Startet eine Debuganfrage an das Gerät oder handelt es ab
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub startDeviceDebugging(ByVal pressureValue As Integer)

            ' A running worker is cancelled and handed to the new one as its forerunner. Only the
            ' newest worker is kept in m_debugDataWorker.
            If m_debugDataWorker Is Nothing Then
                m_debugDataWorker = New DebugDataWorker("debugdataWorker", True, Nothing, Me, pressureValue)
            Else
                m_debugDataWorker.cancel()
                m_debugDataWorker = New DebugDataWorker("debugdataWorker", True, m_debugDataWorker, Me, pressureValue)
            End If
            m_debugDataWorker.start()

        End Sub


#End Region

#Region "Thread for reading out Data"

        ''' <summary>
        ''' Workersection is executed by "MemoryReadingWorker"
        ''' </summary>
        ''' <remarks></remarks>
        Private Class MemoryReadingWorker
            Inherits common.ThreadWorker

            ''' <summary>
            ''' Sends memory read requests on its own thread at a fixed interval and never reads
            ''' answers. readAndParseAllReceivingData parses the answers from the same port on the
            ''' calling thread.
            ''' </summary>
            Private m_DeviceReaderInstance As DeviceCommunicator
            Private m_MaxSequences As Object = 2050
            Private m_CMDtimer As Integer = 600
            ''' <summary>
            ''' This starts as True and becomes False only when doWork runs. A check made before the
            ''' thread has started therefore sees the worker as finished.
            ''' </summary>
            Private m_threadFinished As Boolean = True
            Private m_StartSequenceNumber As Integer = 0
            Private m_CMD As RCIcommand = RCIcommand.THERAPY_READ

            Public ReadOnly Property threadFinished() As Boolean
                Get
                    Return m_threadFinished
                End Get

            End Property

            Public Sub New(ByVal name As String, ByVal ReadingCommand As RCIcommand, ByVal curSequenceNumber As Integer, ByVal requestTimer As Integer, ByVal MaxSequenceCnt As Integer, ByVal isBackground As Boolean, ByVal forerunner As common.ThreadWorker, ByVal parent As Object)
                MyBase.New(name, isBackground, forerunner)

                If TypeOf parent Is DeviceCommunicator Then
                    Me.m_DeviceReaderInstance = CType(parent, DeviceCommunicator)
                    Me.m_StartSequenceNumber = curSequenceNumber
                    Me.m_CMDtimer = requestTimer
                    Me.m_MaxSequences = MaxSequenceCnt
                    Me.m_CMD = ReadingCommand
                End If
            End Sub

            Public Overrides Sub doWork()
                Try
                    If Me.Forerunner IsNot Nothing Then
                        ' Before sending anything, the worker waits until the forerunner signals
                        ' its ResetEvent.
                        Me.Forerunner.ResetEvent.WaitOne()
                    End If
                    If Me.m_DeviceReaderInstance IsNot Nothing Then
                        Me.m_threadFinished = False
                        Me.sendMemoryReadingCommands()
                    End If
                Catch ex As Exception
                    log.ErrorFormat("error in Method doWork " & ex.ToString(), ex.StackTrace)
                    Me.m_threadFinished = True
                End Try
            End Sub

            Public Sub sendMemoryReadingCommands()
                Dim firstRequest As Boolean = True
                Try

                    Dim incrementingSequence() As Byte = Nothing
                    Dim sequenceArray As Byte() = Nothing
                    Dim currentSequence As Integer
                    ' The bound is inclusive: m_MaxSequences = 127 sends 128 requests, numbered 0
                    ' to 127.
                    For currentSequence = 0 To Me.m_MaxSequences
                        ' for this purpose stop current communication job
                        If Not Me.IsCanceled Then

                            ' sends a startsequence of currentsequence if a startpoint for reading was defined
                            ' and firstrequest = true
                            If firstRequest And Not m_StartSequenceNumber = 0 Then

                                ' With a non-zero start address, the first request is sequence 0
                                ' carrying the start address as a two-byte payload. The later
                                ' requests continue with the loop counter from 1.
                                incrementingSequence = RCI.getRequestHeader(CByte(Me.m_CMD.CmdValue), 2, False, 0)
                                sequenceArray = ByteTools.getBytes(Me.m_StartSequenceNumber, 2)
                                incrementingSequence(4) = sequenceArray(0)
                                incrementingSequence(5) = sequenceArray(1)
                                incrementingSequence(6) = ByteTools.calculateExpectedCheckSum(incrementingSequence, 0, incrementingSequence.Length - 1)
                            Else
                                incrementingSequence = RCI.getRequestHeader(CByte(Me.m_CMD.CmdValue), 0, True, currentSequence)
                            End If


                            Me.m_DeviceReaderInstance.write(incrementingSequence)
                            ' This pause sets the request rate. It is 1 ms at 115200 and 60 ms
                            ' otherwise, plus 2 ms for each resume in readOutDeviceMemory.
                            Threading.Thread.Sleep(Me.m_CMDtimer)
                            firstRequest = False
                        Else
                            ' end reading loop
                            Exit For
                        End If

                    Next

                    m_threadFinished = True

                    If Not Me.IsCanceled Then

                        log.Info(">>Thread Memory Reading finished by itself. All packages were requested.")
                        log.Info(">>Last expected sequencenumber: " & CByte(currentSequence Mod 256).ToString("X") & "Max sequences of this block: " & Me.m_MaxSequences.ToString())

                    End If

                Catch ex As Exception
                    log.ErrorFormat("error in method sendMemoryReadingCommands" & ex.ToString(), ex.StackTrace)
                    m_threadFinished = True
                End Try
            End Sub

        End Class

#End Region


        ''' <summary>
        ''' Is called by "EndSession" in frmMain and
        ''' by "ProgCISetup" in Modul1 of old version
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose only logs. The port stays open until close is called.
            log.DebugFormat(">> called dispose")
        End Sub

        ''' <summary>
        ''' Logs one line per buffer. Answer bytes {1, 0x10} appear as "answer:   01 10" after the
        ''' port name, and a Nothing buffer logs only the prefix. Errors are logged and swallowed
        ''' here.
        ''' </summary>
        Private Sub writeDebugCommunication(ByVal isReading As Boolean, ByVal dataBuffer() As Byte)
            Try
                Dim debugString As New Text.StringBuilder()
                If isReading Then
                    debugString.Append("answer:  ")
                Else
                    debugString.Append("request: ")
                End If

                If Not dataBuffer Is Nothing Then
                    For Each b As Byte In dataBuffer
                        debugString.Append(" " & b.ToString("x2"))
                    Next
                End If

                log.DebugFormat(Port & ":  " & debugString.ToString())

            Catch ex As Exception
                log.ErrorFormat("error while write communication data to file, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
            End Try
        End Sub

#Region "Uni III"

        ''' <summary>
        ''' sorting out of Uni III Device Access Protocol,
        ''' to ensure, that only memory dataread out out incomplete sets are uploaded
        ''' while download of memory data
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function readUniIIIdeviceMemory() As Integer
            ' Reads therapy memory, compliance memory and, from firmware 2.14, EDS memory in
            ' 64-byte packages as one continuous address range. Each part is padded to its
            ' expected package count. Only when every part succeeds is Data replaced, with
            ' therapy, compliance and EDS packages in that order.
            Const TIMEOUT_VALUE As Integer = 1070
            Dim PROCESSOR_MEM_BLOCK_SIZE As Byte = 64
            Dim RequestTimer As Integer = 1
            Dim result As Integer = TIMEOUT_VALUE
            Dim device As ObdeRa.devicedef.BreathDevice

            If ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.BaudrateOfOpenPort = 115200 Then
                RequestTimer = 1
            Else
                RequestTimer = 60
            End If
            Try
                device = ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice

                Dim receivedTherapyDataList As New ArrayList()
                Dim receivedComplianceDataList As New ArrayList()
                Dim receivedEdsDataList As New ArrayList()

                Dim CMDSequence As Integer = 0 'Anzahl der bisher gesendeten Therapie CMD´s

                ' receive the sets
                Dim therapyDataSize As Integer = device.UsedTherapyRange.Count \ PROCESSOR_MEM_BLOCK_SIZE

                ' RequestTimer is passed ByRef, so any slowdown added while reading therapy
                ' carries over to the compliance and EDS parts.
                result = readOutDeviceMemory(RCIcommand.THERAPY_READ, receivedTherapyDataList, CMDSequence, RequestTimer, therapyDataSize)


                If result = 0 Then

                    Dim deleteByte As Byte = &HFF

                    fillUpWithDeletedPackages(receivedTherapyDataList, therapyDataSize, deleteByte)

                    ' Part start addresses follow on from each other. With 128 therapy packages,
                    ' compliance starts at address 128. With 32 compliance packages, EDS starts at
                    ' 160.
                    CMDSequence = therapyDataSize

                    ' The therapy count above truncates (8200 bytes give 128 packages). Compliance
                    ' and EDS round with CInt instead, so 8240 bytes give 129 packages.
                    Dim complianceDataSize As Integer = CInt(device.UsedComplianceRange.Count / PROCESSOR_MEM_BLOCK_SIZE)

                    result = readOutDeviceMemory(RCIcommand.THERAPY_READ, receivedComplianceDataList, CMDSequence, RequestTimer, complianceDataSize)

                    If result = 0 Then

                        fillUpWithDeletedPackages(receivedComplianceDataList, complianceDataSize, deleteByte)

                        If ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= CSng(2.14) Then

                            CMDSequence = therapyDataSize + complianceDataSize


                            Dim eDSdataSize As Integer = CInt(device.UsedEDSRange.Count / PROCESSOR_MEM_BLOCK_SIZE)


                            result = readOutDeviceMemory(RCIcommand.THERAPY_READ, receivedEdsDataList, CMDSequence, RequestTimer, eDSdataSize)

                            If result = 0 Then
                                fillUpWithDeletedPackages(receivedEdsDataList, eDSdataSize, deleteByte)

                            End If
                        End If

                        ' all datas were readed out successfully
                        If result = 0 Then

                            ' PackageData starts with one byte. The first therapy package
                            ' overwrites it, because a length of 1 is treated as 0, and later
                            ' packages append. If therapy supplied no package, that placeholder
                            ' byte stays at the front.
                            Dim PackageData() As Byte = New Byte(0) {}


                            ' therapy, compliance and EDS packages were readed out with the startbytes, too
                            ' scheme: | 00 | therapy package | compliance package | EDS package |
                            For Each curPackage As Byte() In receivedTherapyDataList
                                Dim oldPackageDatalength As Integer = PackageData.Length
                                If oldPackageDatalength = 1 Then
                                    oldPackageDatalength = 0
                                End If

                                ReDim Preserve PackageData(oldPackageDatalength + curPackage.Length - 1)
                                Array.Copy(curPackage, 0, PackageData, oldPackageDatalength, curPackage.Length)

                            Next

                            For Each curPackage As Byte() In receivedComplianceDataList
                                Dim oldPackageDatalength As Integer = PackageData.Length

                                ReDim Preserve PackageData(oldPackageDatalength + curPackage.Length - 1)
                                Array.Copy(curPackage, 0, PackageData, oldPackageDatalength, curPackage.Length)

                            Next


                            If ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= CSng(2.14) Then
                                For Each curPackage As Byte() In receivedEdsDataList
                                    Dim oldPackageDatalength As Integer = PackageData.Length

                                    ReDim Preserve PackageData(oldPackageDatalength + curPackage.Length - 1)
                                    Array.Copy(curPackage, 0, PackageData, oldPackageDatalength, curPackage.Length)
                                Next
                            End If
                            'Data is given in local Array
                            m_communication.Data = PackageData
                        End If
                    End If
                End If

                device = Nothing

            Catch ex As Exception
                log.ErrorFormat("Error in method readUniIIIdeviceMemory " & ex.ToString(), ex.StackTrace)
            End Try

            Return result

        End Function

        ''' <summary>
        ''' handles the readout procedure of one specific data (therapy/flow,
        ''' compliance, pressure ...)
        ''' </summary>
        ''' <param name="ReadingCMD"></param>
        ''' <param name="MemoryPackageDataList"></param>
        ''' <param name="RequestTimer"> time intervall between two RCI requests</param>
        ''' <param name="MemoryPackageSize">number of 64 byte data packages, which should be requested</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function readOutDeviceMemory(ByVal ReadingCMD As RCIcommand, ByRef MemoryPackageDataList As ArrayList, ByVal StartAddress As Integer, ByRef RequestTimer As Integer, ByVal MemoryPackageSize As Integer) As Integer
            ' Repeats threaded request rounds until MemoryPackageSize packages are parsed. It also
            ' stops on a user cancel (APP_CANCEL), after 41 rounds, after 8 finished rounds that
            ' each came up short, or when the connection check fails. Packages already parsed are
            ' kept across rounds.
            Dim InternResult As RCI.ErrorCodes = RCI.ErrorCodes.APP_RECEIVING_ERROR
            Dim loose As Integer = 0
            Dim retry_count As Integer = 0

            Try
                ' start immediately with sending of requests but 
                ' the first answer has to wait

                Dim lastPackage As Integer = MemoryPackageSize - 1
                ' lastPackage is the worker's inclusive bound, so exactly MemoryPackageSize
                ' requests go out: a size of 32 gives requests 0 to 31.
                Dim sendingPackagecnt As Integer = lastPackage
                Dim nextStartAddress As Integer = StartAddress

                ' Each round starts with a 300 ms pause and a cleared input buffer. This keeps
                ' leftover answers from the previous round from being parsed as new packages.
                While InternResult <> RCI.ErrorCodes.APP_CANCEL And InternResult <> RCI.ErrorCodes.OK And loose <= 40

                    ' start communication again
                    Threading.Thread.Sleep(300)
                    log.Debug(300.ToString() & "ms waited before InputBuffer cleared. ")
                    ClearInputBuffer()

                    log.Info(">> start threaded requests with repeating time: " & RequestTimer.ToString())
                    log.Info("start at package address: " & nextStartAddress.ToString())

                    startReadingCMDsendingThread(ReadingCMD, nextStartAddress, RequestTimer, sendingPackagecnt)

                    InternResult = readAndParseAllReceivingData(MemoryPackageDataList)

                    If InternResult <> RCI.ErrorCodes.APP_CANCEL Then

                        ' no triggered cancellation

                        If Not m_memReadCMDsendingThread.threadFinished Then

                            m_memReadCMDsendingThread.cancel()
                            log.Info(">>parsing of receiving data failure: Threaded Job - Receiving TherapyMemory - cancelled")

                            ' result of the parsing was failure,
                            ' so love the nextStartAddress is increased
                            ' set to the value of the history
                            RequestTimer += 2
                            ' Resume point example: with start address 128 and 20 of 32 packages
                            ' received, the next round starts at address 148 and sends 12 requests
                            ' (bound 11). Each resume adds 2 ms to the request interval.
                            nextStartAddress = StartAddress + MemoryPackageDataList.Count()
                            sendingPackagecnt = lastPackage - MemoryPackageDataList.Count()

                            loose += 1
                            InternResult = RCI.ErrorCodes.APP_RECEIVING_ERROR
                            If Not IsConnectionAlive() Then
                                Exit While
                            End If

                        ElseIf InternResult = RCI.ErrorCodes.APP_RECEIVING_ERROR Then

                            ' regular finished job
                            ' check number/size of total of received data packages

                            If MemoryPackageDataList.Count = MemoryPackageSize Then
                                InternResult = RCI.ErrorCodes.OK
                                Exit While
                            Else
                                log.Error(">> number of readed data packages has not the expected MemorySize")

                                ' Up to 8 rounds that finished with too few packages are allowed
                                ' before giving up.
                                If retry_count >= 7 Then
                                    ' break the transmission after 8 tries because
                                    ' of stress problem
                                    Exit While
                                End If

                                log.Info(">> try to negotiate and to reconnect...")

                                If Not IsConnectionAlive() Then
                                    Exit While
                                End If
                                log.Info(">> reconnection succeed. try to read out once again...")


                                ' result of the parsing was failure,
                                ' so love the nextStartAddress is increased
                                ' set to the value of the history

                                RequestTimer += 2
                                nextStartAddress = StartAddress + MemoryPackageDataList.Count()
                                sendingPackagecnt = lastPackage - MemoryPackageDataList.Count()
                                retry_count += 1

                                'retry of reading out the memory after high level error
                                loose += 1

                            End If
                        End If
                    Else

                        ' user triggered cancellation 
                        m_memReadCMDsendingThread.cancel()
                        log.Info(">>user cancellation: Threaded Job - Receiving TherapyMemory - cancelled")
                        ' start communication again
                        If BaudrateOfOpenPort = 9600 Then
                            ' After a user cancel, late answers still arrive. The method waits 2 s
                            ' at 9600 (300 ms otherwise) before clearing them. The APP_CANCEL
                            ' result then ends the loop.
                            Threading.Thread.Sleep(DEFAULT_BAUDRATE_FAULT_BACK_TIMEOUT)
                            log.Debug("2000 ms waited before InputBuffer cleared, because low BAUDrate of 9600. ")
                            ClearInputBuffer()
                        Else
                            Threading.Thread.Sleep(300)
                            log.Debug(300.ToString() & "ms waited before InputBuffer cleared. ")
                            ClearInputBuffer()
                        End If
                    End If


                End While

                Return InternResult

            Catch ex As Exception
                log.ErrorFormat("Error in Method readOutDeviceMemory ", ex.ToString(), ex.StackTrace)
            End Try

        End Function

        ''' <summary>
        ''' Forces the list to exactly MemorySize packages. Surplus packages are removed from the
        ''' end. Missing ones are appended as 64-byte blocks of DeleteByte, raising progress once
        ''' per block: 100 of 128 received adds 28 blocks.
        ''' </summary>
        Public Sub fillUpWithDeletedPackages(ByRef receivedDataPackageList As ArrayList, ByVal MemorySize As Integer, ByVal DeleteByte As Byte)
            Const PROCESSOR_MEM_BLOCK_SIZE As Integer = 64
            Try
                If receivedDataPackageList.Count > MemorySize Then
                    ' more data than expected were received
                    ' automatic cutting of data packages 
                    Dim amountOfPackages As Integer = receivedDataPackageList.Count - MemorySize
                    receivedDataPackageList.RemoveRange(MemorySize, amountOfPackages)
                ElseIf receivedDataPackageList.Count < MemorySize Then
                    ' less data than expected were received
                    ' less data packages were received than memorysize was required
                    'build an array (block size: 64 Byte) filled with FF´s
                    ' workaround, because FF values are not send by their own from calypso
                    For j As Integer = receivedDataPackageList.Count To MemorySize - 1
                        Dim fillarray(PROCESSOR_MEM_BLOCK_SIZE - 1) As Byte
                        For i As Integer = 0 To PROCESSOR_MEM_BLOCK_SIZE - 1
                            fillarray(i) = DeleteByte
                        Next
                        receivedDataPackageList.Add(fillarray)

                        RaiseEvent RaiseProgressBar()
                    Next

                End If

            Catch ex As Exception
                log.ErrorFormat("error in Method fillUpWithDeletedPackages " & ex.ToString, ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Parses answers from the port while the worker thread keeps sending requests. Each good
        ''' package resets the failure count. Three failures in a row end parsing, and a single
        ''' failure ends it once the worker has finished, because no further answers can arrive. A
        ''' user cancel returns APP_CANCEL. The result is OK only if the list ended in three erased
        ''' packages before parsing stopped; otherwise it is APP_RECEIVING_ERROR.
        ''' </summary>
        Private Function readAndParseAllReceivingData(ByRef DataPackageList As ArrayList) As RCI.ErrorCodes
            Dim resultValue As RCI.ErrorCodes = RCI.ErrorCodes.APP_RECEIVING_ERROR
            Dim packageParsingOk As Boolean = False
            Dim parsedPackageCount As Integer = 0
            Try

                Dim tryNumber As Integer = 1
                While tryNumber <= 3
                    If Deklarationen.PRFrmMain.LoadingCanceledByUser Then
                        resultValue = RCI.ErrorCodes.APP_CANCEL
                        Exit While
                    End If

                    ' A fresh one-byte buffer per pass collects the raw frame for the debug log.
                    ' Its single slot receives the start byte.
                    Dim curCompleteReceivedPackage(0) As Byte

                    If (readNextValidPackage(DataPackageList, parsedPackageCount, curCompleteReceivedPackage)) Then

                        writeDebugCommunication(True, curCompleteReceivedPackage)

                        tryNumber = 1

                        RaiseEvent RaiseProgressBar()

                        ' Once the tail of the list is erased memory, further requests are
                        ' stopped. fillUpWithDeletedPackages later supplies the missing packages
                        ' as 0xFF blocks.
                        If hasReceivedDataListEmptyPackages(DataPackageList) Then

                            If Not m_memReadCMDsendingThread.IsCanceled Then
                                m_memReadCMDsendingThread.cancel()
                            End If
                            packageParsingOk = True
                        End If
                    Else

                        writeDebugCommunication(True, curCompleteReceivedPackage)

                        If m_memReadCMDsendingThread.threadFinished Then
                            'break Condition:
                            ' if there are no data packages to receive any more
                            ' --> requesting of memorydata finished
                            ' --> package parsing failed --> resending is not possible in time of a finished thread
                            tryNumber = 4
                        Else
                            log.Info("Parsing of a guilty package failed. Number of trial: " & tryNumber.ToString() & "/" & 3.ToString())

                            If (tryNumber < 3) Then
                                ' while parsing of package failed - try it on the next byte

                                log.Info("Try to parse package at next byte.")
                            End If
                            tryNumber += 1
                        End If

                        If packageParsingOk Then
                            resultValue = RCI.ErrorCodes.OK
                        Else
                            resultValue = RCI.ErrorCodes.APP_RECEIVING_ERROR
                        End If
                    End If

                    Application.DoEvents()
                    ' The counter rises on every pass, whether the parse succeeded or not. It
                    ' gives the expected sequence byte (mod 256) for the next parse.
                    parsedPackageCount += 1
                End While

                Return resultValue

            Catch ex As Exception
                log.ErrorFormat("error in Method readAndParseAllReceivingData " & ex.ToString, ex.StackTrace)
            End Try

        End Function

        ''' <summary>
        ''' True once more than 6 packages are stored and the last three are each made only of 0xFF.
        ''' Any exception or a shorter list gives False.
        ''' </summary>
        Private Function hasReceivedDataListEmptyPackages(ByVal curPackageList As ArrayList) As Boolean
            Dim isEnded As Boolean
            Try

                If curPackageList IsNot Nothing Then
                    If curPackageList.Count > 6 Then
                        ' if 1000 is the calypso end value for errorless transfer of memory is
                        ' interprated as 6 in the sets 
                        ' and e.g. the first setting has to be fit in a 128 byte package
                        ' the first 64 data and the echo of the first package 
                        ' makes together 
                        If isPackageEmpty(CType(curPackageList(curPackageList.Count - 3), Byte())) Then
                            If isPackageEmpty(CType(curPackageList(curPackageList.Count - 2), Byte())) Then
                                If isPackageEmpty(CType(curPackageList(curPackageList.Count - 1), Byte())) Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
                isEnded = False

            Catch ex As Exception
                log.ErrorFormat("error in Method hasReceivedDataListEmptyPackages " & ex.ToString, ex.StackTrace)
            End Try

            Return isEnded
        End Function

        ''' <summary>
        ''' True only for a non-empty package in which every byte is 255. A zero-length package
        ''' gives False.
        ''' </summary>
        Private Function isPackageEmpty(ByVal curPackage() As Byte) As Boolean
            Dim result As Boolean = False
            For Each curByte As Byte In curPackage
                If curByte = 255 Then
                    result = True
                Else
                    result = False
                    Exit For
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Readout of data sets
        ''' sequence is completely readed and parsed; read out of data is checkvalued
        ''' Timeout of communication is handled in this method
        ''' </summary>
        ''' <param name="expectedPackageNumber"></param>
        ''' <param name="curReadedData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function readNextValidPackage(ByRef PackageList As ArrayList, ByVal expectedPackageNumber As Integer, ByRef curReadedData() As Byte) As Boolean

            ' Parses one THERAPY_READ answer. The expected frame is: 1, the command echo (command
            ' or command + 1), a sequence byte equal to expectedPackageNumber mod 256, a length of
            ' at most 0x41, status 0, length - 1 data bytes, and a checksum over all preceding
            ' bytes. A length of 0x41 gives one full 64-byte package. Only the data bytes are
            ' added to PackageList. Any mismatch or timeout returns False and drops the bytes
            ' consumed so far, so the next attempt starts at the following byte of the stream.
            Try

                Dim dataLength As Integer
                Dim receivedCheckSum As Byte
                Dim readedReceivedSequence As Byte
                Dim expectedReceivedSequence As Byte
                Dim expectedCheckSum As Byte
                Dim curPackage() As Byte

                If Not getNextByteFromPort() Then
                    Return False
                End If

                ' receiving of the first byte is the normal answer
                If m_communication.ReceivedBuffer(0) = 1 Then
                    curReadedData(curReadedData.Length - 1) = m_communication.ReceivedBuffer(0)
                    ' read out of second byte
                    If Not getNextByteFromPort() Then
                        Return False
                    End If
                    ' receiving of the second byte is the start answer
                    If m_communication.ReceivedBuffer(0) = CByte(RCIcommand.THERAPY_READ.CmdValue) Or m_communication.ReceivedBuffer(0) = CByte(RCIcommand.THERAPY_READ.CmdValue + 1) Then

                        ReDim Preserve curReadedData(curReadedData.Length)
                        curReadedData(curReadedData.Length - 1) = m_communication.ReceivedBuffer(0)

                        ' read out of the third byte which represents the sequence of  the ongoing command and 
                        ' which number has to be the same as the last sent sequencerequest
                        If Not getNextByteFromPort() Then
                            Return False
                        End If
                        ReDim Preserve curReadedData(curReadedData.Length)
                        ' workaround bug
                        curReadedData(curReadedData.Length - 1) = m_communication.ReceivedBuffer(0)

                        readedReceivedSequence = m_communication.ReceivedBuffer(0)
                        expectedReceivedSequence = CByte(expectedPackageNumber Mod 256)

                        ' receiving of the third byte has to represent a sequence number, which equals 
                        ' the sequence number of the current transmission job
                        If readedReceivedSequence <> expectedReceivedSequence Then
                            log.Debug("Packageparsing failed: readed Sequencenumber: " & readedReceivedSequence.ToString("X") & " doesn't equals with the expected Packagenumber: " & expectedReceivedSequence.ToString("X"))
                            Return False
                        End If

                        ' read out of the fourth byte which represents the length of the ongoing data transmission in bytes
                        If Not getNextByteFromPort() Then
                            Return False
                        End If
                        dataLength = m_communication.ReceivedBuffer(0)

                        'a value > 0x41 in lengthbyte is an RCI error code, which represents an failed request
                        If dataLength <= &H41 Then
                            ' A length byte above 0x41 ends parsing here without adding a package.
                            ReDim Preserve curReadedData(curReadedData.Length)
                            curReadedData(curReadedData.Length - 1) = m_communication.ReceivedBuffer(0)


                            'receiving of the fourth byte has to represent the length of the following package, 
                            'which has to be followed
                            If Not getNextByteFromPort() Then
                                Return False
                            End If
                            ' a value > 0 in databyte is an RCI error code, which represents an failed request
                            If m_communication.ReceivedBuffer(0) = 0 Then

                                ReDim Preserve curReadedData(curReadedData.Length)
                                curReadedData(curReadedData.Length - 1) = m_communication.ReceivedBuffer(0)

                                ' read out of the databytes

                                ReDim curPackage(dataLength - 2)

                                For i As Integer = 2 To dataLength
                                    If Not getNextByteFromPort() Then
                                        Return False
                                    End If
                                    ReDim Preserve curReadedData(curReadedData.Length)
                                    curReadedData(curReadedData.Length - 1) = m_communication.ReceivedBuffer(0)
                                    curPackage(i - 2) = m_communication.ReceivedBuffer(0)


                                Next
                                ' read out of the checksumbyte
                                expectedCheckSum = ByteTools.calculateExpectedCheckSum(curReadedData, 0, curReadedData.Length)

                                If Not getNextByteFromPort() Then
                                    Return False
                                End If
                                ReDim Preserve curReadedData(curReadedData.Length)
                                curReadedData(curReadedData.Length - 1) = m_communication.ReceivedBuffer(0)
                                receivedCheckSum = m_communication.ReceivedBuffer(0)
                                ' The expected checksum was taken over the whole collected frame:
                                ' start byte, echo, sequence, length, status and data. A mismatch
                                ' falls through to False.
                                If expectedCheckSum = receivedCheckSum Then
                                    PackageList.Add(curPackage)
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                log.ErrorFormat("error in Method readNextGuiltyPackage" & ex.ToString, ex.StackTrace)
            End Try

            Return False
        End Function

        Private Function getNextByteFromPort() As Boolean
            If Read(1) = True Then

                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' This holds the worker of the current round. Each call to startReadingCMDsendingThread
        ''' replaces it.
        ''' </summary>
        Private m_memReadCMDsendingThread As MemoryReadingWorker

        ''' <summary>
        ''' cancellation of the readoutthread is not implemented at the moment
        ''' </summary>
        ''' <param name="ReadingCommand"></param>
        ''' <param name="startSequence">OUT; counter of sequence request at start of sending thread</param>
        ''' <param name="CMDtimer">time interval between two requests</param>
        ''' <param name="maxSequence">define which number is the last sequence in thread run </param>
        ''' <remarks></remarks>
        Public Sub startReadingCMDsendingThread(ByVal ReadingCommand As RCIcommand, ByVal startSequence As Integer, ByVal CMDtimer As Integer, ByVal maxSequence As Integer)
            Try
                m_memReadCMDsendingThread = New MemoryReadingWorker("ThreadMemoryReading", ReadingCommand, startSequence, CMDtimer, maxSequence, True, Nothing, Me)
                m_memReadCMDsendingThread.start()
            Catch ex As Exception
                log.ErrorFormat("error in Method startMemoryReadingThread" & ex.ToString, ex.StackTrace)
            End Try
        End Sub

#End Region

    End Class

End Namespace
