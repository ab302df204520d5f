' Base class for therapy events that span a start and an end time, with a flag and a stored range
' for events cut into pieces. Equality and hashing use only the start time. Collections therefore
' treat two entries with the same start as the same event, whatever their kind or end.
Option Strict On

Imports log4net
Imports System.Text

Namespace devicelog
Public Class TherapyEventEntry
    Implements ITherapyEvent
    Implements ICloneable

    Private m_start As Date
    Private m_end As Date
    Private m_kind As EventType
    Private m_splitted As Boolean
    Private m_unsplittedTimeRange As TimeSpan


    Public Sub New(ByVal start As Date, ByVal kind As EventType)
        m_kind = kind
        ' EndTime stays at the default Date until it is set.
        StartTime = start
    End Sub

    Public Property EndTime() As Date Implements ITherapyEvent.EndTime
        Get
            Return m_end
        End Get
        Set(ByVal value As Date)
            m_end = value
        End Set
    End Property

    Public Property Kind() As EventType Implements ITherapyEvent.Kind
        Get
            Return m_kind
        End Get
        Set(ByVal value As EventType)
            m_kind = value
        End Set
    End Property

    Public Property StartTime() As Date Implements ITherapyEvent.StartTime
        Get
            Return m_start
        End Get
        Set(ByVal value As Date)
            m_start = value
        End Set
    End Property

    ''' <summary>
    ''' Events can be splitted into more than one if they are over lapping with regions
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Splitted() As Boolean
        Get
            Return m_splitted
        End Get
        Set(ByVal value As Boolean)
            m_splitted = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the time range before it is splitted
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UnSplittedTimeRange() As TimeSpan
        Get
            ' When the event is not split, the range is computed live as EndTime minus StartTime,
            ' so 22:00 to 22:30 gives 30 minutes, and the result is negative before EndTime is
            ' set. A value stored through the setter only takes effect once Splitted is True.
            If Not Splitted Then
                Return EndTime.Subtract(StartTime)
            Else
                Return m_unsplittedTimeRange
            End If
        End Get
        Set(ByVal value As TimeSpan)
            m_unsplittedTimeRange = value
        End Set
    End Property

    Public Overrides Function GetHashCode() As Integer
        Return StartTime.GetHashCode

    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        If obj Is Nothing Then Return False
        ' An argument of any other type makes CType throw InvalidCastException rather than return
        ' False, while Nothing returns False.
        Dim sref As TherapyEventEntry = CType(obj, TherapyEventEntry)
        Return StartTime = sref.StartTime
    End Function

    Public Overrides Function toString() As String
        Dim sb As New Text.StringBuilder
        sb.AppendFormat(">> therapy data, kind: {0}, start: {1}, end: {2}",
                        Kind.ToString, StartTime.ToString, EndTime.ToString)
        Return sb.ToString
    End Function

    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the fields directly, and the subclasses override Clone the same
        ' way.
        Return MyBase.MemberwiseClone
    End Function

End Class
End Namespace
