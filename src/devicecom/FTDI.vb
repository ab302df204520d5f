' Drives a USB device through the FTD2XX native library as a BaseCommunication implementation.
' open finds a device by serial number or by index and keeps its handle. It then pushes baud rate,
' parity, stop bits, data bits, read timeout and latency timer to the driver. Reads and writes go
' straight to that handle: write purges both driver buffers first, and readAll sizes its read from
' the receive queue count. Each native call made here wraps its integer status in a FtdiError
' stored in LastError. A missing library or entry point is caught and logged instead of being
' thrown.
Imports System.IO.Ports
Imports log4net
Imports System.Threading
Imports System.Text


Namespace devicecom

    Public Class FTDI
        Inherits BaseCommunication

        Private Shared ReadOnly log As ILog = LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        ''' <summary>
        ''' Sequential layout passed ByRef to FT_W32_GetCommState. Field order and widths decide
        ''' where the native call writes each value, so fields must not be reordered or resized.
        ''' </summary>
        Private Structure FTDCB
            Dim DCBlength As Integer ' sizeof(FTDCB)
            Dim BaudRate As Integer ' Current Baud
            Dim fBinary As Integer ' Binary Mode (skip EOF check)
            Dim fParity As Integer ' Enable parity checking
            Dim fOutxCtsFlow As Integer ' CTS handshaking on output
            Dim fOutxDsrFlow As Integer ' DSR handshaking on output
            Dim fDtrControl As Integer ' DTR Flow control
            Dim fDsrSensitivity As Integer ' DSR Sensitivity
            Dim fTXContinueOnXoff As Integer ' Continue TX when Xoff sent
            Dim fOutX As Integer ' Enable output X-ON/X-OFF
            Dim fInX As Integer ' Enable input X-ON/X-OFF
            Dim fErrorChar As Integer ' Enable Err Replacement
            Dim fNull As Integer ' Enable Null stripping
            Dim fRtsControl As Integer ' Rts Flow control
            Dim fAbortOnError As Integer ' Abort all reads and writes on Error
            Dim fDummy2 As Integer ' Reserved
            Dim wReserved As Short ' Not currently used
            Dim XonLim As Short ' Transmit X-ON threshold
            Dim XoffLim As Short ' Transmit X-OFF threshold
            Dim ByteSize As Byte ' Number of bits/byte, 4-8
            Dim Parity As Byte ' 0-4=None,Odd,Even,Mark,Space
            Dim StopBits As Byte ' 0,1,2 = 1, 1.5, 2
            Dim XonChar As Byte ' Tx and Rx X-ON character
            Dim XoffChar As Byte ' Tx and Rx X-OFF character
            Dim ErrorChar As Byte ' Error replacement char
            Dim EofChar As Byte ' End of Input character
            Dim EvtChar As Byte ' Received Event character
            Dim wReserved1 As Short ' Fill for now.
        End Structure

        ''' <summary>
        ''' Declaration order gives FT_OK = 0 through FT_OTHER_ERROR = 18. These numbers are
        ''' compared directly with the integers the driver returns, here and in
        ''' FtdiError.Description, so members must not be reordered or inserted.
        ''' </summary>
        Public Enum FtdiState As Integer
            FT_OK
            FT_INVALID_HANDLE
            FT_DEVICE_NOT_FOUND
            FT_DEVICE_NOT_OPENED
            FT_IO_ERROR
            FT_INSUFFICIENT_RESOURCES
            FT_INVALID_PARAMETER
            FT_INVALID_BAUD_RATE
            FT_DEVICE_NOT_OPENED_FOR_ERASE
            FT_DEVICE_NOT_OPENED_FOR_WRITE
            FT_FAILED_TO_WRITE_DEVICE
            FT_EEPROM_READ_FAILED
            FT_EEPROM_WRITE_FAILED
            FT_EEPROM_ERASE_FAILED
            FT_EEPROM_NOT_PRESENT
            FT_EEPROM_NOT_PROGRAMMED
            FT_INVALID_ARGS
            FT_NOT_SUPPORTED
            FT_OTHER_ERROR
        End Enum

        ''' <summary>
        ''' Driver handle filled ByRef by FT_Open or FT_OpenEx and passed to every later call. close
        ''' does not clear it, so m_open, not this value, tells whether it is in use. The Timeout
        ''' and LatencyTimer setters pass it without checking m_open.
        ''' </summary>
        Private m_handle As Integer
        Private m_open As Boolean

        ''' <summary>
        ''' FT_ListDevices values for dwFlags parameter
        ''' </summary>
        ''' <remarks>
        ''' List the number of devices connected.
        ''' </remarks>
        Private Const FT_LIST_NUMBER_ONLY As Integer = &H80000000
        ''' <summary>
        ''' FT_ListDevices values for dwFlags parameter
        ''' </summary>
        ''' <remarks>
        ''' Interpret the value in pvArg1 as an index. i.e. pvArg1 = 0 for the first entry, 1 for the second etc.
        ''' </remarks>
        Private Const FT_LIST_BY_INDEX As Integer = &H40000000
        ''' <summary>
        ''' FT_ListDevices values for dwFlags parameter
        ''' </summary>
        ''' <remarks>
        ''' List all of the available devices.
        ''' </remarks>
        Private Const FT_LIST_ALL As Integer = &H20000000

        ''' <summary>
        ''' FT_OpenEx value for dwFlags parameter
        ''' </summary>
        ''' <remarks>
        ''' Treat pvArg1 as pointer to unique serial number null-terminated string.
        ''' </remarks>
        Private Const FT_OPEN_BY_SERIAL_NUMBER As Integer = 1
        ''' <summary>
        ''' FT_OpenEx value for dwFlags parameter
        ''' </summary>
        ''' <remarks>
        ''' Treat pvArg1 as pointer to NULL-terminated description string.
        ''' </remarks>
        Private Const FT_OPEN_BY_DESCRIPTION As Integer = 2
        ''' <summary>
        ''' FT_OpenEx value for dwFlags parameter
        ''' </summary>
        ''' <remarks>
        ''' Treat pvArg1 as a pointer to a location number.
        ''' </remarks>
        Private Const FT_OPEN_BY_LOCATION As Integer = 4

        ''' <summary>
        ''' FT_Purge values for dwMask parameter
        ''' </summary>
        ''' <remarks>
        ''' Purge receive buffer.
        ''' </remarks>
        Private Const FT_PURGE_RX As Integer = 1
        ''' <summary>
        ''' FT_Purge values for dwMask parameter
        ''' </summary>
        ''' <remarks>
        ''' Purge transmit buffer.
        ''' </remarks>
        Private Const FT_PURGE_TX As Integer = 2

        ''' <summary>
        ''' Each import returns the driver status as an Integer, which callers wrap in FtdiError.
        ''' ByRef Integer parameters are outputs, and StringBuilder arguments are buffers whose
        ''' capacity the caller chooses (16 and 64 characters below).
        ''' </summary>
        Private Declare Function FT_CreateDeviceInfoList Lib "FTD2XX.DLL" (ByRef numDevices As Integer) As Integer

        Private Declare Function FT_ListDevices Lib "FTD2XX.DLL" (ByRef pvArg1 As Integer, ByVal serialNumber As System.Text.StringBuilder, ByVal dwFlags As Integer) As Integer

        Private Declare Function FT_GetDeviceInfoDetail Lib "FTD2XX.DLL" (ByVal index As Integer, ByRef flags As Integer, ByRef type As Integer, ByRef id As Integer, ByRef locId As Integer, ByVal serialNumber As System.Text.StringBuilder, ByVal description As System.Text.StringBuilder, ByRef handle As Integer) As Integer

        Private Declare Function FT_GetDeviceInfo Lib "FTD2XX.DLL" (ByVal handle As Integer, ByRef pftType As Integer, ByRef lpdwID As Integer, ByVal pcSerialNumber As System.Text.StringBuilder, ByVal pcDescription As System.Text.StringBuilder, ByVal pvDummy As String) As Integer

        Private Declare Function FT_OpenEx Lib "FTD2XX.DLL" (ByVal serial As String, ByVal flags As Integer, ByRef handle As Integer) As Integer

        Private Declare Function FT_Open Lib "FTD2XX.DLL" (ByVal index As Integer, ByRef handle As Integer) As Integer

        Private Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal handle As Integer) As Integer

        ''' <summary>
        ''' The buffer is given as a reference to its first element. The caller must pass a
        ''' non-empty array and a count no larger than its length; FT_Read_Bytes follows the same
        ''' rule.
        ''' </summary>
        Private Declare Function FT_Write_Bytes Lib "FTD2XX.DLL" Alias "FT_Write" (ByVal handle As Integer, ByRef lpBuffer As Byte, ByVal dwBytesToWrite As Integer, ByRef lpdwBytesWritten As Integer) As Integer

        Private Declare Function FT_Read_Bytes Lib "FTD2XX.DLL" Alias "FT_Read" (ByVal handle As Integer, ByRef lpBuffer As Byte, ByVal dwBytesToRead As Integer, ByRef lpdwBytesReturned As Integer) As Integer

        Private Declare Function FT_GetStatus Lib "FTD2XX.DLL" (ByVal handle As Integer, ByRef lpdwAmountInRxQueue As Integer, ByRef lpdwAmountInTxQueue As Integer, ByRef lpdwEventStatus As Integer) As Integer

        Private Declare Function FT_GetQueueStatus Lib "FTD2XX.DLL" (ByVal handle As Integer, ByRef lpdwAmountInRxQueue As Integer) As Integer

        Private Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal dwMask As Integer) As Integer

        Private Declare Function FT_SetTimeouts Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal dwReadTimeout As Integer, ByVal dwWriteTimeout As Integer) As Integer

        Private Declare Function FT_SetLatencyTimer Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal LatencyTimer As Integer) As Integer

        Private Declare Function FT_SetBaudRate Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal baudRate As Integer) As Integer

        Private Declare Function FT_SetDataCharacteristics Lib "FTD2XX.DLL" (ByVal handle As Integer, ByVal wordLength As Byte, ByVal stopBits As Byte, ByVal parity As Byte) As Integer

        Private Declare Function FT_W32_CreateFile Lib "FTD2XX.DLL" (ByVal lpszName As String, ByVal dwAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As Integer, ByVal dwCreate As Integer, ByVal dwAttrsAndFlags As Integer, ByVal hTemplate As Integer) As Integer

        Private Declare Function FT_W32_CloseHandle Lib "FTD2XX.DLL" (ByVal handle As Integer) As Integer

        Private Declare Function FT_W32_GetCommState Lib "FTD2XX.DLL" (ByVal handle As Integer, ByRef lpftDcb As FTDCB) As Integer

        ''' <summary>
        ''' Last rate the driver accepted; stays 0 until a set succeeds on an open device.
        ''' </summary>
        Private m_baudrate As Integer
        Public Overrides Property Baudrate() As Integer
            Get
                Return m_baudrate
            End Get
            Set(ByVal value As Integer)
                Try
                    ' A value not found in BaseCommunication.possibleBaudRates() (IndexOf gives
                    ' -1) is logged and dropped without a driver call. A valid value on a closed
                    ' device is also dropped, so the getter keeps the old rate; it only takes
                    ' effect once open has set IsOpen.
                    If BaseCommunication.possibleBaudRates().IndexOf(value) <> -1 Then
                        If IsOpen Then
                            Dim state As Integer = FT_SetBaudRate(m_handle, value)
                            LastError = New FtdiError(state)
                            If LastError.ID = FtdiState.FT_OK Then
                                log.InfoFormat(">> changed to Baudrate: {0}", value)
                                ' Stored only after FT_OK, so a rate the driver rejects leaves the
                                ' getter returning the previous value.
                                m_baudrate = value
                            Else
                                log.ErrorFormat("error while set ftdi usb baud rate {0}", LastError.Description)
                            End If
                        End If
                    Else
                        log.ErrorFormat("wrong baud rate value: " & value.ToString)
                    End If
                Catch ex As DllNotFoundException
                    log.ErrorFormat("dll not found {0}", ex.ToString())
                Catch ex As EntryPointNotFoundException
                    log.ErrorFormat("entry point not found {0}", ex.ToString())
                End Try
            End Set
        End Property

        Public Overrides Function close() As Boolean
            Dim success As Boolean = False
            Try
                ' Closing a port that is not open makes no driver call and returns False. A failed
                ' FT_Close leaves IsOpen True.
                If IsOpen Then
                    Dim state As Integer = FT_Close(m_handle)
                    LastError = New FtdiError(state)
                    If LastError.ID = FtdiState.FT_OK Then
                        success = True
                        IsOpen = False
                    Else
                        log.ErrorFormat("error while close ftdi usb device {0}", LastError.Description)
                    End If
                End If
            Catch ex As DllNotFoundException
                log.ErrorFormat("dll not found {0}", ex.ToString())
            Catch ex As EntryPointNotFoundException
                log.ErrorFormat("entry point not found {0}", ex.ToString())
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Device info of the port opened last. open compares its Serial with the requested serial
        ''' to decide whether to reopen.
        ''' </summary>
        Private m_device As CommDevice
        Public Overrides Property Port() As CommDevice
            Get
                Return m_device
            End Get
            Set(ByVal value As CommDevice)
                m_device = value
            End Set
        End Property

        ''' <summary>
        ''' open and close maintain this flag, and the baud, parity, stop bit, data bit, purge, read
        ''' and write paths all gate on it. Setting it by hand does not open or close the handle.
        ''' </summary>
        Public Overrides Property IsOpen() As Boolean
            Get
                Return m_open
            End Get
            Set(ByVal value As Boolean)
                m_open = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until the first driver call. After a False return, check it to tell a driver
        ''' error from, for example, an empty queue in readAll.
        ''' </summary>
        Private m_error As DeviceError
        Public Overrides Property LastError() As DeviceError
            Get
                Return m_error
            End Get
            Set(ByVal value As DeviceError)
                m_error = value
            End Set
        End Property

        ''' <summary>
        ''' Returns an ArrayList, never Nothing. It is empty when the count call fails or the
        ''' library cannot be loaded.
        ''' </summary>
        Public Overrides Function listDevices() As System.Collections.IList
            Dim deviceList As New ArrayList()

            Try
                Dim iIndex As Integer = 0
                Dim iFlags As Integer
                Dim iType As Integer
                Dim iID As Integer
                Dim iLocId As Integer
                ' One pair of buffers serves every index. ToString takes a string snapshot for
                ' each CommDeviceInfo before the next call reuses them.
                Dim sSerialNumber As New System.Text.StringBuilder(16)
                Dim sDescription As New System.Text.StringBuilder(64)
                Dim iHandle As Integer
                Dim state As Integer

                Dim listCount As Integer

                ' Builds the driver's device table and returns its size. The indices 0 to
                ' listCount - 1 used below refer to that table.
                state = FT_CreateDeviceInfoList(listCount)
                LastError = New FtdiError(state)

                If LastError.ID = FtdiState.FT_OK Then
                    Do While (iIndex < listCount)
                        ' list devices connected
                        state = FT_GetDeviceInfoDetail(iIndex, iFlags, iType, iID, iLocId, sSerialNumber, sDescription, iHandle)
                        LastError = New FtdiError(state)
                        ' A failing entry is logged and skipped, and the driver index is still the
                        ' one stored in CommDeviceInfo. Example: listCount 3 with index 1 failing
                        ' gives a two-item list holding indices 0 and 2, so list position and
                        ' driver index can differ.
                        If LastError.ID = FtdiState.FT_OK Then
                            Dim deviceInfo As New CommDeviceInfo(iID, sSerialNumber.ToString(), sDescription.ToString(), CommFactory.CommType.USB_FTDI, iIndex)
                            deviceList.Add(deviceInfo)
                        Else
                            log.ErrorFormat("error while get ftdi usb device info details {0}", LastError.Description)
                        End If

                        iIndex = iIndex + 1
                    Loop
                Else
                    log.ErrorFormat("error while get ftdi usb device list {0}", LastError.Description)
                End If
            Catch ex As DllNotFoundException
                log.ErrorFormat("dll not found {0}", ex.ToString())
            Catch ex As EntryPointNotFoundException
                log.ErrorFormat("entry point not found {0}", ex.ToString())
            End Try
            Return deviceList
        End Function

        ''' <summary>
        ''' port is a serial number, or an empty string to open by index, and must not be Nothing
        ''' because port.Length and port.Equals are called on it. Returns True once a handle is
        ''' obtained, even if later configuration steps fail; those failures show only in the log
        ''' and LastError.
        ''' </summary>
        Public Overrides Function open(ByVal port As String, ByVal aBaudRate As Integer, ByVal aDataBits As CommBits, ByVal aParity As System.IO.Ports.Parity, ByVal aStopBits As System.IO.Ports.StopBits, ByVal aLantency As Integer, Optional ByVal portIndex As Integer = 0) As Boolean
            Dim success As Boolean = False

            Try
                Dim openPort As Boolean = False

                ' Reopen when nothing was opened yet, when the requested serial differs from the
                ' current one, or when the current port is closed. Example: Port.Serial X with
                ' IsOpen True and port X means no reopen; port Y, or IsOpen False, means reopen.
                If Me.Port Is Nothing Then
                    openPort = True
                Else
                    ' check if the port is already open
                    openPort = Not port.Equals(Me.Port.Serial) Or Not IsOpen
                End If

                If openPort Then
                    ' A different device replaces the open one, so the current handle is closed
                    ' before m_handle is overwritten.
                    If IsOpen Then Me.close()
                    Dim _state As Integer
                    ' A non-empty port opens by serial number (FT_OPEN_BY_SERIAL_NUMBER); an empty
                    ' one opens driver index portIndex, which defaults to 0.
                    If port.Length > 0 Then
                        _state = FT_OpenEx(port, FT_OPEN_BY_SERIAL_NUMBER, m_handle)
                    Else
                        _state = FT_Open(portIndex, m_handle)
                    End If
                    LastError = New FtdiError(_state)
                    If LastError.ID = FtdiState.FT_OK Then
                        success = True
                        ' Set before the configuration setters below, because the baud, parity,
                        ' stop bit and data bit setters only call the driver while IsOpen is True.
                        IsOpen = True

                        Dim iFlags As Integer
                        Dim iType As Integer = 0
                        Dim iID As Integer
                        Dim iLocId As Integer
                        Dim sSerialNumber As New System.Text.StringBuilder(16)
                        Dim sDescription As New System.Text.StringBuilder(64)
                        Dim dummy As String = String.Empty

                        ' iFlags receives the device type and iType is left unused. If this call
                        ' fails, Port keeps its previous value (possibly Nothing) and the buffers
                        ' are not purged, but configuration still proceeds.
                        _state = FT_GetDeviceInfo(m_handle, iFlags, iID, sSerialNumber, sDescription, dummy)
                        LastError = New FtdiError(_state)
                        If LastError.ID = FtdiState.FT_OK Then
                            ' add open port to device infos
                            Dim deviceInfo As New CommDeviceInfo(iID, sSerialNumber.ToString(), sDescription.ToString(), CommFactory.CommType.USB_FTDI, portIndex)
                            ' portIndex is stored even when the device was opened by serial
                            ' number, where it is whatever the caller passed or 0.
                            Me.Port = deviceInfo

                            log.InfoFormat(">> open port {0} successful", port)

                            ' purge buffer
                            purge(PurgeType.All)
                        Else
                            log.ErrorFormat("error while get ftdi usb device info details {0}", LastError.Description)
                        End If
                        ' set base communication
                        Baudrate = aBaudRate
                        ' Order matters for the shared FT_SetDataCharacteristics call, since each
                        ' of these three setters re-sends all three values and takes the other two
                        ' from stored fields. Parity first sends the old data bits and stop bits,
                        ' and Stopbits then sends the new parity. DataBits comes last and sends
                        ' all three new values, provided the earlier calls succeeded.
                        Parity = aParity
                        Stopbits = aStopBits
                        DataBits = aDataBits

                        ' Timeout and LatencyTimer each replace LastError, so after a successful
                        ' open LastError reflects the latency-timer call.
                        Timeout = BaseCommunication.DEFAULT_TIMEOUT

                        'FTDI latency timer
                        Me.LatencyTimer = aLantency
                    Else
                        log.ErrorFormat("error while open usb device {0}", LastError.Description)
                    End If
                Else
                    ' Already open on the requested serial, so no driver call is made and the
                    ' baud, parity, stop bit, data bit and latency arguments are ignored.
                    ' LastError is reset to FT_OK so callers see success.
                    log.InfoFormat("port {0} already open, don't have to open it", Me.Port.Serial)
                    LastError = New FtdiError(FtdiState.FT_OK)
                    success = True
                End If
            Catch ex As DllNotFoundException
                log.ErrorFormat("dll not found {0}", ex.ToString())
            Catch ex As EntryPointNotFoundException
                log.ErrorFormat("entry point not found {0}", ex.ToString())
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Changes only when the driver accepts a new value on an open device; stays None
        ''' otherwise.
        ''' </summary>
        Private m_parity As System.IO.Ports.Parity = System.IO.Ports.Parity.None
        Public Overrides Property Parity() As System.IO.Ports.Parity
            Get
                Return m_parity
            End Get
            Set(ByVal value As System.IO.Ports.Parity)
                Try
                    ' On a closed device the value is dropped, not stored. Parity values None to
                    ' Space are 0 to 4, the same order listed for FTDCB.Parity, so the conversion
                    ' passes them straight through.
                    If IsOpen Then
                        ' m_dataBits, Stopbits, Parity
                        Dim iState As Integer = FT_SetDataCharacteristics(m_handle, CByte(DataBits), ToFtdiStopBits(Stopbits), Convert.ToByte(CInt(value)))
                        LastError = New FtdiError(iState)
                        If LastError.ID = FtdiState.FT_OK Then
                            m_parity = value
                        Else
                            log.ErrorFormat("error while set ftdi usb parity {0}", LastError.Description)
                        End If
                    End If
                Catch ex As DllNotFoundException
                    log.ErrorFormat("dll not found {0}", ex.ToString())
                Catch ex As EntryPointNotFoundException
                    log.ErrorFormat("entry point not found {0}", ex.ToString())
                End Try
            End Set
        End Property

        Public Overloads Overrides Function purge(ByVal type As PurgeType) As Boolean
            ' The base purge runs first. When the device is open its result is replaced by the
            ' driver status; when closed it is returned as is.
            Dim success As Boolean = MyBase.purge(type)
            Try
                If IsOpen Then
                    Dim mask As Integer
                    ' Mask bits are TX = 2, RX = 1, and All = 2 Or 1 = 3. A type matching none of
                    ' the cases leaves mask at 0.
                    Select Case type
                        Case devicecom.PurgeType.TX
                            mask = FT_PURGE_TX
                        Case devicecom.PurgeType.RX
                            mask = FT_PURGE_RX
                        Case devicecom.PurgeType.All
                            mask = FT_PURGE_TX Or FT_PURGE_RX
                    End Select
                    Dim _state As Integer = FT_Purge(m_handle, mask)

                    LastError = New FtdiError(_state)
                    If LastError.ID = FtdiState.FT_OK Then
                        success = True
                    Else
                        success = False
                        log.ErrorFormat("error while purge {0}", LastError.Description)
                        ' An IO error closes the device. If FT_Close succeeds, IsOpen becomes
                        ' False and later read, write and purge calls do nothing until open runs
                        ' again. LastError then holds the close status, not the IO error.
                        If LastError.ID = FtdiState.FT_IO_ERROR Then
                            'error purge
                            log.ErrorFormat("Close USB-Port because of a IO-Exception.")
                            Me.close()
                        End If
                    End If
                End If
            Catch ex As DllNotFoundException
                success = False
                log.ErrorFormat("dll not found {0}", ex.ToString())
            Catch ex As EntryPointNotFoundException
                success = False
                log.ErrorFormat("entry point not found {0}", ex.ToString())
            End Try
            Return success
        End Function

        Protected Overrides Sub OnDataRead()
            MyBase.OnDataRead()
        End Sub

        Public Overrides Function readAll() As Boolean
            Dim success As Boolean = False
            Try
                If IsOpen Then
                    Dim iBytesInQueue As Integer
                    Dim iTxBytes As Integer
                    Dim iEventDWord As Integer

                    ' Only the receive queue count is used; transmit count and event status are
                    ' discarded. An empty queue returns False with LastError at FT_OK, so False
                    ' alone does not mean a driver error.
                    Dim _state As Integer = FT_GetStatus(m_handle, iBytesInQueue, iTxBytes, iEventDWord)
                    LastError = New FtdiError(_state)
                    If LastError.ID = FtdiState.FT_OK Then
                        If iBytesInQueue > 0 Then
                            ' Reads exactly what was queued at the status call, e.g. 12 queued
                            ' bytes means read(12). Bytes arriving afterwards stay in the driver
                            ' queue.
                            success = read(iBytesInQueue)
                        Else
                        End If
                    Else
                        log.ErrorFormat("error while reading from ftdi usb device {0}", LastError.Description)
                    End If
                End If
            Catch ex As DllNotFoundException
                log.ErrorFormat("dll not found {0}", ex.ToString())
            Catch ex As EntryPointNotFoundException
                log.ErrorFormat("entry point not found {0}", ex.ToString())
            End Try
            Return success
        End Function

        Public Overrides Function read(ByVal size As Integer) As Boolean
            Dim success As Boolean = False
            Try
                If IsOpen Then
                    ' size must be at least 1. With 0, size - 1 = -1 gives an empty array and
                    ' bytes(0) below throws IndexOutOfRangeException, which is not among the
                    ' caught exceptions.
                    Dim bytes(size - 1) As Byte

                    Dim iBytesRead As Integer
                    Dim _state As Integer = FT_Read_Bytes(m_handle, bytes(0), size, iBytesRead)
                    LastError = New FtdiError(_state)
                    If LastError.ID = FtdiState.FT_OK Then
                        ' Only a complete read counts. Example: size 10 with 7 bytes returned
                        ' before the read timeout gives False, and the 7 bytes are dropped rather
                        ' than placed in ReceivedBuffer. ReceivedBuffer and TimeOfLastAcknowledge
                        ' change only on full reads.
                        If size = iBytesRead Then
                            success = True
                            TimeOfLastAcknowledge = System.DateTime.Now
                            ReceivedBuffer = bytes
                        Else
                            If iBytesRead = 0 Then
                                log.Info("no Data received")
                            Else
                                log.ErrorFormat("error while reading, no/not all data received")
                            End If
                        End If
                    Else
                        log.ErrorFormat("error while reading from ftdi usb device {0}", LastError.Description)
                    End If
                End If
            Catch ex As DllNotFoundException
                log.ErrorFormat("dll not found {0}", ex.ToString())
            Catch ex As EntryPointNotFoundException
                log.ErrorFormat("entry point not found {0}", ex.ToString())
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Produces the driver's stop-bit byte, where 0, 1, 2 mean 1, 1.5 and 2 stop bits as listed
        ''' for FTDCB.StopBits. One, None and any other value all give 0.
        ''' </summary>
        Private Shared Function ToFtdiStopBits(ByVal value As System.IO.Ports.StopBits) As Byte
            Select Case value
                Case System.IO.Ports.StopBits.OnePointFive
                    Return 1
                Case System.IO.Ports.StopBits.Two
                    Return 2
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>
        ''' Until stop bits are applied on an open device this stays None. The Parity and DataBits
        ''' setters then send 0 as the stop-bit byte.
        ''' </summary>
        Private m_stopbits As System.IO.Ports.StopBits = System.IO.Ports.StopBits.None
        Public Overrides Property Stopbits() As System.IO.Ports.StopBits
            Get
                Return m_stopbits
            End Get
            Set(ByVal value As System.IO.Ports.StopBits)
                Try
                    ' Same pattern as Parity: a closed device drops the value, and the stored
                    ' DataBits and Parity go along in the same call.
                    If IsOpen Then
                        ' m_dataBits, Stopbits, Parity
                        Dim iState As Integer = FT_SetDataCharacteristics(m_handle, CByte(DataBits), ToFtdiStopBits(value), Convert.ToByte(CInt(Parity)))
                        LastError = New FtdiError(iState)
                        If LastError.ID = FtdiState.FT_OK Then
                            m_stopbits = value
                        Else
                            log.ErrorFormat("error while set ftdi usb stop bits {0}", LastError.Description)
                        End If
                    End If
                Catch ex As DllNotFoundException
                    log.ErrorFormat("dll not found, {0}", ex.ToString())
                Catch ex As EntryPointNotFoundException
                    log.ErrorFormat("entry point not found {0}", ex.ToString())
                End Try
            End Set
        End Property

        Private m_dataBits As CommBits = CommBits.BITS_8
        Public Overrides Property DataBits() As CommBits
            Get
                Return m_dataBits
            End Get
            Set(ByVal value As CommBits)
                Try
                    ' Values not declared in CommBits are rejected before any driver call. CByte
                    ' passes the enum's numeric value as the word length.
                    If [Enum].IsDefined(GetType(CommBits), value) Then
                        If IsOpen Then
                            ' m_dataBits, Stopbits, Parity
                            Dim iState As Integer = FT_SetDataCharacteristics(m_handle, CByte(value), ToFtdiStopBits(Stopbits), Convert.ToByte(CInt(Parity)))
                            LastError = New FtdiError(iState)
                            If LastError.ID = FtdiState.FT_OK Then
                                m_dataBits = value
                            Else
                                log.ErrorFormat("error while set ftdi usb data bits {0}", LastError.Description)
                            End If
                        End If
                    Else
                        log.ErrorFormat("wrong data bits value: {0}", value.ToString())
                    End If
                Catch ex As DllNotFoundException
                    log.ErrorFormat("dll not found, {0}", ex.ToString())
                Catch ex As EntryPointNotFoundException
                    log.ErrorFormat("entry point not found {0}", ex.ToString())
                End Try
            End Set
        End Property

        Private m_timeout As Integer
        Public Overrides Property Timeout() As Integer
            Get
                Return m_timeout
            End Get
            Set(ByVal value As Integer)
                Try
                    ' value becomes the read timeout and the write timeout is fixed at 100, both
                    ' in milliseconds as the driver takes them. No IsOpen check is made; the
                    ' driver status alone decides whether m_timeout changes.
                    Dim iState As Integer = FT_SetTimeouts(m_handle, value, 100)
                    LastError = New FtdiError(iState)
                    If LastError.ID = FtdiState.FT_OK Then
                        m_timeout = value
                    Else
                        log.ErrorFormat("error while set ftdi usb timeout {0}", LastError.Description)
                    End If
                Catch ex As DllNotFoundException
                    log.ErrorFormat("dll not found, {0}", ex.ToString())
                Catch ex As EntryPointNotFoundException
                    log.ErrorFormat("entry point not found {0}", ex.ToString())
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Write-only: the value is not stored, only passed to the driver and logged. open applies
        ''' it as its last configuration step.
        ''' </summary>
        Public WriteOnly Property LatencyTimer() As Integer
            Set(ByVal value As Integer)
                Try
                    Dim iState As Integer = FT_SetLatencyTimer(m_handle, value)
                    LastError = New FtdiError(iState)
                    If LastError.ID = FtdiState.FT_OK Then
                        log.InfoFormat("FTDI LatencyTimer set to " & value.ToString & "ms")
                    Else
                        log.ErrorFormat("error while set LatencyTimer {0}", LastError.Description)
                    End If
                Catch ex As DllNotFoundException
                    log.ErrorFormat("dll not found, {0}", ex.ToString())
                Catch ex As EntryPointNotFoundException
                    log.ErrorFormat("entry point not found {0}", ex.ToString())
                End Try
            End Set
        End Property

        Public Overrides Function write(ByVal data() As Byte) As Boolean
            Dim success As Boolean = False
            Try
                If IsOpen Then
                    ' Both driver buffers are cleared before every write, so received bytes not
                    ' yet read are discarded. If the purge fails, which on an IO error also closes
                    ' the port, nothing is written and False is returned.
                    If purge(type:=devicecom.PurgeType.All) Then

                        Dim writtenData As Integer
                        ' data must hold at least one byte because its first element is passed by
                        ' reference. Success depends on the returned status only.
                        Dim _state As Integer = FT_Write_Bytes(m_handle, data(0), data.GetLength(0), writtenData)
                        LastError = New FtdiError(_state)
                        If LastError.ID = FtdiState.FT_OK Then
                            success = True
                        Else
                            log.ErrorFormat("error while writing to ftdi usb device {0}", LastError.Description)
                        End If
                    End If
                End If

            Catch ex As DllNotFoundException
                log.ErrorFormat("dll not found, {0}", ex.ToString())
            Catch ex As EntryPointNotFoundException
                log.ErrorFormat("entry point not found {0}", ex.ToString())
            End Try
            Return success
        End Function

    End Class

End Namespace
