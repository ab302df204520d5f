Imports System.IO.Ports

Namespace devicecom

''' <summary>
''' defines an alles device
''' </summary>
''' <remarks>
''' INDEX in useable Ports is the index in the getportlist!
''' 
''' ID & INDEX should only be set by the commmanager
''' </remarks>
Public Interface CommDevice
  ''' <summary>
  ''' ID from deviceInfoFile (only possible for COMMDEVICETYPE Alles)
  ''' </summary>
  Property ID() As Integer
  ''' <summary>
  ''' Descrption from deviceInfoFile (only possible for COMMDEVICETYPE Alles)
  ''' </summary>
  Property Description() As String
  Property Serial() As String
  ''' <summary>
  ''' CommTypeEnum
  ''' </summary>
  Property Type() As CommFactory.CommType
  ''' <summary>
  ''' Index of usable Port
  ''' </summary>
  Property Index() As Integer
End Interface

''' <summary>
''' error reported by a communication device
''' </summary>
Public Interface DeviceError
  Property ID() As Integer
  Property Description() As String
End Interface

''' <summary>
''' defines the access to a communication port
''' </summary>
Public Interface ICommunication
  Function close() As Boolean
  Function listDevices() As IList
  ''' <summary>
  ''' Success is reported only as a Boolean, and portIndex is 0 when omitted.
  ''' </summary>
  Function open(ByVal port As String, ByVal aBaudRate As Integer, ByVal aDataBits As CommBits, ByVal aParity As Parity, ByVal aStopBits As StopBits, ByVal aLatency As Integer, Optional ByVal portIndex As Integer = 0) As Boolean
  ''' <summary>
  ''' The bytes read are not returned; this interface exposes them only through Data and
  ''' ReceivedBuffer.
  ''' </summary>
  Function read(ByVal size As Integer) As Boolean
  Function readAll() As Boolean
  Function write(ByVal data As Byte()) As Boolean
  Function purge(ByVal type As PurgeType) As Boolean
  Property LastError() As DeviceError
  Property IsOpen() As Boolean
  ''' <summary>
  ''' Port holds a CommDevice, whereas open takes the port as a plain name string.
  ''' </summary>
  Property Port() As CommDevice
  Property Timeout() As Integer
  Property Baudrate() As Integer
  Property Stopbits() As StopBits
  Property Parity() As Parity
  Property DataBits() As CommBits
  Property Data() As Byte()
  Property ReceivedBuffer() As Byte()
  Property TimeOfLastAcknowledge() As DateTime
End Interface

End Namespace
