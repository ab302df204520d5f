Imports Tools
Imports ObdeRa.Pres_Tool
Imports ConstantConfig.Screen
Imports System.ComponentModel


Partial Class FrmSettings
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSettings))
        Me.LblTest = New System.Windows.Forms.Label
        Me.PnlDevice = New System.Windows.Forms.Panel
        Me.LblMask = New System.Windows.Forms.Label
        Me.LblPin = New System.Windows.Forms.Label
        Me.LblDisplay = New System.Windows.Forms.Label
        Me.PnlEDS = New System.Windows.Forms.Panel
        Me.LblEDS = New System.Windows.Forms.Label
        Me.CboEDS = New System.Windows.Forms.ComboBox
        Me.LblAuto = New System.Windows.Forms.Label
        Me.PnlAZV = New System.Windows.Forms.Panel
        Me.LblAZV = New System.Windows.Forms.Label
        Me.CboAZV = New System.Windows.Forms.ComboBox
        Me.PnlMaskType = New System.Windows.Forms.Panel
        Me.LblMaskType = New System.Windows.Forms.Label
        Me.CboMaskType = New System.Windows.Forms.ComboBox
        Me.PnlHeatingStep = New System.Windows.Forms.Panel
        Me.LblHeatingStep = New System.Windows.Forms.Label
        Me.CboHeatingStep = New System.Windows.Forms.ComboBox
        Me.PnlAutoActivate = New System.Windows.Forms.Panel
        Me.ChkAuto = New System.Windows.Forms.CheckBox
        Me.PnlPINCode = New System.Windows.Forms.Panel
        Me.TxtPINCode = New System.Windows.Forms.TextBox
        Me.LblPINCode = New System.Windows.Forms.Label
        Me.PnlAccuracy = New System.Windows.Forms.Panel
        Me.LblAccuracy = New System.Windows.Forms.Label
        Me.CboAccuracy = New System.Windows.Forms.ComboBox
        Me.PnlHeating = New System.Windows.Forms.Panel
        Me.LblHeating = New System.Windows.Forms.Label
        Me.CboHeating = New System.Windows.Forms.ComboBox
        Me.PnlSelectIntro = New System.Windows.Forms.Panel
        Me.CboIntroText = New System.Windows.Forms.ComboBox
        Me.PnlIntro2 = New System.Windows.Forms.Panel
        Me.LblIntrotext2 = New System.Windows.Forms.Label
        Me.TxtIntro2 = New System.Windows.Forms.TextBox
        Me.PnlIntro1 = New System.Windows.Forms.Panel
        Me.LblIntrotext1 = New System.Windows.Forms.Label
        Me.TxtIntro1 = New System.Windows.Forms.TextBox
        Me.PnlUnit = New System.Windows.Forms.Panel
        Me.CboUnit = New System.Windows.Forms.ComboBox
        Me.LblUnit = New System.Windows.Forms.Label
        Me.PnlPINActive = New System.Windows.Forms.Panel
        Me.ChkPINActive = New System.Windows.Forms.CheckBox
        Me.TxtPIN = New System.Windows.Forms.TextBox
        Me.PnlMode = New System.Windows.Forms.Panel
        Me.CboMode = New System.Windows.Forms.ComboBox
        Me.LblMode = New System.Windows.Forms.Label
        Me.LblDevice = New System.Windows.Forms.Label
        Me.PnlLanguage = New System.Windows.Forms.Panel
        Me.CboLanguage = New System.Windows.Forms.ComboBox
        Me.LblLanguage = New System.Windows.Forms.Label
        Me.PnlMenuType = New System.Windows.Forms.Panel
        Me.CboMenuType = New System.Windows.Forms.ComboBox
        Me.LblMenuType = New System.Windows.Forms.Label
        Me.PnlThreshold = New System.Windows.Forms.Panel
        Me.LblThreshold = New System.Windows.Forms.Label
        Me.CboThreshold = New System.Windows.Forms.ComboBox
        Me.PnlDelay = New System.Windows.Forms.Panel
        Me.LblDelay = New System.Windows.Forms.Label
        Me.CboDelay = New System.Windows.Forms.ComboBox
        Me.PnlAutomatic = New System.Windows.Forms.Panel
        Me.BtnAutomatic = New System.Windows.Forms.Button
        Me.CboAutomatic = New System.Windows.Forms.ComboBox
        Me.LblAutomatic = New System.Windows.Forms.Label
        Me.LblAutomaticValue = New System.Windows.Forms.Label
        Me.LblIntroText = New System.Windows.Forms.Label
        Me.PnlRampP = New System.Windows.Forms.Panel
        Me.CboRampP = New System.Windows.Forms.ComboBox
        Me.LblRampP = New System.Windows.Forms.Label
        Me.LblAlarmParameters = New System.Windows.Forms.Label
        Me.PnlAlarmApnea = New System.Windows.Forms.Panel
        Me.LblAlarmApnea = New System.Windows.Forms.Label
        Me.CboAlarmApnea = New System.Windows.Forms.ComboBox
        Me.PnlLMinVolume = New System.Windows.Forms.Panel
        Me.LblLMinVolume = New System.Windows.Forms.Label
        Me.CboLMinVolume = New System.Windows.Forms.ComboBox
        Me.PnlAlarmAirOutlet = New System.Windows.Forms.Panel
        Me.LblAlarmAirOutlet = New System.Windows.Forms.Label
        Me.CboAlarmAirOutlet = New System.Windows.Forms.ComboBox
        Me.PnlTherapy = New System.Windows.Forms.Panel
        Me.PnlFLEXsettings = New System.Windows.Forms.Panel
        Me.PnlFlexReset = New System.Windows.Forms.Panel
        Me.BtnFlexReset = New System.Windows.Forms.Button
        Me.LblFlexReset = New System.Windows.Forms.Label
        Me.PnlEFlexResistance = New System.Windows.Forms.Panel
        Me.LblEFlexResistance = New System.Windows.Forms.Label
        Me.CboEFlexResistance = New System.Windows.Forms.ComboBox
        Me.PnlMaxEFlex = New System.Windows.Forms.Panel
        Me.LblMaxEFlex = New System.Windows.Forms.Label
        Me.CboMaxEFlex = New System.Windows.Forms.ComboBox
        Me.PnlIFlexResistance = New System.Windows.Forms.Panel
        Me.CboIFlexResistance = New System.Windows.Forms.ComboBox
        Me.LblIFlexResistance = New System.Windows.Forms.Label
        Me.PnlMaxIFlex = New System.Windows.Forms.Panel
        Me.CboMaxIFlex = New System.Windows.Forms.ComboBox
        Me.LblMaxIFlex = New System.Windows.Forms.Label
        Me.LblFLEXSettings = New System.Windows.Forms.Label
        Me.PnlSoftstart = New System.Windows.Forms.Panel
        Me.PnlMaskTest = New System.Windows.Forms.Panel
        Me.LblMaskTest = New System.Windows.Forms.Label
        Me.CboMaskTest = New System.Windows.Forms.ComboBox
        Me.PnlSPress = New System.Windows.Forms.Panel
        Me.CboSPress = New System.Windows.Forms.ComboBox
        Me.LblSPress = New System.Windows.Forms.Label
        Me.PnlSTime = New System.Windows.Forms.Panel
        Me.CboSTime = New System.Windows.Forms.ComboBox
        Me.LblSTime = New System.Windows.Forms.Label
        Me.LblSoftstart = New System.Windows.Forms.Label
        Me.PnlMaskAlarm = New System.Windows.Forms.Panel
        Me.PnlPressDiff = New System.Windows.Forms.Panel
        Me.LblPressDiff = New System.Windows.Forms.Label
        Me.CboPressDiff = New System.Windows.Forms.ComboBox
        Me.PnlAlarmDelay = New System.Windows.Forms.Panel
        Me.CboAlarmDelay = New System.Windows.Forms.ComboBox
        Me.LblAlarmDelay = New System.Windows.Forms.Label
        Me.PnlMASwitch = New System.Windows.Forms.Panel
        Me.CboMaskAlertOnOff = New System.Windows.Forms.ComboBox
        Me.LblMASwitch = New System.Windows.Forms.Label
        Me.LblMaskAlarm = New System.Windows.Forms.Label
        Me.PnlRespiration = New System.Windows.Forms.Panel
        Me.PnlSafetyFrequency = New System.Windows.Forms.Panel
        Me.CboSafetyFrequency = New System.Windows.Forms.ComboBox
        Me.LblSafetyFrequency = New System.Windows.Forms.Label
        Me.PnlRsp4 = New System.Windows.Forms.Panel
        Me.LblRsp4Value = New System.Windows.Forms.Label
        Me.LblRsp4 = New System.Windows.Forms.Label
        Me.PnlRsp3 = New System.Windows.Forms.Panel
        Me.CboRsp3 = New System.Windows.Forms.ComboBox
        Me.LblRsp3 = New System.Windows.Forms.Label
        Me.PnlRsp2 = New System.Windows.Forms.Panel
        Me.CboRsp2 = New System.Windows.Forms.ComboBox
        Me.LblRsp2 = New System.Windows.Forms.Label
        Me.PnlRsp1 = New System.Windows.Forms.Panel
        Me.CboRsp1 = New System.Windows.Forms.ComboBox
        Me.LblRsp1 = New System.Windows.Forms.Label
        Me.LblRespiration = New System.Windows.Forms.Label
        Me.PnlPressure = New System.Windows.Forms.Panel
        Me.PnlEFLEX = New System.Windows.Forms.Panel
        Me.LblEFLEX = New System.Windows.Forms.Label
        Me.CboEFLEX = New System.Windows.Forms.ComboBox
        Me.PnlIFLEX = New System.Windows.Forms.Panel
        Me.LblIFLEX = New System.Windows.Forms.Label
        Me.CboIFLEX = New System.Windows.Forms.ComboBox
        Me.PnlMaxInspTime = New System.Windows.Forms.Panel
        Me.LblMaxInspTime = New System.Windows.Forms.Label
        Me.CboMaxInspTime = New System.Windows.Forms.ComboBox
        Me.PnlAddPressure = New System.Windows.Forms.Panel
        Me.LblAddPressure = New System.Windows.Forms.Label
        Me.CboAddPressure = New System.Windows.Forms.ComboBox
        Me.PnlMinInspTime = New System.Windows.Forms.Panel
        Me.LblMinInspTime = New System.Windows.Forms.Label
        Me.CboMinInspTime = New System.Windows.Forms.ComboBox
        Me.PnlPress6 = New System.Windows.Forms.Panel
        Me.LblPress6 = New System.Windows.Forms.Label
        Me.CboPress6 = New System.Windows.Forms.ComboBox
        Me.PnlPress5 = New System.Windows.Forms.Panel
        Me.LblSwitchPress5 = New System.Windows.Forms.Label
        Me.BtnPress5 = New System.Windows.Forms.Button
        Me.LblPress5 = New System.Windows.Forms.Label
        Me.CboPress5 = New System.Windows.Forms.ComboBox
        Me.PnlTVolume = New System.Windows.Forms.Panel
        Me.LblTVolume = New System.Windows.Forms.Label
        Me.CboTVolume = New System.Windows.Forms.ComboBox
        Me.PnlPress1 = New System.Windows.Forms.Panel
        Me.CboPress1 = New System.Windows.Forms.ComboBox
        Me.LblPress1 = New System.Windows.Forms.Label
        Me.PnlPress2 = New System.Windows.Forms.Panel
        Me.CboPress2 = New System.Windows.Forms.ComboBox
        Me.LblPress2 = New System.Windows.Forms.Label
        Me.PnlPress3 = New System.Windows.Forms.Panel
        Me.CboPress3 = New System.Windows.Forms.ComboBox
        Me.LblPress3 = New System.Windows.Forms.Label
        Me.PnlPress4 = New System.Windows.Forms.Panel
        Me.LblPress4 = New System.Windows.Forms.Label
        Me.CboPress4 = New System.Windows.Forms.ComboBox
        Me.LblPressure = New System.Windows.Forms.Label
        Me.PnlGraphic = New System.Windows.Forms.Panel
        Me.PicTransparentVectorET = New System.Windows.Forms.PictureBox
        Me.PnlAux2 = New System.Windows.Forms.Panel
        Me.PicTransparentTRENDlife = New System.Windows.Forms.PictureBox
        Me.PnlAux1 = New System.Windows.Forms.Panel
        Me.PicTransparentTREND = New System.Windows.Forms.PictureBox
        Me.PicAux5 = New System.Windows.Forms.PictureBox
        Me.PicTransparentPoint = New System.Windows.Forms.PictureBox
        Me.PicAux4 = New System.Windows.Forms.PictureBox
        Me.PicTransparentTREND2 = New System.Windows.Forms.PictureBox
        Me.PicAux3 = New System.Windows.Forms.PictureBox
        Me.PicAux2 = New System.Windows.Forms.PictureBox
        Me.PicAux1 = New System.Windows.Forms.PictureBox
        Me.LblGraphic = New System.Windows.Forms.Label
        Me.PicDrawCanvas = New System.Windows.Forms.PictureBox
        Me.BtnReset = New System.Windows.Forms.Button
        Me.BtnSend = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PnlDevice.SuspendLayout()
        Me.PnlEDS.SuspendLayout()
        Me.PnlAZV.SuspendLayout()
        Me.PnlMaskType.SuspendLayout()
        Me.PnlHeatingStep.SuspendLayout()
        Me.PnlAutoActivate.SuspendLayout()
        Me.PnlPINCode.SuspendLayout()
        Me.PnlAccuracy.SuspendLayout()
        Me.PnlHeating.SuspendLayout()
        Me.PnlSelectIntro.SuspendLayout()
        Me.PnlIntro2.SuspendLayout()
        Me.PnlIntro1.SuspendLayout()
        Me.PnlUnit.SuspendLayout()
        Me.PnlPINActive.SuspendLayout()
        Me.PnlMode.SuspendLayout()
        Me.PnlLanguage.SuspendLayout()
        Me.PnlMenuType.SuspendLayout()
        Me.PnlThreshold.SuspendLayout()
        Me.PnlDelay.SuspendLayout()
        Me.PnlAutomatic.SuspendLayout()
        Me.PnlRampP.SuspendLayout()
        Me.PnlAlarmApnea.SuspendLayout()
        Me.PnlLMinVolume.SuspendLayout()
        Me.PnlAlarmAirOutlet.SuspendLayout()
        Me.PnlTherapy.SuspendLayout()
        Me.PnlFLEXsettings.SuspendLayout()
        Me.PnlFlexReset.SuspendLayout()
        Me.PnlEFlexResistance.SuspendLayout()
        Me.PnlMaxEFlex.SuspendLayout()
        Me.PnlIFlexResistance.SuspendLayout()
        Me.PnlMaxIFlex.SuspendLayout()
        Me.PnlSoftstart.SuspendLayout()
        Me.PnlMaskTest.SuspendLayout()
        Me.PnlSPress.SuspendLayout()
        Me.PnlSTime.SuspendLayout()
        Me.PnlMaskAlarm.SuspendLayout()
        Me.PnlPressDiff.SuspendLayout()
        Me.PnlAlarmDelay.SuspendLayout()
        Me.PnlMASwitch.SuspendLayout()
        Me.PnlRespiration.SuspendLayout()
        Me.PnlSafetyFrequency.SuspendLayout()
        Me.PnlRsp4.SuspendLayout()
        Me.PnlRsp3.SuspendLayout()
        Me.PnlRsp2.SuspendLayout()
        Me.PnlRsp1.SuspendLayout()
        Me.PnlPressure.SuspendLayout()
        Me.PnlEFLEX.SuspendLayout()
        Me.PnlIFLEX.SuspendLayout()
        Me.PnlMaxInspTime.SuspendLayout()
        Me.PnlAddPressure.SuspendLayout()
        Me.PnlMinInspTime.SuspendLayout()
        Me.PnlPress6.SuspendLayout()
        Me.PnlPress5.SuspendLayout()
        Me.PnlTVolume.SuspendLayout()
        Me.PnlPress1.SuspendLayout()
        Me.PnlPress2.SuspendLayout()
        Me.PnlPress3.SuspendLayout()
        Me.PnlPress4.SuspendLayout()
        Me.PnlGraphic.SuspendLayout()
        CType(Me.PicTransparentVectorET, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTransparentTRENDlife, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTransparentTREND, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAux5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTransparentPoint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAux4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTransparentTREND2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAux3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAux2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAux1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDrawCanvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblTest
        '
        Me.LblTest.AutoSize = True
        Me.LblTest.Location = New System.Drawing.Point(898, 709)
        Me.LblTest.Name = "LblTest"
        Me.LblTest.Size = New System.Drawing.Size(24, 13)
        Me.LblTest.TabIndex = 0
        Me.LblTest.Text = "test"
        Me.LblTest.Visible = False
        '
        'PnlDevice
        '
        Me.PnlDevice.Controls.Add(Me.LblMask)
        Me.PnlDevice.Controls.Add(Me.LblPin)
        Me.PnlDevice.Controls.Add(Me.LblDisplay)
        Me.PnlDevice.Controls.Add(Me.PnlEDS)
        Me.PnlDevice.Controls.Add(Me.LblAuto)
        Me.PnlDevice.Controls.Add(Me.PnlAZV)
        Me.PnlDevice.Controls.Add(Me.PnlMaskType)
        Me.PnlDevice.Controls.Add(Me.PnlHeatingStep)
        Me.PnlDevice.Controls.Add(Me.PnlAutoActivate)
        Me.PnlDevice.Controls.Add(Me.PnlPINCode)
        Me.PnlDevice.Controls.Add(Me.PnlAccuracy)
        Me.PnlDevice.Controls.Add(Me.PnlHeating)
        Me.PnlDevice.Controls.Add(Me.PnlSelectIntro)
        Me.PnlDevice.Controls.Add(Me.PnlIntro2)
        Me.PnlDevice.Controls.Add(Me.PnlIntro1)
        Me.PnlDevice.Controls.Add(Me.PnlUnit)
        Me.PnlDevice.Controls.Add(Me.PnlPINActive)
        Me.PnlDevice.Controls.Add(Me.PnlMode)
        Me.PnlDevice.Controls.Add(Me.LblDevice)
        Me.PnlDevice.Controls.Add(Me.PnlLanguage)
        Me.PnlDevice.Controls.Add(Me.PnlMenuType)
        Me.PnlDevice.Controls.Add(Me.PnlThreshold)
        Me.PnlDevice.Controls.Add(Me.PnlDelay)
        Me.PnlDevice.Controls.Add(Me.PnlAutomatic)
        Me.PnlDevice.Controls.Add(Me.LblIntroText)
        Me.PnlDevice.Controls.Add(Me.PnlRampP)
        Me.PnlDevice.Location = New System.Drawing.Point(24, 684)
        Me.PnlDevice.Name = "PnlDevice"
        Me.PnlDevice.Size = New System.Drawing.Size(804, 256)
        Me.PnlDevice.TabIndex = 3
        Me.PnlDevice.Visible = False
        '
        'LblMask
        '
        Me.LblMask.Location = New System.Drawing.Point(602, 4)
        Me.LblMask.Name = "LblMask"
        Me.LblMask.Size = New System.Drawing.Size(64, 17)
        Me.LblMask.TabIndex = 38
        Me.LblMask.Text = "Maske"
        Me.LblMask.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblMask.Visible = False
        '
        'LblPin
        '
        Me.LblPin.Location = New System.Drawing.Point(602, 58)
        Me.LblPin.Name = "LblPin"
        Me.LblPin.Size = New System.Drawing.Size(64, 17)
        Me.LblPin.TabIndex = 37
        Me.LblPin.Text = "PIN"
        Me.LblPin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblPin.Visible = False
        '
        'LblDisplay
        '
        Me.LblDisplay.Location = New System.Drawing.Point(402, 4)
        Me.LblDisplay.Name = "LblDisplay"
        Me.LblDisplay.Size = New System.Drawing.Size(64, 17)
        Me.LblDisplay.TabIndex = 36
        Me.LblDisplay.Text = "Display"
        Me.LblDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblDisplay.Visible = False
        '
        'PnlEDS
        '
        Me.PnlEDS.Controls.Add(Me.LblEDS)
        Me.PnlEDS.Controls.Add(Me.CboEDS)
        Me.PnlEDS.Location = New System.Drawing.Point(402, 57)
        Me.PnlEDS.Name = "PnlEDS"
        Me.PnlEDS.Size = New System.Drawing.Size(193, 25)
        Me.PnlEDS.TabIndex = 35
        Me.PnlEDS.Visible = False
        '
        'LblEDS
        '
        Me.LblEDS.Location = New System.Drawing.Point(8, 8)
        Me.LblEDS.Name = "LblEDS"
        Me.LblEDS.Size = New System.Drawing.Size(100, 17)
        Me.LblEDS.TabIndex = 0
        Me.LblEDS.Text = "display efficiency data"
        '
        'CboEDS
        '
        Me.CboEDS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboEDS.Location = New System.Drawing.Point(111, 2)
        Me.CboEDS.Name = "CboEDS"
        Me.CboEDS.Size = New System.Drawing.Size(71, 21)
        Me.CboEDS.TabIndex = 12
        '
        'LblAuto
        '
        Me.LblAuto.Location = New System.Drawing.Point(208, 4)
        Me.LblAuto.Name = "LblAuto"
        Me.LblAuto.Size = New System.Drawing.Size(64, 17)
        Me.LblAuto.TabIndex = 34
        Me.LblAuto.Text = "Automatic"
        Me.LblAuto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblAuto.Visible = False
        '
        'PnlAZV
        '
        Me.PnlAZV.Controls.Add(Me.LblAZV)
        Me.PnlAZV.Controls.Add(Me.CboAZV)
        Me.PnlAZV.Location = New System.Drawing.Point(402, 27)
        Me.PnlAZV.Name = "PnlAZV"
        Me.PnlAZV.Size = New System.Drawing.Size(193, 25)
        Me.PnlAZV.TabIndex = 30
        Me.PnlAZV.Visible = False
        '
        'LblAZV
        '
        Me.LblAZV.Location = New System.Drawing.Point(8, 8)
        Me.LblAZV.Name = "LblAZV"
        Me.LblAZV.Size = New System.Drawing.Size(100, 17)
        Me.LblAZV.TabIndex = 0
        Me.LblAZV.Text = "displayBreathStatus"
        '
        'CboAZV
        '
        Me.CboAZV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAZV.Location = New System.Drawing.Point(111, 2)
        Me.CboAZV.Name = "CboAZV"
        Me.CboAZV.Size = New System.Drawing.Size(71, 21)
        Me.CboAZV.TabIndex = 12
        '
        'PnlMaskType
        '
        Me.PnlMaskType.Controls.Add(Me.LblMaskType)
        Me.PnlMaskType.Controls.Add(Me.CboMaskType)
        Me.PnlMaskType.Location = New System.Drawing.Point(605, 25)
        Me.PnlMaskType.Name = "PnlMaskType"
        Me.PnlMaskType.Size = New System.Drawing.Size(193, 25)
        Me.PnlMaskType.TabIndex = 29
        Me.PnlMaskType.Visible = False
        '
        'LblMaskType
        '
        Me.LblMaskType.Location = New System.Drawing.Point(7, 3)
        Me.LblMaskType.Name = "LblMaskType"
        Me.LblMaskType.Size = New System.Drawing.Size(66, 23)
        Me.LblMaskType.TabIndex = 0
        Me.LblMaskType.Text = "MaskType"
        '
        'CboMaskType
        '
        Me.CboMaskType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMaskType.Location = New System.Drawing.Point(111, 2)
        Me.CboMaskType.Name = "CboMaskType"
        Me.CboMaskType.Size = New System.Drawing.Size(71, 21)
        Me.CboMaskType.TabIndex = 12
        '
        'PnlHeatingStep
        '
        Me.PnlHeatingStep.Controls.Add(Me.LblHeatingStep)
        Me.PnlHeatingStep.Controls.Add(Me.CboHeatingStep)
        Me.PnlHeatingStep.Location = New System.Drawing.Point(8, 174)
        Me.PnlHeatingStep.Name = "PnlHeatingStep"
        Me.PnlHeatingStep.Size = New System.Drawing.Size(193, 25)
        Me.PnlHeatingStep.TabIndex = 28
        Me.PnlHeatingStep.Visible = False
        '
        'LblHeatingStep
        '
        Me.LblHeatingStep.Location = New System.Drawing.Point(7, 3)
        Me.LblHeatingStep.Name = "LblHeatingStep"
        Me.LblHeatingStep.Size = New System.Drawing.Size(100, 16)
        Me.LblHeatingStep.TabIndex = 0
        Me.LblHeatingStep.Text = "HeatingLevel"
        '
        'CboHeatingStep
        '
        Me.CboHeatingStep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboHeatingStep.Location = New System.Drawing.Point(111, 2)
        Me.CboHeatingStep.Name = "CboHeatingStep"
        Me.CboHeatingStep.Size = New System.Drawing.Size(71, 21)
        Me.CboHeatingStep.TabIndex = 12
        '
        'PnlAutoActivate
        '
        Me.PnlAutoActivate.Controls.Add(Me.ChkAuto)
        Me.PnlAutoActivate.Location = New System.Drawing.Point(203, 28)
        Me.PnlAutoActivate.Name = "PnlAutoActivate"
        Me.PnlAutoActivate.Size = New System.Drawing.Size(193, 25)
        Me.PnlAutoActivate.TabIndex = 27
        Me.PnlAutoActivate.Visible = False
        '
        'ChkAuto
        '
        Me.ChkAuto.Location = New System.Drawing.Point(8, 6)
        Me.ChkAuto.Name = "ChkAuto"
        Me.ChkAuto.Size = New System.Drawing.Size(100, 16)
        Me.ChkAuto.TabIndex = 0
        Me.ChkAuto.Text = "AutoActivate"
        '
        'PnlPINCode
        '
        Me.PnlPINCode.Controls.Add(Me.TxtPINCode)
        Me.PnlPINCode.Controls.Add(Me.LblPINCode)
        Me.PnlPINCode.Location = New System.Drawing.Point(601, 110)
        Me.PnlPINCode.Name = "PnlPINCode"
        Me.PnlPINCode.Size = New System.Drawing.Size(193, 25)
        Me.PnlPINCode.TabIndex = 26
        '
        'TxtPINCode
        '
        Me.TxtPINCode.Location = New System.Drawing.Point(111, 2)
        Me.TxtPINCode.MaxLength = 4
        Me.TxtPINCode.Name = "TxtPINCode"
        Me.TxtPINCode.Size = New System.Drawing.Size(71, 20)
        Me.TxtPINCode.TabIndex = 1
        '
        'LblPINCode
        '
        Me.LblPINCode.Location = New System.Drawing.Point(8, 8)
        Me.LblPINCode.Name = "LblPINCode"
        Me.LblPINCode.Size = New System.Drawing.Size(100, 16)
        Me.LblPINCode.TabIndex = 0
        Me.LblPINCode.Text = "PINCode"
        '
        'PnlAccuracy
        '
        Me.PnlAccuracy.Controls.Add(Me.LblAccuracy)
        Me.PnlAccuracy.Controls.Add(Me.CboAccuracy)
        Me.PnlAccuracy.Location = New System.Drawing.Point(203, 115)
        Me.PnlAccuracy.Name = "PnlAccuracy"
        Me.PnlAccuracy.Size = New System.Drawing.Size(193, 25)
        Me.PnlAccuracy.TabIndex = 25
        Me.PnlAccuracy.Visible = False
        '
        'LblAccuracy
        '
        Me.LblAccuracy.Location = New System.Drawing.Point(8, 8)
        Me.LblAccuracy.Name = "LblAccuracy"
        Me.LblAccuracy.Size = New System.Drawing.Size(100, 16)
        Me.LblAccuracy.TabIndex = 0
        Me.LblAccuracy.Text = "AutoThreshold Off"
        '
        'CboAccuracy
        '
        Me.CboAccuracy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAccuracy.Location = New System.Drawing.Point(111, 2)
        Me.CboAccuracy.Name = "CboAccuracy"
        Me.CboAccuracy.Size = New System.Drawing.Size(71, 21)
        Me.CboAccuracy.TabIndex = 11
        '
        'PnlHeating
        '
        Me.PnlHeating.Controls.Add(Me.LblHeating)
        Me.PnlHeating.Controls.Add(Me.CboHeating)
        Me.PnlHeating.Location = New System.Drawing.Point(8, 114)
        Me.PnlHeating.Name = "PnlHeating"
        Me.PnlHeating.Size = New System.Drawing.Size(193, 25)
        Me.PnlHeating.TabIndex = 24
        Me.PnlHeating.Visible = False
        '
        'LblHeating
        '
        Me.LblHeating.Location = New System.Drawing.Point(8, 8)
        Me.LblHeating.Name = "LblHeating"
        Me.LblHeating.Size = New System.Drawing.Size(100, 16)
        Me.LblHeating.TabIndex = 0
        Me.LblHeating.Text = "BrightnessDisplay"
        '
        'CboHeating
        '
        Me.CboHeating.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboHeating.Location = New System.Drawing.Point(111, 2)
        Me.CboHeating.Name = "CboHeating"
        Me.CboHeating.Size = New System.Drawing.Size(71, 21)
        Me.CboHeating.TabIndex = 12
        '
        'PnlSelectIntro
        '
        Me.PnlSelectIntro.Controls.Add(Me.CboIntroText)
        Me.PnlSelectIntro.Location = New System.Drawing.Point(402, 172)
        Me.PnlSelectIntro.Name = "PnlSelectIntro"
        Me.PnlSelectIntro.Size = New System.Drawing.Size(193, 25)
        Me.PnlSelectIntro.TabIndex = 23
        '
        'CboIntroText
        '
        Me.CboIntroText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboIntroText.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboIntroText.Location = New System.Drawing.Point(71, 2)
        Me.CboIntroText.Name = "CboIntroText"
        Me.CboIntroText.Size = New System.Drawing.Size(119, 25)
        Me.CboIntroText.TabIndex = 20
        '
        'PnlIntro2
        '
        Me.PnlIntro2.Controls.Add(Me.LblIntrotext2)
        Me.PnlIntro2.Controls.Add(Me.TxtIntro2)
        Me.PnlIntro2.Location = New System.Drawing.Point(402, 141)
        Me.PnlIntro2.Name = "PnlIntro2"
        Me.PnlIntro2.Size = New System.Drawing.Size(193, 25)
        Me.PnlIntro2.TabIndex = 22
        '
        'LblIntrotext2
        '
        Me.LblIntrotext2.Location = New System.Drawing.Point(3, 5)
        Me.LblIntrotext2.Name = "LblIntrotext2"
        Me.LblIntrotext2.Size = New System.Drawing.Size(64, 17)
        Me.LblIntrotext2.TabIndex = 39
        Me.LblIntrotext2.Text = "IntroText2"
        Me.LblIntrotext2.Visible = False
        '
        'TxtIntro2
        '
        Me.TxtIntro2.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtIntro2.Location = New System.Drawing.Point(70, 1)
        Me.TxtIntro2.MaxLength = 16
        Me.TxtIntro2.Name = "TxtIntro2"
        Me.TxtIntro2.Size = New System.Drawing.Size(120, 24)
        Me.TxtIntro2.TabIndex = 19
        Me.TxtIntro2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PnlIntro1
        '
        Me.PnlIntro1.Controls.Add(Me.LblIntrotext1)
        Me.PnlIntro1.Controls.Add(Me.TxtIntro1)
        Me.PnlIntro1.Location = New System.Drawing.Point(402, 112)
        Me.PnlIntro1.Name = "PnlIntro1"
        Me.PnlIntro1.Size = New System.Drawing.Size(193, 25)
        Me.PnlIntro1.TabIndex = 21
        '
        'LblIntrotext1
        '
        Me.LblIntrotext1.Location = New System.Drawing.Point(3, 6)
        Me.LblIntrotext1.Name = "LblIntrotext1"
        Me.LblIntrotext1.Size = New System.Drawing.Size(64, 17)
        Me.LblIntrotext1.TabIndex = 38
        Me.LblIntrotext1.Text = "IntroText1 "
        Me.LblIntrotext1.Visible = False
        '
        'TxtIntro1
        '
        Me.TxtIntro1.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtIntro1.Location = New System.Drawing.Point(71, 1)
        Me.TxtIntro1.MaxLength = 16
        Me.TxtIntro1.Name = "TxtIntro1"
        Me.TxtIntro1.Size = New System.Drawing.Size(119, 24)
        Me.TxtIntro1.TabIndex = 18
        Me.TxtIntro1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PnlUnit
        '
        Me.PnlUnit.Controls.Add(Me.CboUnit)
        Me.PnlUnit.Controls.Add(Me.LblUnit)
        Me.PnlUnit.Location = New System.Drawing.Point(8, 85)
        Me.PnlUnit.Name = "PnlUnit"
        Me.PnlUnit.Size = New System.Drawing.Size(193, 25)
        Me.PnlUnit.TabIndex = 4
        Me.PnlUnit.Visible = False
        '
        'CboUnit
        '
        Me.CboUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboUnit.Location = New System.Drawing.Point(111, 2)
        Me.CboUnit.Name = "CboUnit"
        Me.CboUnit.Size = New System.Drawing.Size(71, 21)
        Me.CboUnit.TabIndex = 1
        '
        'LblUnit
        '
        Me.LblUnit.Location = New System.Drawing.Point(8, 8)
        Me.LblUnit.Name = "LblUnit"
        Me.LblUnit.Size = New System.Drawing.Size(100, 16)
        Me.LblUnit.TabIndex = 0
        Me.LblUnit.Text = "Unit"
        '
        'PnlPINActive
        '
        Me.PnlPINActive.Controls.Add(Me.ChkPINActive)
        Me.PnlPINActive.Controls.Add(Me.TxtPIN)
        Me.PnlPINActive.Location = New System.Drawing.Point(601, 81)
        Me.PnlPINActive.Name = "PnlPINActive"
        Me.PnlPINActive.Size = New System.Drawing.Size(193, 25)
        Me.PnlPINActive.TabIndex = 3
        '
        'ChkPINActive
        '
        Me.ChkPINActive.Location = New System.Drawing.Point(8, 8)
        Me.ChkPINActive.Name = "ChkPINActive"
        Me.ChkPINActive.Size = New System.Drawing.Size(100, 16)
        Me.ChkPINActive.TabIndex = 13
        Me.ChkPINActive.Text = "PinActive"
        '
        'TxtPIN
        '
        Me.TxtPIN.Location = New System.Drawing.Point(111, 2)
        Me.TxtPIN.MaxLength = 4
        Me.TxtPIN.Name = "TxtPIN"
        Me.TxtPIN.Size = New System.Drawing.Size(71, 20)
        Me.TxtPIN.TabIndex = 14
        '
        'PnlMode
        '
        Me.PnlMode.Controls.Add(Me.CboMode)
        Me.PnlMode.Controls.Add(Me.LblMode)
        Me.PnlMode.Location = New System.Drawing.Point(8, 27)
        Me.PnlMode.Name = "PnlMode"
        Me.PnlMode.Size = New System.Drawing.Size(193, 25)
        Me.PnlMode.TabIndex = 1
        '
        'CboMode
        '
        Me.CboMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMode.Location = New System.Drawing.Point(111, 2)
        Me.CboMode.Name = "CboMode"
        Me.CboMode.Size = New System.Drawing.Size(71, 21)
        Me.CboMode.TabIndex = 7
        '
        'LblMode
        '
        Me.LblMode.Location = New System.Drawing.Point(8, 8)
        Me.LblMode.Name = "LblMode"
        Me.LblMode.Size = New System.Drawing.Size(100, 16)
        Me.LblMode.TabIndex = 0
        Me.LblMode.Text = "Mode"
        '
        'LblDevice
        '
        Me.LblDevice.Location = New System.Drawing.Point(8, 8)
        Me.LblDevice.Name = "LblDevice"
        Me.LblDevice.Size = New System.Drawing.Size(40, 16)
        Me.LblDevice.TabIndex = 0
        Me.LblDevice.Text = "Gerät"
        Me.LblDevice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlLanguage
        '
        Me.PnlLanguage.Controls.Add(Me.CboLanguage)
        Me.PnlLanguage.Controls.Add(Me.LblLanguage)
        Me.PnlLanguage.Location = New System.Drawing.Point(8, 56)
        Me.PnlLanguage.Name = "PnlLanguage"
        Me.PnlLanguage.Size = New System.Drawing.Size(193, 25)
        Me.PnlLanguage.TabIndex = 1
        '
        'CboLanguage
        '
        Me.CboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboLanguage.Location = New System.Drawing.Point(111, 2)
        Me.CboLanguage.Name = "CboLanguage"
        Me.CboLanguage.Size = New System.Drawing.Size(71, 21)
        Me.CboLanguage.TabIndex = 8
        '
        'LblLanguage
        '
        Me.LblLanguage.Location = New System.Drawing.Point(8, 8)
        Me.LblLanguage.Name = "LblLanguage"
        Me.LblLanguage.Size = New System.Drawing.Size(100, 16)
        Me.LblLanguage.TabIndex = 0
        Me.LblLanguage.Text = "Language"
        '
        'PnlMenuType
        '
        Me.PnlMenuType.BackColor = System.Drawing.SystemColors.Control
        Me.PnlMenuType.Controls.Add(Me.CboMenuType)
        Me.PnlMenuType.Controls.Add(Me.LblMenuType)
        Me.PnlMenuType.Location = New System.Drawing.Point(8, 145)
        Me.PnlMenuType.Name = "PnlMenuType"
        Me.PnlMenuType.Size = New System.Drawing.Size(193, 25)
        Me.PnlMenuType.TabIndex = 1
        '
        'CboMenuType
        '
        Me.CboMenuType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMenuType.Location = New System.Drawing.Point(111, 2)
        Me.CboMenuType.Name = "CboMenuType"
        Me.CboMenuType.Size = New System.Drawing.Size(71, 21)
        Me.CboMenuType.TabIndex = 9
        '
        'LblMenuType
        '
        Me.LblMenuType.Location = New System.Drawing.Point(8, 8)
        Me.LblMenuType.Name = "LblMenuType"
        Me.LblMenuType.Size = New System.Drawing.Size(100, 16)
        Me.LblMenuType.TabIndex = 0
        Me.LblMenuType.Text = "Menutype"
        '
        'PnlThreshold
        '
        Me.PnlThreshold.Controls.Add(Me.LblThreshold)
        Me.PnlThreshold.Controls.Add(Me.CboThreshold)
        Me.PnlThreshold.Location = New System.Drawing.Point(203, 86)
        Me.PnlThreshold.Name = "PnlThreshold"
        Me.PnlThreshold.Size = New System.Drawing.Size(193, 25)
        Me.PnlThreshold.TabIndex = 1
        '
        'LblThreshold
        '
        Me.LblThreshold.Location = New System.Drawing.Point(8, 8)
        Me.LblThreshold.Name = "LblThreshold"
        Me.LblThreshold.Size = New System.Drawing.Size(100, 16)
        Me.LblThreshold.TabIndex = 0
        Me.LblThreshold.Text = "AutoThreshold On"
        '
        'CboThreshold
        '
        Me.CboThreshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboThreshold.Location = New System.Drawing.Point(111, 2)
        Me.CboThreshold.Name = "CboThreshold"
        Me.CboThreshold.Size = New System.Drawing.Size(71, 21)
        Me.CboThreshold.TabIndex = 11
        '
        'PnlDelay
        '
        Me.PnlDelay.Controls.Add(Me.LblDelay)
        Me.PnlDelay.Controls.Add(Me.CboDelay)
        Me.PnlDelay.Location = New System.Drawing.Point(203, 144)
        Me.PnlDelay.Name = "PnlDelay"
        Me.PnlDelay.Size = New System.Drawing.Size(193, 25)
        Me.PnlDelay.TabIndex = 1
        '
        'LblDelay
        '
        Me.LblDelay.Location = New System.Drawing.Point(8, 8)
        Me.LblDelay.Name = "LblDelay"
        Me.LblDelay.Size = New System.Drawing.Size(100, 16)
        Me.LblDelay.TabIndex = 0
        Me.LblDelay.Text = "AutomaticDelay"
        '
        'CboDelay
        '
        Me.CboDelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDelay.Location = New System.Drawing.Point(111, 2)
        Me.CboDelay.Name = "CboDelay"
        Me.CboDelay.Size = New System.Drawing.Size(71, 21)
        Me.CboDelay.TabIndex = 12
        '
        'PnlAutomatic
        '
        Me.PnlAutomatic.Controls.Add(Me.BtnAutomatic)
        Me.PnlAutomatic.Controls.Add(Me.CboAutomatic)
        Me.PnlAutomatic.Controls.Add(Me.LblAutomatic)
        Me.PnlAutomatic.Controls.Add(Me.LblAutomaticValue)
        Me.PnlAutomatic.Location = New System.Drawing.Point(203, 57)
        Me.PnlAutomatic.Name = "PnlAutomatic"
        Me.PnlAutomatic.Size = New System.Drawing.Size(193, 25)
        Me.PnlAutomatic.TabIndex = 2
        '
        'BtnAutomatic
        '
        Me.BtnAutomatic.Location = New System.Drawing.Point(97, 2)
        Me.BtnAutomatic.Name = "BtnAutomatic"
        Me.BtnAutomatic.Size = New System.Drawing.Size(40, 23)
        Me.BtnAutomatic.TabIndex = 10
        Me.BtnAutomatic.Text = "Automatic"
        '
        'CboAutomatic
        '
        Me.CboAutomatic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAutomatic.Location = New System.Drawing.Point(143, 2)
        Me.CboAutomatic.Name = "CboAutomatic"
        Me.CboAutomatic.Size = New System.Drawing.Size(39, 21)
        Me.CboAutomatic.TabIndex = 11
        Me.CboAutomatic.Visible = False
        '
        'LblAutomatic
        '
        Me.LblAutomatic.Location = New System.Drawing.Point(8, 8)
        Me.LblAutomatic.Name = "LblAutomatic"
        Me.LblAutomatic.Size = New System.Drawing.Size(33, 17)
        Me.LblAutomatic.TabIndex = 0
        Me.LblAutomatic.Text = "Auto"
        '
        'LblAutomaticValue
        '
        Me.LblAutomaticValue.Location = New System.Drawing.Point(36, 6)
        Me.LblAutomaticValue.Name = "LblAutomaticValue"
        Me.LblAutomaticValue.Size = New System.Drawing.Size(50, 16)
        Me.LblAutomaticValue.TabIndex = 1
        Me.LblAutomaticValue.Text = "AutoVal"
        '
        'LblIntroText
        '
        Me.LblIntroText.Location = New System.Drawing.Point(402, 88)
        Me.LblIntroText.Name = "LblIntroText"
        Me.LblIntroText.Size = New System.Drawing.Size(64, 17)
        Me.LblIntroText.TabIndex = 20
        Me.LblIntroText.Text = "IntroText"
        '
        'PnlRampP
        '
        Me.PnlRampP.Controls.Add(Me.CboRampP)
        Me.PnlRampP.Controls.Add(Me.LblRampP)
        Me.PnlRampP.Location = New System.Drawing.Point(8, 205)
        Me.PnlRampP.Name = "PnlRampP"
        Me.PnlRampP.Size = New System.Drawing.Size(193, 25)
        Me.PnlRampP.TabIndex = 9
        Me.PnlRampP.Visible = False
        '
        'CboRampP
        '
        Me.CboRampP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRampP.Location = New System.Drawing.Point(111, 2)
        Me.CboRampP.Name = "CboRampP"
        Me.CboRampP.Size = New System.Drawing.Size(71, 21)
        Me.CboRampP.TabIndex = 8
        '
        'LblRampP
        '
        Me.LblRampP.Location = New System.Drawing.Point(8, 8)
        Me.LblRampP.Name = "LblRampP"
        Me.LblRampP.Size = New System.Drawing.Size(100, 16)
        Me.LblRampP.TabIndex = 0
        Me.LblRampP.Text = "Druckrampe"
        '
        'LblAlarmParameters
        '
        Me.LblAlarmParameters.Location = New System.Drawing.Point(75, 2)
        Me.LblAlarmParameters.Name = "LblAlarmParameters"
        Me.LblAlarmParameters.Size = New System.Drawing.Size(99, 17)
        Me.LblAlarmParameters.TabIndex = 33
        Me.LblAlarmParameters.Text = "AlarmParameters"
        Me.LblAlarmParameters.Visible = False
        '
        'PnlAlarmApnea
        '
        Me.PnlAlarmApnea.Controls.Add(Me.LblAlarmApnea)
        Me.PnlAlarmApnea.Controls.Add(Me.CboAlarmApnea)
        Me.PnlAlarmApnea.Location = New System.Drawing.Point(17, 180)
        Me.PnlAlarmApnea.Name = "PnlAlarmApnea"
        Me.PnlAlarmApnea.Size = New System.Drawing.Size(193, 25)
        Me.PnlAlarmApnea.TabIndex = 32
        Me.PnlAlarmApnea.Visible = False
        '
        'LblAlarmApnea
        '
        Me.LblAlarmApnea.Location = New System.Drawing.Point(8, 8)
        Me.LblAlarmApnea.Name = "LblAlarmApnea"
        Me.LblAlarmApnea.Size = New System.Drawing.Size(100, 16)
        Me.LblAlarmApnea.TabIndex = 0
        Me.LblAlarmApnea.Text = "AlarmApnea"
        '
        'CboAlarmApnea
        '
        Me.CboAlarmApnea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlarmApnea.Location = New System.Drawing.Point(111, 2)
        Me.CboAlarmApnea.Name = "CboAlarmApnea"
        Me.CboAlarmApnea.Size = New System.Drawing.Size(71, 21)
        Me.CboAlarmApnea.TabIndex = 12
        '
        'PnlLMinVolume
        '
        Me.PnlLMinVolume.Controls.Add(Me.LblLMinVolume)
        Me.PnlLMinVolume.Controls.Add(Me.CboLMinVolume)
        Me.PnlLMinVolume.Location = New System.Drawing.Point(17, 151)
        Me.PnlLMinVolume.Name = "PnlLMinVolume"
        Me.PnlLMinVolume.Size = New System.Drawing.Size(193, 25)
        Me.PnlLMinVolume.TabIndex = 32
        Me.PnlLMinVolume.Visible = False
        '
        'LblLMinVolume
        '
        Me.LblLMinVolume.Location = New System.Drawing.Point(8, 8)
        Me.LblLMinVolume.Name = "LblLMinVolume"
        Me.LblLMinVolume.Size = New System.Drawing.Size(100, 16)
        Me.LblLMinVolume.TabIndex = 0
        Me.LblLMinVolume.Text = "AlarmLMinVolume"
        '
        'CboLMinVolume
        '
        Me.CboLMinVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboLMinVolume.Location = New System.Drawing.Point(111, 2)
        Me.CboLMinVolume.Name = "CboLMinVolume"
        Me.CboLMinVolume.Size = New System.Drawing.Size(71, 21)
        Me.CboLMinVolume.TabIndex = 12
        '
        'PnlAlarmAirOutlet
        '
        Me.PnlAlarmAirOutlet.Controls.Add(Me.LblAlarmAirOutlet)
        Me.PnlAlarmAirOutlet.Controls.Add(Me.CboAlarmAirOutlet)
        Me.PnlAlarmAirOutlet.Location = New System.Drawing.Point(17, 121)
        Me.PnlAlarmAirOutlet.Name = "PnlAlarmAirOutlet"
        Me.PnlAlarmAirOutlet.Size = New System.Drawing.Size(193, 25)
        Me.PnlAlarmAirOutlet.TabIndex = 31
        Me.PnlAlarmAirOutlet.Visible = False
        '
        'LblAlarmAirOutlet
        '
        Me.LblAlarmAirOutlet.Location = New System.Drawing.Point(8, 8)
        Me.LblAlarmAirOutlet.Name = "LblAlarmAirOutlet"
        Me.LblAlarmAirOutlet.Size = New System.Drawing.Size(100, 16)
        Me.LblAlarmAirOutlet.TabIndex = 0
        Me.LblAlarmAirOutlet.Text = "AlarmAirOutlet"
        '
        'CboAlarmAirOutlet
        '
        Me.CboAlarmAirOutlet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlarmAirOutlet.Location = New System.Drawing.Point(111, 2)
        Me.CboAlarmAirOutlet.Name = "CboAlarmAirOutlet"
        Me.CboAlarmAirOutlet.Size = New System.Drawing.Size(71, 21)
        Me.CboAlarmAirOutlet.TabIndex = 12
        '
        'PnlTherapy
        '
        Me.PnlTherapy.Controls.Add(Me.PnlFLEXsettings)
        Me.PnlTherapy.Controls.Add(Me.PnlSoftstart)
        Me.PnlTherapy.Controls.Add(Me.PnlMaskAlarm)
        Me.PnlTherapy.Controls.Add(Me.PnlRespiration)
        Me.PnlTherapy.Controls.Add(Me.PnlPressure)
        Me.PnlTherapy.Controls.Add(Me.PnlGraphic)
        Me.PnlTherapy.Location = New System.Drawing.Point(24, 16)
        Me.PnlTherapy.Name = "PnlTherapy"
        Me.PnlTherapy.Size = New System.Drawing.Size(804, 652)
        Me.PnlTherapy.TabIndex = 5
        Me.PnlTherapy.Visible = False
        '
        'PnlFLEXsettings
        '
        Me.PnlFLEXsettings.Controls.Add(Me.PnlFlexReset)
        Me.PnlFLEXsettings.Controls.Add(Me.PnlEFlexResistance)
        Me.PnlFLEXsettings.Controls.Add(Me.PnlMaxEFlex)
        Me.PnlFLEXsettings.Controls.Add(Me.PnlIFlexResistance)
        Me.PnlFLEXsettings.Controls.Add(Me.PnlMaxIFlex)
        Me.PnlFLEXsettings.Controls.Add(Me.LblFLEXSettings)
        Me.PnlFLEXsettings.Location = New System.Drawing.Point(215, 149)
        Me.PnlFLEXsettings.Name = "PnlFLEXsettings"
        Me.PnlFLEXsettings.Size = New System.Drawing.Size(225, 206)
        Me.PnlFLEXsettings.TabIndex = 47
        Me.PnlFLEXsettings.Visible = False
        '
        'PnlFlexReset
        '
        Me.PnlFlexReset.Controls.Add(Me.BtnFlexReset)
        Me.PnlFlexReset.Controls.Add(Me.LblFlexReset)
        Me.PnlFlexReset.Location = New System.Drawing.Point(17, 165)
        Me.PnlFlexReset.Name = "PnlFlexReset"
        Me.PnlFlexReset.Size = New System.Drawing.Size(193, 27)
        Me.PnlFlexReset.TabIndex = 37
        Me.PnlFlexReset.Visible = False
        '
        'BtnFlexReset
        '
        Me.BtnFlexReset.Location = New System.Drawing.Point(115, 3)
        Me.BtnFlexReset.Name = "BtnFlexReset"
        Me.BtnFlexReset.Size = New System.Drawing.Size(72, 21)
        Me.BtnFlexReset.TabIndex = 30
        Me.BtnFlexReset.Text = "Reset"
        Me.BtnFlexReset.UseVisualStyleBackColor = True
        '
        'LblFlexReset
        '
        Me.LblFlexReset.AutoSize = True
        Me.LblFlexReset.Location = New System.Drawing.Point(8, 6)
        Me.LblFlexReset.Name = "LblFlexReset"
        Me.LblFlexReset.Size = New System.Drawing.Size(77, 13)
        Me.LblFlexReset.TabIndex = 29
        Me.LblFlexReset.Text = "Reset to Mode"
        '
        'PnlEFlexResistance
        '
        Me.PnlEFlexResistance.Controls.Add(Me.LblEFlexResistance)
        Me.PnlEFlexResistance.Controls.Add(Me.CboEFlexResistance)
        Me.PnlEFlexResistance.Location = New System.Drawing.Point(17, 132)
        Me.PnlEFlexResistance.Name = "PnlEFlexResistance"
        Me.PnlEFlexResistance.Size = New System.Drawing.Size(193, 27)
        Me.PnlEFlexResistance.TabIndex = 36
        '
        'LblEFlexResistance
        '
        Me.LblEFlexResistance.Location = New System.Drawing.Point(8, 6)
        Me.LblEFlexResistance.Name = "LblEFlexResistance"
        Me.LblEFlexResistance.Size = New System.Drawing.Size(56, 19)
        Me.LblEFlexResistance.TabIndex = 29
        Me.LblEFlexResistance.Text = "E-FELX"
        '
        'CboEFlexResistance
        '
        Me.CboEFlexResistance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboEFlexResistance.Location = New System.Drawing.Point(115, 3)
        Me.CboEFlexResistance.Name = "CboEFlexResistance"
        Me.CboEFlexResistance.Size = New System.Drawing.Size(72, 21)
        Me.CboEFlexResistance.TabIndex = 28
        '
        'PnlMaxEFlex
        '
        Me.PnlMaxEFlex.Controls.Add(Me.LblMaxEFlex)
        Me.PnlMaxEFlex.Controls.Add(Me.CboMaxEFlex)
        Me.PnlMaxEFlex.Location = New System.Drawing.Point(17, 99)
        Me.PnlMaxEFlex.Name = "PnlMaxEFlex"
        Me.PnlMaxEFlex.Size = New System.Drawing.Size(193, 27)
        Me.PnlMaxEFlex.TabIndex = 35
        Me.PnlMaxEFlex.Visible = False
        '
        'LblMaxEFlex
        '
        Me.LblMaxEFlex.Location = New System.Drawing.Point(8, 6)
        Me.LblMaxEFlex.Name = "LblMaxEFlex"
        Me.LblMaxEFlex.Size = New System.Drawing.Size(56, 19)
        Me.LblMaxEFlex.TabIndex = 29
        Me.LblMaxEFlex.Text = "E-ΔPMAX"
        '
        'CboMaxEFlex
        '
        Me.CboMaxEFlex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMaxEFlex.Location = New System.Drawing.Point(115, 3)
        Me.CboMaxEFlex.Name = "CboMaxEFlex"
        Me.CboMaxEFlex.Size = New System.Drawing.Size(72, 21)
        Me.CboMaxEFlex.TabIndex = 28
        '
        'PnlIFlexResistance
        '
        Me.PnlIFlexResistance.Controls.Add(Me.CboIFlexResistance)
        Me.PnlIFlexResistance.Controls.Add(Me.LblIFlexResistance)
        Me.PnlIFlexResistance.Location = New System.Drawing.Point(17, 66)
        Me.PnlIFlexResistance.Name = "PnlIFlexResistance"
        Me.PnlIFlexResistance.Size = New System.Drawing.Size(193, 27)
        Me.PnlIFlexResistance.TabIndex = 34
        '
        'CboIFlexResistance
        '
        Me.CboIFlexResistance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboIFlexResistance.Location = New System.Drawing.Point(115, 2)
        Me.CboIFlexResistance.Name = "CboIFlexResistance"
        Me.CboIFlexResistance.Size = New System.Drawing.Size(71, 21)
        Me.CboIFlexResistance.TabIndex = 27
        '
        'LblIFlexResistance
        '
        Me.LblIFlexResistance.Location = New System.Drawing.Point(8, 5)
        Me.LblIFlexResistance.Name = "LblIFlexResistance"
        Me.LblIFlexResistance.Size = New System.Drawing.Size(80, 18)
        Me.LblIFlexResistance.TabIndex = 30
        Me.LblIFlexResistance.Text = "I-FLEX"
        '
        'PnlMaxIFlex
        '
        Me.PnlMaxIFlex.Controls.Add(Me.CboMaxIFlex)
        Me.PnlMaxIFlex.Controls.Add(Me.LblMaxIFlex)
        Me.PnlMaxIFlex.Location = New System.Drawing.Point(17, 33)
        Me.PnlMaxIFlex.Name = "PnlMaxIFlex"
        Me.PnlMaxIFlex.Size = New System.Drawing.Size(193, 27)
        Me.PnlMaxIFlex.TabIndex = 33
        Me.PnlMaxIFlex.Visible = False
        '
        'CboMaxIFlex
        '
        Me.CboMaxIFlex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMaxIFlex.Location = New System.Drawing.Point(115, 0)
        Me.CboMaxIFlex.Name = "CboMaxIFlex"
        Me.CboMaxIFlex.Size = New System.Drawing.Size(72, 21)
        Me.CboMaxIFlex.TabIndex = 26
        '
        'LblMaxIFlex
        '
        Me.LblMaxIFlex.Location = New System.Drawing.Point(8, 4)
        Me.LblMaxIFlex.Name = "LblMaxIFlex"
        Me.LblMaxIFlex.Size = New System.Drawing.Size(80, 17)
        Me.LblMaxIFlex.TabIndex = 31
        Me.LblMaxIFlex.Text = "I-ΔPMAX"
        '
        'LblFLEXSettings
        '
        Me.LblFLEXSettings.AutoSize = True
        Me.LblFLEXSettings.Location = New System.Drawing.Point(16, 8)
        Me.LblFLEXSettings.Name = "LblFLEXSettings"
        Me.LblFLEXSettings.Size = New System.Drawing.Size(74, 13)
        Me.LblFLEXSettings.TabIndex = 32
        Me.LblFLEXSettings.Text = "FLEX Settings"
        '
        'PnlSoftstart
        '
        Me.PnlSoftstart.Controls.Add(Me.PnlMaskTest)
        Me.PnlSoftstart.Controls.Add(Me.PnlSPress)
        Me.PnlSoftstart.Controls.Add(Me.PnlSTime)
        Me.PnlSoftstart.Controls.Add(Me.LblSoftstart)
        Me.PnlSoftstart.Location = New System.Drawing.Point(215, 8)
        Me.PnlSoftstart.Name = "PnlSoftstart"
        Me.PnlSoftstart.Size = New System.Drawing.Size(225, 132)
        Me.PnlSoftstart.TabIndex = 46
        Me.PnlSoftstart.Visible = False
        '
        'PnlMaskTest
        '
        Me.PnlMaskTest.Controls.Add(Me.LblMaskTest)
        Me.PnlMaskTest.Controls.Add(Me.CboMaskTest)
        Me.PnlMaskTest.Location = New System.Drawing.Point(16, 90)
        Me.PnlMaskTest.Name = "PnlMaskTest"
        Me.PnlMaskTest.Size = New System.Drawing.Size(193, 27)
        Me.PnlMaskTest.TabIndex = 35
        '
        'LblMaskTest
        '
        Me.LblMaskTest.Location = New System.Drawing.Point(8, 6)
        Me.LblMaskTest.Name = "LblMaskTest"
        Me.LblMaskTest.Size = New System.Drawing.Size(56, 19)
        Me.LblMaskTest.TabIndex = 29
        Me.LblMaskTest.Text = "MaskTest"
        '
        'CboMaskTest
        '
        Me.CboMaskTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMaskTest.Location = New System.Drawing.Point(115, 3)
        Me.CboMaskTest.Name = "CboMaskTest"
        Me.CboMaskTest.Size = New System.Drawing.Size(72, 21)
        Me.CboMaskTest.TabIndex = 28
        '
        'PnlSPress
        '
        Me.PnlSPress.Controls.Add(Me.CboSPress)
        Me.PnlSPress.Controls.Add(Me.LblSPress)
        Me.PnlSPress.Location = New System.Drawing.Point(16, 57)
        Me.PnlSPress.Name = "PnlSPress"
        Me.PnlSPress.Size = New System.Drawing.Size(193, 27)
        Me.PnlSPress.TabIndex = 34
        '
        'CboSPress
        '
        Me.CboSPress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSPress.Location = New System.Drawing.Point(115, 2)
        Me.CboSPress.Name = "CboSPress"
        Me.CboSPress.Size = New System.Drawing.Size(71, 21)
        Me.CboSPress.TabIndex = 27
        '
        'LblSPress
        '
        Me.LblSPress.Location = New System.Drawing.Point(8, 5)
        Me.LblSPress.Name = "LblSPress"
        Me.LblSPress.Size = New System.Drawing.Size(80, 18)
        Me.LblSPress.TabIndex = 30
        Me.LblSPress.Text = "SoftStartPress"
        '
        'PnlSTime
        '
        Me.PnlSTime.Controls.Add(Me.CboSTime)
        Me.PnlSTime.Controls.Add(Me.LblSTime)
        Me.PnlSTime.Location = New System.Drawing.Point(16, 24)
        Me.PnlSTime.Name = "PnlSTime"
        Me.PnlSTime.Size = New System.Drawing.Size(193, 27)
        Me.PnlSTime.TabIndex = 33
        '
        'CboSTime
        '
        Me.CboSTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSTime.Location = New System.Drawing.Point(115, 0)
        Me.CboSTime.Name = "CboSTime"
        Me.CboSTime.Size = New System.Drawing.Size(72, 21)
        Me.CboSTime.TabIndex = 26
        '
        'LblSTime
        '
        Me.LblSTime.Location = New System.Drawing.Point(8, 4)
        Me.LblSTime.Name = "LblSTime"
        Me.LblSTime.Size = New System.Drawing.Size(80, 17)
        Me.LblSTime.TabIndex = 31
        Me.LblSTime.Text = "SoftstartTime"
        '
        'LblSoftstart
        '
        Me.LblSoftstart.AutoSize = True
        Me.LblSoftstart.Location = New System.Drawing.Point(16, 8)
        Me.LblSoftstart.Name = "LblSoftstart"
        Me.LblSoftstart.Size = New System.Drawing.Size(46, 13)
        Me.LblSoftstart.TabIndex = 32
        Me.LblSoftstart.Text = "Softstart"
        '
        'PnlMaskAlarm
        '
        Me.PnlMaskAlarm.Controls.Add(Me.PnlPressDiff)
        Me.PnlMaskAlarm.Controls.Add(Me.PnlAlarmApnea)
        Me.PnlMaskAlarm.Controls.Add(Me.LblAlarmParameters)
        Me.PnlMaskAlarm.Controls.Add(Me.PnlAlarmDelay)
        Me.PnlMaskAlarm.Controls.Add(Me.PnlLMinVolume)
        Me.PnlMaskAlarm.Controls.Add(Me.PnlMASwitch)
        Me.PnlMaskAlarm.Controls.Add(Me.LblMaskAlarm)
        Me.PnlMaskAlarm.Controls.Add(Me.PnlAlarmAirOutlet)
        Me.PnlMaskAlarm.Location = New System.Drawing.Point(452, 429)
        Me.PnlMaskAlarm.Name = "PnlMaskAlarm"
        Me.PnlMaskAlarm.Size = New System.Drawing.Size(226, 210)
        Me.PnlMaskAlarm.TabIndex = 45
        Me.PnlMaskAlarm.Visible = False
        '
        'PnlPressDiff
        '
        Me.PnlPressDiff.Controls.Add(Me.LblPressDiff)
        Me.PnlPressDiff.Controls.Add(Me.CboPressDiff)
        Me.PnlPressDiff.Location = New System.Drawing.Point(17, 89)
        Me.PnlPressDiff.Name = "PnlPressDiff"
        Me.PnlPressDiff.Size = New System.Drawing.Size(193, 26)
        Me.PnlPressDiff.TabIndex = 29
        '
        'LblPressDiff
        '
        Me.LblPressDiff.Location = New System.Drawing.Point(4, 3)
        Me.LblPressDiff.Name = "LblPressDiff"
        Me.LblPressDiff.Size = New System.Drawing.Size(56, 18)
        Me.LblPressDiff.TabIndex = 20
        Me.LblPressDiff.Text = "PressDiff"
        '
        'CboPressDiff
        '
        Me.CboPressDiff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPressDiff.Location = New System.Drawing.Point(115, 3)
        Me.CboPressDiff.Name = "CboPressDiff"
        Me.CboPressDiff.Size = New System.Drawing.Size(72, 21)
        Me.CboPressDiff.TabIndex = 23
        '
        'PnlAlarmDelay
        '
        Me.PnlAlarmDelay.Controls.Add(Me.CboAlarmDelay)
        Me.PnlAlarmDelay.Controls.Add(Me.LblAlarmDelay)
        Me.PnlAlarmDelay.Location = New System.Drawing.Point(17, 55)
        Me.PnlAlarmDelay.Name = "PnlAlarmDelay"
        Me.PnlAlarmDelay.Size = New System.Drawing.Size(193, 28)
        Me.PnlAlarmDelay.TabIndex = 28
        '
        'CboAlarmDelay
        '
        Me.CboAlarmDelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlarmDelay.Location = New System.Drawing.Point(115, 4)
        Me.CboAlarmDelay.Name = "CboAlarmDelay"
        Me.CboAlarmDelay.Size = New System.Drawing.Size(72, 21)
        Me.CboAlarmDelay.TabIndex = 22
        '
        'LblAlarmDelay
        '
        Me.LblAlarmDelay.Location = New System.Drawing.Point(8, 8)
        Me.LblAlarmDelay.Name = "LblAlarmDelay"
        Me.LblAlarmDelay.Size = New System.Drawing.Size(40, 16)
        Me.LblAlarmDelay.TabIndex = 24
        Me.LblAlarmDelay.Text = "Alarm Delay"
        '
        'PnlMASwitch
        '
        Me.PnlMASwitch.Controls.Add(Me.CboMaskAlertOnOff)
        Me.PnlMASwitch.Controls.Add(Me.LblMASwitch)
        Me.PnlMASwitch.Location = New System.Drawing.Point(17, 22)
        Me.PnlMASwitch.Name = "PnlMASwitch"
        Me.PnlMASwitch.Size = New System.Drawing.Size(193, 27)
        Me.PnlMASwitch.TabIndex = 27
        '
        'CboMaskAlertOnOff
        '
        Me.CboMaskAlertOnOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMaskAlertOnOff.Location = New System.Drawing.Point(115, 3)
        Me.CboMaskAlertOnOff.Name = "CboMaskAlertOnOff"
        Me.CboMaskAlertOnOff.Size = New System.Drawing.Size(72, 21)
        Me.CboMaskAlertOnOff.TabIndex = 27
        '
        'LblMASwitch
        '
        Me.LblMASwitch.Location = New System.Drawing.Point(8, 8)
        Me.LblMASwitch.Name = "LblMASwitch"
        Me.LblMASwitch.Size = New System.Drawing.Size(68, 16)
        Me.LblMASwitch.TabIndex = 26
        Me.LblMASwitch.Text = "MaskAlert"
        '
        'LblMaskAlarm
        '
        Me.LblMaskAlarm.Location = New System.Drawing.Point(3, 3)
        Me.LblMaskAlarm.Name = "LblMaskAlarm"
        Me.LblMaskAlarm.Size = New System.Drawing.Size(82, 24)
        Me.LblMaskAlarm.TabIndex = 25
        Me.LblMaskAlarm.Text = "MaskAlert"
        '
        'PnlRespiration
        '
        Me.PnlRespiration.Controls.Add(Me.PnlSafetyFrequency)
        Me.PnlRespiration.Controls.Add(Me.PnlRsp4)
        Me.PnlRespiration.Controls.Add(Me.PnlRsp3)
        Me.PnlRespiration.Controls.Add(Me.PnlRsp2)
        Me.PnlRespiration.Controls.Add(Me.PnlRsp1)
        Me.PnlRespiration.Controls.Add(Me.LblRespiration)
        Me.PnlRespiration.Location = New System.Drawing.Point(3, 500)
        Me.PnlRespiration.Name = "PnlRespiration"
        Me.PnlRespiration.Size = New System.Drawing.Size(432, 131)
        Me.PnlRespiration.TabIndex = 44
        Me.PnlRespiration.Visible = False
        '
        'PnlSafetyFrequency
        '
        Me.PnlSafetyFrequency.BackColor = System.Drawing.SystemColors.Control
        Me.PnlSafetyFrequency.Controls.Add(Me.CboSafetyFrequency)
        Me.PnlSafetyFrequency.Controls.Add(Me.LblSafetyFrequency)
        Me.PnlSafetyFrequency.Location = New System.Drawing.Point(207, 96)
        Me.PnlSafetyFrequency.Name = "PnlSafetyFrequency"
        Me.PnlSafetyFrequency.Size = New System.Drawing.Size(193, 30)
        Me.PnlSafetyFrequency.TabIndex = 56
        Me.PnlSafetyFrequency.Visible = False
        '
        'CboSafetyFrequency
        '
        Me.CboSafetyFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSafetyFrequency.Location = New System.Drawing.Point(110, 3)
        Me.CboSafetyFrequency.Name = "CboSafetyFrequency"
        Me.CboSafetyFrequency.Size = New System.Drawing.Size(71, 21)
        Me.CboSafetyFrequency.TabIndex = 44
        '
        'LblSafetyFrequency
        '
        Me.LblSafetyFrequency.Location = New System.Drawing.Point(10, 6)
        Me.LblSafetyFrequency.Name = "LblSafetyFrequency"
        Me.LblSafetyFrequency.Size = New System.Drawing.Size(94, 18)
        Me.LblSafetyFrequency.TabIndex = 48
        Me.LblSafetyFrequency.Text = "Safety Frequency"
        '
        'PnlRsp4
        '
        Me.PnlRsp4.BackColor = System.Drawing.SystemColors.Control
        Me.PnlRsp4.Controls.Add(Me.LblRsp4Value)
        Me.PnlRsp4.Controls.Add(Me.LblRsp4)
        Me.PnlRsp4.Location = New System.Drawing.Point(207, 60)
        Me.PnlRsp4.Name = "PnlRsp4"
        Me.PnlRsp4.Size = New System.Drawing.Size(193, 30)
        Me.PnlRsp4.TabIndex = 55
        '
        'LblRsp4Value
        '
        Me.LblRsp4Value.Location = New System.Drawing.Point(80, 7)
        Me.LblRsp4Value.Name = "LblRsp4Value"
        Me.LblRsp4Value.Size = New System.Drawing.Size(87, 14)
        Me.LblRsp4Value.TabIndex = 46
        Me.LblRsp4Value.Text = "ratiovalue"
        '
        'LblRsp4
        '
        Me.LblRsp4.Location = New System.Drawing.Point(11, 7)
        Me.LblRsp4.Name = "LblRsp4"
        Me.LblRsp4.Size = New System.Drawing.Size(55, 16)
        Me.LblRsp4.TabIndex = 45
        Me.LblRsp4.Text = "ratio"
        '
        'PnlRsp3
        '
        Me.PnlRsp3.Controls.Add(Me.CboRsp3)
        Me.PnlRsp3.Controls.Add(Me.LblRsp3)
        Me.PnlRsp3.Location = New System.Drawing.Point(8, 60)
        Me.PnlRsp3.Name = "PnlRsp3"
        Me.PnlRsp3.Size = New System.Drawing.Size(193, 30)
        Me.PnlRsp3.TabIndex = 54
        '
        'CboRsp3
        '
        Me.CboRsp3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRsp3.Location = New System.Drawing.Point(110, 3)
        Me.CboRsp3.Name = "CboRsp3"
        Me.CboRsp3.Size = New System.Drawing.Size(71, 21)
        Me.CboRsp3.TabIndex = 42
        '
        'LblRsp3
        '
        Me.LblRsp3.Location = New System.Drawing.Point(10, 6)
        Me.LblRsp3.Name = "LblRsp3"
        Me.LblRsp3.Size = New System.Drawing.Size(80, 18)
        Me.LblRsp3.TabIndex = 43
        Me.LblRsp3.Text = "Latency"
        '
        'PnlRsp2
        '
        Me.PnlRsp2.Controls.Add(Me.CboRsp2)
        Me.PnlRsp2.Controls.Add(Me.LblRsp2)
        Me.PnlRsp2.Location = New System.Drawing.Point(207, 24)
        Me.PnlRsp2.Name = "PnlRsp2"
        Me.PnlRsp2.Size = New System.Drawing.Size(193, 30)
        Me.PnlRsp2.TabIndex = 53
        '
        'CboRsp2
        '
        Me.CboRsp2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRsp2.Location = New System.Drawing.Point(110, 3)
        Me.CboRsp2.Name = "CboRsp2"
        Me.CboRsp2.Size = New System.Drawing.Size(71, 21)
        Me.CboRsp2.TabIndex = 46
        '
        'LblRsp2
        '
        Me.LblRsp2.Location = New System.Drawing.Point(10, 6)
        Me.LblRsp2.Name = "LblRsp2"
        Me.LblRsp2.Size = New System.Drawing.Size(72, 16)
        Me.LblRsp2.TabIndex = 49
        Me.LblRsp2.Text = "Inspiration"
        '
        'PnlRsp1
        '
        Me.PnlRsp1.Controls.Add(Me.CboRsp1)
        Me.PnlRsp1.Controls.Add(Me.LblRsp1)
        Me.PnlRsp1.Location = New System.Drawing.Point(8, 24)
        Me.PnlRsp1.Name = "PnlRsp1"
        Me.PnlRsp1.Size = New System.Drawing.Size(193, 30)
        Me.PnlRsp1.TabIndex = 52
        '
        'CboRsp1
        '
        Me.CboRsp1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRsp1.Location = New System.Drawing.Point(110, 3)
        Me.CboRsp1.Name = "CboRsp1"
        Me.CboRsp1.Size = New System.Drawing.Size(71, 21)
        Me.CboRsp1.TabIndex = 44
        '
        'LblRsp1
        '
        Me.LblRsp1.Location = New System.Drawing.Point(10, 8)
        Me.LblRsp1.Name = "LblRsp1"
        Me.LblRsp1.Size = New System.Drawing.Size(64, 16)
        Me.LblRsp1.TabIndex = 48
        Me.LblRsp1.Text = "Frequency"
        '
        'LblRespiration
        '
        Me.LblRespiration.Location = New System.Drawing.Point(8, 5)
        Me.LblRespiration.Name = "LblRespiration"
        Me.LblRespiration.Size = New System.Drawing.Size(64, 16)
        Me.LblRespiration.TabIndex = 0
        Me.LblRespiration.Text = "Respiration"
        '
        'PnlPressure
        '
        Me.PnlPressure.Controls.Add(Me.PnlEFLEX)
        Me.PnlPressure.Controls.Add(Me.PnlIFLEX)
        Me.PnlPressure.Controls.Add(Me.PnlMaxInspTime)
        Me.PnlPressure.Controls.Add(Me.PnlAddPressure)
        Me.PnlPressure.Controls.Add(Me.PnlMinInspTime)
        Me.PnlPressure.Controls.Add(Me.PnlPress6)
        Me.PnlPressure.Controls.Add(Me.PnlPress5)
        Me.PnlPressure.Controls.Add(Me.PnlTVolume)
        Me.PnlPressure.Controls.Add(Me.PnlPress1)
        Me.PnlPressure.Controls.Add(Me.PnlPress2)
        Me.PnlPressure.Controls.Add(Me.PnlPress3)
        Me.PnlPressure.Controls.Add(Me.PnlPress4)
        Me.PnlPressure.Controls.Add(Me.LblPressure)
        Me.PnlPressure.Location = New System.Drawing.Point(8, 8)
        Me.PnlPressure.Name = "PnlPressure"
        Me.PnlPressure.Size = New System.Drawing.Size(184, 426)
        Me.PnlPressure.TabIndex = 43
        Me.PnlPressure.Visible = False
        '
        'PnlEFLEX
        '
        Me.PnlEFLEX.BackColor = System.Drawing.SystemColors.Control
        Me.PnlEFLEX.Controls.Add(Me.LblEFLEX)
        Me.PnlEFLEX.Controls.Add(Me.CboEFLEX)
        Me.PnlEFLEX.Location = New System.Drawing.Point(7, 387)
        Me.PnlEFLEX.Name = "PnlEFLEX"
        Me.PnlEFLEX.Size = New System.Drawing.Size(174, 27)
        Me.PnlEFLEX.TabIndex = 53
        Me.PnlEFLEX.Visible = False
        '
        'LblEFLEX
        '
        Me.LblEFLEX.Location = New System.Drawing.Point(3, 6)
        Me.LblEFLEX.Name = "LblEFLEX"
        Me.LblEFLEX.Size = New System.Drawing.Size(56, 16)
        Me.LblEFLEX.TabIndex = 37
        Me.LblEFLEX.Text = "EFLEX"
        '
        'CboEFLEX
        '
        Me.CboEFLEX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboEFLEX.Location = New System.Drawing.Point(95, 3)
        Me.CboEFLEX.Name = "CboEFLEX"
        Me.CboEFLEX.Size = New System.Drawing.Size(71, 21)
        Me.CboEFLEX.TabIndex = 39
        '
        'PnlIFLEX
        '
        Me.PnlIFLEX.BackColor = System.Drawing.SystemColors.Control
        Me.PnlIFLEX.Controls.Add(Me.LblIFLEX)
        Me.PnlIFLEX.Controls.Add(Me.CboIFLEX)
        Me.PnlIFLEX.Location = New System.Drawing.Point(7, 353)
        Me.PnlIFLEX.Name = "PnlIFLEX"
        Me.PnlIFLEX.Size = New System.Drawing.Size(174, 27)
        Me.PnlIFLEX.TabIndex = 52
        Me.PnlIFLEX.Visible = False
        '
        'LblIFLEX
        '
        Me.LblIFLEX.Location = New System.Drawing.Point(3, 6)
        Me.LblIFLEX.Name = "LblIFLEX"
        Me.LblIFLEX.Size = New System.Drawing.Size(56, 16)
        Me.LblIFLEX.TabIndex = 37
        Me.LblIFLEX.Text = "IFLEX"
        '
        'CboIFLEX
        '
        Me.CboIFLEX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboIFLEX.Location = New System.Drawing.Point(95, 3)
        Me.CboIFLEX.Name = "CboIFLEX"
        Me.CboIFLEX.Size = New System.Drawing.Size(72, 21)
        Me.CboIFLEX.TabIndex = 39
        '
        'PnlMaxInspTime
        '
        Me.PnlMaxInspTime.BackColor = System.Drawing.SystemColors.Control
        Me.PnlMaxInspTime.Controls.Add(Me.LblMaxInspTime)
        Me.PnlMaxInspTime.Controls.Add(Me.CboMaxInspTime)
        Me.PnlMaxInspTime.Location = New System.Drawing.Point(7, 320)
        Me.PnlMaxInspTime.Name = "PnlMaxInspTime"
        Me.PnlMaxInspTime.Size = New System.Drawing.Size(174, 27)
        Me.PnlMaxInspTime.TabIndex = 51
        Me.PnlMaxInspTime.Visible = False
        '
        'LblMaxInspTime
        '
        Me.LblMaxInspTime.Location = New System.Drawing.Point(3, 6)
        Me.LblMaxInspTime.Name = "LblMaxInspTime"
        Me.LblMaxInspTime.Size = New System.Drawing.Size(56, 16)
        Me.LblMaxInspTime.TabIndex = 37
        Me.LblMaxInspTime.Text = "MaxInspTime"
        '
        'CboMaxInspTime
        '
        Me.CboMaxInspTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMaxInspTime.Location = New System.Drawing.Point(95, 3)
        Me.CboMaxInspTime.Name = "CboMaxInspTime"
        Me.CboMaxInspTime.Size = New System.Drawing.Size(71, 21)
        Me.CboMaxInspTime.TabIndex = 39
        '
        'PnlAddPressure
        '
        Me.PnlAddPressure.BackColor = System.Drawing.SystemColors.Control
        Me.PnlAddPressure.Controls.Add(Me.LblAddPressure)
        Me.PnlAddPressure.Controls.Add(Me.CboAddPressure)
        Me.PnlAddPressure.Location = New System.Drawing.Point(7, 252)
        Me.PnlAddPressure.Name = "PnlAddPressure"
        Me.PnlAddPressure.Size = New System.Drawing.Size(174, 27)
        Me.PnlAddPressure.TabIndex = 50
        Me.PnlAddPressure.Visible = False
        '
        'LblAddPressure
        '
        Me.LblAddPressure.Location = New System.Drawing.Point(5, 6)
        Me.LblAddPressure.Name = "LblAddPressure"
        Me.LblAddPressure.Size = New System.Drawing.Size(56, 16)
        Me.LblAddPressure.TabIndex = 37
        Me.LblAddPressure.Text = "AddPressure"
        '
        'CboAddPressure
        '
        Me.CboAddPressure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAddPressure.Location = New System.Drawing.Point(96, 3)
        Me.CboAddPressure.Name = "CboAddPressure"
        Me.CboAddPressure.Size = New System.Drawing.Size(70, 21)
        Me.CboAddPressure.TabIndex = 39
        '
        'PnlMinInspTime
        '
        Me.PnlMinInspTime.BackColor = System.Drawing.SystemColors.Control
        Me.PnlMinInspTime.Controls.Add(Me.LblMinInspTime)
        Me.PnlMinInspTime.Controls.Add(Me.CboMinInspTime)
        Me.PnlMinInspTime.Location = New System.Drawing.Point(7, 286)
        Me.PnlMinInspTime.Name = "PnlMinInspTime"
        Me.PnlMinInspTime.Size = New System.Drawing.Size(174, 27)
        Me.PnlMinInspTime.TabIndex = 50
        Me.PnlMinInspTime.Visible = False
        '
        'LblMinInspTime
        '
        Me.LblMinInspTime.Location = New System.Drawing.Point(3, 6)
        Me.LblMinInspTime.Name = "LblMinInspTime"
        Me.LblMinInspTime.Size = New System.Drawing.Size(56, 16)
        Me.LblMinInspTime.TabIndex = 37
        Me.LblMinInspTime.Text = "MinInspTime"
        '
        'CboMinInspTime
        '
        Me.CboMinInspTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMinInspTime.Location = New System.Drawing.Point(95, 3)
        Me.CboMinInspTime.Name = "CboMinInspTime"
        Me.CboMinInspTime.Size = New System.Drawing.Size(72, 21)
        Me.CboMinInspTime.TabIndex = 39
        '
        'PnlPress6
        '
        Me.PnlPress6.Controls.Add(Me.LblPress6)
        Me.PnlPress6.Controls.Add(Me.CboPress6)
        Me.PnlPress6.Location = New System.Drawing.Point(7, 184)
        Me.PnlPress6.Name = "PnlPress6"
        Me.PnlPress6.Size = New System.Drawing.Size(174, 27)
        Me.PnlPress6.TabIndex = 48
        Me.PnlPress6.Visible = False
        '
        'LblPress6
        '
        Me.LblPress6.Location = New System.Drawing.Point(5, 6)
        Me.LblPress6.Name = "LblPress6"
        Me.LblPress6.Size = New System.Drawing.Size(56, 16)
        Me.LblPress6.TabIndex = 37
        Me.LblPress6.Text = "Step"
        '
        'CboPress6
        '
        Me.CboPress6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress6.Location = New System.Drawing.Point(96, 3)
        Me.CboPress6.Name = "CboPress6"
        Me.CboPress6.Size = New System.Drawing.Size(70, 21)
        Me.CboPress6.TabIndex = 39
        '
        'PnlPress5
        '
        Me.PnlPress5.Controls.Add(Me.LblSwitchPress5)
        Me.PnlPress5.Controls.Add(Me.BtnPress5)
        Me.PnlPress5.Controls.Add(Me.LblPress5)
        Me.PnlPress5.Controls.Add(Me.CboPress5)
        Me.PnlPress5.Location = New System.Drawing.Point(7, 153)
        Me.PnlPress5.Name = "PnlPress5"
        Me.PnlPress5.Size = New System.Drawing.Size(174, 27)
        Me.PnlPress5.TabIndex = 47
        '
        'LblSwitchPress5
        '
        Me.LblSwitchPress5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSwitchPress5.Location = New System.Drawing.Point(40, 7)
        Me.LblSwitchPress5.Name = "LblSwitchPress5"
        Me.LblSwitchPress5.Size = New System.Drawing.Size(51, 14)
        Me.LblSwitchPress5.TabIndex = 41
        Me.LblSwitchPress5.Text = "On/OFF"
        Me.LblSwitchPress5.Visible = False
        '
        'BtnPress5
        '
        Me.BtnPress5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPress5.Location = New System.Drawing.Point(96, 3)
        Me.BtnPress5.Name = "BtnPress5"
        Me.BtnPress5.Size = New System.Drawing.Size(36, 21)
        Me.BtnPress5.TabIndex = 40
        Me.BtnPress5.Text = "BtnPress5"
        Me.BtnPress5.Visible = False
        '
        'LblPress5
        '
        Me.LblPress5.Location = New System.Drawing.Point(3, 4)
        Me.LblPress5.Name = "LblPress5"
        Me.LblPress5.Size = New System.Drawing.Size(56, 16)
        Me.LblPress5.TabIndex = 37
        Me.LblPress5.Text = "Trigger"
        '
        'CboPress5
        '
        Me.CboPress5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress5.Location = New System.Drawing.Point(138, 3)
        Me.CboPress5.Name = "CboPress5"
        Me.CboPress5.Size = New System.Drawing.Size(33, 21)
        Me.CboPress5.TabIndex = 39
        '
        'PnlTVolume
        '
        Me.PnlTVolume.BackColor = System.Drawing.SystemColors.Control
        Me.PnlTVolume.Controls.Add(Me.LblTVolume)
        Me.PnlTVolume.Controls.Add(Me.CboTVolume)
        Me.PnlTVolume.Location = New System.Drawing.Point(7, 218)
        Me.PnlTVolume.Name = "PnlTVolume"
        Me.PnlTVolume.Size = New System.Drawing.Size(174, 27)
        Me.PnlTVolume.TabIndex = 49
        Me.PnlTVolume.Visible = False
        '
        'LblTVolume
        '
        Me.LblTVolume.Location = New System.Drawing.Point(5, 6)
        Me.LblTVolume.Name = "LblTVolume"
        Me.LblTVolume.Size = New System.Drawing.Size(56, 16)
        Me.LblTVolume.TabIndex = 37
        Me.LblTVolume.Text = "TVolume"
        '
        'CboTVolume
        '
        Me.CboTVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboTVolume.Location = New System.Drawing.Point(96, 3)
        Me.CboTVolume.Name = "CboTVolume"
        Me.CboTVolume.Size = New System.Drawing.Size(71, 21)
        Me.CboTVolume.TabIndex = 39
        '
        'PnlPress1
        '
        Me.PnlPress1.Controls.Add(Me.CboPress1)
        Me.PnlPress1.Controls.Add(Me.LblPress1)
        Me.PnlPress1.Location = New System.Drawing.Point(7, 24)
        Me.PnlPress1.Name = "PnlPress1"
        Me.PnlPress1.Size = New System.Drawing.Size(174, 27)
        Me.PnlPress1.TabIndex = 46
        '
        'CboPress1
        '
        Me.CboPress1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress1.Location = New System.Drawing.Point(96, 5)
        Me.CboPress1.Name = "CboPress1"
        Me.CboPress1.Size = New System.Drawing.Size(71, 21)
        Me.CboPress1.TabIndex = 36
        '
        'LblPress1
        '
        Me.LblPress1.Location = New System.Drawing.Point(6, 6)
        Me.LblPress1.Name = "LblPress1"
        Me.LblPress1.Size = New System.Drawing.Size(80, 23)
        Me.LblPress1.TabIndex = 40
        Me.LblPress1.Text = "MinPressure"
        '
        'PnlPress2
        '
        Me.PnlPress2.Controls.Add(Me.CboPress2)
        Me.PnlPress2.Controls.Add(Me.LblPress2)
        Me.PnlPress2.Location = New System.Drawing.Point(7, 56)
        Me.PnlPress2.Name = "PnlPress2"
        Me.PnlPress2.Size = New System.Drawing.Size(174, 27)
        Me.PnlPress2.TabIndex = 45
        '
        'CboPress2
        '
        Me.CboPress2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress2.Location = New System.Drawing.Point(96, 3)
        Me.CboPress2.Name = "CboPress2"
        Me.CboPress2.Size = New System.Drawing.Size(70, 21)
        Me.CboPress2.TabIndex = 38
        '
        'LblPress2
        '
        Me.LblPress2.Location = New System.Drawing.Point(5, 6)
        Me.LblPress2.Name = "LblPress2"
        Me.LblPress2.Size = New System.Drawing.Size(80, 16)
        Me.LblPress2.TabIndex = 41
        Me.LblPress2.Text = "MaxPressure"
        '
        'PnlPress3
        '
        Me.PnlPress3.Controls.Add(Me.CboPress3)
        Me.PnlPress3.Controls.Add(Me.LblPress3)
        Me.PnlPress3.Location = New System.Drawing.Point(7, 88)
        Me.PnlPress3.Name = "PnlPress3"
        Me.PnlPress3.Size = New System.Drawing.Size(174, 27)
        Me.PnlPress3.TabIndex = 44
        '
        'CboPress3
        '
        Me.CboPress3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress3.Location = New System.Drawing.Point(96, 3)
        Me.CboPress3.Name = "CboPress3"
        Me.CboPress3.Size = New System.Drawing.Size(70, 21)
        Me.CboPress3.TabIndex = 34
        '
        'LblPress3
        '
        Me.LblPress3.Location = New System.Drawing.Point(3, 5)
        Me.LblPress3.Name = "LblPress3"
        Me.LblPress3.Size = New System.Drawing.Size(72, 16)
        Me.LblPress3.TabIndex = 35
        Me.LblPress3.Text = "StartPressure"
        '
        'PnlPress4
        '
        Me.PnlPress4.Controls.Add(Me.LblPress4)
        Me.PnlPress4.Controls.Add(Me.CboPress4)
        Me.PnlPress4.Location = New System.Drawing.Point(7, 120)
        Me.PnlPress4.Name = "PnlPress4"
        Me.PnlPress4.Size = New System.Drawing.Size(174, 27)
        Me.PnlPress4.TabIndex = 43
        '
        'LblPress4
        '
        Me.LblPress4.Location = New System.Drawing.Point(6, 6)
        Me.LblPress4.Name = "LblPress4"
        Me.LblPress4.Size = New System.Drawing.Size(56, 16)
        Me.LblPress4.TabIndex = 37
        Me.LblPress4.Text = "Step"
        '
        'CboPress4
        '
        Me.CboPress4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress4.Location = New System.Drawing.Point(95, 3)
        Me.CboPress4.Name = "CboPress4"
        Me.CboPress4.Size = New System.Drawing.Size(71, 21)
        Me.CboPress4.TabIndex = 39
        '
        'LblPressure
        '
        Me.LblPressure.Location = New System.Drawing.Point(8, 5)
        Me.LblPressure.Name = "LblPressure"
        Me.LblPressure.Size = New System.Drawing.Size(56, 16)
        Me.LblPressure.TabIndex = 42
        Me.LblPressure.Text = "Pressure"
        '
        'PnlGraphic
        '
        Me.PnlGraphic.Controls.Add(Me.PicTransparentVectorET)
        Me.PnlGraphic.Controls.Add(Me.PnlAux2)
        Me.PnlGraphic.Controls.Add(Me.PicTransparentTRENDlife)
        Me.PnlGraphic.Controls.Add(Me.PnlAux1)
        Me.PnlGraphic.Controls.Add(Me.PicTransparentTREND)
        Me.PnlGraphic.Controls.Add(Me.PicAux5)
        Me.PnlGraphic.Controls.Add(Me.PicTransparentPoint)
        Me.PnlGraphic.Controls.Add(Me.PicAux4)
        Me.PnlGraphic.Controls.Add(Me.PicTransparentTREND2)
        Me.PnlGraphic.Controls.Add(Me.PicAux3)
        Me.PnlGraphic.Controls.Add(Me.PicAux2)
        Me.PnlGraphic.Controls.Add(Me.PicAux1)
        Me.PnlGraphic.Controls.Add(Me.LblGraphic)
        Me.PnlGraphic.Controls.Add(Me.PicDrawCanvas)
        Me.PnlGraphic.Enabled = False
        Me.PnlGraphic.Location = New System.Drawing.Point(456, 8)
        Me.PnlGraphic.Name = "PnlGraphic"
        Me.PnlGraphic.Size = New System.Drawing.Size(301, 415)
        Me.PnlGraphic.TabIndex = 33
        Me.PnlGraphic.Visible = False
        '
        'PicTransparentVectorET
        '
        Me.PicTransparentVectorET.BackgroundImage = CType(resources.GetObject("PicTransparentVectorET.BackgroundImage"), System.Drawing.Image)
        Me.PicTransparentVectorET.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicTransparentVectorET.Location = New System.Drawing.Point(112, 321)
        Me.PicTransparentVectorET.Name = "PicTransparentVectorET"
        Me.PicTransparentVectorET.Size = New System.Drawing.Size(74, 58)
        Me.PicTransparentVectorET.TabIndex = 50
        Me.PicTransparentVectorET.TabStop = False
        Me.PicTransparentVectorET.Visible = False
        '
        'PnlAux2
        '
        Me.PnlAux2.Location = New System.Drawing.Point(16, 61)
        Me.PnlAux2.Name = "PnlAux2"
        Me.PnlAux2.Size = New System.Drawing.Size(24, 24)
        Me.PnlAux2.TabIndex = 8
        Me.PnlAux2.Visible = False
        '
        'PicTransparentTRENDlife
        '
        Me.PicTransparentTRENDlife.BackgroundImage = CType(resources.GetObject("PicTransparentTRENDlife.BackgroundImage"), System.Drawing.Image)
        Me.PicTransparentTRENDlife.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicTransparentTRENDlife.Location = New System.Drawing.Point(32, 321)
        Me.PicTransparentTRENDlife.Name = "PicTransparentTRENDlife"
        Me.PicTransparentTRENDlife.Size = New System.Drawing.Size(74, 58)
        Me.PicTransparentTRENDlife.TabIndex = 49
        Me.PicTransparentTRENDlife.TabStop = False
        Me.PicTransparentTRENDlife.Visible = False
        '
        'PnlAux1
        '
        Me.PnlAux1.Location = New System.Drawing.Point(16, 88)
        Me.PnlAux1.Name = "PnlAux1"
        Me.PnlAux1.Size = New System.Drawing.Size(136, 24)
        Me.PnlAux1.TabIndex = 7
        '
        'PicTransparentTREND
        '
        Me.PicTransparentTREND.BackgroundImage = CType(resources.GetObject("PicTransparentTREND.BackgroundImage"), System.Drawing.Image)
        Me.PicTransparentTREND.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicTransparentTREND.Location = New System.Drawing.Point(192, 256)
        Me.PicTransparentTREND.Name = "PicTransparentTREND"
        Me.PicTransparentTREND.Size = New System.Drawing.Size(74, 62)
        Me.PicTransparentTREND.TabIndex = 48
        Me.PicTransparentTREND.TabStop = False
        Me.PicTransparentTREND.Visible = False
        '
        'PicAux5
        '
        Me.PicAux5.Image = CType(resources.GetObject("PicAux5.Image"), System.Drawing.Image)
        Me.PicAux5.Location = New System.Drawing.Point(144, 24)
        Me.PicAux5.Name = "PicAux5"
        Me.PicAux5.Size = New System.Drawing.Size(26, 32)
        Me.PicAux5.TabIndex = 6
        Me.PicAux5.TabStop = False
        Me.PicAux5.Visible = False
        '
        'PicTransparentPoint
        '
        Me.PicTransparentPoint.BackColor = System.Drawing.SystemColors.Control
        Me.PicTransparentPoint.BackgroundImage = CType(resources.GetObject("PicTransparentPoint.BackgroundImage"), System.Drawing.Image)
        Me.PicTransparentPoint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicTransparentPoint.Location = New System.Drawing.Point(112, 256)
        Me.PicTransparentPoint.Name = "PicTransparentPoint"
        Me.PicTransparentPoint.Size = New System.Drawing.Size(74, 62)
        Me.PicTransparentPoint.TabIndex = 47
        Me.PicTransparentPoint.TabStop = False
        Me.PicTransparentPoint.Visible = False
        '
        'PicAux4
        '
        Me.PicAux4.Image = CType(resources.GetObject("PicAux4.Image"), System.Drawing.Image)
        Me.PicAux4.Location = New System.Drawing.Point(102, 27)
        Me.PicAux4.Name = "PicAux4"
        Me.PicAux4.Size = New System.Drawing.Size(24, 24)
        Me.PicAux4.TabIndex = 5
        Me.PicAux4.TabStop = False
        Me.PicAux4.Visible = False
        '
        'PicTransparentTREND2
        '
        Me.PicTransparentTREND2.BackColor = System.Drawing.Color.Transparent
        Me.PicTransparentTREND2.BackgroundImage = CType(resources.GetObject("PicTransparentTREND2.BackgroundImage"), System.Drawing.Image)
        Me.PicTransparentTREND2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicTransparentTREND2.Location = New System.Drawing.Point(32, 256)
        Me.PicTransparentTREND2.Name = "PicTransparentTREND2"
        Me.PicTransparentTREND2.Size = New System.Drawing.Size(74, 62)
        Me.PicTransparentTREND2.TabIndex = 9
        Me.PicTransparentTREND2.TabStop = False
        Me.PicTransparentTREND2.Visible = False
        '
        'PicAux3
        '
        Me.PicAux3.Image = CType(resources.GetObject("PicAux3.Image"), System.Drawing.Image)
        Me.PicAux3.Location = New System.Drawing.Point(48, 32)
        Me.PicAux3.Name = "PicAux3"
        Me.PicAux3.Size = New System.Drawing.Size(24, 24)
        Me.PicAux3.TabIndex = 4
        Me.PicAux3.TabStop = False
        Me.PicAux3.Visible = False
        '
        'PicAux2
        '
        Me.PicAux2.Image = CType(resources.GetObject("PicAux2.Image"), System.Drawing.Image)
        Me.PicAux2.Location = New System.Drawing.Point(72, 32)
        Me.PicAux2.Name = "PicAux2"
        Me.PicAux2.Size = New System.Drawing.Size(24, 24)
        Me.PicAux2.TabIndex = 3
        Me.PicAux2.TabStop = False
        Me.PicAux2.Visible = False
        '
        'PicAux1
        '
        Me.PicAux1.Image = CType(resources.GetObject("PicAux1.Image"), System.Drawing.Image)
        Me.PicAux1.Location = New System.Drawing.Point(16, 32)
        Me.PicAux1.Name = "PicAux1"
        Me.PicAux1.Size = New System.Drawing.Size(32, 24)
        Me.PicAux1.TabIndex = 2
        Me.PicAux1.TabStop = False
        Me.PicAux1.Visible = False
        '
        'LblGraphic
        '
        Me.LblGraphic.Location = New System.Drawing.Point(40, 8)
        Me.LblGraphic.Name = "LblGraphic"
        Me.LblGraphic.Size = New System.Drawing.Size(104, 16)
        Me.LblGraphic.TabIndex = 1
        Me.LblGraphic.Text = "Label1"
        '
        'PicDrawCanvas
        '
        Me.PicDrawCanvas.BackColor = System.Drawing.SystemColors.Control
        Me.PicDrawCanvas.Location = New System.Drawing.Point(24, 120)
        Me.PicDrawCanvas.Name = "PicDrawCanvas"
        Me.PicDrawCanvas.Size = New System.Drawing.Size(221, 111)
        Me.PicDrawCanvas.TabIndex = 0
        Me.PicDrawCanvas.TabStop = False
        '
        'BtnReset
        '
        Me.BtnReset.Location = New System.Drawing.Point(754, 946)
        Me.BtnReset.Name = "BtnReset"
        Me.BtnReset.Size = New System.Drawing.Size(64, 24)
        Me.BtnReset.TabIndex = 22
        Me.BtnReset.Text = "Reset"
        Me.BtnReset.Visible = False
        '
        'BtnSend
        '
        Me.BtnSend.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnSend.Location = New System.Drawing.Point(669, 946)
        Me.BtnSend.Name = "BtnSend"
        Me.BtnSend.Size = New System.Drawing.Size(64, 24)
        Me.BtnSend.TabIndex = 21
        Me.BtnSend.Text = "Send"
        Me.BtnSend.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 800
        '
        'FrmSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1032, 982)
        Me.ControlBox = False
        Me.Controls.Add(Me.PnlTherapy)
        Me.Controls.Add(Me.PnlDevice)
        Me.Controls.Add(Me.LblTest)
        Me.Controls.Add(Me.BtnReset)
        Me.Controls.Add(Me.BtnSend)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(700, 550)
        Me.Name = "FrmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.PnlDevice.ResumeLayout(False)
        Me.PnlEDS.ResumeLayout(False)
        Me.PnlAZV.ResumeLayout(False)
        Me.PnlMaskType.ResumeLayout(False)
        Me.PnlHeatingStep.ResumeLayout(False)
        Me.PnlAutoActivate.ResumeLayout(False)
        Me.PnlPINCode.ResumeLayout(False)
        Me.PnlPINCode.PerformLayout()
        Me.PnlAccuracy.ResumeLayout(False)
        Me.PnlHeating.ResumeLayout(False)
        Me.PnlSelectIntro.ResumeLayout(False)
        Me.PnlIntro2.ResumeLayout(False)
        Me.PnlIntro2.PerformLayout()
        Me.PnlIntro1.ResumeLayout(False)
        Me.PnlIntro1.PerformLayout()
        Me.PnlUnit.ResumeLayout(False)
        Me.PnlPINActive.ResumeLayout(False)
        Me.PnlPINActive.PerformLayout()
        Me.PnlMode.ResumeLayout(False)
        Me.PnlLanguage.ResumeLayout(False)
        Me.PnlMenuType.ResumeLayout(False)
        Me.PnlThreshold.ResumeLayout(False)
        Me.PnlDelay.ResumeLayout(False)
        Me.PnlAutomatic.ResumeLayout(False)
        Me.PnlRampP.ResumeLayout(False)
        Me.PnlAlarmApnea.ResumeLayout(False)
        Me.PnlLMinVolume.ResumeLayout(False)
        Me.PnlAlarmAirOutlet.ResumeLayout(False)
        Me.PnlTherapy.ResumeLayout(False)
        Me.PnlFLEXsettings.ResumeLayout(False)
        Me.PnlFLEXsettings.PerformLayout()
        Me.PnlFlexReset.ResumeLayout(False)
        Me.PnlFlexReset.PerformLayout()
        Me.PnlEFlexResistance.ResumeLayout(False)
        Me.PnlMaxEFlex.ResumeLayout(False)
        Me.PnlIFlexResistance.ResumeLayout(False)
        Me.PnlMaxIFlex.ResumeLayout(False)
        Me.PnlSoftstart.ResumeLayout(False)
        Me.PnlSoftstart.PerformLayout()
        Me.PnlMaskTest.ResumeLayout(False)
        Me.PnlSPress.ResumeLayout(False)
        Me.PnlSTime.ResumeLayout(False)
        Me.PnlMaskAlarm.ResumeLayout(False)
        Me.PnlPressDiff.ResumeLayout(False)
        Me.PnlAlarmDelay.ResumeLayout(False)
        Me.PnlMASwitch.ResumeLayout(False)
        Me.PnlRespiration.ResumeLayout(False)
        Me.PnlSafetyFrequency.ResumeLayout(False)
        Me.PnlRsp4.ResumeLayout(False)
        Me.PnlRsp3.ResumeLayout(False)
        Me.PnlRsp2.ResumeLayout(False)
        Me.PnlRsp1.ResumeLayout(False)
        Me.PnlPressure.ResumeLayout(False)
        Me.PnlEFLEX.ResumeLayout(False)
        Me.PnlIFLEX.ResumeLayout(False)
        Me.PnlMaxInspTime.ResumeLayout(False)
        Me.PnlAddPressure.ResumeLayout(False)
        Me.PnlMinInspTime.ResumeLayout(False)
        Me.PnlPress6.ResumeLayout(False)
        Me.PnlPress5.ResumeLayout(False)
        Me.PnlTVolume.ResumeLayout(False)
        Me.PnlPress1.ResumeLayout(False)
        Me.PnlPress2.ResumeLayout(False)
        Me.PnlPress3.ResumeLayout(False)
        Me.PnlPress4.ResumeLayout(False)
        Me.PnlGraphic.ResumeLayout(False)
        CType(Me.PicTransparentVectorET, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTransparentTRENDlife, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTransparentTREND, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAux5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTransparentPoint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAux4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTransparentTREND2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAux3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAux2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAux1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDrawCanvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
