''' <summary>
''' Keeps an ordered collection of panels and mirrors it onto the host form's controls. AddNewPanel
''' appends a panel to both the collection and the form, and Remove takes the newest panel off both.
''' </summary>
Public Class PnlArray
    Inherits System.Collections.CollectionBase

    Private ReadOnly HostForm As Form

    Public Sub New(ByVal Host As Form)
        HostForm = Host
    End Sub

    Public Function AddNewPanel() As Panel
        Dim LabelPnl As New Panel
        List.Add(LabelPnl)

        HostForm.Controls.Add(LabelPnl)
        ' Count already includes the new panel, so the first panel sits at Top 25 and the second
        ' at 50.
        LabelPnl.Top = Count * 25
        LabelPnl.Left = 100

        ' Tag holds the same 1-based position that appears in the caption.
        LabelPnl.Tag = Count
        LabelPnl.Text = "Panel " + Count.ToString
        LabelPnl.Visible = True

        ' Add an event handler: when any of the panels' Click event is fired
        ' the ClickHandler function (below) is called
        AddHandler LabelPnl.Click, New EventHandler(AddressOf ClickHandler)

        Return LabelPnl
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Panel
        Get
            Return CType(List.Item(Index), Panel)
        End Get
    End Property

    Public Sub Remove()
        If Count > 0 Then
            ' The control is detached before its list entry goes, because Item reads it from the
            ' list.
            HostForm.Controls.Remove(Me.Item(Count - 1))
            List.RemoveAt(Count - 1)
        End If
    End Sub


    Public Sub ClickHandler(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
End Class
