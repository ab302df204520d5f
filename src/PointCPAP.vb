' Constructor builds views and parameter, patient and view-index structures, then sets drawing
' defaults, file and save flags, and wait timings.
Option Explicit On 

Partial Public Class PointCPAP
	Inherits MonoLevel

	Public NightDays As Object(,)
	Public IsParaChangedInRTM As Boolean

	Public Sub New()
		CreateViews()
		DefStructPara()
		DefStructPatient()
		DefViewIndex()

		' Each new instance resets the main form's shared current selection to view 1.
		PRFrmMain.CurrentSelectedView = 1

		Fonts = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
		Brush = New SolidBrush(Color.Black)
		PatDataSave = True
		FileOpened = False
		WaitTime = 0
		WaitTimeBetween = 200
	End Sub

	Public Overrides Function CreateViews() As Object
		MyBase.CreateViews()
	End Function
End Class
