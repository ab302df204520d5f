Imports System
Imports System.Drawing

Public Class Point2AutoCPAP
	Inherits VETHAuto

#Region "constructor"
	Public Sub New()
		MyBase.New()
		'*** device specifier
		DefStructPara()
		'*** initialize patient data fields
		DefStructPatient()
	End Sub
#End Region

#Region "properties"

#End Region

#Region "methods"


	''' <summary>
	''' Frm is not read here. The counter view comes from the shared Pritelix layout.
	''' </summary>
	Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
		designCountersFormOfPritelix()


	End Function

#End Region

End Class
