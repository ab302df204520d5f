' Specializes VETHAuto: the constructor builds the parameter and patient structures, and
' DesignView calls designCountersFormOfPritelix without using Frm.
Option Explicit On 
Imports AllesClasses
Public Class Trend2Auto
    Inherits VETHAuto

    Public Sub New()
        MyBase.New()

        DefStructPara()
        DefStructPatient()

    End Sub

    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
        designCountersFormOfPritelix()
    End Function


End Class
