Partial Public Class FrmMain
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.MainMnu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MnuFile = New System.Windows.Forms.MenuItem()
        Me.MnuOpen = New System.Windows.Forms.MenuItem()
        Me.MnuClose = New System.Windows.Forms.MenuItem()
        Me.MnuSave = New System.Windows.Forms.MenuItem()
        Me.MnuSaveAs = New System.Windows.Forms.MenuItem()
        Me.MnuSavePreset = New System.Windows.Forms.MenuItem()
        Me.MnuPrint = New System.Windows.Forms.MenuItem()
        Me.MnuExit = New System.Windows.Forms.MenuItem()
        Me.MnuViews = New System.Windows.Forms.MenuItem()
        Me.MnuPatient = New System.Windows.Forms.MenuItem()
        Me.MnuDeviceSettings = New System.Windows.Forms.MenuItem()
        Me.MnuTherapy = New System.Windows.Forms.MenuItem()
        Me.MnuData = New System.Windows.Forms.MenuItem()
        Me.MnuAlertsNEvents = New System.Windows.Forms.MenuItem()
        Me.MnuStatistic = New System.Windows.Forms.MenuItem()
        Me.MnuTimes = New System.Windows.Forms.MenuItem()
        Me.MnuReal = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MnuSettings = New System.Windows.Forms.MenuItem()
        Me.MnuLanguage = New System.Windows.Forms.MenuItem()
        Me.MnuService = New System.Windows.Forms.MenuItem()
        Me.MnuLogin = New System.Windows.Forms.MenuItem()
        Me.MnuLogout = New System.Windows.Forms.MenuItem()
        Me.MnuUpdate = New System.Windows.Forms.MenuItem()
        Me.MnuLimits = New System.Windows.Forms.MenuItem()
        Me.MnuParaPopup = New System.Windows.Forms.MenuItem()
        Me.MnuCommunication = New System.Windows.Forms.MenuItem()
        Me.MnuMSearch = New System.Windows.Forms.MenuItem()
        Me.MnuASearch = New System.Windows.Forms.MenuItem()
        Me.MnuRead = New System.Windows.Forms.MenuItem()
        Me.MnuReadMemory = New System.Windows.Forms.MenuItem()
        Me.MnuReadParameters = New System.Windows.Forms.MenuItem()
        Me.MnuReadPatientData = New System.Windows.Forms.MenuItem()
        Me.MnuRestore = New System.Windows.Forms.MenuItem()
        Me.MnuDeleteAndFactory = New System.Windows.Forms.MenuItem()
        Me.MnuDeleteMemory = New System.Windows.Forms.MenuItem()
        Me.MnuRestoreFactory = New System.Windows.Forms.MenuItem()
        Me.MnuDeletePatientData = New System.Windows.Forms.MenuItem()
        Me.MnuDATAbox = New System.Windows.Forms.MenuItem()
        Me.MnuSDsearch = New System.Windows.Forms.MenuItem()
        Me.MnuSDInit = New System.Windows.Forms.MenuItem()
        Me.MnuSDFormat = New System.Windows.Forms.MenuItem()
        Me.MnuSD_APCdelete = New System.Windows.Forms.MenuItem()
        Me.MnuInfo = New System.Windows.Forms.MenuItem()
        Me.MnuAbout = New System.Windows.Forms.MenuItem()
        Me.MnuHelp = New System.Windows.Forms.MenuItem()
        Me.SaveFileDlg = New System.Windows.Forms.SaveFileDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.PnlTop = New System.Windows.Forms.Panel()
        Me.PicHUL = New System.Windows.Forms.PictureBox()
        Me.PicQuateno = New System.Windows.Forms.PictureBox()
        Me.LblDeviceName = New System.Windows.Forms.Label()
        Me.LblActualView = New System.Windows.Forms.Label()
        Me.LblOnline = New System.Windows.Forms.Label()
        Me.PnlRedMenuLeft = New System.Windows.Forms.Panel()
        Me.PicTimesAndCountersView = New System.Windows.Forms.PictureBox()
        Me.PicPatientView = New System.Windows.Forms.PictureBox()
        Me.PicStatisticView = New System.Windows.Forms.PictureBox()
        Me.PicEventsAlarmsView = New System.Windows.Forms.PictureBox()
        Me.PicDataAndEventsView = New System.Windows.Forms.PictureBox()
        Me.PicSettingsView = New System.Windows.Forms.PictureBox()
        Me.PicCalendarView = New System.Windows.Forms.PictureBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripPanelUp = New System.Windows.Forms.ToolStripPanel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSButtonClose = New System.Windows.Forms.ToolStripButton()
        Me.TSButtonOpen = New System.Windows.Forms.ToolStripButton()
        Me.TSButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSButtonSearchDevice = New System.Windows.Forms.ToolStripButton()
        Me.TSButtonSDreading = New System.Windows.Forms.ToolStripButton()
        Me.TSButtonParaPopup = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSButtonPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPanelRight = New System.Windows.Forms.ToolStripPanel()
        Me.ToolStripPanelDown = New System.Windows.Forms.ToolStripPanel()
        Me.ToolStripPanelLeft = New System.Windows.Forms.ToolStripPanel()
        Me.PnlMainVerticalDeviderLeft = New System.Windows.Forms.Panel()
        Me.PnlTextOnOrOffline = New System.Windows.Forms.Panel()
        Me.PnlTop.SuspendLayout()
        CType(Me.PicHUL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicQuateno, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlRedMenuLeft.SuspendLayout()
        CType(Me.PicTimesAndCountersView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPatientView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicStatisticView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicEventsAlarmsView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDataAndEventsView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSettingsView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCalendarView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStripPanelUp.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.PnlMainVerticalDeviderLeft.SuspendLayout()
        Me.PnlTextOnOrOffline.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMnu1
        '
        Me.MainMnu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFile, Me.MnuViews, Me.MnuSettings, Me.MnuCommunication, Me.MnuDATAbox, Me.MnuInfo})
        '
        'MnuFile
        '
        Me.MnuFile.Index = 0
        Me.MnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuOpen, Me.MnuClose, Me.MnuSave, Me.MnuSaveAs, Me.MnuSavePreset, Me.MnuPrint, Me.MnuExit})
        Me.MnuFile.Text = "MnuFile"
        '
        'MnuOpen
        '
        Me.MnuOpen.Index = 0
        Me.MnuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.MnuOpen.Text = "MnuOpen"
        '
        'MnuClose
        '
        Me.MnuClose.Index = 1
        Me.MnuClose.Text = "MnuClose"
        '
        'MnuSave
        '
        Me.MnuSave.Index = 2
        Me.MnuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MnuSave.Text = "MnuSave"
        '
        'MnuSaveAs
        '
        Me.MnuSaveAs.Index = 3
        Me.MnuSaveAs.Text = "MnuSaveAs"
        '
        'MnuSavePreset
        '
        Me.MnuSavePreset.Index = 4
        Me.MnuSavePreset.Text = "MnuSavePreset"
        Me.MnuSavePreset.Visible = False
        '
        'MnuPrint
        '
        Me.MnuPrint.Index = 5
        Me.MnuPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MnuPrint.Text = "MnuPrint"
        '
        'MnuExit
        '
        Me.MnuExit.Index = 6
        Me.MnuExit.Text = "MnuExit"
        '
        'MnuViews
        '
        Me.MnuViews.Index = 1
        Me.MnuViews.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuPatient, Me.MnuDeviceSettings, Me.MnuTherapy, Me.MnuData, Me.MnuAlertsNEvents, Me.MnuStatistic, Me.MnuTimes, Me.MnuReal, Me.MenuItem1})
        Me.MnuViews.Text = "MnuViews"
        '
        'MnuPatient
        '
        Me.MnuPatient.Index = 0
        Me.MnuPatient.Text = "MnuPatient"
        '
        'MnuDeviceSettings
        '
        Me.MnuDeviceSettings.Index = 1
        Me.MnuDeviceSettings.Text = "MnuSettings"
        '
        'MnuTherapy
        '
        Me.MnuTherapy.Index = 2
        Me.MnuTherapy.Text = "MnuTherapy"
        '
        'MnuData
        '
        Me.MnuData.Index = 3
        Me.MnuData.Text = "MnuData"
        '
        'MnuAlertsNEvents
        '
        Me.MnuAlertsNEvents.Index = 4
        Me.MnuAlertsNEvents.Text = "MnuAlertsNEvents"
        '
        'MnuStatistic
        '
        Me.MnuStatistic.Index = 5
        Me.MnuStatistic.Text = "MnuStatistic"
        '
        'MnuTimes
        '
        Me.MnuTimes.Index = 6
        Me.MnuTimes.Text = "MnuTimes"
        '
        'MnuReal
        '
        Me.MnuReal.Index = 7
        Me.MnuReal.Text = "MnuReal"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 8
        Me.MenuItem1.Text = "-"
        '
        'MnuSettings
        '
        Me.MnuSettings.Index = 2
        Me.MnuSettings.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuLanguage, Me.MnuService, Me.MnuLimits, Me.MnuParaPopup})
        Me.MnuSettings.Text = "MnuSettings"
        '
        'MnuLanguage
        '
        Me.MnuLanguage.Index = 0
        Me.MnuLanguage.Text = "MnuLanguage"
        '
        'MnuService
        '
        Me.MnuService.Index = 1
        Me.MnuService.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuLogin, Me.MnuLogout, Me.MnuUpdate})
        Me.MnuService.Text = "MnuService"
        '
        'MnuLogin
        '
        Me.MnuLogin.Index = 0
        Me.MnuLogin.Text = "MnuLogin"
        '
        'MnuLogout
        '
        Me.MnuLogout.Index = 1
        Me.MnuLogout.Text = "MnuLogout"
        '
        'MnuUpdate
        '
        Me.MnuUpdate.Index = 2
        Me.MnuUpdate.Text = "MnuUpdate"
        '
        'MnuLimits
        '
        Me.MnuLimits.Index = 2
        Me.MnuLimits.Text = "MnuLimits"
        '
        'MnuParaPopup
        '
        Me.MnuParaPopup.Index = 3
        Me.MnuParaPopup.Text = "MnuParaPopup"
        '
        'MnuCommunication
        '
        Me.MnuCommunication.Index = 3
        Me.MnuCommunication.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuMSearch, Me.MnuASearch, Me.MnuRead, Me.MnuRestore})
        Me.MnuCommunication.Text = "MnuCommunication"
        '
        'MnuMSearch
        '
        Me.MnuMSearch.Index = 0
        Me.MnuMSearch.Text = "MnuMSearch"
        '
        'MnuASearch
        '
        Me.MnuASearch.Index = 1
        Me.MnuASearch.Text = "MnuASearch"
        '
        'MnuRead
        '
        Me.MnuRead.Index = 2
        Me.MnuRead.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuReadMemory, Me.MnuReadParameters, Me.MnuReadPatientData})
        Me.MnuRead.Text = "MnuRead"
        '
        'MnuReadMemory
        '
        Me.MnuReadMemory.Index = 0
        Me.MnuReadMemory.Text = "MnuReadMemory"
        '
        'MnuReadParameters
        '
        Me.MnuReadParameters.Index = 1
        Me.MnuReadParameters.Text = "MnuReadParameters"
        '
        'MnuReadPatientData
        '
        Me.MnuReadPatientData.Index = 2
        Me.MnuReadPatientData.Text = "MnuReadPatientData"
        '
        'MnuRestore
        '
        Me.MnuRestore.Index = 3
        Me.MnuRestore.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuDeleteAndFactory, Me.MnuDeleteMemory, Me.MnuRestoreFactory, Me.MnuDeletePatientData})
        Me.MnuRestore.Text = "MnuRestore"
        '
        'MnuDeleteAndFactory
        '
        Me.MnuDeleteAndFactory.Index = 0
        Me.MnuDeleteAndFactory.Text = "MnuDeleteAndFactory"
        '
        'MnuDeleteMemory
        '
        Me.MnuDeleteMemory.Index = 1
        Me.MnuDeleteMemory.Text = "MnuDeleteMemory"
        '
        'MnuRestoreFactory
        '
        Me.MnuRestoreFactory.Index = 2
        Me.MnuRestoreFactory.Text = "MnuRestoreFactory"
        '
        'MnuDeletePatientData
        '
        Me.MnuDeletePatientData.Index = 3
        Me.MnuDeletePatientData.Text = "MnuDeletePatientData"
        '
        'MnuDATAbox
        '
        Me.MnuDATAbox.Index = 4
        Me.MnuDATAbox.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuSDsearch, Me.MnuSDInit, Me.MnuSDFormat, Me.MnuSD_APCdelete})
        Me.MnuDATAbox.Text = "MnuSD-Card"
        '
        'MnuSDsearch
        '
        Me.MnuSDsearch.Index = 0
        Me.MnuSDsearch.Text = "MnuAutomaticSDSearch"
        '
        'MnuSDInit
        '
        Me.MnuSDInit.Index = 1
        Me.MnuSDInit.Text = "MnuInitSDCard"
        '
        'MnuSDFormat
        '
        Me.MnuSDFormat.Index = 2
        Me.MnuSDFormat.Text = "MnuFormatSDCard"
        '
        'MnuSD_APCdelete
        '
        Me.MnuSD_APCdelete.Index = 3
        Me.MnuSD_APCdelete.Text = "MnuAPCdelete"
        Me.MnuSD_APCdelete.Visible = False
        '
        'MnuInfo
        '
        Me.MnuInfo.Index = 5
        Me.MnuInfo.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAbout, Me.MnuHelp})
        Me.MnuInfo.Text = "MnuInfo"
        '
        'MnuAbout
        '
        Me.MnuAbout.Index = 0
        Me.MnuAbout.Text = "MnuAbout"
        '
        'MnuHelp
        '
        Me.MnuHelp.Index = 1
        Me.MnuHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.MnuHelp.Text = "MnuHelp"
        '
        'PnlTop
        '
        Me.PnlTop.BackColor = System.Drawing.SystemColors.Control
        Me.PnlTop.Controls.Add(Me.PicHUL)
        Me.PnlTop.Controls.Add(Me.PicQuateno)
        Me.PnlTop.Controls.Add(Me.LblDeviceName)
        Me.PnlTop.Controls.Add(Me.LblActualView)
        Me.PnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTop.Location = New System.Drawing.Point(160, 25)
        Me.PnlTop.Name = "PnlTop"
        Me.PnlTop.Padding = New System.Windows.Forms.Padding(3)
        Me.PnlTop.Size = New System.Drawing.Size(824, 37)
        Me.PnlTop.TabIndex = 45
        '
        'PicHUL
        '
        Me.PicHUL.Dock = System.Windows.Forms.DockStyle.Right
        Me.PicHUL.Image = CType(resources.GetObject("PicHUL.Image"), System.Drawing.Image)
        Me.PicHUL.Location = New System.Drawing.Point(472, 3)
        Me.PicHUL.Name = "PicHUL"
        Me.PicHUL.Size = New System.Drawing.Size(220, 31)
        Me.PicHUL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicHUL.TabIndex = 25
        Me.PicHUL.TabStop = False
        Me.PicHUL.Visible = False
        '
        'PicQuateno
        '
        Me.PicQuateno.Dock = System.Windows.Forms.DockStyle.Right
        Me.PicQuateno.Image = CType(resources.GetObject("PicQuateno.Image"), System.Drawing.Image)
        Me.PicQuateno.Location = New System.Drawing.Point(692, 3)
        Me.PicQuateno.Name = "PicQuateno"
        Me.PicQuateno.Size = New System.Drawing.Size(129, 31)
        Me.PicQuateno.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicQuateno.TabIndex = 0
        Me.PicQuateno.TabStop = False
        Me.PicQuateno.Visible = False
        '
        'LblDeviceName
        '
        Me.LblDeviceName.AutoSize = True
        Me.LblDeviceName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDeviceName.ForeColor = System.Drawing.Color.FromArgb(113, 111, 108)
        Me.LblDeviceName.Location = New System.Drawing.Point(292, 10)
        Me.LblDeviceName.Name = "LblDeviceName"
        Me.LblDeviceName.Size = New System.Drawing.Size(109, 20)
        Me.LblDeviceName.TabIndex = 26
        Me.LblDeviceName.Text = "DeviceName"
        Me.LblDeviceName.Visible = False
        '
        'LblActualView
        '
        Me.LblActualView.AutoSize = True
        Me.LblActualView.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblActualView.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblActualView.ForeColor = System.Drawing.Color.FromArgb(113, 111, 108)
        Me.LblActualView.Location = New System.Drawing.Point(3, 3)
        Me.LblActualView.Name = "LblActualView"
        Me.LblActualView.Padding = New System.Windows.Forms.Padding(7)
        Me.LblActualView.Size = New System.Drawing.Size(112, 34)
        Me.LblActualView.TabIndex = 4
        Me.LblActualView.Text = "ActualView"
        Me.LblActualView.Visible = False
        '
        'LblOnline
        '
        Me.LblOnline.AutoSize = True
        Me.LblOnline.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblOnline.Location = New System.Drawing.Point(41, 10)
        Me.LblOnline.Name = "LblOnline"
        Me.LblOnline.Size = New System.Drawing.Size(62, 20)
        Me.LblOnline.TabIndex = 3
        Me.LblOnline.Text = "Offline"
        Me.LblOnline.Visible = False
        '
        'PnlRedMenuLeft
        '
        Me.PnlRedMenuLeft.AutoSize = True
        Me.PnlRedMenuLeft.BackColor = System.Drawing.Color.FromArgb(150, 0, 0)
        Me.PnlRedMenuLeft.Controls.Add(Me.PicTimesAndCountersView)
        Me.PnlRedMenuLeft.Controls.Add(Me.PicPatientView)
        Me.PnlRedMenuLeft.Controls.Add(Me.PicStatisticView)
        Me.PnlRedMenuLeft.Controls.Add(Me.PicEventsAlarmsView)
        Me.PnlRedMenuLeft.Controls.Add(Me.PicDataAndEventsView)
        Me.PnlRedMenuLeft.Controls.Add(Me.PicSettingsView)
        Me.PnlRedMenuLeft.Controls.Add(Me.PicCalendarView)
        Me.PnlRedMenuLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlRedMenuLeft.Location = New System.Drawing.Point(0, 37)
        Me.PnlRedMenuLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.PnlRedMenuLeft.Name = "PnlRedMenuLeft"
        Me.PnlRedMenuLeft.Size = New System.Drawing.Size(160, 549)
        Me.PnlRedMenuLeft.TabIndex = 46
        Me.PnlRedMenuLeft.Tag = "0"
        '
        'PicTimesAndCountersView
        '
        Me.PicTimesAndCountersView.BackColor = System.Drawing.SystemColors.Control
        Me.PicTimesAndCountersView.BackgroundImage = CType(resources.GetObject("PicTimesAndCountersView.BackgroundImage"), System.Drawing.Image)
        Me.PicTimesAndCountersView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicTimesAndCountersView.Location = New System.Drawing.Point(44, 254)
        Me.PicTimesAndCountersView.Name = "PicTimesAndCountersView"
        Me.PicTimesAndCountersView.Size = New System.Drawing.Size(40, 40)
        Me.PicTimesAndCountersView.TabIndex = 66
        Me.PicTimesAndCountersView.TabStop = False
        Me.PicTimesAndCountersView.Visible = False
        '
        'PicPatientView
        '
        Me.PicPatientView.BackColor = System.Drawing.SystemColors.Control
        Me.PicPatientView.BackgroundImage = CType(resources.GetObject("PicPatientView.BackgroundImage"), System.Drawing.Image)
        Me.PicPatientView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicPatientView.Location = New System.Drawing.Point(44, 26)
        Me.PicPatientView.Name = "PicPatientView"
        Me.PicPatientView.Size = New System.Drawing.Size(40, 40)
        Me.PicPatientView.TabIndex = 61
        Me.PicPatientView.TabStop = False
        Me.PicPatientView.Visible = False
        '
        'PicStatisticView
        '
        Me.PicStatisticView.BackColor = System.Drawing.SystemColors.Control
        Me.PicStatisticView.BackgroundImage = CType(resources.GetObject("PicStatisticView.BackgroundImage"), System.Drawing.Image)
        Me.PicStatisticView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicStatisticView.Location = New System.Drawing.Point(44, 216)
        Me.PicStatisticView.Name = "PicStatisticView"
        Me.PicStatisticView.Size = New System.Drawing.Size(40, 40)
        Me.PicStatisticView.TabIndex = 65
        Me.PicStatisticView.TabStop = False
        Me.PicStatisticView.Visible = False
        '
        'PicEventsAlarmsView
        '
        Me.PicEventsAlarmsView.BackColor = System.Drawing.SystemColors.Control
        Me.PicEventsAlarmsView.BackgroundImage = CType(resources.GetObject("PicEventsAlarmsView.BackgroundImage"), System.Drawing.Image)
        Me.PicEventsAlarmsView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicEventsAlarmsView.Location = New System.Drawing.Point(44, 178)
        Me.PicEventsAlarmsView.Name = "PicEventsAlarmsView"
        Me.PicEventsAlarmsView.Size = New System.Drawing.Size(40, 40)
        Me.PicEventsAlarmsView.TabIndex = 60
        Me.PicEventsAlarmsView.TabStop = False
        Me.PicEventsAlarmsView.Visible = False
        '
        'PicDataAndEventsView
        '
        Me.PicDataAndEventsView.BackColor = System.Drawing.SystemColors.Control
        Me.PicDataAndEventsView.BackgroundImage = CType(resources.GetObject("PicDataAndEventsView.BackgroundImage"), System.Drawing.Image)
        Me.PicDataAndEventsView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicDataAndEventsView.Location = New System.Drawing.Point(44, 140)
        Me.PicDataAndEventsView.Name = "PicDataAndEventsView"
        Me.PicDataAndEventsView.Size = New System.Drawing.Size(40, 40)
        Me.PicDataAndEventsView.TabIndex = 64
        Me.PicDataAndEventsView.TabStop = False
        Me.PicDataAndEventsView.Visible = False
        '
        'PicSettingsView
        '
        Me.PicSettingsView.BackColor = System.Drawing.SystemColors.Control
        Me.PicSettingsView.BackgroundImage = CType(resources.GetObject("PicSettingsView.BackgroundImage"), System.Drawing.Image)
        Me.PicSettingsView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicSettingsView.Location = New System.Drawing.Point(44, 64)
        Me.PicSettingsView.Name = "PicSettingsView"
        Me.PicSettingsView.Size = New System.Drawing.Size(40, 40)
        Me.PicSettingsView.TabIndex = 62
        Me.PicSettingsView.TabStop = False
        Me.PicSettingsView.Visible = False
        '
        'PicCalendarView
        '
        Me.PicCalendarView.BackColor = System.Drawing.SystemColors.Control
        Me.PicCalendarView.BackgroundImage = CType(resources.GetObject("PicCalendarView.BackgroundImage"), System.Drawing.Image)
        Me.PicCalendarView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicCalendarView.Location = New System.Drawing.Point(44, 102)
        Me.PicCalendarView.Name = "PicCalendarView"
        Me.PicCalendarView.Size = New System.Drawing.Size(40, 40)
        Me.PicCalendarView.TabIndex = 63
        Me.PicCalendarView.TabStop = False
        Me.PicCalendarView.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 611)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(984, 0)
        Me.StatusStrip1.TabIndex = 48
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 0)
        Me.ToolStripStatusLabel1.Visible = False
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 15)
        Me.ToolStripProgressBar1.Visible = False
        '
        'ToolStripPanelUp
        '
        Me.ToolStripPanelUp.Controls.Add(Me.ToolStrip1)
        Me.ToolStripPanelUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStripPanelUp.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPanelUp.Name = "ToolStripPanelUp"
        Me.ToolStripPanelUp.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.ToolStripPanelUp.RowMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripPanelUp.Size = New System.Drawing.Size(984, 25)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSButtonClose, Me.TSButtonOpen, Me.TSButtonSave, Me.ToolStripSeparator1, Me.TSButtonSearchDevice, Me.TSButtonSDreading, Me.TSButtonParaPopup, Me.ToolStripSeparator2, Me.TSButtonPrint})
        Me.ToolStrip1.Location = New System.Drawing.Point(4, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(185, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'TSButtonClose
        '
        Me.TSButtonClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonClose.Image = CType(resources.GetObject("TSButtonClose.Image"), System.Drawing.Image)
        Me.TSButtonClose.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSButtonClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonClose.Name = "TSButtonClose"
        Me.TSButtonClose.Size = New System.Drawing.Size(23, 22)
        Me.TSButtonClose.Text = "close device session"
        '
        'TSButtonOpen
        '
        Me.TSButtonOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonOpen.Image = CType(resources.GetObject("TSButtonOpen.Image"), System.Drawing.Image)
        Me.TSButtonOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSButtonOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonOpen.Name = "TSButtonOpen"
        Me.TSButtonOpen.Size = New System.Drawing.Size(23, 22)
        Me.TSButtonOpen.Text = "Open File"
        '
        'TSButtonSave
        '
        Me.TSButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonSave.Image = CType(resources.GetObject("TSButtonSave.Image"), System.Drawing.Image)
        Me.TSButtonSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSButtonSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonSave.Name = "TSButtonSave"
        Me.TSButtonSave.Size = New System.Drawing.Size(23, 22)
        Me.TSButtonSave.Text = "Save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TSButtonSearchDevice
        '
        Me.TSButtonSearchDevice.BackColor = System.Drawing.SystemColors.Control
        Me.TSButtonSearchDevice.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TSButtonSearchDevice.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonSearchDevice.Image = CType(resources.GetObject("TSButtonSearchDevice.Image"), System.Drawing.Image)
        Me.TSButtonSearchDevice.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSButtonSearchDevice.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonSearchDevice.Name = "TSButtonSearchDevice"
        Me.TSButtonSearchDevice.Size = New System.Drawing.Size(23, 22)
        Me.TSButtonSearchDevice.Text = "Search Device"
        '
        'TSButtonSDreading
        '
        Me.TSButtonSDreading.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonSDreading.Image = CType(resources.GetObject("TSButtonSDreading.Image"), System.Drawing.Image)
        Me.TSButtonSDreading.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSButtonSDreading.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonSDreading.Name = "TSButtonSDreading"
        Me.TSButtonSDreading.Size = New System.Drawing.Size(23, 22)
        Me.TSButtonSDreading.Text = "Read from SD-Cart"
        '
        'TSButtonParaPopup
        '
        Me.TSButtonParaPopup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonParaPopup.Image = CType(resources.GetObject("TSButtonParaPopup.Image"), System.Drawing.Image)
        Me.TSButtonParaPopup.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSButtonParaPopup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonParaPopup.Name = "TSButtonParaPopup"
        Me.TSButtonParaPopup.Size = New System.Drawing.Size(23, 22)
        Me.TSButtonParaPopup.Text = " Parameter Popup"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSButtonPrint
        '
        Me.TSButtonPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonPrint.Image = CType(resources.GetObject("TSButtonPrint.Image"), System.Drawing.Image)
        Me.TSButtonPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSButtonPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonPrint.Name = "TSButtonPrint"
        Me.TSButtonPrint.Size = New System.Drawing.Size(23, 22)
        Me.TSButtonPrint.Text = "Print"
        '
        'ToolStripPanelRight
        '
        Me.ToolStripPanelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStripPanelRight.Location = New System.Drawing.Point(984, 0)
        Me.ToolStripPanelRight.Name = "ToolStripPanelRight"
        Me.ToolStripPanelRight.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.ToolStripPanelRight.RowMargin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.ToolStripPanelRight.Size = New System.Drawing.Size(0, 611)
        '
        'ToolStripPanelDown
        '
        Me.ToolStripPanelDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripPanelDown.Location = New System.Drawing.Point(0, 611)
        Me.ToolStripPanelDown.Name = "ToolStripPanelDown"
        Me.ToolStripPanelDown.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.ToolStripPanelDown.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ToolStripPanelDown.Size = New System.Drawing.Size(984, 0)
        '
        'ToolStripPanelLeft
        '
        Me.ToolStripPanelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStripPanelLeft.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPanelLeft.Name = "ToolStripPanelLeft"
        Me.ToolStripPanelLeft.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.ToolStripPanelLeft.RowMargin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.ToolStripPanelLeft.Size = New System.Drawing.Size(0, 611)
        '
        'PnlMainVerticalDeviderLeft
        '
        Me.PnlMainVerticalDeviderLeft.AutoSize = True
        Me.PnlMainVerticalDeviderLeft.Controls.Add(Me.PnlRedMenuLeft)
        Me.PnlMainVerticalDeviderLeft.Controls.Add(Me.PnlTextOnOrOffline)
        Me.PnlMainVerticalDeviderLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlMainVerticalDeviderLeft.Location = New System.Drawing.Point(0, 25)
        Me.PnlMainVerticalDeviderLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.PnlMainVerticalDeviderLeft.MinimumSize = New System.Drawing.Size(160, 0)
        Me.PnlMainVerticalDeviderLeft.Name = "PnlMainVerticalDeviderLeft"
        Me.PnlMainVerticalDeviderLeft.Size = New System.Drawing.Size(160, 586)
        Me.PnlMainVerticalDeviderLeft.TabIndex = 54
        '
        'PnlTextOnOrOffline
        '
        Me.PnlTextOnOrOffline.Controls.Add(Me.LblOnline)
        Me.PnlTextOnOrOffline.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTextOnOrOffline.Location = New System.Drawing.Point(0, 0)
        Me.PnlTextOnOrOffline.Name = "PnlTextOnOrOffline"
        Me.PnlTextOnOrOffline.Padding = New System.Windows.Forms.Padding(7)
        Me.PnlTextOnOrOffline.Size = New System.Drawing.Size(160, 37)
        Me.PnlTextOnOrOffline.TabIndex = 0
        '
        'FrmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(984, 611)
        Me.Controls.Add(Me.PnlTop)
        Me.Controls.Add(Me.PnlMainVerticalDeviderLeft)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStripPanelUp)
        Me.Controls.Add(Me.ToolStripPanelLeft)
        Me.Controls.Add(Me.ToolStripPanelRight)
        Me.Controls.Add(Me.ToolStripPanelDown)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMnu1
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FrmMain"
        Me.Text = "Form1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PnlTop.ResumeLayout(False)
        Me.PnlTop.PerformLayout()
        CType(Me.PicHUL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicQuateno, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlRedMenuLeft.ResumeLayout(False)
        CType(Me.PicTimesAndCountersView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPatientView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicStatisticView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicEventsAlarmsView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDataAndEventsView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSettingsView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCalendarView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStripPanelUp.ResumeLayout(False)
        Me.ToolStripPanelUp.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.PnlMainVerticalDeviderLeft.ResumeLayout(False)
        Me.PnlMainVerticalDeviderLeft.PerformLayout()
        Me.PnlTextOnOrOffline.ResumeLayout(False)
        Me.PnlTextOnOrOffline.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
