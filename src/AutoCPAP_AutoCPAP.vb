Option Strict Off
Option Explicit On

Imports log4net

Partial Public Class AutoCPAP
    Inherits Device

    'AutoCPAP

#Region "Variablen Deklaration"

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public PnlPressureBar As PnlArray                           'Pnl 1
    Public PnlPressureBack As PnlArray                          'Pnl 2
    Public PnlADU As PnlArray                           'Pnl 3
    Public IndexIcon() As Integer
    Public ImageLocation() As Rectangle
    Public ImageSelection() As Integer

    Public IsParaChangedInRTM As Boolean

    'Für Systeminformationen der Nächte
    Public NightDays(,) As Object ' enthält die Tage in Bezug auf Start und Ende, sowie die Dauer der Nacht in Tagen
    Protected NightDaysUsage(,) As Object ' enthält die Aufzeichnugen welcher Tag einen Nachtsverlauf beinhaltet

#End Region

    ''' <summary>
    ''' Builds the views, the parameter and patient structures and the view index in this order,
    ''' before any file is opened.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        CreateViews()
        DefStructPara()
        DefStructPatient()
        DefViewIndex()

        ' Each new AutoCPAP resets the main form's selected view to 1, so an earlier selection is
        ' not kept.
        PRFrmMain.CurrentSelectedView = 1

        Fonts = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Brush = New SolidBrush(Color.Black)
        PatDataSave = True
        ' A freshly built device starts with no file loaded.
        FileOpened = False

    End Sub

    Public Overrides Function CreateViews()
        MyBase.CreateViews()

    End Function

End Class
