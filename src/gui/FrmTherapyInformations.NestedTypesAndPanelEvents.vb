' Holds the form's nested helper types and the handlers for its drawing panel and fold buttons.
' RectangleExtended pairs an area with the brush and pen used to draw it. DataSet carries one
' curve sample with its timestamp, curve kind and position in a run. BarDiagramData and
' BarDiagramModeData turn a bar-view time range into display text through the parent form's
' localized strings, and ZoomTimeEntry formats zoom spans. Panel events drive the redraw: a size
' change clears the buffer image, re-lays out and repaints, a paint redraws all views, mouse moves
' take focus and refresh the hint, and the wheel steps the scrollbar.
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Drawing.Font
Imports System.Drawing.Drawing2D
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.collector
Imports ObdeRa.FormatDisplayLibrary.visual.KindOfParameters
Imports ObdeRa.FormatDisplayLibrary.visual
Imports System.Text
Imports ObdeRa.My.Resources.Resource_TherapyInformations
Imports ObdeRa.FormatDisplayLibrary
Imports log4net

Namespace gui
Partial Public Class FrmTherapyInformations
    Inherits System.Windows.Forms.Form

#Region "Class RectanglExtended"
    ''' <summary>
    ''' Fixes an area with its fill brush and outline pen; all three are set only by a constructor
    ''' and exposed read-only.
    ''' </summary>
    Public Class RectangleExtended
        Private m_rect As RectangleF
        Private m_brush As Brush
        Private m_pen As Pen


        Public Sub New(ByVal rect As RectangleF, ByVal brush As Brush, ByVal pen_ As Pen)
            Me.m_rect = rect
            Me.m_brush = brush
            Me.m_pen = pen_
        End Sub

        ''' <summary>
        ''' Without a pen argument each instance creates its own black pen, so Pen is never Nothing
        ''' on this path.
        ''' </summary>
        Public Sub New(ByVal rect As RectangleF, ByVal brush As Brush)
            Me.m_rect = rect
            Me.m_brush = brush
            Me.m_pen = New Pen(Color.Black)
        End Sub

        Public ReadOnly Property Rect() As RectangleF
            Get
                Return Me.m_rect
            End Get
        End Property

        Public ReadOnly Property Brush() As Brush
            Get
                Return Me.m_brush
            End Get
        End Property

        Public ReadOnly Property Pen() As Pen
            Get
                Return Me.m_pen
            End Get
        End Property
    End Class
#End Region

