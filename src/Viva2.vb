Imports System.Drawing.Printing
Imports Tools


Imports System.Security.Cryptography

Imports System.Runtime.InteropServices.Marshal

Partial Public Class Viva2
	Inherits MonoLevel
#Region "Variable and Functions"
    Public NightDays(,) As Object
    Public IndexIcon() As Integer
    Public ImageLocation() As System.Drawing.Rectangle
    Public ImageSelection() As Integer
    Public IsParaChangedInRTM As Boolean
	Public Sub New()
		' Views are built before the parameter, patient and view index tables are filled, so view
		' creation cannot rely on those tables.
		CreateViews()
        ' Das Parametertabelle gefüllt werden soll
        DefStructPara()
        ' Das Patienten und The parameter data bank Verwaltungstabellen gefüllt
        DefStructPatient()
        ' Die Struktur des Feldes ViewIndex.nr(3000) , das die Datensätze verwaltet
        DefViewIndex()
		PRFrmMain.CurrentSelectedView = 1
		Fonts = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
		Brush = New SolidBrush(Color.Black)
		PatDataSave = True
		' A new instance starts with no file open.
		FileOpened = False
		Bound = 184
		WaitTime = 0
        WaitTimeBetween = 200
    End Sub
#End Region

    '------< CreateViews >---------------------------------------------------
    Public Overrides Function CreateViews() As Object
        ' Adds nothing to the MonoLevel views.
        MyBase.CreateViews()
    End Function

End Class
