' Stand-in for the FormsTools class of the outside utility library (not in this tree, served by no
' package registry; its only caller, FrmParameterPopup, imports that library). Only the member
' the program calls. Root namespace, so the caller finds it without naming the library.

''' <summary>
''' Helpers for Windows Forms controls.
''' </summary>
Public Class FormsTools

    ''' <summary>
    ''' True when the control shows its vertical scroll bar (a scrollable control whose content is
    ''' higher than its client area); False for controls that cannot scroll.
    ''' </summary>
    Public Shared Function IsVerticalScrollBarVisible(ByVal control As System.Windows.Forms.Control) As Boolean
        If TypeOf control Is System.Windows.Forms.ScrollableControl Then
            Return CType(control, System.Windows.Forms.ScrollableControl).VerticalScroll.Visible
        End If
        Return False
    End Function

End Class
