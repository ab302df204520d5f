' Extends a breath device with a settable per-port communicator and an emptiness test, and can be
' built by copying another device's identity.
Imports ObdeRa.devicecom

Namespace devicedef
	Public Class DeviceIdentity
		Inherits BreathDevice

		Private m_PortSpezificCommunicator As DeviceCommunicator

		Public Sub New(ByVal ID As String, ByVal name As String, ByVal isCIprotocoll As Boolean, ByVal ExternDeviceGroup As DeviceGroup)
			MyBase.New(ID, name, isCIprotocoll, ExternDeviceGroup)
		End Sub

		''' <summary>
		''' Passes identity fields to the base constructor, then copies serial number, software
		''' version, processor type and RCIprotocolVersion; the communicator stays unset.
		''' </summary>
		Public Sub New(ByVal aNewDevice As BreathDevice)
			MyBase.New(aNewDevice.ID, aNewDevice.DeviceName, aNewDevice.IsCIProtocoll, aNewDevice.DeviceGroup)
			Me.SerialNumber = aNewDevice.SerialNumber
			SoftwareVersion = aNewDevice.SoftwareVersion
			Me.ProcessorType = aNewDevice.ProcessorType
			RCIprotocolVersion = aNewDevice.RCIprotocolVersion
		End Sub

		Public ReadOnly Property IsEmpty() As Boolean
			Get
				' Empty means ID equals the empty string; an ID of Nothing throws here instead.
				Return ID.Equals(String.Empty)
			End Get
		End Property

		Public Property PortSpezificCommunicator() As DeviceCommunicator
			Get
				Return m_PortSpezificCommunicator
			End Get
			Set(ByVal value As DeviceCommunicator)
				m_PortSpezificCommunicator = value
			End Set
		End Property

	End Class
End Namespace
