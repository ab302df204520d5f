' Horizontally centres every label in a tree of panels and sizes the form once it is shown.
' centralizeAllTableLabels walks nested panels recursively and hands each label to
' centralizeThisLabel, which changes only the label's X from its parent's width and its measured
' size. On Shown, the height follows the lowest visible bottom panel, capped to the screen.
Imports log4net

Partial Public Class FrmStatisticProtocol
    Inherits System.Windows.Forms.Form

    Private Sub centralizeAllTableLabels(ByVal parentPanel As Panel)
        Try

            For Each curControl As Control In parentPanel.Controls

                If TypeOf curControl Is Panel Then
                    ' Recursing here reaches labels in panels nested at any depth.
                    centralizeAllTableLabels(curControl)
                ElseIf TypeOf curControl Is Label Then
                    centralizeThisLabel(curControl)
                End If

            Next curControl

        Catch ex As Exception
            log.Error("error while tried to centralize all Table Labels", ex)
        End Try
    End Sub

    Private Sub centralizeThisLabel(ByVal curLabel As Label)
        Try
            Dim curHost As Panel = curLabel.Parent
            Dim curLabelSize As Size = gui.ViewUtils.getLabelSize(curLabel)

            ' Each half is rounded separately, e.g. host 200 and label 51 give 100 - 26 = 74.
            Dim curX As Integer = Convert.ToInt32(curHost.Width / 2) - Convert.ToInt32(curLabelSize.Width / 2)

            curLabel.Location = New Point(curX, curLabel.Location.Y)
        Catch ex As Exception
            log.Error("error while tried to centralize a Label in Method: centralizeThisLabel", ex)
        End Try
    End Sub


    Private Sub FrmStatisticProtocol_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If PnlFinalText.Visible Then

            Me.Height = PnlFinalText.Bottom + (Me.Padding.Top * 2) + (Me.Padding.Bottom * 2)
        Else

            Me.Height = (PnlBottomTableDistancer.Bottom + (Me.Padding.Top * 2) + (Me.Padding.Bottom * 2))
        End If

        Dim screenWorkingArea As Rectangle = Screen.GetWorkingArea(Me)
        ' With a 1040-pixel working area the cap is 988.
        Dim maxHeight As Integer = screenWorkingArea.Height * 0.95
        If Me.Height > maxHeight Then
            Me.Height = maxHeight
        End If

    End Sub
End Class
