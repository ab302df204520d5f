' Defines three therapy event types that add a payload to TherapyEventEntry: an oxygen reading
' packed into one integer, an oxygen device state, and a plain integer value. Each overrides Clone
' with MemberwiseClone and overrides ToString to show its payload.
Imports de.quateno.Util

Namespace devicelog
Public Class OxygenDataEntry
    Inherits TherapyEventEntry

    ''' <summary>
    ''' Holds the value and the quality together. The two properties split it with
    ''' ByteTools.getBytes into two bytes and take the value from element 0 and the quality from
    ''' element 1.
    ''' </summary>
    Private m_data As Integer

    Public Sub New(ByVal start As Date, ByVal kind As EventType, ByVal data As Integer)
        MyBase.New(start, kind)

        m_data = data
    End Sub

    Public ReadOnly Property Value() As Byte
        Get
            Dim ret() As Byte = ByteTools.getBytes(m_data, 2)
            Return ret(0)
        End Get
    End Property

    Public ReadOnly Property Quality() As Byte
        Get
            Dim ret() As Byte = ByteTools.getBytes(m_data, 2)
            Return ret(1)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        sb.AppendFormat(MyBase.ToString)
        sb.AppendFormat(", data: {0}, quality: {1}", Value.ToString, Quality.ToString)
        Return sb.ToString
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone gives a shallow copy of the runtime type, including the base class's
        ' start, end and split fields.
        Return MyBase.MemberwiseClone
    End Function

End Class
Public Class OxygenStateEntry
    Inherits TherapyEventEntry

    Private m_oxygenDeviceStateType As OxygenState

    Public Sub New(ByVal start As Date, ByVal kind As EventType, ByVal oxygenDeviceStateType As OxygenState)
        MyBase.New(start, kind)

        m_oxygenDeviceStateType = oxygenDeviceStateType
    End Sub

    Public ReadOnly Property KindOfDeviceState() As OxygenState
        Get
            Return m_oxygenDeviceStateType
        End Get
    End Property

    Public Overrides Function Clone() As Object
        Return MyBase.MemberwiseClone
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        ' Unlike the other entries, this text is only the state name, without the kind or times
        ' from the base class.
        sb.AppendFormat(KindOfDeviceState.ToString)
        Return sb.ToString
    End Function

End Class
Public Class TherapyDataEntry
    Inherits TherapyEventEntry

    Private m_data As Integer

    Public Sub New(ByVal start As Date, ByVal kind As EventType, ByVal data As Integer)
        MyBase.New(start, kind)
        m_data = data
    End Sub

    Public Property Data() As Integer
        Get
            Return m_data
        End Get
        Set(ByVal value As Integer)
            m_data = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        sb.AppendFormat(MyBase.ToString)
        sb.AppendFormat(", data: {0}", Data.ToString)
        Return sb.ToString
    End Function

    Public Overrides Function Clone() As Object
        Return MyBase.MemberwiseClone
    End Function
End Class
End Namespace
