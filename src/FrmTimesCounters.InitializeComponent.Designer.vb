Option Strict Off
Option Explicit On

Partial Class FrmTimesCounters
	Inherits System.Windows.Forms.Form
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.LblTest = New System.Windows.Forms.Label
		Me.PnlCounter = New System.Windows.Forms.Panel
		Me.PnlStandByD = New System.Windows.Forms.Panel
		Me.CboStandByD = New System.Windows.Forms.ComboBox
		Me.LblStandByDValue = New System.Windows.Forms.Label
		Me.LblStandByD = New System.Windows.Forms.Label
		Me.PnlFilterAge = New System.Windows.Forms.Panel
		Me.TxtFilterAge = New System.Windows.Forms.TextBox
		Me.BtnFADelete = New System.Windows.Forms.Button
		Me.LblFilterAgeValue = New System.Windows.Forms.Label
		Me.LblFilterAge = New System.Windows.Forms.Label
		Me.PnlFilterD = New System.Windows.Forms.Panel
		Me.CboFilterD = New System.Windows.Forms.ComboBox
		Me.LblFilterDValue = New System.Windows.Forms.Label
		Me.LblFilterD = New System.Windows.Forms.Label
		Me.LblCounter = New System.Windows.Forms.Label
		Me.PnlBlowerD = New System.Windows.Forms.Panel
		Me.TxtBlowerD = New System.Windows.Forms.TextBox
		Me.CboBlowerD = New System.Windows.Forms.ComboBox
		Me.LblBlowerDValue = New System.Windows.Forms.Label
		Me.LblBlowerD = New System.Windows.Forms.Label
		Me.LblBlowerDS = New System.Windows.Forms.Label
		Me.PnlStandby = New System.Windows.Forms.Panel
		Me.TxtStandby = New System.Windows.Forms.TextBox
		Me.BtnSBDelete = New System.Windows.Forms.Button
		Me.LblStandbyValue = New System.Windows.Forms.Label
		Me.LblStandby = New System.Windows.Forms.Label
		Me.PnlBlowerR = New System.Windows.Forms.Panel
		Me.TxtBlowerR = New System.Windows.Forms.TextBox
		Me.BtnBlowerRDelete = New System.Windows.Forms.Button
		Me.LblBlowerRValue = New System.Windows.Forms.Label
		Me.LblBlowerR = New System.Windows.Forms.Label
		Me.PnlTherapy = New System.Windows.Forms.Panel
		Me.TxtTherapy = New System.Windows.Forms.TextBox
		Me.BtnTherapyDelete = New System.Windows.Forms.Button
		Me.LblTherapyValue = New System.Windows.Forms.Label
		Me.LblTherapy = New System.Windows.Forms.Label
		Me.PnlDTA = New System.Windows.Forms.Panel
		Me.PnlTime = New System.Windows.Forms.Panel
		Me.BtnSendPCTime = New System.Windows.Forms.Button
		Me.PnlDate = New System.Windows.Forms.Panel
		Me.LblDate = New System.Windows.Forms.Label
		Me.LblTime = New System.Windows.Forms.Label
		Me.LblDTA = New System.Windows.Forms.Label
		Me.PnlButtons = New System.Windows.Forms.Panel
		Me.BtnSensortest = New System.Windows.Forms.Button
		Me.BtnCalibration = New System.Windows.Forms.Button
		Me.BtnEndcheck = New System.Windows.Forms.Button
		Me.BtnADU = New System.Windows.Forms.Button
		Me.BtnReset = New System.Windows.Forms.Button
		Me.BtnSend = New System.Windows.Forms.Button
		Me.PnlSCounter = New System.Windows.Forms.Panel
		Me.BtnSCDelete = New System.Windows.Forms.Button
		Me.PnlSBlowerR = New System.Windows.Forms.Panel
		Me.TxtSBlowerR = New System.Windows.Forms.TextBox
		Me.LblSBlowerRValue = New System.Windows.Forms.Label
		Me.LblSBlowerR = New System.Windows.Forms.Label
		Me.PnlSStandby = New System.Windows.Forms.Panel
		Me.TxtSStandby = New System.Windows.Forms.TextBox
		Me.LblSStandbyValue = New System.Windows.Forms.Label
		Me.LblSStandby = New System.Windows.Forms.Label
		Me.LblSCounter = New System.Windows.Forms.Label
		Me.PnlInternal = New System.Windows.Forms.Panel
		Me.PnlResistanceOscillation = New System.Windows.Forms.Panel
		Me.ChkResistanceOscillation = New System.Windows.Forms.CheckBox
		Me.PnlInternMenu = New System.Windows.Forms.Panel
		Me.ChkInternMenuActive = New System.Windows.Forms.CheckBox
		Me.PnlInternDauerDeviceName = New System.Windows.Forms.Panel
		Me.CboInternDauerDeviceName = New System.Windows.Forms.ComboBox
		Me.LblInternDauerDeviceName = New System.Windows.Forms.Label
		Me.PnlSN = New System.Windows.Forms.Panel
		Me.TxtController = New System.Windows.Forms.TextBox
		Me.TxtSN = New System.Windows.Forms.TextBox
		Me.LblController = New System.Windows.Forms.Label
		Me.LblSN = New System.Windows.Forms.Label
		Me.PnlIStandbyD = New System.Windows.Forms.Panel
		Me.CboIStandbyD = New System.Windows.Forms.ComboBox
		Me.LblIStandbyD = New System.Windows.Forms.Label
		Me.PnlPCancel = New System.Windows.Forms.Panel
		Me.CboPCancel = New System.Windows.Forms.ComboBox
		Me.LblPCancel = New System.Windows.Forms.Label
		Me.PnlMC = New System.Windows.Forms.Panel
		Me.CboMC = New System.Windows.Forms.ComboBox
		Me.LblMC = New System.Windows.Forms.Label
		Me.PnlDTherapy = New System.Windows.Forms.Panel
		Me.CboDTherapy = New System.Windows.Forms.ComboBox
		Me.LblDTherapy = New System.Windows.Forms.Label
		Me.PnlDSVersion = New System.Windows.Forms.Panel
		Me.CboDSVersion = New System.Windows.Forms.ComboBox
		Me.LblDSVersion = New System.Windows.Forms.Label
		Me.PnlDIntro = New System.Windows.Forms.Panel
		Me.CboDIntro = New System.Windows.Forms.ComboBox
		Me.LblDIntro = New System.Windows.Forms.Label
		Me.PnlIBlowerR = New System.Windows.Forms.Panel
		Me.TxtIBlowerR = New System.Windows.Forms.TextBox
		Me.BtnIBlowerR = New System.Windows.Forms.Button
		Me.LblIBlowerRValue = New System.Windows.Forms.Label
		Me.LblIBlowerR = New System.Windows.Forms.Label
		Me.PnlIStandby = New System.Windows.Forms.Panel
		Me.TxtIStandby = New System.Windows.Forms.TextBox
		Me.BtnIStandby = New System.Windows.Forms.Button
		Me.LblIStandbyValue = New System.Windows.Forms.Label
		Me.LblIStandby = New System.Windows.Forms.Label
		Me.LblInternal = New System.Windows.Forms.Label
		Me.TimerNow = New System.Windows.Forms.Timer(Me.components)
		Me.PnlAlarm = New System.Windows.Forms.Panel
		Me.PnlSlumber = New System.Windows.Forms.Panel
		Me.BtnSlumber = New System.Windows.Forms.Button
		Me.LblSlumberOnOff = New System.Windows.Forms.Label
		Me.LblSlumberOn = New System.Windows.Forms.Label
		Me.PnlAlarmPara = New System.Windows.Forms.Panel
		Me.DTPAlarm = New System.Windows.Forms.DateTimePicker
		Me.LblAlarmTime = New System.Windows.Forms.Label
		Me.LblSlumber = New System.Windows.Forms.Label
		Me.CboSlumber = New System.Windows.Forms.ComboBox
		Me.PnlActiveAlarm = New System.Windows.Forms.Panel
		Me.ChkActiveAlarm = New System.Windows.Forms.CheckBox
		Me.LblAlarm = New System.Windows.Forms.Label
		Me.PnlSNSerivce = New System.Windows.Forms.Panel
		Me.LblSNService = New System.Windows.Forms.Label
		Me.PnlServicePnl = New System.Windows.Forms.Panel
		Me.BtnSNPnl = New System.Windows.Forms.Button
		Me.TxtSNPnl = New System.Windows.Forms.TextBox
		Me.LblSNPnl = New System.Windows.Forms.Label
		Me.PnlMenu = New System.Windows.Forms.Panel
		Me.LblMenuActive = New System.Windows.Forms.Label
		Me.PnlMenuActive = New System.Windows.Forms.Panel
		Me.ChkMenuActive = New System.Windows.Forms.CheckBox
		Me.ChkChangeAlarmParas = New System.Windows.Forms.CheckBox
		Me.PnlCounter.SuspendLayout()
		Me.PnlStandByD.SuspendLayout()
		Me.PnlFilterAge.SuspendLayout()
		Me.PnlFilterD.SuspendLayout()
		Me.PnlBlowerD.SuspendLayout()
		Me.PnlStandby.SuspendLayout()
		Me.PnlBlowerR.SuspendLayout()
		Me.PnlTherapy.SuspendLayout()
		Me.PnlDTA.SuspendLayout()
		Me.PnlTime.SuspendLayout()
		Me.PnlDate.SuspendLayout()
		Me.PnlButtons.SuspendLayout()
		Me.PnlSCounter.SuspendLayout()
		Me.PnlSBlowerR.SuspendLayout()
		Me.PnlSStandby.SuspendLayout()
		Me.PnlInternal.SuspendLayout()
		Me.PnlResistanceOscillation.SuspendLayout()
		Me.PnlInternMenu.SuspendLayout()
		Me.PnlInternDauerDeviceName.SuspendLayout()
		Me.PnlSN.SuspendLayout()
		Me.PnlIStandbyD.SuspendLayout()
		Me.PnlPCancel.SuspendLayout()
		Me.PnlMC.SuspendLayout()
		Me.PnlDTherapy.SuspendLayout()
		Me.PnlDSVersion.SuspendLayout()
		Me.PnlDIntro.SuspendLayout()
		Me.PnlIBlowerR.SuspendLayout()
		Me.PnlIStandby.SuspendLayout()
		Me.PnlAlarm.SuspendLayout()
		Me.PnlSlumber.SuspendLayout()
		Me.PnlAlarmPara.SuspendLayout()
		Me.PnlActiveAlarm.SuspendLayout()
		Me.PnlSNSerivce.SuspendLayout()
		Me.PnlServicePnl.SuspendLayout()
		Me.PnlMenu.SuspendLayout()
		Me.PnlMenuActive.SuspendLayout()
		Me.SuspendLayout()
		'
		'LblTest
		'
		Me.LblTest.AutoSize = True
		Me.LblTest.Location = New System.Drawing.Point(520, 480)
		Me.LblTest.Name = "LblTest"
		Me.LblTest.Size = New System.Drawing.Size(101, 13)
		Me.LblTest.TabIndex = 0
		Me.LblTest.Text = "Times and Counters"
		Me.LblTest.Visible = False
		'
		'PnlCounter
		'
		Me.PnlCounter.Controls.Add(Me.PnlStandByD)
		Me.PnlCounter.Controls.Add(Me.PnlFilterAge)
		Me.PnlCounter.Controls.Add(Me.PnlFilterD)
		Me.PnlCounter.Controls.Add(Me.LblCounter)
		Me.PnlCounter.Controls.Add(Me.PnlBlowerD)
		Me.PnlCounter.Controls.Add(Me.PnlStandby)
		Me.PnlCounter.Controls.Add(Me.PnlBlowerR)
		Me.PnlCounter.Controls.Add(Me.PnlTherapy)
		Me.PnlCounter.Location = New System.Drawing.Point(8, 0)
		Me.PnlCounter.Name = "PnlCounter"
		Me.PnlCounter.Size = New System.Drawing.Size(344, 280)
		Me.PnlCounter.TabIndex = 1
		Me.PnlCounter.Visible = False
		'
		'PnlStandByD
		'
		Me.PnlStandByD.Controls.Add(Me.CboStandByD)
		Me.PnlStandByD.Controls.Add(Me.LblStandByDValue)
		Me.PnlStandByD.Controls.Add(Me.LblStandByD)
		Me.PnlStandByD.Location = New System.Drawing.Point(8, 240)
		Me.PnlStandByD.Name = "PnlStandByD"
		Me.PnlStandByD.Size = New System.Drawing.Size(312, 32)
		Me.PnlStandByD.TabIndex = 7
		Me.PnlStandByD.Visible = False
		'
		'CboStandByD
		'
		Me.CboStandByD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboStandByD.Location = New System.Drawing.Point(168, 8)
		Me.CboStandByD.Name = "CboStandByD"
		Me.CboStandByD.Size = New System.Drawing.Size(96, 21)
		Me.CboStandByD.TabIndex = 2
		'
		'LblStandByDValue
		'
		Me.LblStandByDValue.Location = New System.Drawing.Point(120, 8)
		Me.LblStandByDValue.Name = "LblStandByDValue"
		Me.LblStandByDValue.Size = New System.Drawing.Size(24, 23)
		Me.LblStandByDValue.TabIndex = 1
		Me.LblStandByDValue.Text = "h"
		Me.LblStandByDValue.Visible = False
		'
		'LblStandByD
		'
		Me.LblStandByD.Location = New System.Drawing.Point(16, 8)
		Me.LblStandByD.Name = "LblStandByD"
		Me.LblStandByD.Size = New System.Drawing.Size(40, 23)
		Me.LblStandByD.TabIndex = 0
		Me.LblStandByD.Text = "Label1"
		'
		'PnlFilterAge
		'
		Me.PnlFilterAge.Controls.Add(Me.TxtFilterAge)
		Me.PnlFilterAge.Controls.Add(Me.BtnFADelete)
		Me.PnlFilterAge.Controls.Add(Me.LblFilterAgeValue)
		Me.PnlFilterAge.Controls.Add(Me.LblFilterAge)
		Me.PnlFilterAge.Location = New System.Drawing.Point(8, 80)
		Me.PnlFilterAge.Name = "PnlFilterAge"
		Me.PnlFilterAge.Size = New System.Drawing.Size(312, 32)
		Me.PnlFilterAge.TabIndex = 3
		'
		'TxtFilterAge
		'
		Me.TxtFilterAge.Location = New System.Drawing.Point(120, 8)
		Me.TxtFilterAge.MaxLength = 7
		Me.TxtFilterAge.Name = "TxtFilterAge"
		Me.TxtFilterAge.Size = New System.Drawing.Size(24, 20)
		Me.TxtFilterAge.TabIndex = 3
		'
		'BtnFADelete
		'
		Me.BtnFADelete.Location = New System.Drawing.Point(184, 8)
		Me.BtnFADelete.Name = "BtnFADelete"
		Me.BtnFADelete.Size = New System.Drawing.Size(104, 24)
		Me.BtnFADelete.TabIndex = 4
		Me.BtnFADelete.Text = "Button1"
		'
		'LblFilterAgeValue
		'
		Me.LblFilterAgeValue.Location = New System.Drawing.Point(88, 8)
		Me.LblFilterAgeValue.Name = "LblFilterAgeValue"
		Me.LblFilterAgeValue.Size = New System.Drawing.Size(56, 23)
		Me.LblFilterAgeValue.TabIndex = 1
		Me.LblFilterAgeValue.Text = "h"
		'
		'LblFilterAge
		'
		Me.LblFilterAge.Location = New System.Drawing.Point(8, 8)
		Me.LblFilterAge.Name = "LblFilterAge"
		Me.LblFilterAge.Size = New System.Drawing.Size(48, 23)
		Me.LblFilterAge.TabIndex = 0
		Me.LblFilterAge.Text = "Label1"
		'
		'PnlFilterD
		'
		Me.PnlFilterD.Controls.Add(Me.CboFilterD)
		Me.PnlFilterD.Controls.Add(Me.LblFilterDValue)
		Me.PnlFilterD.Controls.Add(Me.LblFilterD)
		Me.PnlFilterD.Location = New System.Drawing.Point(56, 8)
		Me.PnlFilterD.Name = "PnlFilterD"
		Me.PnlFilterD.Size = New System.Drawing.Size(264, 32)
		Me.PnlFilterD.TabIndex = 1
		'
		'CboFilterD
		'
		Me.CboFilterD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboFilterD.Location = New System.Drawing.Point(112, 8)
		Me.CboFilterD.Name = "CboFilterD"
		Me.CboFilterD.Size = New System.Drawing.Size(96, 21)
		Me.CboFilterD.TabIndex = 1
		'
		'LblFilterDValue
		'
		Me.LblFilterDValue.Location = New System.Drawing.Point(64, 8)
		Me.LblFilterDValue.Name = "LblFilterDValue"
		Me.LblFilterDValue.Size = New System.Drawing.Size(32, 23)
		Me.LblFilterDValue.TabIndex = 1
		Me.LblFilterDValue.Text = "h"
		'
		'LblFilterD
		'
		Me.LblFilterD.Location = New System.Drawing.Point(0, 8)
		Me.LblFilterD.Name = "LblFilterD"
		Me.LblFilterD.Size = New System.Drawing.Size(40, 23)
		Me.LblFilterD.TabIndex = 0
		Me.LblFilterD.Text = "Label1"
		'
		'LblCounter
		'
		Me.LblCounter.Location = New System.Drawing.Point(8, 8)
		Me.LblCounter.Name = "LblCounter"
		Me.LblCounter.Size = New System.Drawing.Size(40, 16)
		Me.LblCounter.TabIndex = 0
		Me.LblCounter.Text = "Counter"
		'
		'PnlBlowerD
		'
		Me.PnlBlowerD.Controls.Add(Me.TxtBlowerD)
		Me.PnlBlowerD.Controls.Add(Me.CboBlowerD)
		Me.PnlBlowerD.Controls.Add(Me.LblBlowerDValue)
		Me.PnlBlowerD.Controls.Add(Me.LblBlowerD)
		Me.PnlBlowerD.Controls.Add(Me.LblBlowerDS)
		Me.PnlBlowerD.Location = New System.Drawing.Point(8, 48)
		Me.PnlBlowerD.Name = "PnlBlowerD"
		Me.PnlBlowerD.Size = New System.Drawing.Size(312, 32)
		Me.PnlBlowerD.TabIndex = 2
		'
		'TxtBlowerD
		'
		Me.TxtBlowerD.Location = New System.Drawing.Point(153, 7)
		Me.TxtBlowerD.MaxLength = 5
		Me.TxtBlowerD.Name = "TxtBlowerD"
		Me.TxtBlowerD.Size = New System.Drawing.Size(74, 20)
		Me.TxtBlowerD.TabIndex = 4
		Me.TxtBlowerD.Visible = False
		'
		'CboBlowerD
		'
		Me.CboBlowerD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboBlowerD.Location = New System.Drawing.Point(240, 7)
		Me.CboBlowerD.Name = "CboBlowerD"
		Me.CboBlowerD.Size = New System.Drawing.Size(67, 21)
		Me.CboBlowerD.TabIndex = 2
		'
		'LblBlowerDValue
		'
		Me.LblBlowerDValue.Location = New System.Drawing.Point(120, 8)
		Me.LblBlowerDValue.Name = "LblBlowerDValue"
		Me.LblBlowerDValue.Size = New System.Drawing.Size(24, 23)
		Me.LblBlowerDValue.TabIndex = 1
		Me.LblBlowerDValue.Text = "h"
		'
		'LblBlowerD
		'
		Me.LblBlowerD.Location = New System.Drawing.Point(0, 8)
		Me.LblBlowerD.Name = "LblBlowerD"
		Me.LblBlowerD.Size = New System.Drawing.Size(40, 23)
		Me.LblBlowerD.TabIndex = 0
		Me.LblBlowerD.Text = "Label1"
		'
		'LblBlowerDS
		'
		Me.LblBlowerDS.Location = New System.Drawing.Point(64, 8)
		Me.LblBlowerDS.Name = "LblBlowerDS"
		Me.LblBlowerDS.Size = New System.Drawing.Size(40, 23)
		Me.LblBlowerDS.TabIndex = 3
		Me.LblBlowerDS.Text = "Label1"
		'
		'PnlStandby
		'
		Me.PnlStandby.Controls.Add(Me.TxtStandby)
		Me.PnlStandby.Controls.Add(Me.BtnSBDelete)
		Me.PnlStandby.Controls.Add(Me.LblStandbyValue)
		Me.PnlStandby.Controls.Add(Me.LblStandby)
		Me.PnlStandby.Location = New System.Drawing.Point(0, 120)
		Me.PnlStandby.Name = "PnlStandby"
		Me.PnlStandby.Size = New System.Drawing.Size(320, 32)
		Me.PnlStandby.TabIndex = 4
		'
		'TxtStandby
		'
		Me.TxtStandby.Location = New System.Drawing.Point(120, 6)
		Me.TxtStandby.MaxLength = 7
		Me.TxtStandby.Name = "TxtStandby"
		Me.TxtStandby.Size = New System.Drawing.Size(32, 20)
		Me.TxtStandby.TabIndex = 5
		'
		'BtnSBDelete
		'
		Me.BtnSBDelete.Location = New System.Drawing.Point(192, 0)
		Me.BtnSBDelete.Name = "BtnSBDelete"
		Me.BtnSBDelete.Size = New System.Drawing.Size(104, 24)
		Me.BtnSBDelete.TabIndex = 6
		Me.BtnSBDelete.Text = "Button1"
		'
		'LblStandbyValue
		'
		Me.LblStandbyValue.Location = New System.Drawing.Point(88, 8)
		Me.LblStandbyValue.Name = "LblStandbyValue"
		Me.LblStandbyValue.Size = New System.Drawing.Size(24, 23)
		Me.LblStandbyValue.TabIndex = 1
		Me.LblStandbyValue.Text = "h"
		'
		'LblStandby
		'
		Me.LblStandby.Location = New System.Drawing.Point(8, 8)
		Me.LblStandby.Name = "LblStandby"
		Me.LblStandby.Size = New System.Drawing.Size(48, 23)
		Me.LblStandby.TabIndex = 0
		Me.LblStandby.Text = "Label1"
		'
		'PnlBlowerR
		'
		Me.PnlBlowerR.Controls.Add(Me.TxtBlowerR)
		Me.PnlBlowerR.Controls.Add(Me.BtnBlowerRDelete)
		Me.PnlBlowerR.Controls.Add(Me.LblBlowerRValue)
		Me.PnlBlowerR.Controls.Add(Me.LblBlowerR)
		Me.PnlBlowerR.Location = New System.Drawing.Point(0, 160)
		Me.PnlBlowerR.Name = "PnlBlowerR"
		Me.PnlBlowerR.Size = New System.Drawing.Size(336, 32)
		Me.PnlBlowerR.TabIndex = 5
		'
		'TxtBlowerR
		'
		Me.TxtBlowerR.Location = New System.Drawing.Point(120, 6)
		Me.TxtBlowerR.MaxLength = 7
		Me.TxtBlowerR.Name = "TxtBlowerR"
		Me.TxtBlowerR.Size = New System.Drawing.Size(32, 20)
		Me.TxtBlowerR.TabIndex = 7
		'
		'BtnBlowerRDelete
		'
		Me.BtnBlowerRDelete.Location = New System.Drawing.Point(200, 8)
		Me.BtnBlowerRDelete.Name = "BtnBlowerRDelete"
		Me.BtnBlowerRDelete.Size = New System.Drawing.Size(104, 24)
		Me.BtnBlowerRDelete.TabIndex = 8
		Me.BtnBlowerRDelete.Text = "Button1"
		'
		'LblBlowerRValue
		'
		Me.LblBlowerRValue.Location = New System.Drawing.Point(88, 8)
		Me.LblBlowerRValue.Name = "LblBlowerRValue"
		Me.LblBlowerRValue.Size = New System.Drawing.Size(16, 23)
		Me.LblBlowerRValue.TabIndex = 1
		Me.LblBlowerRValue.Text = "h"
		'
		'LblBlowerR
		'
		Me.LblBlowerR.Location = New System.Drawing.Point(8, 8)
		Me.LblBlowerR.Name = "LblBlowerR"
		Me.LblBlowerR.Size = New System.Drawing.Size(48, 23)
		Me.LblBlowerR.TabIndex = 0
		Me.LblBlowerR.Text = "Label1"
		'
		'PnlTherapy
		'
		Me.PnlTherapy.Controls.Add(Me.TxtTherapy)
		Me.PnlTherapy.Controls.Add(Me.BtnTherapyDelete)
		Me.PnlTherapy.Controls.Add(Me.LblTherapyValue)
		Me.PnlTherapy.Controls.Add(Me.LblTherapy)
		Me.PnlTherapy.Location = New System.Drawing.Point(0, 200)
		Me.PnlTherapy.Name = "PnlTherapy"
		Me.PnlTherapy.Size = New System.Drawing.Size(320, 32)
		Me.PnlTherapy.TabIndex = 6
		'
		'TxtTherapy
		'
		Me.TxtTherapy.Location = New System.Drawing.Point(120, 0)
		Me.TxtTherapy.MaxLength = 7
		Me.TxtTherapy.Name = "TxtTherapy"
		Me.TxtTherapy.Size = New System.Drawing.Size(24, 20)
		Me.TxtTherapy.TabIndex = 9
		'
		'BtnTherapyDelete
		'
		Me.BtnTherapyDelete.Location = New System.Drawing.Point(184, 0)
		Me.BtnTherapyDelete.Name = "BtnTherapyDelete"
		Me.BtnTherapyDelete.Size = New System.Drawing.Size(104, 24)
		Me.BtnTherapyDelete.TabIndex = 10
		Me.BtnTherapyDelete.Text = "Button1"
		'
		'LblTherapyValue
		'
		Me.LblTherapyValue.Location = New System.Drawing.Point(88, 8)
		Me.LblTherapyValue.Name = "LblTherapyValue"
		Me.LblTherapyValue.Size = New System.Drawing.Size(16, 23)
		Me.LblTherapyValue.TabIndex = 1
		Me.LblTherapyValue.Text = "h"
		'
		'LblTherapy
		'
		Me.LblTherapy.Location = New System.Drawing.Point(8, 8)
		Me.LblTherapy.Name = "LblTherapy"
		Me.LblTherapy.Size = New System.Drawing.Size(48, 23)
		Me.LblTherapy.TabIndex = 0
		Me.LblTherapy.Text = "Label1"
		'
		'PnlDTA
		'
		Me.PnlDTA.BackColor = System.Drawing.Color.Transparent
		Me.PnlDTA.Controls.Add(Me.PnlTime)
		Me.PnlDTA.Controls.Add(Me.PnlDate)
		Me.PnlDTA.Controls.Add(Me.LblDTA)
		Me.PnlDTA.Location = New System.Drawing.Point(384, 0)
		Me.PnlDTA.Name = "PnlDTA"
		Me.PnlDTA.Size = New System.Drawing.Size(368, 136)
		Me.PnlDTA.TabIndex = 2
		Me.PnlDTA.Visible = False
		'
		'PnlTime
		'
		Me.PnlTime.Controls.Add(Me.BtnSendPCTime)
		Me.PnlTime.Location = New System.Drawing.Point(8, 64)
		Me.PnlTime.Name = "PnlTime"
		Me.PnlTime.Size = New System.Drawing.Size(320, 32)
		Me.PnlTime.TabIndex = 8
		'
		'BtnSendPCTime
		'
		Me.BtnSendPCTime.Location = New System.Drawing.Point(224, 5)
		Me.BtnSendPCTime.Name = "BtnSendPCTime"
		Me.BtnSendPCTime.Size = New System.Drawing.Size(75, 23)
		Me.BtnSendPCTime.TabIndex = 11
		Me.BtnSendPCTime.Text = "Send Computer Time"
		'
		'PnlDate
		'
		Me.PnlDate.Controls.Add(Me.LblDate)
		Me.PnlDate.Controls.Add(Me.LblTime)
		Me.PnlDate.Location = New System.Drawing.Point(8, 24)
		Me.PnlDate.Name = "PnlDate"
		Me.PnlDate.Size = New System.Drawing.Size(320, 32)
		Me.PnlDate.TabIndex = 7
		'
		'LblDate
		'
		Me.LblDate.Location = New System.Drawing.Point(8, 8)
		Me.LblDate.Name = "LblDate"
		Me.LblDate.Size = New System.Drawing.Size(48, 23)
		Me.LblDate.TabIndex = 1
		Me.LblDate.Text = "Label1"
		'
		'LblTime
		'
		Me.LblTime.Location = New System.Drawing.Point(160, 8)
		Me.LblTime.Name = "LblTime"
		Me.LblTime.Size = New System.Drawing.Size(48, 23)
		Me.LblTime.TabIndex = 12
		Me.LblTime.Text = "Label1"
		'
		'LblDTA
		'
		Me.LblDTA.Location = New System.Drawing.Point(8, 8)
		Me.LblDTA.Name = "LblDTA"
		Me.LblDTA.Size = New System.Drawing.Size(88, 16)
		Me.LblDTA.TabIndex = 0
		Me.LblDTA.Text = "Label1"
		'
		'PnlButtons
		'
		Me.PnlButtons.Controls.Add(Me.BtnSensortest)
		Me.PnlButtons.Controls.Add(Me.BtnCalibration)
		Me.PnlButtons.Controls.Add(Me.BtnEndcheck)
		Me.PnlButtons.Controls.Add(Me.BtnADU)
		Me.PnlButtons.Controls.Add(Me.BtnReset)
		Me.PnlButtons.Controls.Add(Me.BtnSend)
		Me.PnlButtons.Location = New System.Drawing.Point(19, 717)
		Me.PnlButtons.Name = "PnlButtons"
		Me.PnlButtons.Size = New System.Drawing.Size(632, 40)
		Me.PnlButtons.TabIndex = 5
		Me.PnlButtons.Visible = False
		'
		'BtnSensortest
		'
		Me.BtnSensortest.Location = New System.Drawing.Point(466, 8)
		Me.BtnSensortest.Name = "BtnSensortest"
		Me.BtnSensortest.Size = New System.Drawing.Size(75, 23)
		Me.BtnSensortest.TabIndex = 36
		Me.BtnSensortest.Text = "Sensortest"
		Me.BtnSensortest.Visible = False
		'
		'BtnCalibration
		'
		Me.BtnCalibration.Location = New System.Drawing.Point(279, 9)
		Me.BtnCalibration.Name = "BtnCalibration"
		Me.BtnCalibration.Size = New System.Drawing.Size(75, 23)
		Me.BtnCalibration.TabIndex = 34
		Me.BtnCalibration.Text = "calibration"
		Me.BtnCalibration.Visible = False
		'
		'BtnEndcheck
		'
		Me.BtnEndcheck.Location = New System.Drawing.Point(376, 8)
		Me.BtnEndcheck.Name = "BtnEndcheck"
		Me.BtnEndcheck.Size = New System.Drawing.Size(75, 23)
		Me.BtnEndcheck.TabIndex = 35
		Me.BtnEndcheck.Text = "endcheck"
		'
		'BtnADU
		'
		Me.BtnADU.Location = New System.Drawing.Point(184, 8)
		Me.BtnADU.Name = "BtnADU"
		Me.BtnADU.Size = New System.Drawing.Size(75, 23)
		Me.BtnADU.TabIndex = 33
		Me.BtnADU.Text = "ADU"
		'
		'BtnReset
		'
		Me.BtnReset.Location = New System.Drawing.Point(96, 8)
		Me.BtnReset.Name = "BtnReset"
		Me.BtnReset.Size = New System.Drawing.Size(75, 23)
		Me.BtnReset.TabIndex = 32
		Me.BtnReset.Text = "reset"
		'
		'BtnSend
		'
		Me.BtnSend.Location = New System.Drawing.Point(8, 8)
		Me.BtnSend.Name = "BtnSend"
		Me.BtnSend.Size = New System.Drawing.Size(75, 23)
		Me.BtnSend.TabIndex = 31
		Me.BtnSend.Text = "send"
		'
		'PnlSCounter
		'
		Me.PnlSCounter.Controls.Add(Me.BtnSCDelete)
		Me.PnlSCounter.Controls.Add(Me.PnlSBlowerR)
		Me.PnlSCounter.Controls.Add(Me.PnlSStandby)
		Me.PnlSCounter.Controls.Add(Me.LblSCounter)
		Me.PnlSCounter.Location = New System.Drawing.Point(12, 335)
		Me.PnlSCounter.Name = "PnlSCounter"
		Me.PnlSCounter.Size = New System.Drawing.Size(528, 72)
		Me.PnlSCounter.TabIndex = 3
		Me.PnlSCounter.Visible = False
		'
		'BtnSCDelete
		'
		Me.BtnSCDelete.Location = New System.Drawing.Point(168, 8)
		Me.BtnSCDelete.Name = "BtnSCDelete"
		Me.BtnSCDelete.Size = New System.Drawing.Size(72, 16)
		Me.BtnSCDelete.TabIndex = 18
		Me.BtnSCDelete.Text = "Button1"
		'
		'PnlSBlowerR
		'
		Me.PnlSBlowerR.Controls.Add(Me.TxtSBlowerR)
		Me.PnlSBlowerR.Controls.Add(Me.LblSBlowerRValue)
		Me.PnlSBlowerR.Controls.Add(Me.LblSBlowerR)
		Me.PnlSBlowerR.Location = New System.Drawing.Point(240, 32)
		Me.PnlSBlowerR.Name = "PnlSBlowerR"
		Me.PnlSBlowerR.Size = New System.Drawing.Size(280, 32)
		Me.PnlSBlowerR.TabIndex = 2
		'
		'TxtSBlowerR
		'
		Me.TxtSBlowerR.Location = New System.Drawing.Point(144, 8)
		Me.TxtSBlowerR.MaxLength = 7
		Me.TxtSBlowerR.Name = "TxtSBlowerR"
		Me.TxtSBlowerR.Size = New System.Drawing.Size(100, 20)
		Me.TxtSBlowerR.TabIndex = 17
		'
		'LblSBlowerRValue
		'
		Me.LblSBlowerRValue.Location = New System.Drawing.Point(72, 8)
		Me.LblSBlowerRValue.Name = "LblSBlowerRValue"
		Me.LblSBlowerRValue.Size = New System.Drawing.Size(48, 16)
		Me.LblSBlowerRValue.TabIndex = 1
		Me.LblSBlowerRValue.Text = "Label1"
		'
		'LblSBlowerR
		'
		Me.LblSBlowerR.Location = New System.Drawing.Point(8, 16)
		Me.LblSBlowerR.Name = "LblSBlowerR"
		Me.LblSBlowerR.Size = New System.Drawing.Size(40, 16)
		Me.LblSBlowerR.TabIndex = 0
		Me.LblSBlowerR.Text = "Label1"
		'
		'PnlSStandby
		'
		Me.PnlSStandby.Controls.Add(Me.TxtSStandby)
		Me.PnlSStandby.Controls.Add(Me.LblSStandbyValue)
		Me.PnlSStandby.Controls.Add(Me.LblSStandby)
		Me.PnlSStandby.Location = New System.Drawing.Point(8, 32)
		Me.PnlSStandby.Name = "PnlSStandby"
		Me.PnlSStandby.Size = New System.Drawing.Size(216, 32)
		Me.PnlSStandby.TabIndex = 1
		'
		'TxtSStandby
		'
		Me.TxtSStandby.Location = New System.Drawing.Point(104, 8)
		Me.TxtSStandby.MaxLength = 7
		Me.TxtSStandby.Name = "TxtSStandby"
		Me.TxtSStandby.Size = New System.Drawing.Size(100, 20)
		Me.TxtSStandby.TabIndex = 16
		'
		'LblSStandbyValue
		'
		Me.LblSStandbyValue.Location = New System.Drawing.Point(48, 8)
		Me.LblSStandbyValue.Name = "LblSStandbyValue"
		Me.LblSStandbyValue.Size = New System.Drawing.Size(40, 23)
		Me.LblSStandbyValue.TabIndex = 1
		Me.LblSStandbyValue.Text = "Label1"
		'
		'LblSStandby
		'
		Me.LblSStandby.Location = New System.Drawing.Point(8, 16)
		Me.LblSStandby.Name = "LblSStandby"
		Me.LblSStandby.Size = New System.Drawing.Size(40, 8)
		Me.LblSStandby.TabIndex = 0
		Me.LblSStandby.Text = "Label1"
		'
		'LblSCounter
		'
		Me.LblSCounter.Location = New System.Drawing.Point(0, 8)
		Me.LblSCounter.Name = "LblSCounter"
		Me.LblSCounter.Size = New System.Drawing.Size(40, 23)
		Me.LblSCounter.TabIndex = 0
		Me.LblSCounter.Text = "Label1"
		'
		'PnlInternal
		'
		Me.PnlInternal.Controls.Add(Me.PnlResistanceOscillation)
		Me.PnlInternal.Controls.Add(Me.PnlInternMenu)
		Me.PnlInternal.Controls.Add(Me.PnlInternDauerDeviceName)
		Me.PnlInternal.Controls.Add(Me.PnlSN)
		Me.PnlInternal.Controls.Add(Me.PnlIStandbyD)
		Me.PnlInternal.Controls.Add(Me.PnlPCancel)
		Me.PnlInternal.Controls.Add(Me.PnlMC)
		Me.PnlInternal.Controls.Add(Me.PnlDTherapy)
		Me.PnlInternal.Controls.Add(Me.PnlDSVersion)
		Me.PnlInternal.Controls.Add(Me.PnlDIntro)
		Me.PnlInternal.Controls.Add(Me.PnlIBlowerR)
		Me.PnlInternal.Controls.Add(Me.PnlIStandby)
		Me.PnlInternal.Controls.Add(Me.LblInternal)
		Me.PnlInternal.Location = New System.Drawing.Point(16, 513)
		Me.PnlInternal.Name = "PnlInternal"
		Me.PnlInternal.Size = New System.Drawing.Size(802, 198)
		Me.PnlInternal.TabIndex = 4
		Me.PnlInternal.Visible = False
		'
		'PnlResistanceOscillation
		'
		Me.PnlResistanceOscillation.Controls.Add(Me.ChkResistanceOscillation)
		Me.PnlResistanceOscillation.Location = New System.Drawing.Point(496, 86)
		Me.PnlResistanceOscillation.Name = "PnlResistanceOscillation"
		Me.PnlResistanceOscillation.Size = New System.Drawing.Size(208, 32)
		Me.PnlResistanceOscillation.TabIndex = 13
		Me.PnlResistanceOscillation.Visible = False
		'
		'ChkResistanceOscillation
		'
		Me.ChkResistanceOscillation.Location = New System.Drawing.Point(3, 5)
		Me.ChkResistanceOscillation.Name = "ChkResistanceOscillation"
		Me.ChkResistanceOscillation.Size = New System.Drawing.Size(145, 24)
		Me.ChkResistanceOscillation.TabIndex = 21
		Me.ChkResistanceOscillation.Text = "deactivate Oscillation"
		'
		'PnlInternMenu
		'
		Me.PnlInternMenu.Controls.Add(Me.ChkInternMenuActive)
		Me.PnlInternMenu.Location = New System.Drawing.Point(496, 48)
		Me.PnlInternMenu.Name = "PnlInternMenu"
		Me.PnlInternMenu.Size = New System.Drawing.Size(208, 32)
		Me.PnlInternMenu.TabIndex = 12
		Me.PnlInternMenu.Visible = False
		'
		'ChkInternMenuActive
		'
		Me.ChkInternMenuActive.Location = New System.Drawing.Point(3, 5)
		Me.ChkInternMenuActive.Name = "ChkInternMenuActive"
		Me.ChkInternMenuActive.Size = New System.Drawing.Size(157, 24)
		Me.ChkInternMenuActive.TabIndex = 21
		Me.ChkInternMenuActive.Text = "Disable Complete Menu"
		'
		'PnlInternDauerDeviceName
		'
		Me.PnlInternDauerDeviceName.Controls.Add(Me.CboInternDauerDeviceName)
		Me.PnlInternDauerDeviceName.Controls.Add(Me.LblInternDauerDeviceName)
		Me.PnlInternDauerDeviceName.Location = New System.Drawing.Point(496, 8)
		Me.PnlInternDauerDeviceName.Name = "PnlInternDauerDeviceName"
		Me.PnlInternDauerDeviceName.Size = New System.Drawing.Size(208, 32)
		Me.PnlInternDauerDeviceName.TabIndex = 10
		Me.PnlInternDauerDeviceName.Visible = False
		'
		'CboInternDauerDeviceName
		'
		Me.CboInternDauerDeviceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboInternDauerDeviceName.Location = New System.Drawing.Point(120, 8)
		Me.CboInternDauerDeviceName.Name = "CboInternDauerDeviceName"
		Me.CboInternDauerDeviceName.Size = New System.Drawing.Size(80, 21)
		Me.CboInternDauerDeviceName.TabIndex = 19
		'
		'LblInternDauerDeviceName
		'
		Me.LblInternDauerDeviceName.Location = New System.Drawing.Point(0, 8)
		Me.LblInternDauerDeviceName.Name = "LblInternDauerDeviceName"
		Me.LblInternDauerDeviceName.Size = New System.Drawing.Size(100, 23)
		Me.LblInternDauerDeviceName.TabIndex = 0
		Me.LblInternDauerDeviceName.Text = "Label1"
		'
		'PnlSN
		'
		Me.PnlSN.Controls.Add(Me.TxtController)
		Me.PnlSN.Controls.Add(Me.TxtSN)
		Me.PnlSN.Controls.Add(Me.LblController)
		Me.PnlSN.Controls.Add(Me.LblSN)
		Me.PnlSN.Location = New System.Drawing.Point(224, 144)
		Me.PnlSN.Name = "PnlSN"
		Me.PnlSN.Size = New System.Drawing.Size(248, 32)
		Me.PnlSN.TabIndex = 9
		'
		'TxtController
		'
		Me.TxtController.Location = New System.Drawing.Point(176, 8)
		Me.TxtController.MaxLength = 16
		Me.TxtController.Name = "TxtController"
		Me.TxtController.Size = New System.Drawing.Size(32, 20)
		Me.TxtController.TabIndex = 30
		'
		'TxtSN
		'
		Me.TxtSN.Location = New System.Drawing.Point(80, 8)
		Me.TxtSN.MaxLength = 16
		Me.TxtSN.Name = "TxtSN"
		Me.TxtSN.Size = New System.Drawing.Size(24, 20)
		Me.TxtSN.TabIndex = 29
		'
		'LblController
		'
		Me.LblController.Location = New System.Drawing.Point(120, 8)
		Me.LblController.Name = "LblController"
		Me.LblController.Size = New System.Drawing.Size(64, 16)
		Me.LblController.TabIndex = 1
		Me.LblController.Text = "Label12"
		'
		'LblSN
		'
		Me.LblSN.Location = New System.Drawing.Point(8, 8)
		Me.LblSN.Name = "LblSN"
		Me.LblSN.Size = New System.Drawing.Size(72, 16)
		Me.LblSN.TabIndex = 0
		Me.LblSN.Text = "Label11"
		'
		'PnlIStandbyD
		'
		Me.PnlIStandbyD.Controls.Add(Me.CboIStandbyD)
		Me.PnlIStandbyD.Controls.Add(Me.LblIStandbyD)
		Me.PnlIStandbyD.Location = New System.Drawing.Point(224, 40)
		Me.PnlIStandbyD.Name = "PnlIStandbyD"
		Me.PnlIStandbyD.Size = New System.Drawing.Size(232, 32)
		Me.PnlIStandbyD.TabIndex = 6
		'
		'CboIStandbyD
		'
		Me.CboIStandbyD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboIStandbyD.Location = New System.Drawing.Point(120, 8)
		Me.CboIStandbyD.Name = "CboIStandbyD"
		Me.CboIStandbyD.Size = New System.Drawing.Size(80, 21)
		Me.CboIStandbyD.TabIndex = 24
		'
		'LblIStandbyD
		'
		Me.LblIStandbyD.Location = New System.Drawing.Point(8, 8)
		Me.LblIStandbyD.Name = "LblIStandbyD"
		Me.LblIStandbyD.Size = New System.Drawing.Size(100, 23)
		Me.LblIStandbyD.TabIndex = 0
		Me.LblIStandbyD.Text = "Label1"
		'
		'PnlPCancel
		'
		Me.PnlPCancel.Controls.Add(Me.CboPCancel)
		Me.PnlPCancel.Controls.Add(Me.LblPCancel)
		Me.PnlPCancel.Location = New System.Drawing.Point(224, 8)
		Me.PnlPCancel.Name = "PnlPCancel"
		Me.PnlPCancel.Size = New System.Drawing.Size(232, 32)
		Me.PnlPCancel.TabIndex = 5
		'
		'CboPCancel
		'
		Me.CboPCancel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboPCancel.Location = New System.Drawing.Point(120, 8)
		Me.CboPCancel.Name = "CboPCancel"
		Me.CboPCancel.Size = New System.Drawing.Size(80, 21)
		Me.CboPCancel.TabIndex = 23
		'
		'LblPCancel
		'
		Me.LblPCancel.Location = New System.Drawing.Point(8, 8)
		Me.LblPCancel.Name = "LblPCancel"
		Me.LblPCancel.Size = New System.Drawing.Size(100, 23)
		Me.LblPCancel.TabIndex = 0
		Me.LblPCancel.Text = "Label1"
		'
		'PnlMC
		'
		Me.PnlMC.Controls.Add(Me.CboMC)
		Me.PnlMC.Controls.Add(Me.LblMC)
		Me.PnlMC.Location = New System.Drawing.Point(8, 144)
		Me.PnlMC.Name = "PnlMC"
		Me.PnlMC.Size = New System.Drawing.Size(208, 32)
		Me.PnlMC.TabIndex = 4
		'
		'CboMC
		'
		Me.CboMC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboMC.Location = New System.Drawing.Point(120, 8)
		Me.CboMC.Name = "CboMC"
		Me.CboMC.Size = New System.Drawing.Size(80, 21)
		Me.CboMC.TabIndex = 22
		'
		'LblMC
		'
		Me.LblMC.Location = New System.Drawing.Point(0, 8)
		Me.LblMC.Name = "LblMC"
		Me.LblMC.Size = New System.Drawing.Size(100, 23)
		Me.LblMC.TabIndex = 0
		Me.LblMC.Text = "Label1"
		'
		'PnlDTherapy
		'
		Me.PnlDTherapy.Controls.Add(Me.CboDTherapy)
		Me.PnlDTherapy.Controls.Add(Me.LblDTherapy)
		Me.PnlDTherapy.Location = New System.Drawing.Point(8, 104)
		Me.PnlDTherapy.Name = "PnlDTherapy"
		Me.PnlDTherapy.Size = New System.Drawing.Size(208, 32)
		Me.PnlDTherapy.TabIndex = 3
		'
		'CboDTherapy
		'
		Me.CboDTherapy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboDTherapy.Location = New System.Drawing.Point(120, 8)
		Me.CboDTherapy.Name = "CboDTherapy"
		Me.CboDTherapy.Size = New System.Drawing.Size(80, 21)
		Me.CboDTherapy.TabIndex = 21
		'
		'LblDTherapy
		'
		Me.LblDTherapy.Location = New System.Drawing.Point(0, 8)
		Me.LblDTherapy.Name = "LblDTherapy"
		Me.LblDTherapy.Size = New System.Drawing.Size(100, 23)
		Me.LblDTherapy.TabIndex = 0
		Me.LblDTherapy.Text = "Label1"
		'
		'PnlDSVersion
		'
		Me.PnlDSVersion.Controls.Add(Me.CboDSVersion)
		Me.PnlDSVersion.Controls.Add(Me.LblDSVersion)
		Me.PnlDSVersion.Location = New System.Drawing.Point(8, 72)
		Me.PnlDSVersion.Name = "PnlDSVersion"
		Me.PnlDSVersion.Size = New System.Drawing.Size(208, 24)
		Me.PnlDSVersion.TabIndex = 2
		'
		'CboDSVersion
		'
		Me.CboDSVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboDSVersion.Location = New System.Drawing.Point(120, 8)
		Me.CboDSVersion.Name = "CboDSVersion"
		Me.CboDSVersion.Size = New System.Drawing.Size(80, 21)
		Me.CboDSVersion.TabIndex = 20
		'
		'LblDSVersion
		'
		Me.LblDSVersion.Location = New System.Drawing.Point(0, 8)
		Me.LblDSVersion.Name = "LblDSVersion"
		Me.LblDSVersion.Size = New System.Drawing.Size(100, 23)
		Me.LblDSVersion.TabIndex = 0
		Me.LblDSVersion.Text = "Label1"
		'
		'PnlDIntro
		'
		Me.PnlDIntro.Controls.Add(Me.CboDIntro)
		Me.PnlDIntro.Controls.Add(Me.LblDIntro)
		Me.PnlDIntro.Location = New System.Drawing.Point(8, 32)
		Me.PnlDIntro.Name = "PnlDIntro"
		Me.PnlDIntro.Size = New System.Drawing.Size(208, 32)
		Me.PnlDIntro.TabIndex = 1
		'
		'CboDIntro
		'
		Me.CboDIntro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboDIntro.Location = New System.Drawing.Point(120, 8)
		Me.CboDIntro.Name = "CboDIntro"
		Me.CboDIntro.Size = New System.Drawing.Size(80, 21)
		Me.CboDIntro.TabIndex = 19
		'
		'LblDIntro
		'
		Me.LblDIntro.Location = New System.Drawing.Point(0, 8)
		Me.LblDIntro.Name = "LblDIntro"
		Me.LblDIntro.Size = New System.Drawing.Size(100, 23)
		Me.LblDIntro.TabIndex = 0
		Me.LblDIntro.Text = "Label1"
		'
		'PnlIBlowerR
		'
		Me.PnlIBlowerR.Controls.Add(Me.TxtIBlowerR)
		Me.PnlIBlowerR.Controls.Add(Me.BtnIBlowerR)
		Me.PnlIBlowerR.Controls.Add(Me.LblIBlowerRValue)
		Me.PnlIBlowerR.Controls.Add(Me.LblIBlowerR)
		Me.PnlIBlowerR.Location = New System.Drawing.Point(224, 104)
		Me.PnlIBlowerR.Name = "PnlIBlowerR"
		Me.PnlIBlowerR.Size = New System.Drawing.Size(256, 32)
		Me.PnlIBlowerR.TabIndex = 8
		'
		'TxtIBlowerR
		'
		Me.TxtIBlowerR.Location = New System.Drawing.Point(96, 8)
		Me.TxtIBlowerR.MaxLength = 7
		Me.TxtIBlowerR.Name = "TxtIBlowerR"
		Me.TxtIBlowerR.Size = New System.Drawing.Size(24, 20)
		Me.TxtIBlowerR.TabIndex = 27
		'
		'BtnIBlowerR
		'
		Me.BtnIBlowerR.Location = New System.Drawing.Point(136, 8)
		Me.BtnIBlowerR.Name = "BtnIBlowerR"
		Me.BtnIBlowerR.Size = New System.Drawing.Size(104, 24)
		Me.BtnIBlowerR.TabIndex = 28
		Me.BtnIBlowerR.Text = "Button1"
		'
		'LblIBlowerRValue
		'
		Me.LblIBlowerRValue.Location = New System.Drawing.Point(64, 8)
		Me.LblIBlowerRValue.Name = "LblIBlowerRValue"
		Me.LblIBlowerRValue.Size = New System.Drawing.Size(24, 23)
		Me.LblIBlowerRValue.TabIndex = 1
		Me.LblIBlowerRValue.Text = "h"
		'
		'LblIBlowerR
		'
		Me.LblIBlowerR.Location = New System.Drawing.Point(8, 8)
		Me.LblIBlowerR.Name = "LblIBlowerR"
		Me.LblIBlowerR.Size = New System.Drawing.Size(48, 23)
		Me.LblIBlowerR.TabIndex = 0
		Me.LblIBlowerR.Text = "Label1"
		'
		'PnlIStandby
		'
		Me.PnlIStandby.Controls.Add(Me.TxtIStandby)
		Me.PnlIStandby.Controls.Add(Me.BtnIStandby)
		Me.PnlIStandby.Controls.Add(Me.LblIStandbyValue)
		Me.PnlIStandby.Controls.Add(Me.LblIStandby)
		Me.PnlIStandby.Location = New System.Drawing.Point(224, 72)
		Me.PnlIStandby.Name = "PnlIStandby"
		Me.PnlIStandby.Size = New System.Drawing.Size(248, 32)
		Me.PnlIStandby.TabIndex = 7
		'
		'TxtIStandby
		'
		Me.TxtIStandby.Location = New System.Drawing.Point(96, 8)
		Me.TxtIStandby.MaxLength = 7
		Me.TxtIStandby.Name = "TxtIStandby"
		Me.TxtIStandby.Size = New System.Drawing.Size(16, 20)
		Me.TxtIStandby.TabIndex = 25
		'
		'BtnIStandby
		'
		Me.BtnIStandby.Location = New System.Drawing.Point(128, 8)
		Me.BtnIStandby.Name = "BtnIStandby"
		Me.BtnIStandby.Size = New System.Drawing.Size(104, 24)
		Me.BtnIStandby.TabIndex = 26
		Me.BtnIStandby.Text = "Button1"
		'
		'LblIStandbyValue
		'
		Me.LblIStandbyValue.Location = New System.Drawing.Point(56, 8)
		Me.LblIStandbyValue.Name = "LblIStandbyValue"
		Me.LblIStandbyValue.Size = New System.Drawing.Size(24, 23)
		Me.LblIStandbyValue.TabIndex = 1
		Me.LblIStandbyValue.Text = "h"
		'
		'LblIStandby
		'
		Me.LblIStandby.Location = New System.Drawing.Point(8, 8)
		Me.LblIStandby.Name = "LblIStandby"
		Me.LblIStandby.Size = New System.Drawing.Size(48, 23)
		Me.LblIStandby.TabIndex = 0
		Me.LblIStandby.Text = "Label1"
		'
		'LblInternal
		'
		Me.LblInternal.Location = New System.Drawing.Point(8, 8)
		Me.LblInternal.Name = "LblInternal"
		Me.LblInternal.Size = New System.Drawing.Size(56, 16)
		Me.LblInternal.TabIndex = 0
		Me.LblInternal.Text = "Label1"
		'
		'TimerNow
		'
		Me.TimerNow.Interval = 1000
		'
		'PnlAlarm
		'
		Me.PnlAlarm.BackColor = System.Drawing.Color.Transparent
		Me.PnlAlarm.Controls.Add(Me.ChkChangeAlarmParas)
		Me.PnlAlarm.Controls.Add(Me.PnlSlumber)
		Me.PnlAlarm.Controls.Add(Me.PnlAlarmPara)
		Me.PnlAlarm.Controls.Add(Me.PnlActiveAlarm)
		Me.PnlAlarm.Controls.Add(Me.LblAlarm)
		Me.PnlAlarm.Location = New System.Drawing.Point(384, 160)
		Me.PnlAlarm.Name = "PnlAlarm"
		Me.PnlAlarm.Size = New System.Drawing.Size(367, 169)
		Me.PnlAlarm.TabIndex = 6
		Me.PnlAlarm.Visible = False
		'
		'PnlSlumber
		'
		Me.PnlSlumber.Controls.Add(Me.BtnSlumber)
		Me.PnlSlumber.Controls.Add(Me.LblSlumberOnOff)
		Me.PnlSlumber.Controls.Add(Me.LblSlumberOn)
		Me.PnlSlumber.Location = New System.Drawing.Point(16, 112)
		Me.PnlSlumber.Name = "PnlSlumber"
		Me.PnlSlumber.Size = New System.Drawing.Size(320, 32)
		Me.PnlSlumber.TabIndex = 12
		Me.PnlSlumber.Visible = False
		'
		'BtnSlumber
		'
		Me.BtnSlumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.BtnSlumber.Location = New System.Drawing.Point(216, 8)
		Me.BtnSlumber.Name = "BtnSlumber"
		Me.BtnSlumber.Size = New System.Drawing.Size(88, 16)
		Me.BtnSlumber.TabIndex = 2
		Me.BtnSlumber.Text = "BtnSlumber"
		'
		'LblSlumberOnOff
		'
		Me.LblSlumberOnOff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblSlumberOnOff.Location = New System.Drawing.Point(104, 8)
		Me.LblSlumberOnOff.Name = "LblSlumberOnOff"
		Me.LblSlumberOnOff.Size = New System.Drawing.Size(96, 16)
		Me.LblSlumberOnOff.TabIndex = 1
		Me.LblSlumberOnOff.Text = "LblSlumberOnOff"
		'
		'LblSlumberOn
		'
		Me.LblSlumberOn.Location = New System.Drawing.Point(8, 8)
		Me.LblSlumberOn.Name = "LblSlumberOn"
		Me.LblSlumberOn.Size = New System.Drawing.Size(64, 16)
		Me.LblSlumberOn.TabIndex = 0
		Me.LblSlumberOn.Text = "LblSlumber"
		'
		'PnlAlarmPara
		'
		Me.PnlAlarmPara.Controls.Add(Me.DTPAlarm)
		Me.PnlAlarmPara.Controls.Add(Me.LblAlarmTime)
		Me.PnlAlarmPara.Controls.Add(Me.LblSlumber)
		Me.PnlAlarmPara.Controls.Add(Me.CboSlumber)
		Me.PnlAlarmPara.Location = New System.Drawing.Point(16, 72)
		Me.PnlAlarmPara.Name = "PnlAlarmPara"
		Me.PnlAlarmPara.Size = New System.Drawing.Size(320, 32)
		Me.PnlAlarmPara.TabIndex = 11
		'
		'DTPAlarm
		'
		Me.DTPAlarm.CustomFormat = "HH:mm"
		Me.DTPAlarm.Format = System.Windows.Forms.DateTimePickerFormat.Custom
		Me.DTPAlarm.Location = New System.Drawing.Point(88, 8)
		Me.DTPAlarm.Name = "DTPAlarm"
		Me.DTPAlarm.ShowUpDown = True
		Me.DTPAlarm.Size = New System.Drawing.Size(72, 20)
		Me.DTPAlarm.TabIndex = 15
		Me.DTPAlarm.Value = New Date(2005, 10, 5, 7, 0, 0, 0)
		'
		'LblAlarmTime
		'
		Me.LblAlarmTime.Location = New System.Drawing.Point(8, 8)
		Me.LblAlarmTime.Name = "LblAlarmTime"
		Me.LblAlarmTime.Size = New System.Drawing.Size(56, 16)
		Me.LblAlarmTime.TabIndex = 14
		Me.LblAlarmTime.Text = "Label1"
		'
		'LblSlumber
		'
		Me.LblSlumber.Location = New System.Drawing.Point(184, 8)
		Me.LblSlumber.Name = "LblSlumber"
		Me.LblSlumber.Size = New System.Drawing.Size(48, 23)
		Me.LblSlumber.TabIndex = 0
		Me.LblSlumber.Text = "Label1"
		'
		'CboSlumber
		'
		Me.CboSlumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CboSlumber.Location = New System.Drawing.Point(248, 8)
		Me.CboSlumber.Name = "CboSlumber"
		Me.CboSlumber.Size = New System.Drawing.Size(56, 21)
		Me.CboSlumber.TabIndex = 13
		'
		'PnlActiveAlarm
		'
		Me.PnlActiveAlarm.Controls.Add(Me.ChkActiveAlarm)
		Me.PnlActiveAlarm.Location = New System.Drawing.Point(16, 40)
		Me.PnlActiveAlarm.Name = "PnlActiveAlarm"
		Me.PnlActiveAlarm.Size = New System.Drawing.Size(320, 26)
		Me.PnlActiveAlarm.TabIndex = 10
		'
		'ChkActiveAlarm
		'
		Me.ChkActiveAlarm.Location = New System.Drawing.Point(16, 3)
		Me.ChkActiveAlarm.Name = "ChkActiveAlarm"
		Me.ChkActiveAlarm.Size = New System.Drawing.Size(104, 24)
		Me.ChkActiveAlarm.TabIndex = 12
		Me.ChkActiveAlarm.Text = "CheckBox1"
		'
		'LblAlarm
		'
		Me.LblAlarm.Location = New System.Drawing.Point(8, 8)
		Me.LblAlarm.Name = "LblAlarm"
		Me.LblAlarm.Size = New System.Drawing.Size(88, 16)
		Me.LblAlarm.TabIndex = 1
		Me.LblAlarm.Text = "Wecker"
		'
		'PnlSNSerivce
		'
		Me.PnlSNSerivce.Controls.Add(Me.LblSNService)
		Me.PnlSNSerivce.Controls.Add(Me.PnlServicePnl)
		Me.PnlSNSerivce.Location = New System.Drawing.Point(12, 413)
		Me.PnlSNSerivce.Name = "PnlSNSerivce"
		Me.PnlSNSerivce.Size = New System.Drawing.Size(288, 80)
		Me.PnlSNSerivce.TabIndex = 7
		Me.PnlSNSerivce.Visible = False
		'
		'LblSNService
		'
		Me.LblSNService.Location = New System.Drawing.Point(8, 8)
		Me.LblSNService.Name = "LblSNService"
		Me.LblSNService.Size = New System.Drawing.Size(56, 16)
		Me.LblSNService.TabIndex = 11
		Me.LblSNService.Text = "Label1"
		'
		'PnlServicePnl
		'
		Me.PnlServicePnl.Controls.Add(Me.BtnSNPnl)
		Me.PnlServicePnl.Controls.Add(Me.TxtSNPnl)
		Me.PnlServicePnl.Controls.Add(Me.LblSNPnl)
		Me.PnlServicePnl.Location = New System.Drawing.Point(24, 32)
		Me.PnlServicePnl.Name = "PnlServicePnl"
		Me.PnlServicePnl.Size = New System.Drawing.Size(248, 32)
		Me.PnlServicePnl.TabIndex = 10
		'
		'BtnSNPnl
		'
		Me.BtnSNPnl.Location = New System.Drawing.Point(136, 8)
		Me.BtnSNPnl.Name = "BtnSNPnl"
		Me.BtnSNPnl.Size = New System.Drawing.Size(104, 16)
		Me.BtnSNPnl.TabIndex = 30
		Me.BtnSNPnl.Text = "Ok"
		'
		'TxtSNPnl
		'
		Me.TxtSNPnl.Location = New System.Drawing.Point(80, 8)
		Me.TxtSNPnl.MaxLength = 16
		Me.TxtSNPnl.Name = "TxtSNPnl"
		Me.TxtSNPnl.Size = New System.Drawing.Size(40, 20)
		Me.TxtSNPnl.TabIndex = 29
		'
		'LblSNPnl
		'
		Me.LblSNPnl.Location = New System.Drawing.Point(8, 8)
		Me.LblSNPnl.Name = "LblSNPnl"
		Me.LblSNPnl.Size = New System.Drawing.Size(72, 16)
		Me.LblSNPnl.TabIndex = 0
		Me.LblSNPnl.Text = "Label11"
		'
		'PnlMenu
		'
		Me.PnlMenu.Controls.Add(Me.LblMenuActive)
		Me.PnlMenu.Controls.Add(Me.PnlMenuActive)
		Me.PnlMenu.Location = New System.Drawing.Point(341, 421)
		Me.PnlMenu.Name = "PnlMenu"
		Me.PnlMenu.Size = New System.Drawing.Size(280, 40)
		Me.PnlMenu.TabIndex = 8
		Me.PnlMenu.Visible = False
		'
		'LblMenuActive
		'
		Me.LblMenuActive.Location = New System.Drawing.Point(24, 8)
		Me.LblMenuActive.Name = "LblMenuActive"
		Me.LblMenuActive.Size = New System.Drawing.Size(40, 16)
		Me.LblMenuActive.TabIndex = 3
		Me.LblMenuActive.Text = "Counter"
		'
		'PnlMenuActive
		'
		Me.PnlMenuActive.Controls.Add(Me.ChkMenuActive)
		Me.PnlMenuActive.Location = New System.Drawing.Point(112, 16)
		Me.PnlMenuActive.Name = "PnlMenuActive"
		Me.PnlMenuActive.Size = New System.Drawing.Size(152, 24)
		Me.PnlMenuActive.TabIndex = 2
		'
		'ChkMenuActive
		'
		Me.ChkMenuActive.Location = New System.Drawing.Point(16, 8)
		Me.ChkMenuActive.Name = "ChkMenuActive"
		Me.ChkMenuActive.Size = New System.Drawing.Size(80, 24)
		Me.ChkMenuActive.TabIndex = 0
		Me.ChkMenuActive.Text = "CheckBox1"
		'
		'ChkChangeAlarmParas
		'
		Me.ChkChangeAlarmParas.AutoSize = True
		Me.ChkChangeAlarmParas.Location = New System.Drawing.Point(166, 9)
		Me.ChkChangeAlarmParas.Name = "ChkChangeAlarmParas"
		Me.ChkChangeAlarmParas.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.ChkChangeAlarmParas.Size = New System.Drawing.Size(162, 17)
		Me.ChkChangeAlarmParas.TabIndex = 13
		Me.ChkChangeAlarmParas.Text = "Weckereinstellungen ändern"
		Me.ChkChangeAlarmParas.Visible = False
		'
		'FrmTimesCounters
		'
		Me.AutoScroll = True
		Me.AutoScrollMinSize = New System.Drawing.Size(700, 550)
		Me.ClientSize = New System.Drawing.Size(830, 765)
		Me.ControlBox = False
		Me.Controls.Add(Me.PnlMenu)
		Me.Controls.Add(Me.PnlSNSerivce)
		Me.Controls.Add(Me.PnlAlarm)
		Me.Controls.Add(Me.PnlInternal)
		Me.Controls.Add(Me.PnlSCounter)
		Me.Controls.Add(Me.PnlButtons)
		Me.Controls.Add(Me.PnlDTA)
		Me.Controls.Add(Me.PnlCounter)
		Me.Controls.Add(Me.LblTest)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.MinimumSize = New System.Drawing.Size(700, 550)
		Me.Name = "FrmTimesCounters"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "FrmTimesCounters"
		Me.PnlCounter.ResumeLayout(False)
		Me.PnlStandByD.ResumeLayout(False)
		Me.PnlFilterAge.ResumeLayout(False)
		Me.PnlFilterAge.PerformLayout()
		Me.PnlFilterD.ResumeLayout(False)
		Me.PnlBlowerD.ResumeLayout(False)
		Me.PnlBlowerD.PerformLayout()
		Me.PnlStandby.ResumeLayout(False)
		Me.PnlStandby.PerformLayout()
		Me.PnlBlowerR.ResumeLayout(False)
		Me.PnlBlowerR.PerformLayout()
		Me.PnlTherapy.ResumeLayout(False)
		Me.PnlTherapy.PerformLayout()
		Me.PnlDTA.ResumeLayout(False)
		Me.PnlTime.ResumeLayout(False)
		Me.PnlDate.ResumeLayout(False)
		Me.PnlButtons.ResumeLayout(False)
		Me.PnlSCounter.ResumeLayout(False)
		Me.PnlSBlowerR.ResumeLayout(False)
		Me.PnlSBlowerR.PerformLayout()
		Me.PnlSStandby.ResumeLayout(False)
		Me.PnlSStandby.PerformLayout()
		Me.PnlInternal.ResumeLayout(False)
		Me.PnlResistanceOscillation.ResumeLayout(False)
		Me.PnlInternMenu.ResumeLayout(False)
		Me.PnlInternDauerDeviceName.ResumeLayout(False)
		Me.PnlSN.ResumeLayout(False)
		Me.PnlSN.PerformLayout()
		Me.PnlIStandbyD.ResumeLayout(False)
		Me.PnlPCancel.ResumeLayout(False)
		Me.PnlMC.ResumeLayout(False)
		Me.PnlDTherapy.ResumeLayout(False)
		Me.PnlDSVersion.ResumeLayout(False)
		Me.PnlDIntro.ResumeLayout(False)
		Me.PnlIBlowerR.ResumeLayout(False)
		Me.PnlIBlowerR.PerformLayout()
		Me.PnlIStandby.ResumeLayout(False)
		Me.PnlIStandby.PerformLayout()
		Me.PnlAlarm.ResumeLayout(False)
		Me.PnlAlarm.PerformLayout()
		Me.PnlSlumber.ResumeLayout(False)
		Me.PnlAlarmPara.ResumeLayout(False)
		Me.PnlActiveAlarm.ResumeLayout(False)
		Me.PnlSNSerivce.ResumeLayout(False)
		Me.PnlServicePnl.ResumeLayout(False)
		Me.PnlServicePnl.PerformLayout()
		Me.PnlMenu.ResumeLayout(False)
		Me.PnlMenuActive.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
