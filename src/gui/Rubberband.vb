Imports System.Drawing
Imports System.Windows.Forms

Namespace gui
Partial Public Class Rubberband
    Private m_isDrag As Boolean
    Private m_firstPoint As Point
    Private m_rubberRect As Rectangle
    Private m_control As Control
    Private m_rubberSize As Size

    Public ReadOnly Property RubberRectangle() As Rectangle
        Get
            If Not m_control Is Nothing Then
                ' Maps the start back into client coordinates of the control from the last drag's
                ' mouse-up; before any drag the rectangle is empty.
                Return New Rectangle(m_control.PointToClient(m_firstPoint), m_rubberSize)
            Else
                Return New Rectangle
            End If
        End Get
    End Property

    Public Sub MouseDownHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            m_isDrag = True
        End If

        Dim ctrl As Control = CType(sender, Control)
        ' The start point is kept in screen coordinates, so it can be mapped into whichever
        ' control ends the drag; only the left button, which starts a drag, sets it.
        If e.Button = MouseButtons.Left Then m_firstPoint = ctrl.PointToScreen(New Point(e.X, e.Y))
    End Sub

    Public Sub MouseMoveHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        If m_isDrag Then
            Dim ctrl As Control = CType(sender, Control)
            paintRubberRect(ctrl, e.Location)
        End If
    End Sub

    Public Sub MouseUpHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        Dim ctrl As Control = CType(sender, Control)
        If m_isDrag Then
            m_control = ctrl
        End If
        m_isDrag = False
        paintRubberRect(ctrl, e.Location)
    End Sub

    ''' <summary>
    ''' Erases the frame drawn last and, while dragging, draws the frame from the start point to p
    ''' (client coordinates of ctrl). The size from the start point to p is kept for
    ''' RubberRectangle.
    ''' </summary>
    Private Sub paintRubberRect(ByVal ctrl As Control, ByVal p As Point)
        ' a reversible frame drawn a second time disappears
        If Not m_rubberRect.IsEmpty Then
            ControlPaint.DrawReversibleFrame(m_rubberRect, ctrl.BackColor, FrameStyle.Dashed)
        End If

        Dim endPoint As Point = ctrl.PointToScreen(p)
        m_rubberSize = New Size(endPoint.X - m_firstPoint.X, endPoint.Y - m_firstPoint.Y)
        If m_isDrag Then
            m_rubberRect = Rectangle.FromLTRB(Math.Min(m_firstPoint.X, endPoint.X), Math.Min(m_firstPoint.Y, endPoint.Y), _
                                              Math.Max(m_firstPoint.X, endPoint.X), Math.Max(m_firstPoint.Y, endPoint.Y))
            ControlPaint.DrawReversibleFrame(m_rubberRect, ctrl.BackColor, FrameStyle.Dashed)
        Else
            m_rubberRect = Rectangle.Empty
        End If
    End Sub
End Class
End Namespace
