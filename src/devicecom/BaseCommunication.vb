' Abstract base for device links: derived classes supply opening, reading, writing and port
' settings, while this class keeps the data buffers, the last acknowledge time and a DataRead
' event. Setting Data stores the bytes and raises DataRead in one step. Equality, hashing and
' ToString all key on the serial of the assigned Port, so links on the same device serial compare
' equal.
Namespace devicecom
Public MustInherit Class BaseCommunication
    Implements ICommunication

    Protected m_error As DeviceError
    Private m_data As Byte()
    Private m_receivedBuffer As Byte()

    ''' <summary>
    ''' Raised from OnDataRead each time the Data setter runs, after the new array is stored, so
    ''' handlers reading Data see the new bytes.
    ''' </summary>
    Public Event DataRead As DataReadDelegate

    Public Const BAUD_300 As Integer = 300
    Public Const BAUD_600 As Integer = 600
    Public Const BAUD_1200 As Integer = 1200
    Public Const BAUD_2400 As Integer = 2400
    Public Const BAUD_4800 As Integer = 4800
    Public Const BAUD_9600 As Integer = 9600
    Public Const BAUD_14400 As Integer = 14400
    Public Const BAUD_19200 As Integer = 19200
    Public Const BAUD_38400 As Integer = 38400
    Public Const BAUD_57600 As Integer = 57600
    Public Const BAUD_115200 As Integer = 115200
    Public Const BAUD_230400 As Integer = 230400
    Public Const BAUD_460800 As Integer = 460800
    Public Const BAUD_921600 As Integer = 921600

    ''' <summary>
    ''' Protected so derived classes can use them when opening a handle; this hex literal exceeds
    ''' Integer's positive range, so it is stored as a negative Integer.
    ''' </summary>
    Protected Const GENERIC_READ As Integer = &H80000000
    Protected Const GENERIC_WRITE As Integer = &H40000000
    Protected Const OPEN_EXISTING As Integer = 3
    Protected Const FILE_ATTRIBUTE_NORMAL As Integer = 128
    Protected Const INVALID_HANDLE_VALUE As Integer = -1

    Private m_timeOfLastCall As DateTime

    Public MustOverride Property Baudrate() As Integer Implements ICommunication.Baudrate
    Public MustOverride Function close() As Boolean Implements ICommunication.close
    Public MustOverride Property DataBits() As CommBits Implements ICommunication.DataBits
    Public MustOverride Property Port() As CommDevice Implements ICommunication.Port
    Public MustOverride Property IsOpen() As Boolean Implements ICommunication.IsOpen
    Public MustOverride Property LastError() As DeviceError Implements ICommunication.LastError
    Public MustOverride Function listDevices() As IList Implements ICommunication.listDevices
    Public MustOverride Function open(ByVal port As String, ByVal aBaudRate As Integer, ByVal aDataBits As CommBits, ByVal aParity As System.IO.Ports.Parity, ByVal aStopBits As System.IO.Ports.StopBits, ByVal aLatency As Integer, Optional ByVal portIndex As Integer = 0) As Boolean Implements ICommunication.open
    Public MustOverride Property Parity() As System.IO.Ports.Parity Implements ICommunication.Parity
    Public MustOverride Function read(ByVal size As Integer) As Boolean Implements ICommunication.read
    Public MustOverride Function readAll() As Boolean Implements ICommunication.readAll
    Public MustOverride Property Stopbits() As System.IO.Ports.StopBits Implements ICommunication.Stopbits
    Public MustOverride Property Timeout() As Integer Implements ICommunication.Timeout
    Public MustOverride Function write(ByVal data As Byte()) As Boolean Implements ICommunication.write

    ''' <summary>
    ''' Shared and writable, so changing it affects every instance that reads it afterwards.
    ''' </summary>
    Public Shared DEFAULT_TIMEOUT As Integer = 500

    Protected Shared Function possibleBaudRates() As IList
        ' The fourteen BAUD_ constants in ascending order, returned as an Integer array typed as
        ' IList.
        Return New Integer() {BAUD_300, BAUD_600, BAUD_1200, BAUD_2400, BAUD_4800, BAUD_9600, BAUD_14400, BAUD_19200, BAUD_38400, BAUD_57600, BAUD_115200, BAUD_230400, BAUD_460800, BAUD_921600}
    End Function

    Public Overridable Function purge(ByVal type As PurgeType) As Boolean Implements ICommunication.purge
        ' PurgeType values 1 and 2 replace the received buffer with a fresh one-element zero byte
        ' array; any other value leaves it as is, and the result is True in every case.
        Select Case CInt(type)
            Case 1, 2
                ReceivedBuffer = New Byte(0) {}
        End Select
        Return True
    End Function

    Public Overridable Property Data() As Byte() Implements ICommunication.Data
        Get
            Return m_data
        End Get
        Set(ByVal value As Byte())
            ' Store before raising DataRead: handlers read the new bytes through Data and would
            ' see the old array if the order were swapped.
            m_data = value
            OnDataRead()
        End Set
    End Property

    Public Overridable Property ReceivedBuffer() As Byte() Implements ICommunication.ReceivedBuffer
        Get
            Return m_receivedBuffer
        End Get
        Set(ByVal value As Byte())
            m_receivedBuffer = value
        End Set
    End Property

    Public Property TimeOfLastAcknowledge() As DateTime Implements ICommunication.TimeOfLastAcknowledge
        Get
            Return m_timeOfLastCall
        End Get
        Set(ByVal value As DateTime)
            m_timeOfLastCall = value
        End Set
    End Property

    Protected Overridable Sub OnDataRead()
        RaiseEvent DataRead()
    End Sub

    Public Overrides Function GetHashCode() As Integer
        ' Consistent with Equals, which also rests on Port.Serial through CommDeviceInfo.Equals.
        Return Port.Serial.GetHashCode()
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim result As Boolean = False
        If TypeOf obj Is ICommunication Then
            Dim other As ICommunication = DirectCast(obj, ICommunication)
            ' With no Port assigned, the result stays False, even when obj is this same instance.
            If Port IsNot Nothing Then
                ' Only serials are compared, so links of different derived types on one device
                ' serial are equal.
                result = DirectCast(Port, CommDeviceInfo).Equals(other.Port)
            End If
        End If
        Return result
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder()
        sb.Append(Me.GetType().ToString())
        ' Without a Port the text is just the runtime type name; otherwise ", Port: " and the
        ' serial follow it.
        If Port IsNot Nothing Then
            sb.Append(", Port: ")
            sb.Append(Port.Serial)
        End If
        Return sb.ToString()
    End Function

End Class
End Namespace
