' Provides a fixed set of shared device group instances, one per group id. Each read of Name
' builds a display name, either from a localized resource or by joining accepted device names with
' slashes.
Imports ObdeRa.common
Imports FormatLibrary.DeckblattInfoCollection

Namespace devicedef

Public Class DeviceGroup
  Private m_groupId As DeviceGroupId
  Private m_name As String

#Region "Phantom object constructor"
  ''' <summary>
  ''' Outside this class and its subclasses, these shared instances are the only ones, because the
  ''' constructor is protected.
  ''' </summary>
  Public Shared CPAP As New DeviceGroup(DeviceGroupId.CPAP)
  Public Shared AIB As New DeviceGroup(DeviceGroupId.AIB)
  Public Shared PDB As New DeviceGroup(DeviceGroupId.PDB)
  Public Shared SD_Device As New DeviceGroup(DeviceGroupId.SD_Device)
  Public Shared SD_INIT As New DeviceGroup(DeviceGroupId.SD_INIT)
  Public Shared REMOTE As New DeviceGroup(DeviceGroupId.REMOTE)
#End Region

  Protected Sub New(ByVal groupId As DeviceGroupId)
    m_groupId = groupId
  End Sub

  Public ReadOnly Property Name() As String
    Get
      ' SD_Device and SD_INIT match no Case, so Name returns Nothing for them.
      Select Case m_groupId
        Case DeviceGroupId.CPAP
          Try
            ' Resource 41 is read in the BootLng language, and any exception yields an empty name.
            Name = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 41)
          Catch ex As Exception
            Name = String.Empty
          End Try
        Case DeviceGroupId.AIB
          Name = AcceptedDevices.TRENDINTERFACE.DeviceName & "/" & AcceptedDevices.TRENDINTERFACE_ALPHA.DeviceName

        Case DeviceGroupId.PDB
          Name = AcceptedDevices.PDB.DeviceName
        Case DeviceGroupId.REMOTE
          Name = AcceptedDevices.TRENDREMOTE.DeviceName & "/" & AcceptedDevices.VECTORREMOTE.DeviceName & "/" & AcceptedDevices.SERVICEREMOTE.DeviceName & "/" & AcceptedDevices.HULREMOTE.DeviceName

      End Select
    End Get
  End Property

  Public ReadOnly Property ID() As DeviceGroupId
    Get
      Return m_groupId
    End Get
  End Property
End Class

End Namespace
