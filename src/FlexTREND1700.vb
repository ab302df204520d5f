Option Explicit On
Imports log4net
Imports System
Imports System.Timers
Imports ObdeRa.FlexTREND1700.DeviceView

Partial Public Class FlexTREND1700
    Inherits Device

#Region "Member"
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    '###################################################################### 
    '###################### Deklaration von Variablen #####################
    '###################################################################### 
    'Bereich für diese Klasse/ dieses Object relevant (kann nicht gelesen werden, darüber werden senden und empfangen gemacht)
    Public BeginMaskSoft As Boolean
    Protected Difference As Integer
    Public NightDays(,) As Object
    Public PnlPressureBar As PnlArray
    Public PnlPressureBack As PnlArray
    Public PnlADU As PnlArray
    Public IndexIcon() As Integer
    Public ImageLocation() As Rectangle
    Public ImageSelection() As Integer
    Public IsParaChangedInRTM As Boolean
    'Daten zum habe ich das jeweilige Label einer masterview/parameterview(ADProbe) oder -kompinente angeklickt hatte
    'Verwendung bei speichern und lese von Parameter 
    'Wird in fast allen Dateien verwendet
    Public NightDaysUsage(,) As Object
#End Region

#Region "Constructor"
    ' Constructor der Klasse
    Public Sub New()
        'Konstruktor, der beim erstellen der Instanz (z.B. Dim obj as new ObdeRa.Device) einmalig aufgerufen wird
        CreateViews()
        DefStructPara()
        DefStructPatient()
        DefViewIndex()
        ' Each new instance resets the selected view on the main form to 1, overwriting any
        ' selection made before it was constructed.
        PRFrmMain.CurrentSelectedView = 1
        ' -1 is below every zero-based index, so no time frame counts as the last one until a real
        ' index is stored.
        LastTimeFrameIndex = -1
        ' Each instance gets its own font and black brush as drawing defaults.
        Fonts = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Brush = New SolidBrush(Color.Black)
        PatDataSave = True
        FileOpened = False
        Bound = 163 '29.06.2018
        WaitTime = 0 '16.März 2012
        WaitTimeBetween = 200 'Wartezeit vor jedem Senden, damit Gerät nicht überlastet wird'16.März 2012
    End Sub

#End Region
#Region "Public sub/function"
    '#######################################################################################################
    '############# Define die View (Fenster) mit deren Zuständigkeit und spezielle Daten ###################
    '#######################################################################################################
    Public Overrides Function CreateViews() As Object
        ' The base class builds the views. This override adds nothing and assigns no return value,
        ' so it returns Nothing, which the constructor ignores.
        MyBase.CreateViews()
    End Function
#End Region

#Region "Con- & Destructor"

#End Region

End Class
