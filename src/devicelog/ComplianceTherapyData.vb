Namespace devicelog
''' <summary>
''' Orders the compliance and therapy sessions of a device for the therapy protocol (view and
''' printout). The given list is copied, so the order of the device logs stays as it is.
''' </summary>
Public Class ComplianceTherapyDataListSorter

    Private m_data As ArrayList

    Public Sub New(ByVal list As IList)
        If list Is Nothing Then
            m_data = New ArrayList
        Else
            m_data = New ArrayList(list)
        End If
    End Sub

    ''' <summary>
    ''' Sorts the sessions by their start, the earliest first.
    ''' </summary>
    Public Sub sortByStart()
        m_data.Sort(New StartComparer)
    End Sub

    Public ReadOnly Property Data() As IList
        Get
            Return m_data
        End Get
    End Property

    Private Class StartComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return Date.Compare(CType(x, Compliance).StartTime, CType(y, Compliance).StartTime)
        End Function
    End Class

End Class

''' <summary>
''' Texts of one row of the therapy protocol: day, from, until and duration of a session.
''' </summary>
Public Class ComplianceTherapyDataFormater

    Public Shared Function getDayString(ByVal data As Compliance) As String
        Return data.StartTime.ToString("dd.MM.yyyy")
    End Function

    Public Shared Function getFromTimeString(ByVal data As Compliance) As String
        Return data.StartTime.ToString("HH:mm")
    End Function

    Public Shared Function getUntilTimeString(ByVal data As Compliance) As String
        Return data.EndTime.ToString("HH:mm")
    End Function

    ''' <summary>
    ''' Duration from start to end in hours and minutes, e.g. 7:05 h.
    ''' </summary>
    Public Shared Function getDurationHourString(ByVal data As Compliance) As String
        Dim duration As TimeSpan = data.EndTime.Subtract(data.StartTime)
        Return String.Format("{0}:{1:00} h", Math.Floor(duration.TotalHours), duration.Minutes)
    End Function

End Class
End Namespace
