' Holds a minimum and maximum Single pair as a value type, so assignment copies it; Value derives
' the span from the pair.
Namespace common
Public Structure Margin

    Private m_min As Single
    Private m_max As Single

    Public Sub New(ByVal min As Single, ByVal max As Single)
        m_min = min
        m_max = max
    End Sub

    Public Property Min() As Single
        Get
            Return m_min
        End Get
        Set(ByVal value As Single)
            m_min = value
        End Set
    End Property

    Public Property Max() As Single
        Get
            Return m_max
        End Get
        Set(ByVal value As Single)
            m_max = value
        End Set
    End Property

    Public ReadOnly Property Value() As Single
        Get
            ' No ordering is enforced: Min 2, Max 5 gives 3, but Min 5, Max 2 gives -3.
            Return m_max - m_min
        End Get
    End Property

End Structure
End Namespace
