' Extends ComplianceDay with a list of source file paths kept free of duplicates and a selection
' flag, and narrows the inherited therapy collection to the therapies long enough to count. The
' minimum length depends on DeviceLogs.TherapyTimeFilter. The filtered Therapies list feeds both
' Duration and ToString, and getTherapyDaysDateOf maps a timestamp to the noon-based key of its
' day.
Imports ObdeRa.devicedef
Imports log4net
Imports Tools.SystemTools

Namespace devicelog
Public Class TherapyDay
    Inherits ComplianceDay

    ''' <summary>
    ''' log4net.Logger
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New(ByVal startDate As Date)
        MyBase.New(startDate)
    End Sub

    Public Sub addFilePath(ByVal aPath As String)
        ' Duplicates are ignored; IndexOf compares strings exactly, so paths differing only in
        ' letter case are both kept.
        If (m_FilePathList.IndexOf(aPath) = -1) Then
            m_FilePathList.Add(aPath)
        End If
    End Sub

    Public Overridable ReadOnly Property FilePathList() As IList
        Get
            ' Returns the live list, so changes made through it bypass the duplicate check in
            ' addFilePath.
            Return m_FilePathList
        End Get
    End Property

    ''' <summary>
    ''' deleted flag is used in graphical tree, to mark the therapy to be deleted on selected moment
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return m_selected
        End Get
        Set(ByVal value As Boolean)
            m_selected = value
        End Set
    End Property

    Private m_selected As Boolean
    Private m_FilePathList As ArrayList = New ArrayList


    ''' <summary>
    ''' the real therapies for this therapy timestamp must be longer as 5 minutes
    ''' (1 minute with the intern time filter).
    ''' only then it is a real therapy and the athlete have to do something on this
    ''' day
    ''' </summary>
    Public Overrides ReadOnly Property Therapies() As IList
        Get
            Dim result As ArrayList = New ArrayList()
            Try
                ' Each therapy is judged by its UnSplittedTimeRange rather than by its
                ' start-to-end span, against the INTERN or normal minimum from DeviceLogs. An
                ' exception is logged at debug level and returns the therapies gathered so far.
                For Each td As Therapy In m_therapies
                    If (DeviceLogs.TherapyTimeFilter = EnumTherapyTimeFilter.INTERN) Then
                        If (td.UnSplittedTimeRange.TotalSeconds >= DeviceLogs.THERAPY_MIN_SECONDS_DEBUG) Then
                            result.Add(td)
                        End If
                    Else
                        If (td.UnSplittedTimeRange.TotalSeconds >= DeviceLogs.THERAPY_MIN_SECONDS_NORMAL) Then
                            result.Add(td)
                        End If
                    End If
                Next
            Catch ex As Exception
                log.DebugFormat("error while determine therapies to therapyDays, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
            End Try
            Return result
        End Get
    End Property


    Public Overrides ReadOnly Property Duration() As System.TimeSpan
        Get
            Dim result As New TimeSpan(0)
            ' Sums the start-to-end spans of the filtered therapies, not their unsplit spans, so
            ' the total can be shorter than the lengths that passed the filter.
            For Each t As Therapy In Therapies
                result = result.Add(t.EndTime.Subtract(t.StartTime))
            Next
            Return result
        End Get
    End Property


    Public Overrides Function ToString() As String
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        sb.AppendFormat(">therapy days, start: {0}, duration: {1}", Me.Start.ToString, Me.Duration.ToString)
        For Each t As Therapy In Me.Therapies
            sb.AppendFormat(" therapy , start: {0}, end: {1}", t.StartTime.ToString, t.EndTime.ToString)
        Next
        Return sb.ToString
    End Function

    Public Shared Function getTherapyDaysDateOf(ByVal time As Date, ByVal setNoon As Boolean) As Date
        ' Days run from noon to noon. E.g. 02:30 on the 5th maps to 12:00 on the 4th, and 14:00 on
        ' the 5th maps to 12:00 on the 5th. Without setNoon, only the seconds and smaller parts
        ' are dropped.
        If (setNoon) Then
            If (12 <= time.Hour) Then
                Return New Date(time.Year, time.Month, time.Day, 12, 0, 0)
            Else
                Dim dt As Date = New Date(time.Year, time.Month, time.Day, 12, 0, 0)
                Return dt.AddDays(-1)
            End If
        End If
        Return New Date(time.Year, time.Month, time.Day, time.Hour, time.Minute, 0)
    End Function

End Class

End Namespace
