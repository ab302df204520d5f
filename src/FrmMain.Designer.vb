Imports ObdeRa.devicelog

Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents TSButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuParaPopup As System.Windows.Forms.MenuItem
    Friend WithEvents PnlMainVerticalDeviderLeft As System.Windows.Forms.Panel
    Friend WithEvents PnlTextOnOrOffline As System.Windows.Forms.Panel
    Friend WithEvents PicEventsAlarmsView As System.Windows.Forms.PictureBox
    Friend WithEvents PicPatientView As System.Windows.Forms.PictureBox
    Friend WithEvents PicSettingsView As System.Windows.Forms.PictureBox
    Friend WithEvents PicCalendarView As System.Windows.Forms.PictureBox
    Friend WithEvents PicDataAndEventsView As System.Windows.Forms.PictureBox
    Friend WithEvents PicStatisticView As System.Windows.Forms.PictureBox
    Friend WithEvents PicTimesAndCountersView As System.Windows.Forms.PictureBox
    Friend WithEvents PicQuateno As System.Windows.Forms.PictureBox
    Friend WithEvents MnuSD_APCdelete As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAlertsNEvents As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSDInit As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSavePreset As System.Windows.Forms.MenuItem


    Public Sub New()
        MyBase.New()

        currentDomain = AppDomain.CurrentDomain
        m_therInfoViewOfCurDeviceAlreadyShown = False
        CancelDlg = False
        Protokoll_PDA = False
        m_LoadingCanceledByUser = False
        m_showErrorMessage = True

        Dim args As String() = Environment.GetCommandLineArgs()
        For Each arg As String In args
            If arg.Split("="c)(0).ToLower() = "/u" Then
                Dim packageName As String = arg.Split("="c)(1)
                Dim systemFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
                Dim startInfo As New ProcessStartInfo(systemFolder & "\msiexec.exe", "/i """ & packageName.Replace("""", "") & """")
                Process.Start(startInfo)
                Application.Exit()
                End
            End If
        Next

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        AddHandler currentDomain.UnhandledException, AddressOf OnUnhandledException
        AddHandler Application.ThreadException, AddressOf OnThreadException
        m_Splashscreen = New FrmSplashScreen()
        m_Splashscreen.Show()
        m_Splashscreen.Refresh()
        ' Under Mono the new window paints only once its messages are handled; the constructor
        ' pumps none before its 3 s wait.
        Application.DoEvents()
        Deklarationen.PRFrmMain = Me
        Deklarationen.Main()
        Text = Deklarationen.ProgName
        Icon = ObdeRa.gui.ViewUtils.GetEmbeddedIcon()
        log4net.Config.XmlConfigurator.ConfigureAndWatch(getUserConfigFile())
        m_currentCulture = CType(System.Threading.Thread.CurrentThread.CurrentCulture.Clone(), System.Globalization.CultureInfo)
        m_currentCulture.Calendar.TwoDigitYearMax = DateTime.Now.Year + 1
        System.Threading.Thread.CurrentThread.CurrentCulture = m_currentCulture
        DeviceModel.getInstance()
        log.InfoFormat(">> starting trendset, version: {0}", Application.ProductVersion)
        DefineColors()
        m_IniData = New IniData()
        ReadIniFile()
        ReadLanguageFile(CurrentLanguage)
        m_deviceFileData = DeviceFileData.RunningInstance
        m_SDwatchTimer = New System.Windows.Forms.Timer()
        OpenFileDlg = New System.Windows.Forms.OpenFileDialog()
        m_PrinterModel = New Printer(Me, Nothing)
        m_printingView = New FrmPrint(m_IniData, m_PrinterModel)
        m_DeviceSearcher = New DeviceSearcher(Me)
        m_progressView = New FrmProgress(Me)
        m_StartDialog = New FrmStart(Me)
        m_DeviceSearcher.startAutomaticDeviceSearchingThread()
        System.Threading.Thread.Sleep(3000)
    End Sub

    'Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not (DeviceModel.getInstance().PortCommunication Is Nothing) Then
                DeviceModel.getInstance().PortCommunication.RegularRequester.dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MnuViews As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCommunication As System.Windows.Forms.MenuItem
    Friend WithEvents MnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents MainMnu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPatient As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDeviceSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTherapy As System.Windows.Forms.MenuItem
    Friend WithEvents MnuData As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStatistic As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTimes As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLanguage As System.Windows.Forms.MenuItem
    Friend WithEvents MnuService As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLimits As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMSearch As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRead As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRestore As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MnuReal As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLogin As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLogout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuReadMemory As System.Windows.Forms.MenuItem

End Class
