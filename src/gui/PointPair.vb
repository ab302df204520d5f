' Holds a mutable pair of Single coordinates for the gui code, set through the constructor or the
' X and Y properties, and ToString prints both with two decimals.
Namespace gui
    Public Class PointPair
        Private m_x As Single
        Private m_y As Single

#Region "constructor "

        Public Sub New(ByVal x As Single, ByVal y As Single)
            m_x = x
            m_y = y
        End Sub

#End Region

#Region " public properties "

        ''' <summary>
        ''' x-wert
        ''' </summary>
        Public Property X() As Single
            Get
                Return m_x
            End Get
            Set(ByVal Value As Single)
                m_x = Value
            End Set
        End Property

        ''' <summary>
        ''' y-wert
        ''' </summary>
        Public Property Y() As Single
            Get
                Return m_y
            End Get
            Set(ByVal Value As Single)
                m_y = Value
            End Set
        End Property

#End Region

#Region " public methods "

        ''' <summary>
        ''' konvertiert das objekt in einen string
        ''' </summary>
        ''' <returns>string der object wiedergibt</returns>
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            sb.Append("pointPair, x: ")
            ' "0.00" rounds to two decimals using the current culture's separator; for example,
            ' X=1.5 and Y=2 give "pointPair, x: 1.50, y:2.00", with no space after "y:".
            sb.Append(X.ToString("0.00"))
            sb.Append(", y:")
            sb.Append(Y.ToString("0.00"))
            Return sb.ToString
        End Function

#End Region

    End Class
End Namespace
