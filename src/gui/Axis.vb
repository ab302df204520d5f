Imports System.Drawing

Namespace gui

''' <summary>
''' this class handles the axes of the <see cref="ServiceBookLines" />
''' </summary>
Public Class Axis

#Region "Delegate-declaration"
    ''' <summary>
    ''' declare Action-Delegates for the object to listen to
    ''' </summary>
    Delegate Sub PropertyChangeDelegate()

#End Region

#Region "Event-declaration"
    ''' <summary>
    ''' once the delegate is declared, an event property can be declared
    ''' </summary>
    Event PropertyChange As PropertyChangeDelegate
#End Region

#Region "Declarations"
    Private m_text As String
    Private m_min As Single
    Private m_max As Single
    Private m_timeDiscrete As Boolean
    Private m_autoScale As Boolean
    Private m_stepSize As Single
#End Region

#Region "Constructor"
    ''' <summary>
    ''' the constructor of the object
    ''' </summary>
    ''' <param name="text">Label of the <see cref="Axis" /></param>
    ''' <param name="min">minimum value of the <see cref="Axis" /></param>
    ''' <param name="max">maximum value of the <see cref="Axis" /></param>
    Public Sub New(ByVal text As String, ByVal min As Single, ByVal max As Single)
        ' Starts auto-scaled with StepSize 1 and not time-discrete. Min and max are stored here
        ' without the ordering check the setters apply.
        Me.m_timeDiscrete = False
        Me.m_text = text
        Me.m_min = min
        Me.m_max = max
        Me.m_autoScale = True
        Me.m_stepSize = 1
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Text of the <see cref="Axis" />
    ''' </summary>
    Public Property Label() As String
        Get
            Return Me.m_text
        End Get
        Set(ByVal value As String)
            'only change the value, if the new value is different to the former one
            If Not Me.m_text.Equals(value) Then
                Me.m_text = value
                'fire the event
                RaiseEvent PropertyChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' minimum value of the <see cref="Axis" />
    ''' </summary>
    Public Property Min() As Single
        Get
            Return Me.m_min
        End Get
        Set(ByVal value As Single)
            ' PropertyChange is raised only for a real change, so assigning the same value fires
            ' no event.
            If (Not Me.m_min = value) Then
                ' Min may not exceed Max. To move 0..10 to 20..30, set Max first, because setting
                ' Min to 20 first throws.
                If value > Me.Max Then
                    Throw New ArgumentException("min value has to be smaller than max value", "value")
                End If
                Me.m_min = value
                'fire the event
                RaiseEvent PropertyChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' is the <see cref="Axis" /> auto scaled
    ''' </summary>
    Public Property AutoScale() As Boolean
        Get
            Return Me.m_autoScale
        End Get
        Set(ByVal value As Boolean)
            If (Not Me.m_autoScale = value) Then
                Me.m_autoScale = value
                'fire the event
                RaiseEvent PropertyChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Standard step size from one tick point to another
    ''' </summary>
    Public Property StepSize() As Single
        Get
            Return Me.m_stepSize
        End Get
        Set(ByVal value As Single)
            If (Not Me.m_stepSize = value) Then
                ' Zero and negative values are rejected here.
                If value <= 0 Then
                    Throw New ArgumentException("step size value has to be bigger than 0", "value")
                End If
                Me.m_stepSize = value
                'fire the event
                RaiseEvent PropertyChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' maximum value of the <see cref="Axis" />
    ''' </summary>
    Public Property Max() As Single
        Get
            Return Me.m_max
        End Get
        Set(ByVal value As Single)
            If (Not Me.m_max = value) Then
                ' To move 20..30 to 0..10, set Min first.
                If (value < Me.Min) Then
                    Throw New ArgumentException("max value has to be bigger than min value", "value")
                End If
                Me.m_max = value
                'fire the event
                RaiseEvent PropertyChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows if the axis is timediscrete. 
    ''' </summary>
    ''' <returns>value if the axis is timediscrete</returns>
    Public Property isTimeDiscrete() As Boolean
        Get
            Return Me.m_timeDiscrete
        End Get
        Set(ByVal value As Boolean)
            ' Raises no PropertyChange, unlike the other setters.
            Me.m_timeDiscrete = value
        End Set
    End Property
#End Region

End Class

End Namespace
