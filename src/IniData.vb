''' <summary>
''' Keeps two Boolean arrays of check states behind Object-typed properties; setters DirectCast to
''' Boolean(), so another type throws InvalidCastException, and getters return the stored array, not
''' a copy.
''' </summary>
Public Class IniData

    Private m_PrintChkStates As Boolean()
    Private m_APCchkStates As Boolean()

    Public Property PrintChkStates() As Object
        Get
            Return m_PrintChkStates
        End Get
        Set(ByVal value As Object)
            m_PrintChkStates = DirectCast(value, Boolean())
        End Set
    End Property

    Public Property APCchkStates() As Object
        Get
            Return m_APCchkStates
        End Get
        Set(ByVal value As Object)
            m_APCchkStates = DirectCast(value, Boolean())
        End Set
    End Property

End Class
