Option Explicit On
Option Strict On

Namespace common
''' <summary>
''' Holds an integer interval with both bounds included. min and max are stored as given, with no
''' check on their order.
''' </summary>
Public Class Range
    Private m_min As Integer = Nothing
    Private m_max As Integer = Nothing

    Public Sub New(ByVal min As Integer, ByVal max As Integer)
        m_min = min
        m_max = max
    End Sub

    ''' <summary>
    ''' return the minimum value of the range
    ''' </summary>
    Public ReadOnly Property Min() As Integer
        Get
            Return m_min
        End Get
    End Property

    ''' <summary>
    ''' return the maximum value of the range
    ''' </summary>
    Public ReadOnly Property Max() As Integer
        Get
            Return m_max
        End Get
    End Property

    ''' <summary>
    ''' return the difference between maximum and minimum value
    ''' </summary>
    Public ReadOnly Property Diff() As Integer
        Get
            ' For example, 4 to 20 gives 16.
            Return m_max - m_min
        End Get
    End Property

    ''' <summary>
    ''' return the number of values in the range
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            ' This is an inclusive count, so 4 to 20 gives 17. A max of 0 or below always yields
            ' 0, whatever min is. A min above a positive max yields a negative count, so 10 to 5
            ' gives -4.
            If m_max > 0 Then
                'add one because the maximum is in the range
                Count = m_max + 1 - m_min
            Else
                Count = 0
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' For example, this gives "min: 4, max: 20".
        Dim sb As New System.Text.StringBuilder
        sb.Append("min: ")
        sb.Append(Min)
        sb.Append(", max: ")
        sb.Append(Max)
        Return sb.ToString
    End Function

End Class

''' <summary>
''' Adds a Single step size to the integer bounds. The step is stored without any check against the
''' bounds.
''' </summary>
Public Class PressureRange
    Inherits Range
    Private m_StepSize As Single = Nothing

    Public Sub New(ByVal min As Integer, ByVal max As Integer, ByVal StepSize As Single)
        MyBase.New(min, max)
        m_StepSize = StepSize
    End Sub

    ''' <summary>
    ''' returns the used stepsize (resolution) of the pressure ranges
    ''' </summary>
    Public ReadOnly Property StepSize() As Single
        Get
            Return m_StepSize
        End Get
    End Property
End Class
End Namespace
