Imports System.IO.Ports

Namespace devicecom
''' <summary>
''' Serial-port implementation of BaseCommunication; each outcome of open is reported through
''' LastError as an RS232Error id.
''' </summary>
Public Class RS232
    Inherits BaseCommunication

    ''' <summary>
    ''' for logging
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Every property except Port and LastError reads or writes this one SerialPort, so the
    ''' configuration set by open is what read, write, purge and close operate on.
    ''' </summary>
    Private m_serial As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' Stays Nothing until the first successful open; open compares its Serial against the
    ''' requested name to decide whether to reconfigure, and close does not clear it.
    ''' </summary>
    Private m_device As CommDevice

    ''' <summary>
    ''' The setter assigns only when the value differs, so repeated opens at the same rate neither
    ''' log nor touch the port.
    ''' </summary>
    Public Overrides Property Baudrate() As Integer
        Get
            Return m_serial.BaudRate
        End Get
        Set(ByVal value As Integer)
            'If changed, log it
            If m_serial.BaudRate <> value Then
                log.InfoFormat(m_serial.PortName + ": >> changed to Baudrate: {0}", value)
                m_serial.BaudRate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the port is no longer open after Close; the recorded Port is kept, so a
    ''' later open of the same name sees IsOpen False and reconfigures.
    ''' </summary>
    Public Overrides Function close() As Boolean
        m_serial.Close()
        Return Not m_serial.IsOpen
    End Function

    Public Overrides Property Port() As CommDevice
        Get
            Return m_device
        End Get
        Set(ByVal value As CommDevice)
            m_device = value
        End Set
    End Property

    ''' <summary>
    ''' The value always comes from the SerialPort, so it turns False once the port is closed.
    ''' </summary>
    Public Overrides Property IsOpen() As Boolean
        Get
            Return m_serial.IsOpen
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Every call to open assigns this before returning, with an RS232Error whose id is 0 on
    ''' success and 1 to 6 for the failure kinds caught there.
    ''' </summary>
    Public Overrides Property LastError() As DeviceError
        Get
            Return m_error
        End Get
        Set(ByVal value As DeviceError)
            m_error = value
        End Set
    End Property

    ''' <summary>
    ''' Each entry has id 0, an empty description and type RS232; for example, ports COM1 and COM3
    ''' give indices 0 and 1.
    ''' </summary>
    Public Overrides Function listDevices() As System.Collections.IList
        Dim list As New ArrayList
        ' Ports come back in GetPortNames order, and the running index records each one's
        ' position; with no ports the list is empty.
        Dim ports() As String = System.IO.Ports.SerialPort.GetPortNames
        Dim index As Integer = 0
        For Each port As String In ports
            list.Add(New CommDeviceInfo(0, port, String.Empty, CommFactory.CommType.RS232, index))
            index += 1
        Next
        Return list
    End Function

    ''' <summary>
    ''' Returns True only when the port ends up open; failures are reported through LastError and
    ''' the log rather than thrown, and the data bits, parity and stop bits are applied only when
    ''' the port is reopened.
    ''' </summary>
    Public Overrides Function open(ByVal port As String, ByVal aBaudRate As Integer, ByVal aDataBits As CommBits, ByVal aParity As System.IO.Ports.Parity, ByVal aStopBits As System.IO.Ports.StopBits, ByVal aLatency As Integer, Optional portIndex As Integer = 0) As Boolean
        Dim success As Boolean = False
        Try
            Dim result As Boolean = False
            ' With no recorded device, the first open always goes through full configuration.
            If Me.Port Is Nothing Then
                result = True
            Else
                ' Reconfigures when the requested name differs from the recorded device or the
                ' port is closed; otherwise only the baud rate is applied below.
                result = (Not port.Equals(Me.Port.Serial)) Or (Not Me.IsOpen)
            End If

            If result Then
                ' SerialPort throws InvalidOperationException if PortName is changed while open,
                ' so the port is closed first.
                If m_serial.IsOpen Then m_serial.Close()
                ' A Nothing or empty name throws an ArgumentException-derived exception here,
                ' which is reported as id 4.
                m_serial.PortName = port
                ' ReadBufferSize cannot be changed while the port is open, so it is set before
                ' Open.
                m_serial.ReadBufferSize = 1000000
                Me.Baudrate = aBaudRate
                ' SerialPort accepts only 5 to 8 data bits and throws ArgumentOutOfRangeException
                ' otherwise, which becomes error id 2.
                Me.DataBits = aDataBits
                Me.Parity = aParity
                Me.Stopbits = aStopBits
                ' The catches below map what Open throws: 1 for InvalidOperationException, 3 for
                ' UnauthorizedAccessException, 5 for IOException, 4 for other ArgumentExceptions.
                m_serial.Open()
                If m_serial.IsOpen Then
                    LastError = New RS232Error(0)
                    ' The read timeout is in milliseconds, and read treats an expiry as a plain
                    ' failure.
                    Me.Timeout = BaseCommunication.DEFAULT_TIMEOUT
                    success = True
                    ' portIndex is stored as given, so callers pass the index from listDevices to
                    ' keep the record consistent; it defaults to 0.
                    Dim dev As New CommDeviceInfo(0, m_serial.PortName(), String.Empty, CommFactory.CommType.RS232, portIndex)
                    ' Records the opened port so a later open of the same name skips reopening.
                    Me.Port = dev
                    log.InfoFormat(">> open port {0} successful", port)
                Else
                    LastError = New RS232Error(6)
                    log.ErrorFormat("couldn't open port: {0}", port)
                End If
            Else
                ' Same name and already open, for example COM3 reopened at 19200: only the baud
                ' rate changes, and the data bits, parity, stop bits and timeout keep their
                ' earlier values.
                Me.Baudrate = aBaudRate
                log.InfoFormat("port {0} already open, don't have to open it", m_serial.PortName)
                LastError = New RS232Error(0)
                success = True
            End If
        Catch ioex As InvalidOperationException
            LastError = New RS232Error(1)
            log.ErrorFormat("error while open port: {0}, err: {1}, stacktrace: {2}: ", port.ToString(), ioex.Message, ioex.StackTrace)
        Catch aoex As ArgumentOutOfRangeException
            LastError = New RS232Error(2)
            log.ErrorFormat("error while open port: {0}, err: {1}, stacktrace: {2}: ", port.ToString(), aoex.Message, aoex.StackTrace)
        Catch aex As ArgumentException
            LastError = New RS232Error(4)
            log.ErrorFormat("error while open port: {0}, err: {1}, stacktrace: {2}: ", port.ToString(), aex.Message, aex.StackTrace)
        Catch ioex As System.IO.IOException
            LastError = New RS232Error(5)
            log.ErrorFormat("error while open port: {0}, err: {1}, stacktrace: {2}: ", port.ToString(), ioex.Message, ioex.StackTrace)
        Catch uaex As System.UnauthorizedAccessException
            LastError = New RS232Error(3)
            log.ErrorFormat("error while open port: {0}, err: {1}, stacktrace: {2}: ", port.ToString(), uaex.Message, uaex.StackTrace)
        Catch ex As Exception
            ' Any other exception gets id 6, the same id as a port that is still closed after
            ' Open.
            LastError = New RS232Error(6)
            log.ErrorFormat("error while open port: {0}, err: {1}, stacktrace: {2}: ", port.ToString(), ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function


    Public Overrides Property Parity() As System.IO.Ports.Parity
        Get
            Return m_serial.Parity
        End Get
        Set(ByVal value As System.IO.Ports.Parity)
            m_serial.Parity = value
        End Set
    End Property

    ''' <summary>
    ''' Unlisted PurgeType values match no Case and return the base result unchanged.
    ''' </summary>
    Public Overloads Overrides Function purge(ByVal type As PurgeType) As Boolean
        ' Starts from the base result; any failed discard below turns it False.
        Dim success As Boolean = MyBase.purge(type)
        Try
            Select Case type
                Case PurgeType.transmit
                    Try
                        m_serial.DiscardOutBuffer()
                    Catch ex As Exception
                        success = False
                        log.ErrorFormat("error: {0} while DiscardOutBuffer on rs232 port ", ex.ToString())
                    End Try
                Case PurgeType.receive
                    Try
                        m_serial.DiscardInBuffer()
                    Catch ex As Exception
                        success = False
                        log.ErrorFormat("error: {0} while DiscardInBuffer on rs232 port ", ex.ToString())
                    End Try
                Case PurgeType.transmit_receive
                    Try
                        ' If the in-buffer discard throws, the out-buffer is not discarded.
                        m_serial.DiscardInBuffer()
                        m_serial.DiscardOutBuffer()
                    Catch ex As Exception
                        success = False
                        log.ErrorFormat("error: {0} while DiscardInBuffer and OutBuffer on rs232 port ", ex.ToString())
                    End Try
            End Select
        Catch ex As Exception
            success = False
            log.ErrorFormat("error: {0} while purge rs232 port ", ex.ToString())
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Reads one byte at a time through read(1), each waiting up to Timeout, and stops at the first
    ''' failed read or once tmp_index reaches 96, so at most 97 bytes are kept; a device that stops
    ''' sending therefore costs one full timeout before this returns.
    ''' </summary>
    Public Overrides Function readAll() As Boolean
        Dim success As Boolean = False
        Try

            If Me.IsOpen Then
                'Vorerst nur ein Byte lesen und prüfen ob noch was nachkommt
                Dim inputBuffer As Byte() = New Byte(0) {}
                Dim tmp_index As Integer = 0
                While True
                    If read(1) = False Then Exit While
                    ReDim Preserve inputBuffer(tmp_index)
                    inputBuffer(tmp_index) = Me.ReceivedBuffer(0)
                    If tmp_index >= 96 Then Exit While
                    tmp_index += 1
                End While
                ' Success needs at least two bytes; a single byte leaves ReceivedBuffer holding
                ' only that byte and returns False.
                If inputBuffer.Length > 1 Then
                    ReceivedBuffer = inputBuffer
                    success = True
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("error while read data: {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' SerialPort.Read returns at least one byte or throws TimeoutException, so the loop keeps
    ''' reading until size bytes arrive or a timeout ends it; a size of 0 gives an empty buffer,
    ''' skips the loop and returns True.
    ''' </summary>
    Public Overrides Function read(ByVal size As Integer) As Boolean
        Dim success As Boolean = False
        Try
            If Me.IsOpen Then
                ' An upper bound of size - 1 gives exactly size bytes.
                ReceivedBuffer = New Byte(size - 1) {}
                Dim bytes As Integer = 0
                Dim chunk As Integer = -1
                ' A chunk of 0 stops the loop so a read that returns nothing cannot spin forever.
                While bytes < size And chunk <> 0
                    chunk = m_serial.Read(ReceivedBuffer, bytes, size - bytes)
                    bytes += chunk
                End While
                ' Only a complete read counts, and only then is TimeOfLastAcknowledge
                ' updated.
                If bytes = size Then
                    Me.TimeOfLastAcknowledge = System.DateTime.Now
                    success = True
                End If
            End If
        Catch toex As TimeoutException
        Catch ex As Exception
            ' Timeouts are caught by the empty handler above and return False without logging;
            ' only other exceptions reach here.
            log.ErrorFormat(m_serial.PortName + ": error while read data: {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function

    Public Overrides Property Stopbits() As System.IO.Ports.StopBits
        Get
            Return m_serial.StopBits
        End Get
        Set(ByVal value As System.IO.Ports.StopBits)
            m_serial.StopBits = value
        End Set
    End Property

    ''' <summary>
    ''' Only the read timeout is set here; the write timeout of the SerialPort is left unchanged.
    ''' </summary>
    Public Overrides Property Timeout() As Integer
        Get
            Return m_serial.ReadTimeout
        End Get
        Set(ByVal value As Integer)
            m_serial.ReadTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' The enum is converted through Byte both ways, so its numeric value is the bit count handed
    ''' to SerialPort.
    ''' </summary>
    Public Overrides Property DataBits() As CommBits
        Get
            Return CType(CByte(m_serial.DataBits), CommBits)
        End Get
        Set(ByVal value As CommBits)
            m_serial.DataBits = CByte(value)
        End Set
    End Property

    ''' <summary>
    ''' Returns True once SerialPort.Write returns for the whole array; a closed port returns False
    ''' without logging.
    ''' </summary>
    Public Overrides Function write(ByVal data() As Byte) As Boolean
        Dim success As Boolean = False
        Try
            If Me.IsOpen Then
                ' A Nothing array throws here, which is logged and returns False.
                m_serial.Write(data, 0, data.GetLength(0))
                success = True
            End If
        Catch ex As Exception
            log.ErrorFormat(m_serial.PortName + ": error while write data: {0}, stacktrace: {1}: ", ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Adds nothing to the base behaviour; it only forwards.
    ''' </summary>
    Protected Overrides Sub OnDataRead()
        MyBase.OnDataRead()
    End Sub

End Class

''' <summary>
''' Holds the numeric id that open assigns: 0 for success, 6 for a port still closed after Open or
''' an unmapped exception, and 1 to 5 for the specific exception types.
''' </summary>
Public Class RS232Error
    Implements DeviceError

    Private m_errorId As Integer
    Public Sub New(ByVal errorId As Integer)
        m_errorId = errorId
    End Sub

    Public Property Description() As String Implements DeviceError.Description
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' The id can be changed after construction; nothing here checks its range.
    ''' </summary>
    Public Property ID() As Integer Implements DeviceError.ID
        Get
            Return m_errorId
        End Get
        Set(ByVal value As Integer)
            m_errorId = value
        End Set
    End Property

End Class
End Namespace
