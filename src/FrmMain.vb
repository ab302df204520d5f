Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading
Imports System.Globalization
Imports System.ComponentModel
Imports log4net

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Fields"

    'Events
    Private currentDomain As AppDomain
    ''' <summary>
    ''' Code outside this form can subscribe to these events, but Visual Basic lets only FrmMain
    ''' itself raise them with RaiseEvent. Each handler has to match the signature of the delegate
    ''' type named on its line.
    ''' </summary>
    Public Event LanguageChanged As LanguageChangedDelegate
    ''' <summary>
    ''' Raised once a device session is set up, so the progress view can join the device's progress events.
    ''' </summary>
    Public Delegate Sub registerProgressViewListenerEventHandler()
    Public Event registerProgressViewListener As registerProgressViewListenerEventHandler
    Public Event SetProgressView As ProgressViewSetDelegate
    Public Event ShowProgressView As ProgressViewShowDelegate
    Public Event RaiseProgressBar As ProgressViewRaisingDelegate
    Public Event RaiseProgressBarToMax As ProgressViewRaiseToMaxDelegate
    Public Event ChangeProgressViewComment As ProgressViewCommentChangingDelegate
    Public Event CloseProgressView As ProgressViewClosingDelegate
    ''' <summary>
    ''' The logging log4net instance in order write messages in our log file.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)
    'IniData
    Private m_IniData As IniData
    'Therapy calendar
    Public m_therapyCalendarView As gui.FrmTherapyCalendar
    'Therapy information
    Public m_therapyInformationsView As gui.FrmTherapyInformations
    'Statistic
    Public m_statisticView As gui.FrmTherapyStatistic
    'APC 
    Public m_APCView As FrmAPC
    'Printer
    Private m_PrinterModel As Printer
    'Print View
    Private m_printingView As FrmPrint
    'Progress View
    Private m_progressView As FrmProgress
    'Start dialog
    Private m_StartDialog As FrmStart
    'Device File Data
    Private m_deviceFileData As DeviceFileData
    'Private state which stores if therapy Information view of the current selected device is already shown in case of sdcard selected
    Private m_therInfoViewOfCurDeviceAlreadyShown As Boolean
#End Region

#Region "Declarations for Controls"
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler can touch controls
    ''' directly, but a long-running handler freezes the window. Assigning a new timer to this
    ''' WithEvents field moves every Handles clause over to the new instance.
    ''' </summary>
    Friend WithEvents m_SDwatchTimer As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripPanelUp As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripPanelRight As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ToolStripPanelDown As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ToolStripPanelLeft As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TSButtonSearchDevice As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSButtonPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSButtonOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSButtonParaPopup As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSButtonSDreading As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSButtonClose As System.Windows.Forms.ToolStripButton
    Private m_currentView As System.Windows.Forms.Form                  'Aktuelle Ansicht
    ''' <summary>
    ''' This field is not declared WithEvents, so no Handles clause can bind to its events. Any
    ''' handler for them has to be attached with AddHandler.
    ''' </summary>
    Public m_DeviceSearcher As DeviceSearcher
#End Region      'Class variables


#Region "Declarations"
    Private components As System.ComponentModel.IContainer
    Public Languages() As String           ' Gewählte Sprache
    Public CurrentLanguage As Integer              ' Gewählte Sprache
    'Language Variables
    Public MnuLng(), BtnLng(), PatLng(), DeviceLng(), LngLng(), NightLng(), DataLng(), StatLng() As String
    ''' <summary>
    ''' These string arrays, and those on the line above, stay Nothing until assigned. Indexing one
    ''' before the language texts are loaded throws a NullReferenceException.
    ''' </summary>
    Public ServiceLng(), ADULng(), MainLng(), PrintLng(), IniLng(), BootLng() As String
    'CheckBox
    Public PrintCheck(), APCCheck(), TherapyCheck(), StatisticCheck() As Integer

    ' Grafiken
    Public GraPnlLeft As Graphics
    ''' <summary>
    ''' Both stay 0 until assigned.
    ''' </summary>
    Public GraWidth As Integer
    Public GraHeight As Integer

    ' Variablen-Definitionen für PDA-Dateien
    Public FileName As String                            ' PDA-Dateiname als string
    ''' <summary>
    ''' This array stays Nothing until assigned, so reading its Length before then throws.
    ''' </summary>
    Public ArrayNames() As String

    ''' <summary>
    ''' These codes are typed Short and must stay within -32768 to 32767. The later ones are
    ''' Integer, and a Short compared with them widens without loss.
    ''' </summary>
    Private Const CONST_FILEID As Short = 108
    Private Const CONST_DEVICEID As Short = 109
    Private Const CONST_DEVICEPARA As Short = 110
    Private Const CONST_THERAPYDATA As Short = 111
    Private Const CONST_PATIENTDATA As Short = 100
    Private Const CONST_PDBDATA As Short = 368
    Private Const CONST_EZMDATA As Short = 369
    Private Const CONST_SpO2DATA As Short = 370
    Private Const CONST_CHECK As Short = 700
    Private Const CONST_CHECK2 As Short = 701
    Private Const CONST_EINHEIT As Int32 = 101
    Private Const CONST_GERAETEDATEN As Int32 = 102
    Private Const CONST_INTROTEXT As Int32 = 103
    Private Const CONST_EXTERN As Integer = 104
    Private Const CONST_INTERN As Integer = 105
    Private Const CONST_SERIAL As Integer = 106
    Private Const CONST_SWNR As Integer = 107
    Private Const CONST_COMPLIANCE As Integer = 112
    Private Const CONST_GRENZE As Integer = 113
    Private Const CONST_TAG As Int32 = 99

    'Print Values
    Private Const CONST_DRUCK As Integer = 1         'Pressure chart
    ''' <summary>
    ''' Together with the pressure chart code above, these run from 1 to 8 with no gaps, one code
    ''' per chart kind.
    ''' </summary>
    Private Const CONST_FLOW As Integer = 2          'Flow chart
    Private Const CONST_ZAPN As Integer = 3          'APAP cycle cmh2o graph
    Private Const CONST_OAPN As Integer = 4          'APAP occlusion cmh2o graph
    Private Const CONST_GAPN As Integer = 5          'APAP guide cmh2o graph
    Private Const CONST_HAPN As Integer = 6          'APAP high cmh2o graph
    Private Const CONST_RES As Integer = 7           'Resolution data
    Private Const CONST_SCHNARCHEN As Integer = 8    'Snoring data graph


    'SD Reading
    Public CurrentSelectedView As Integer

    'Dialog
    Public CancelDlg As Boolean    'Cancel dialog

    ''' <summary>
    ''' This flag starts as False until some code sets it.
    ''' </summary>
    Public Protokoll_PDA As Boolean

    ''' <summary>
    ''' This starts as False, as does the flag below it.
    ''' </summary>
    Private m_LoadingCanceledByUser As Boolean
    Private m_showErrorMessage As Boolean
#End Region

#Region "Functions and Subs"

    'Languange settings
    Private m_currentCulture As CultureInfo

    'StartDialog Splashscreen
    Private m_Splashscreen As FrmSplashScreen
#End Region


End Class