#Region "class DataSet"


    ''' <summary>
    ''' All fields are set by the constructor, and only PointInfo can change later.
    ''' </summary>
    Public Class DataSet
        Implements ICloneable
        Private m_value As Single
        Private m_timeStamp As DateTime
        Private m_dataType As KindOfCurveView
        Private m_pointInfo As PointInfo

        Public Sub New(ByVal val As Single, ByVal timeStamp As DateTime, ByVal dataType As KindOfCurveView, ByVal aPointInfo As PointInfo)
            m_value = val
            m_timeStamp = timeStamp
            m_dataType = dataType
            m_pointInfo = aPointInfo
        End Sub

        Public ReadOnly Property Value() As Single
            Get
                Return m_value
            End Get
        End Property

        Public ReadOnly Property TimeStamp() As DateTime
            Get
                Return m_timeStamp
            End Get
        End Property

        Public ReadOnly Property DataType() As KindOfCurveView
            Get
                Return m_dataType
            End Get
        End Property

        ''' <summary>
        ''' The only writable member, so a sample's place in a run can be re-tagged after it is
        ''' built.
        ''' </summary>
        Public Property PointInfo() As PointInfo
            Get
                Return m_pointInfo
            End Get

            Set(ByVal Value As PointInfo)
                m_pointInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Joins the value, a space and the unit that getCurveUnit returns for the curve kind.
        ''' Single.ToString uses the current culture, so the decimal separator follows the user's
        ''' locale.
        ''' </summary>
        Public Overrides Function ToString() As System.String
            Dim aStringBuilder As New StringBuilder()

            aStringBuilder.Append(Value.ToString())
            aStringBuilder.Append(" ")
            aStringBuilder.Append(getCurveUnit(DataType))
            Return aStringBuilder.ToString()
        End Function

        ''' <summary>
        ''' MemberwiseClone copies every field into a new DataSet, so changing PointInfo on the
        ''' clone leaves the original's PointInfo unchanged.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class
#End Region

#Region "Class BarDiagramData"

    ''' <summary>
    ''' Keeps a reference to the parent form only to read its localized event texts when building
    ''' ToString.
    ''' </summary>
    Public Class BarDiagramData

        Private m_timeRange As TimeRange
        Private m_kind As BarViewDataRefinement
        Private m_parent As FrmTherapyInformations

        Public Sub New(ByVal timeRange As TimeRange, ByVal kind As BarViewDataRefinement, ByVal parent As FrmTherapyInformations)
            Me.m_parent = parent
            Me.m_timeRange = timeRange
            Me.m_kind = kind
        End Sub


        Public ReadOnly Property TimeRange() As TimeRange
            Get
                Return m_timeRange
            End Get
        End Property

        Public ReadOnly Property DataKind() As BarViewDataRefinement
            Get
                Return m_kind
            End Get
        End Property

        ''' <summary>
        ''' Picks the label from DataKind. A kind not listed in the Select appends nothing, so the
        ''' result then starts with the space followed by the time range.
        ''' </summary>
        Public Overrides Function ToString() As System.String
            Dim aStringBuilder As New StringBuilder

            Select Case Me.DataKind
                Case BarViewDataRefinement.CentralApnoe

                    aStringBuilder.Append(m_parent.m_textCentralApnoe)
                Case BarViewDataRefinement.ObstructEventThreshold
                    aStringBuilder.Append(m_parent.m_textObstructiveApnoe)
                Case BarViewDataRefinement.MixedApnoe
                    aStringBuilder.Append(m_parent.m_textMixedApnoe)
                Case BarViewDataRefinement.Hypopnoe
                    aStringBuilder.Append(m_parent.m_textHypopnoe)
                Case BarViewDataRefinement.ObstructiveHypopnoe
                    aStringBuilder.Append(m_parent.m_textObstructiveHypopnoe)
                Case BarViewDataRefinement.Ressistance
                    aStringBuilder.Append(m_parent.m_textResistance)
                Case BarViewDataRefinement.Snoring
                    aStringBuilder.Append(m_parent.m_textSnore)
                Case BarViewDataRefinement.Leakage
                    aStringBuilder.Append(m_parent.m_textLeckage)
                Case BarViewDataRefinement.BasePressure
                    aStringBuilder.Append(m_parent.m_textBasePressureRunning)
                Case BarViewDataRefinement.Hyperventilation
                    aStringBuilder.Append(m_parent.m_textHyperventilation)
                Case BarViewDataRefinement.MouthExpiration
                    aStringBuilder.Append(m_parent.m_textMouthExpiration)
                Case BarViewDataRefinement.Alignment
                    aStringBuilder.Append(m_parent.m_textAlignment)
                Case BarViewDataRefinement.CommonArtefact
                    aStringBuilder.Append(m_parent.m_textCommonArtefact)
                Case BarViewDataRefinement.SpontaneousBreathing
                    aStringBuilder.Append(m_parent.m_textSpontaneousBreathing)
                Case BarViewDataRefinement.Ventilation
                    aStringBuilder.Append(m_parent.m_textVentilation)

            End Select
            ' The label and the time range are always separated by one space, also when the label
            ' is empty.
            aStringBuilder.Append(" ")
            aStringBuilder.Append(Me.TimeRange.ToString)
            Return aStringBuilder.ToString
        End Function
    End Class
#End Region

#Region "Class BarDiagramModeData"

    ''' <summary>
    ''' Describes a bar for a device mode rather than an event, keeping the mode as a raw integer.
    ''' </summary>
    Public Class BarDiagramModeData
        Inherits BarDiagramData
        Private m_mode As Integer

        Public Sub New(ByVal mode As Integer, ByVal timeRange As TimeRange, ByVal kind As BarViewDataRefinement, ByVal parent As FrmTherapyInformations)
            MyBase.New(timeRange, kind, parent)
            m_mode = mode
        End Sub

        ''' <summary>
        ''' The integer is resolved through DeviceMode.getMode on every read, not cached.
        ''' </summary>
        Public ReadOnly Property Mode() As DeviceMode
            Get
                Return DeviceMode.getMode(m_mode)
            End Get
        End Property


        ''' <summary>
        ''' Replaces the event label with the mode's display value, so DataKind does not affect this
        ''' text.
        ''' </summary>
        Public Overrides Function ToString() As System.String
            Dim aStringBuilder As New StringBuilder

            aStringBuilder.Append(Mode.DisplayValue)
            aStringBuilder.Append(" ")
            aStringBuilder.Append(Me.TimeRange.ToString)
            Return aStringBuilder.ToString
        End Function
    End Class
#End Region

#Region "Structure ZoomTimeEntry"
    ''' <summary>
    ''' Wraps a zoom span and gives its label for display.
    ''' </summary>
    Public Structure ZoomTimeEntry
        Private m_zoomValue As TimeSpan

        Public Sub New(ByVal zoomValue As TimeSpan)
            Me.m_zoomValue = zoomValue
        End Sub

        Public ReadOnly Property Value() As TimeSpan
            Get
                Return m_zoomValue
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get

                ' A span under one day is added to DateTime.MinValue and shown as HH:mm, e.g. 1 h
                ' 30 min gives "01:30 h" and 90 s gives "00:01 h" (seconds dropped). A full day
                ' would wrap to "00:00", so any span of one day or more shows "24:00 h". Adding to
                ' MinValue needs a non-negative span.
                If m_zoomValue.Days < 1 Then
                    Return (DateTime.MinValue.Add(m_zoomValue)).ToString("HH:mm") + " h"
                Else
                    Return "24:00 h"
                End If
            End Get
        End Property
    End Structure
