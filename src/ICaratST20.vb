''' <summary>
''' Construction runs DefStructPara before DefStructPatient; DesignView disregards the form, invokes
''' designCountersFormOfPritelix, returns Nothing.
''' </summary>
Public Class ICaratST20
    Inherits VETHST20

    Public Sub New()
        DefStructPara()
        DefStructPatient()
    End Sub

    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters) As Object
        designCountersFormOfPritelix()
        Return Nothing
    End Function

End Class
