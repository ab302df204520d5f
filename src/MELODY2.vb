' Sets up a BiLevel-derived object: the constructor builds views first, then runs the struct and
' view-index definitions, selects view 1 on PRFrmMain and seeds font, brush, file and timing
' defaults.
Option Strict Off
Option Explicit On
Imports log4net

Partial Public Class MELODY2
	Inherits BiLevel
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

	Public NightDays(,) As Object
	Public IndexIcon() As Integer 'Array Index into the stucture array
	Public ImageLocation() As Rectangle
	Public ImageSelection() As Integer
    Public IsParaChangedInRTM As Boolean

    Public Sub New()
        MyBase.New()

        CreateViews()

        DefStructPara()
        DefStructPatient()
        DefViewIndex()
        PRFrmMain.CurrentSelectedView = 1
        Fonts = New Font(System.Drawing.FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Brush = New Drawing.SolidBrush(Drawing.Color.Black)
        PatDataSave = True
        FileOpened = False
        ' Written as a difference, so Bound holds 184.
        Bound = 308 - 124
        WaitTime = 0
        WaitTimeBetween = 200
    End Sub

    ''' <summary>
    ''' Adds nothing to the base view creation and returns Nothing.
    ''' </summary>
    Public Overrides Function CreateViews() As Object
        MyBase.CreateViews()
    End Function
End Class
