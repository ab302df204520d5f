' Sets up the PRISMA2 view on top of BiLevel. The constructor creates the views, builds the
' parameter, patient and view-index structures, and marks view 1 as selected. It then sets the
' drawing font and brush and the file and timing defaults.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Printing
Imports System.Type
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ObdeRa.Deklarationen
Partial Public Class PRISMA2
	Inherits BiLevel
	Public NightDays(,) As Object
	Public IndexIcon() As Integer
	Public ImageLocation() As Rectangle
	Public ImageSelection() As Integer
	Public IsParaChangedInRTM As Boolean
	Public Sub New()

		' Called on Me, so this class's CreateViews override runs, and it runs before the three
		' Def calls.
		Me.CreateViews()
           Me.DefStructPara()
           Me.DefStructPatient()
           Me.DefViewIndex()
		PRFrmMain.CurrentSelectedView = 1

		Fonts = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
		Brush = New SolidBrush(Color.Black)


		'Öffnen eines Pat.Daten.File verhindern
		PatDataSave = True

		FileOpened = False
		Bound = 184
           WaitTime = 0
           WaitTimeBetween = 200
	End Sub


	''' <summary>
	''' Overrides the base method, but only delegates to MyBase.CreateViews.
	''' </summary>
	Public Overrides Function CreateViews() As Object
		MyBase.CreateViews()

	End Function


End Class
