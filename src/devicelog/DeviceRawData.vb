' Holds three raw byte buffers read from a device, for memory logs, real-time logs and oxygen
' logs, each exposed through a property.
Option Strict On

Namespace devicelog

Public Class DeviceRawData
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each buffer starts as a one-element array, not Nothing, because New Byte(0) declares upper
    ''' bound 0. The setters store the caller's array reference, so later changes to that array show
    ''' through the getter.
    ''' </summary>
    Private m_rawDeviceMemoryLogs() As Byte = New Byte(0) {}

    Public Property RawDeviceMemoryData() As Byte()
        Get
            Return m_rawDeviceMemoryLogs
        End Get
        Set(ByVal Value As Byte())
            m_rawDeviceMemoryLogs = Value
        End Set
    End Property

    Private m_rawRealTimeLogs() As Byte = New Byte(0) {}

    Public Property RawRealTimeData() As Byte()
        Get
            Return m_rawRealTimeLogs
        End Get
        Set(ByVal Value As Byte())
            m_rawRealTimeLogs = Value
        End Set
    End Property

    Private m_rawOxygenLogs() As Byte = New Byte(0) {}

    Public Property RawOxygenData() As Byte()
        Get
            Return m_rawOxygenLogs
        End Get
        Set(ByVal Value As Byte())
            m_rawOxygenLogs = Value
        End Set
    End Property

End Class

End Namespace
