' Specializes VETHAuto: each new instance runs the base constructor, then DefStructPara, then
' DefStructPatient, and DesignView hands off to designCountersFormOfPritelix.
Imports System
Imports AfitLibrary.PublicEnums
Imports ObdeRa.PublicEnums

''' <summary>
'''     Description of CARAAutoCPAP.
''' </summary>
Partial Public Class CARAAutoCPAP
    Inherits VETHAuto
#Region "Constructor"

    Public Sub New()
        MyBase.New()
        DefStructPara()
        DefStructPatient()
    End Sub

#End Region

#Region "Design"

    Public Overrides Function DesignView(Frm As FrmTimesCounters) As Object
        Call designCountersFormOfPritelix()
    End Function

#End Region

End Class
