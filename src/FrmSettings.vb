' Declares the settings window as a Windows Forms form, with the fields that hold its controls and
' the state used for drawing on a picture area. Most control fields come in sets that share a
' suffix, such as PnlDelay, LblDelay and CboDelay, or PnlPress1 to PnlPress6 with matching labels
' and combo boxes. Every control field is declared WithEvents, so its events can be bound with
' Handles clauses. The Curves region holds plain public values for picture bounds, step sizes,
' corner rectangles, a mouse point and several bitmaps with matching rectangles. Boolean and
' numeric fields start at False or zero, and object fields start at Nothing until assigned.
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Declarations"

  ''' <summary>
  ''' Shared, so one logger serves every instance of the form. Its name comes from the declaring
  ''' type found by reflection when the class is initialized, so the logger name follows the class
  ''' if the class is renamed.
  ''' </summary>
  Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region

    ''' <summary>
    ''' Typed as the IContainer interface and Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' IsInitialized and IsDesignViewRunning are Friend, so any code in the same assembly can read
    ''' or set them, and both start as False for each new form.
    ''' </summary>
    Friend IsInitialized As Boolean
    Friend IsDesignViewRunning As Boolean

    'Part of the Designer
    Friend WithEvents LblTest As System.Windows.Forms.Label
    ''' <summary>
    ''' Assigning a different control to any of these WithEvents fields detaches the Handles-bound
    ''' handlers from the old control and attaches them to the new one, so swapping a control at run
    ''' time keeps its event handling.
    ''' </summary>
    Friend WithEvents PnlDevice As System.Windows.Forms.Panel
    Friend WithEvents LblDevice As System.Windows.Forms.Label
    Friend WithEvents PnlMode As System.Windows.Forms.Panel
    Friend WithEvents LblMode As System.Windows.Forms.Label
    Friend WithEvents CboMode As System.Windows.Forms.ComboBox
    Friend WithEvents PnlLanguage As System.Windows.Forms.Panel
    Friend WithEvents CboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents LblLanguage As System.Windows.Forms.Label
    Friend WithEvents PnlMenuType As System.Windows.Forms.Panel
    Friend WithEvents CboMenuType As System.Windows.Forms.ComboBox
    Friend WithEvents LblMenuType As System.Windows.Forms.Label
    Friend WithEvents PnlThreshold As System.Windows.Forms.Panel
    Friend WithEvents CboThreshold As System.Windows.Forms.ComboBox
    Friend WithEvents LblThreshold As System.Windows.Forms.Label
    Friend WithEvents PnlDelay As System.Windows.Forms.Panel
    Friend WithEvents CboDelay As System.Windows.Forms.ComboBox
    Friend WithEvents LblDelay As System.Windows.Forms.Label
    Friend WithEvents PnlAutomatic As System.Windows.Forms.Panel
    Friend WithEvents LblAutomatic As System.Windows.Forms.Label
    Friend WithEvents LblAutomaticValue As System.Windows.Forms.Label
    Friend WithEvents BtnAutomatic As System.Windows.Forms.Button
    Friend WithEvents PnlPINActive As System.Windows.Forms.Panel
    Friend WithEvents ChkPINActive As System.Windows.Forms.CheckBox
    Friend WithEvents LblIntroText As System.Windows.Forms.Label
    Friend WithEvents TxtIntro1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtIntro2 As System.Windows.Forms.TextBox
    Friend WithEvents CboIntroText As System.Windows.Forms.ComboBox
    Friend WithEvents BtnReset As System.Windows.Forms.Button
    Friend WithEvents BtnSend As System.Windows.Forms.Button
    Friend WithEvents PnlTherapy As System.Windows.Forms.Panel
    Friend WithEvents LblMaskAlarm As System.Windows.Forms.Label
    Friend WithEvents CboAlarmDelay As System.Windows.Forms.ComboBox
    Friend WithEvents LblAlarmDelay As System.Windows.Forms.Label
    Friend WithEvents LblSoftstart As System.Windows.Forms.Label
    Friend WithEvents CboSTime As System.Windows.Forms.ComboBox
    Friend WithEvents LblSTime As System.Windows.Forms.Label
    Friend WithEvents CboMaskTest As System.Windows.Forms.ComboBox
    Friend WithEvents LblMaskTest As System.Windows.Forms.Label
    Friend WithEvents LblPressure As System.Windows.Forms.Label
    Friend WithEvents LblRespiration As System.Windows.Forms.Label
    Friend WithEvents PnlRespiration As System.Windows.Forms.Panel
    Friend WithEvents CboRsp2 As System.Windows.Forms.ComboBox
    Friend WithEvents LblRsp2 As System.Windows.Forms.Label
    Friend WithEvents CboRsp1 As System.Windows.Forms.ComboBox
    Friend WithEvents LblRsp1 As System.Windows.Forms.Label
    Friend WithEvents LblRsp4 As System.Windows.Forms.Label
    Friend WithEvents CboRsp3 As System.Windows.Forms.ComboBox
    Friend WithEvents LblRsp3 As System.Windows.Forms.Label
    Friend WithEvents PnlPressure As System.Windows.Forms.Panel
    Friend WithEvents CboPress2 As System.Windows.Forms.ComboBox
    Friend WithEvents LblPress2 As System.Windows.Forms.Label
    Friend WithEvents LblPress1 As System.Windows.Forms.Label
    Friend WithEvents CboPress4 As System.Windows.Forms.ComboBox
    Friend WithEvents LblPress4 As System.Windows.Forms.Label
    Friend WithEvents CboPress3 As System.Windows.Forms.ComboBox
    Friend WithEvents LblPress3 As System.Windows.Forms.Label
    Friend WithEvents CboSPress As System.Windows.Forms.ComboBox
    Friend WithEvents LblSPress As System.Windows.Forms.Label
    Friend WithEvents CboPressDiff As System.Windows.Forms.ComboBox
    Friend WithEvents LblPressDiff As System.Windows.Forms.Label
    Friend WithEvents PnlMaskAlarm As System.Windows.Forms.Panel
    Friend WithEvents LblMASwitch As System.Windows.Forms.Label
    Friend WithEvents PnlSoftstart As System.Windows.Forms.Panel
    Friend WithEvents PnlIntro1 As System.Windows.Forms.Panel
    Friend WithEvents PnlIntro2 As System.Windows.Forms.Panel
    Friend WithEvents PnlSelectIntro As System.Windows.Forms.Panel
    Friend WithEvents PnlSTime As System.Windows.Forms.Panel
    Friend WithEvents PnlSPress As System.Windows.Forms.Panel
    Friend WithEvents PnlMaskTest As System.Windows.Forms.Panel
    Friend WithEvents PnlMASwitch As System.Windows.Forms.Panel
    Friend WithEvents PnlAlarmDelay As System.Windows.Forms.Panel
    Friend WithEvents PnlPressDiff As System.Windows.Forms.Panel
    Friend WithEvents PnlPress4 As System.Windows.Forms.Panel
    Friend WithEvents PnlPress3 As System.Windows.Forms.Panel
    Friend WithEvents PnlPress2 As System.Windows.Forms.Panel
    Friend WithEvents PnlPress1 As System.Windows.Forms.Panel
    Friend WithEvents PnlRsp1 As System.Windows.Forms.Panel
    Friend WithEvents PnlRsp2 As System.Windows.Forms.Panel
    Friend WithEvents PnlRsp3 As System.Windows.Forms.Panel
    Friend WithEvents PnlRsp4 As System.Windows.Forms.Panel
    Friend WithEvents PnlGraphic As System.Windows.Forms.Panel
    Friend WithEvents PicDrawCanvas As System.Windows.Forms.PictureBox
    Friend WithEvents LblGraphic As System.Windows.Forms.Label
    Friend WithEvents PicAux1 As System.Windows.Forms.PictureBox
    Friend WithEvents PicAux2 As System.Windows.Forms.PictureBox
    Friend WithEvents PicAux3 As System.Windows.Forms.PictureBox
    Friend WithEvents PicAux4 As System.Windows.Forms.PictureBox
    Friend WithEvents PicAux5 As System.Windows.Forms.PictureBox
    Friend WithEvents PnlAccuracy As System.Windows.Forms.Panel
    Friend WithEvents LblAccuracy As System.Windows.Forms.Label
    Friend WithEvents CboAccuracy As System.Windows.Forms.ComboBox
    Friend WithEvents PnlHeating As System.Windows.Forms.Panel
    Friend WithEvents LblHeating As System.Windows.Forms.Label
    Friend WithEvents CboHeating As System.Windows.Forms.ComboBox
    Friend WithEvents PnlAux1 As System.Windows.Forms.Panel
    Friend WithEvents PnlAux2 As System.Windows.Forms.Panel
    Friend WithEvents PnlPress5 As System.Windows.Forms.Panel
    Friend WithEvents LblPress5 As System.Windows.Forms.Label
    Friend WithEvents CboPress5 As System.Windows.Forms.ComboBox
    Friend WithEvents LblRsp4Value As System.Windows.Forms.Label
    ''' <summary>
    ''' This is a Windows Forms timer, so its Tick event is raised on the UI thread and a handler
    ''' can touch the form's controls directly without Invoke.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PnlRampP As System.Windows.Forms.Panel
    Friend WithEvents CboRampP As System.Windows.Forms.ComboBox
    Friend WithEvents LblRampP As System.Windows.Forms.Label
    Friend WithEvents PnlPress6 As System.Windows.Forms.Panel
    Friend WithEvents LblPress6 As System.Windows.Forms.Label
    Friend WithEvents CboPress6 As System.Windows.Forms.ComboBox
    Friend WithEvents BtnPress5 As System.Windows.Forms.Button
    Friend WithEvents LblSwitchPress5 As System.Windows.Forms.Label
    Friend WithEvents LblUnit As System.Windows.Forms.Label
    Friend WithEvents CboUnit As System.Windows.Forms.ComboBox
    Friend WithEvents PnlUnit As System.Windows.Forms.Panel
    Friend WithEvents TxtPIN As System.Windows.Forms.TextBox
    Friend WithEvents PnlPINCode As System.Windows.Forms.Panel
    Friend WithEvents LblPINCode As System.Windows.Forms.Label
    Friend WithEvents TxtPINCode As System.Windows.Forms.TextBox
    Friend WithEvents CboAutomatic As System.Windows.Forms.ComboBox
    Friend WithEvents PnlAutoActivate As System.Windows.Forms.Panel
    Friend WithEvents ChkAuto As System.Windows.Forms.CheckBox
    Friend WithEvents PnlHeatingStep As System.Windows.Forms.Panel
    Friend WithEvents LblHeatingStep As System.Windows.Forms.Label

    ''' <summary>
    ''' Public, so any code holding a reference to the form can change it; it starts as False.
    ''' </summary>
    Public IsMouseDown As Boolean

    ''' <summary>
    ''' Private, so only code inside this class can read or change it; it starts as False.
    ''' </summary>
    Private IntroReadOnly As Boolean

#Region "Curves"

    ''' <summary>
    ''' Starts at 0 until assigned. Because it is a Single, dividing by it before assignment raises
    ''' no exception: 1 divided by 0 gives Infinity, and 0 divided by 0 gives NaN, and either value
    ''' spreads silently through later arithmetic.
    ''' </summary>
    Public m_ratioToKeep As Single

    ''' <summary>
    ''' Rectangle is a value type, so reading one of these into a local and changing the local
    ''' leaves the field unchanged. Each starts as Rectangle.Empty with zero width and height, for
    ''' which Contains returns False for every point.
    ''' </summary>
    Public TLRect As Rectangle
    Public TRRect As Rectangle
    Public BLRect As Rectangle
    Public BRRect As Rectangle

    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Public SelectedCurveIndex As Integer

    ''' <summary>
    ''' Graphics implements IDisposable, and a stored instance stays valid only while the surface it
    ''' was created for exists.
    ''' </summary>
    Public GraPnlGraphic As Graphics
    Public PicLeft As Integer
    Public PicTop As Integer
    Public PicWidth As Integer
    Public PicHeight As Integer
    ''' <summary>
    ''' StepX and StepY are Single, while the Pic fields are Integer. Mixing them yields a Single,
    ''' and converting back to Integer rounds halves to even: 3 times 2.5 gives 7.5, which becomes
    ''' 8, while 6.5 becomes 6.
    ''' </summary>
    Public StepX As Single
    Public StepY As Single
    ''' <summary>
    ''' A Const is implicitly Shared, so it is read as FrmSettings.ROIpressureRangeAboveBase without
    ''' an instance. Its value is compiled into callers, so callers in other assemblies must be
    ''' rebuilt when it changes.
    ''' </summary>
    Public Const ROIpressureRangeAboveBase As Integer = 4

    ''' <summary>
    ''' PointF is a value type with Single coordinates, and this field starts at (0, 0).
    ''' </summary>
    Public MousePoint As PointF
    ''' <summary>
    ''' The bitmaps are Nothing until assigned, and each one holds GDI+ resources released by
    ''' Dispose. VerBitmap1 to VerBitmap3 share numbering with VerRect1 to VerRect3, as HorBitmap1
    ''' and HorBitmap2 do with HorRect1 and HorRect2.
    ''' </summary>
    Public VerBitmap1 As Bitmap
    Public VerBitmap2 As Bitmap
    Public VerBitmap3 As Bitmap
    Public VerRect1 As Rectangle
    Public VerRect2 As Rectangle
    Public VerRect3 As Rectangle
    Public HorBitmap1 As Bitmap
    Public HorBitmap2 As Bitmap
    Public HorRect1 As Rectangle
    Public HorRect2 As Rectangle
    Public ImageRect As Rectangle
    ''' <summary>
    ''' Starts at 0 until assigned, like SelectedCurveIndex.
    ''' </summary>
    Public SelectedBitmapIndex As Integer

#End Region


End Class
