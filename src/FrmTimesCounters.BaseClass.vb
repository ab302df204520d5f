Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form
#Region "Controls"
#End Region
End Class
