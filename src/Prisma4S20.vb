Public Class Prisma4S20
    Inherits VETHS

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' es wird dne IP-Button als IP-DNS in den Namen umgewandelt
    ''' Protokollzeile und Schnittstelle werden unsichtbar gemacht
    ''' </summary>
    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
        ' The layout work is handed to designCountersFormOfPritelix on this instance.
        Me.designCountersFormOfPritelix()
    End Function
End Class