#End Region


#Region "Class PresentableTherapyInformations"

    ''' <summary>
    ''' Groups the data items that belong to one point in time. The list starts as an empty
    ''' ArrayList, so Data is Nothing only if the setter assigns Nothing.
    ''' </summary>
    Private Class PresentableTherapyInformations

        Private m_time As DateTime
        Private m_data As IList
        Public Sub New()
            m_data = New ArrayList
        End Sub

        Public Property Time() As DateTime
            Get
                Return m_time
            End Get
            Set(ByVal value As DateTime)
                m_time = value
            End Set
        End Property

        Public Property Data() As IList
            Get
                Return m_data
            End Get
            Set(ByVal value As IList)
                m_data = value
            End Set
        End Property
    End Class
#End Region

    ''' <summary>
    ''' Marks whether a sample starts, continues or ends a run of samples.
    ''' </summary>
    Public Enum PointInfo
        Starting
        Middle
        Ending
    End Enum

    ''' <summary>
    ''' The members count up by one from 0 in declared order, so TenSecondStep is 0 and OneHour is
    ''' 7.
    ''' </summary>
    Private Enum TimeStepSizeSelector
        TenSecondStep = 0
        OneMinuteStep
        FiveMinuteStep
        TenMinuteStep
        FifteenStep
        TwentyStep
        ThirtyStep
        OneHour
    End Enum

    Private Sub pnlTherapyInformations_MouseMove(ByVal sender As Object, _
                                                 ByVal e As MouseEventArgs) Handles pnlTherapyInformations.MouseMove
        ' The panel takes focus on every mouse move when it can, so the wheel events handled below
        ' reach it while the pointer is over it.
        If Me.pnlTherapyInformations.CanFocus Then
            Me.pnlTherapyInformations.Focus()
        End If

        ' The hint is redrawn on both move and leave, so it follows the pointer and is updated
        ' when the pointer exits.
        PaintMouseHint()
    End Sub

    Private Sub pnlTherapyInformations_MouseLeave(ByVal sender As Object, _
                                                  ByVal e As EventArgs) Handles pnlTherapyInformations.MouseLeave
        PaintMouseHint()
    End Sub

    Private Sub pnlTherapyInformations_MouseWheel(ByVal sender As Object, _
                                                  ByVal e As MouseEventArgs) Handles pnlTherapyInformations.MouseWheel
        ' The wheel acts only while the scrollbar is shown. Each notch moves by exactly one step,
        ' whatever the size of Delta.
        If Me.scrollBar_Therapy.Visible Then
            ' A negative Delta, the wheel turned toward the user, increases Value.
            If (e.Delta < 0) Then
                ' Value may be incremented while it is at most Maximum - LargeChange. With Maximum
                ' 100 and LargeChange 10, the last step goes from 90 to 91, which is the highest
                ' value the scrollbar itself can reach.
                If Me.scrollBar_Therapy.Value <= Me.scrollBar_Therapy.Maximum - Me.scrollBar_Therapy.LargeChange Then
                    Me.scrollBar_Therapy.Value += 1
                End If
            Else
                ' Upward steps stop at Minimum, so Value never drops below it.
                If Me.scrollBar_Therapy.Value > Me.scrollBar_Therapy.Minimum Then
                    Me.scrollBar_Therapy.Value -= 1
                End If
            End If
        End If
    End Sub

    Private Sub pnlTherapyInformations_SizeChanged(ByVal sender As Object, _
                                                   ByVal e As EventArgs) Handles pnlTherapyInformations.SizeChanged
        ' The buffer is cleared on every resize, also while the form is hidden. Layout and repaint
        ' wait until the form is visible.
        clearBufferImage()

        If Me.Visible Then
            LayoutDiagramView()
            PaintAllViews()
        End If
        ' Calls the form's own OnSizeChanged with the panel's arguments, which raises the form's
        ' SizeChanged event for a panel resize as well.
        MyBase.OnSizeChanged(e)
    End Sub

    Private Sub pnlTherapyInformations_Paint(ByVal sender As Object, _
                                             ByVal e As PaintEventArgs) Handles pnlTherapyInformations.Paint
        ' Every paint of the panel redraws all views, while the form is shown (Mono paints hidden
        ' forms as well, before their activation has set up the view definition).
        If Me.Visible Then PaintAllViews()
    End Sub

    ''' <summary>
    ''' Each fold button passes its own curve kind to layoutFoldedCurveView. The same pattern
    ''' repeats for all eight curves down to TidalVolume.
    ''' </summary>
    Private Sub btnFoldPressure_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldPressure.Click
        layoutFoldedCurveView(KindOfCurveView.Pressure)
    End Sub

    Private Sub btnFoldBreathFlow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldBreathFlow.Click
        layoutFoldedCurveView(KindOfCurveView.BreathFlow)
    End Sub

    Private Sub btnFoldSystemFlow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldSystemFlow.Click
        layoutFoldedCurveView(KindOfCurveView.SystemFlow)
    End Sub

    Private Sub btnFoldRelativeBreathVolume_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldRelativeBreathVolume.Click
        layoutFoldedCurveView(KindOfCurveView.RelativeBreathVolume)
    End Sub

    Private Sub btnFoldOxygen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldOxygen.Click
        layoutFoldedCurveView(KindOfCurveView.Oxygen)
    End Sub

    Private Sub btnFoldPulse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldPulse.Click
        layoutFoldedCurveView(KindOfCurveView.Pulse)
    End Sub

    Private Sub btnFoldFrequency_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldFrequency.Click
        layoutFoldedCurveView(KindOfCurveView.Frequency)
    End Sub

    Private Sub btnFoldTidalVolume_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFoldTidalVolume.Click
        layoutFoldedCurveView(KindOfCurveView.TidalVolume)
    End Sub

    Private Sub BtnEventThreshold_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnEventThreshold.Click
        log.Info("User action:  MnuLimits_Click in view Data & Events")
        ' The limits dialog is modal and owned by this form. Using disposes it once ShowDialog
        ' returns.
        Using frm As New FrmEventsLimit
            frm.ShowDialog(Me)
        End Using
    End Sub


End Class
End Namespace
