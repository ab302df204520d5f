' Matches CARAAutoCPAP on the VETHAuto base: construction runs the base constructor, then
' DefStructPara and DefStructPatient, and DesignView hands off to designCountersFormOfPritelix.
Imports System
Imports AfitLibrary.PublicEnums

''' <summary>
'''     Description of CARACPAP.
''' </summary>
Partial Public Class CARACPAP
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
