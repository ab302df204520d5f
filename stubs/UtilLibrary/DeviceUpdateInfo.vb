' Stand-in for the DeviceUpdateInfo class of the outside utility library (not in this tree, served
' by no package registry): the meta information of a firmware update file, as FileTools reads it.
' Only the members the program calls. Root namespace, so the callers find it without naming the
' library.

''' <summary>
''' Which devices a firmware update file is for. Versions are milli versions (2.855 is 2855).
''' </summary>
Public Class DeviceUpdateInfo

    Private m_firmware As Integer
    Private m_allowedVersionFrom As Integer
    Private m_allowedVersionUntil As Integer
    Private m_allowedDevices As New List(Of String)

    ''' <summary>
    ''' version of the firmware in the file, 0 when the file does not say
    ''' </summary>
    Public Property Firmware() As Integer
        Get
            Return m_firmware
        End Get
        Set(ByVal value As Integer)
            m_firmware = value
        End Set
    End Property

    ''' <summary>
    ''' lowest device software version the file may be flashed over
    ''' </summary>
    Public Property AllowedVersionFrom() As Integer
        Get
            Return m_allowedVersionFrom
        End Get
        Set(ByVal value As Integer)
            m_allowedVersionFrom = value
        End Set
    End Property

    ''' <summary>
    ''' highest device software version the file may be flashed over
    ''' </summary>
    Public Property AllowedVersionUntil() As Integer
        Get
            Return m_allowedVersionUntil
        End Get
        Set(ByVal value As Integer)
            m_allowedVersionUntil = value
        End Set
    End Property

    ''' <summary>
    ''' device ids (as the devices identify themselves) the file is for
    ''' </summary>
    Public ReadOnly Property AllowedDevices() As List(Of String)
        Get
            Return m_allowedDevices
        End Get
    End Property

End Class
