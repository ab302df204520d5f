Partial Public Class FrmPatient
    Inherits System.Windows.Forms.Form

#Region "Windows-Form-Designer"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPatient))
        Me.PnlPatient = New System.Windows.Forms.Panel
        Me.BtnAccept = New System.Windows.Forms.Button()
        Me.BtnReset = New System.Windows.Forms.Button()
        Me.TxtComment = New System.Windows.Forms.TextBox
        Me.PnlPatID = New System.Windows.Forms.Panel
        Me.TxtPatID = New System.Windows.Forms.TextBox
        Me.LblPatID = New System.Windows.Forms.Label
        Me.LblPatient = New System.Windows.Forms.Label
        Me.PnlLName = New System.Windows.Forms.Panel
        Me.TxtLName = New System.Windows.Forms.TextBox
        Me.LblLName = New System.Windows.Forms.Label
        Me.PnlFName = New System.Windows.Forms.Panel
        Me.TxtFName = New System.Windows.Forms.TextBox
        Me.LblFName = New System.Windows.Forms.Label
        Me.PnlSex = New System.Windows.Forms.Panel
        Me.RBtnFemale = New System.Windows.Forms.RadioButton
        Me.RBtnMale = New System.Windows.Forms.RadioButton
        Me.LblSex = New System.Windows.Forms.Label
        Me.PnlBirthday = New System.Windows.Forms.Panel
        Me.TxtBirthday = New System.Windows.Forms.TextBox
        Me.LblBirthday = New System.Windows.Forms.Label
        Me.PnlStreet = New System.Windows.Forms.Panel
        Me.TxtStreet = New System.Windows.Forms.TextBox
        Me.LblStreet = New System.Windows.Forms.Label
        Me.PnlCity = New System.Windows.Forms.Panel
        Me.TxtCity = New System.Windows.Forms.TextBox
        Me.LblCity = New System.Windows.Forms.Label
        Me.PnlZipCode = New System.Windows.Forms.Panel
        Me.TxtZipCode = New System.Windows.Forms.TextBox
        Me.LblZipCode = New System.Windows.Forms.Label
        Me.PnlPhone = New System.Windows.Forms.Panel
        Me.TxtPhone = New System.Windows.Forms.TextBox
        Me.LblPhone = New System.Windows.Forms.Label
        Me.PnlInsurance = New System.Windows.Forms.Panel
        Me.TxtInsurance = New System.Windows.Forms.TextBox
        Me.LblInsurance = New System.Windows.Forms.Label
        Me.PnlGP = New System.Windows.Forms.Panel
        Me.TxtGP = New System.Windows.Forms.TextBox
        Me.LblGP = New System.Windows.Forms.Label
        Me.PnlBMI = New System.Windows.Forms.Panel
        Me.LblBMIValue = New System.Windows.Forms.Label
        Me.LblBMI = New System.Windows.Forms.Label
        Me.PnlWeight = New System.Windows.Forms.Panel
        Me.RBtnLb = New System.Windows.Forms.RadioButton
        Me.RBtnKg = New System.Windows.Forms.RadioButton
        Me.TxtWeight = New System.Windows.Forms.TextBox
        Me.LblWeight = New System.Windows.Forms.Label
        Me.LblWeightUnit = New System.Windows.Forms.Label
        Me.PnlHeight = New System.Windows.Forms.Panel
        Me.RBtnIn = New System.Windows.Forms.RadioButton
        Me.RBtnCm = New System.Windows.Forms.RadioButton
        Me.LblHeightUnit = New System.Windows.Forms.Label
        Me.TxtHeight = New System.Windows.Forms.TextBox
        Me.LblHeight = New System.Windows.Forms.Label
        Me.PnlBP = New System.Windows.Forms.Panel
        Me.TxtMax = New System.Windows.Forms.TextBox
        Me.LblSlash = New System.Windows.Forms.Label
        Me.TxtMin = New System.Windows.Forms.TextBox
        Me.LblBP = New System.Windows.Forms.Label
        Me.LblComment = New System.Windows.Forms.Label
        Me.PnlDisplay = New System.Windows.Forms.Panel
        Me.PicOff = New System.Windows.Forms.PictureBox
        Me.PicOn = New System.Windows.Forms.PictureBox
        Me.PnlDisplay1 = New System.Windows.Forms.Panel
        Me.LblDisplayValue1 = New System.Windows.Forms.Label
        Me.LblDisplay1 = New System.Windows.Forms.Label
        Me.PnlDisplay2 = New System.Windows.Forms.Panel
        Me.LblDisplayValue2 = New System.Windows.Forms.Label
        Me.LblDisplay2 = New System.Windows.Forms.Label
        Me.PnlDisplay3 = New System.Windows.Forms.Panel
        Me.LblDisplayValue3 = New System.Windows.Forms.Label
        Me.LblDisplay3 = New System.Windows.Forms.Label
        Me.PnlAutomatic = New System.Windows.Forms.Panel
        Me.PicAutomatic = New System.Windows.Forms.PictureBox
        Me.LblAutomatic = New System.Windows.Forms.Label
        Me.PnlHeating = New System.Windows.Forms.Panel
        Me.PicHeating = New System.Windows.Forms.PictureBox
        Me.LblHeating = New System.Windows.Forms.Label
        Me.PnlLeakage = New System.Windows.Forms.Panel
        Me.PicLeakage = New System.Windows.Forms.PictureBox
        Me.LblLeakage = New System.Windows.Forms.Label
        Me.PnlBlower = New System.Windows.Forms.Panel
        Me.LblEndPress = New System.Windows.Forms.Label
        Me.LblMiddlePress = New System.Windows.Forms.Label
        Me.LblFirstPress = New System.Windows.Forms.Label
        Me.PnlBack = New System.Windows.Forms.Panel
        Me.PnlColor = New System.Windows.Forms.Panel
        Me.BtnOnoff = New System.Windows.Forms.Button
        Me.PicBlower = New System.Windows.Forms.PictureBox
        Me.LblBlower = New System.Windows.Forms.Label
        Me.LblPressure = New System.Windows.Forms.Label
        Me.LblPressureUnit = New System.Windows.Forms.Label
        Me.LblDisplay = New System.Windows.Forms.Label
        Me.PnlTherapy = New System.Windows.Forms.Panel
        Me.PicTherapy = New System.Windows.Forms.PictureBox
        Me.LblTherapy = New System.Windows.Forms.Label
        Me.PnlSoftstart = New System.Windows.Forms.Panel
        Me.PicSoftstart = New System.Windows.Forms.PictureBox
        Me.LblSoftstart = New System.Windows.Forms.Label
        Me.PnlMasktest = New System.Windows.Forms.Panel
        Me.PicMasktest = New System.Windows.Forms.PictureBox
        Me.LblMasktest = New System.Windows.Forms.Label
        Me.PnlTelsaliat = New System.Windows.Forms.Panel
        Me.PicTelsaliat = New System.Windows.Forms.PictureBox
        Me.LblTelsaliat = New System.Windows.Forms.Label
        Me.PnlCharacter = New System.Windows.Forms.Panel
        Me.PnlEFlex = New System.Windows.Forms.Panel
        Me.LblEFlexValue = New System.Windows.Forms.Label
        Me.LblEFlex = New System.Windows.Forms.Label
        Me.PnlIFlex = New System.Windows.Forms.Panel
        Me.LblIFlexValue = New System.Windows.Forms.Label
        Me.LblIFlex = New System.Windows.Forms.Label
        Me.PnlMode = New System.Windows.Forms.Panel
        Me.LblModeValue = New System.Windows.Forms.Label
        Me.LblMode = New System.Windows.Forms.Label
        Me.LblCharacter = New System.Windows.Forms.Label
        Me.PnlStartPressure = New System.Windows.Forms.Panel
        Me.LblStartPressureValue = New System.Windows.Forms.Label
        Me.LblStartPressure = New System.Windows.Forms.Label
        Me.PnlMinPressure = New System.Windows.Forms.Panel
        Me.LblMinPressureValue = New System.Windows.Forms.Label
        Me.LblMinPressure = New System.Windows.Forms.Label
        Me.PnlMaxPressure = New System.Windows.Forms.Panel
        Me.LblMaxPressureValue = New System.Windows.Forms.Label
        Me.LblMaxPressure = New System.Windows.Forms.Label
        Me.PnlSN = New System.Windows.Forms.Panel
        Me.LblSNValue = New System.Windows.Forms.Label
        Me.LblSN = New System.Windows.Forms.Label
        Me.PnlSVersion = New System.Windows.Forms.Panel
        Me.LblSVersionValue = New System.Windows.Forms.Label
        Me.LblSVersion = New System.Windows.Forms.Label
        Me.LblTest = New System.Windows.Forms.Label
        Me.PnlPatient.SuspendLayout()
        Me.PnlPatID.SuspendLayout()
        Me.PnlLName.SuspendLayout()
        Me.PnlFName.SuspendLayout()
        Me.PnlSex.SuspendLayout()
        Me.PnlBirthday.SuspendLayout()
        Me.PnlStreet.SuspendLayout()
        Me.PnlCity.SuspendLayout()
        Me.PnlZipCode.SuspendLayout()
        Me.PnlPhone.SuspendLayout()
        Me.PnlInsurance.SuspendLayout()
        Me.PnlGP.SuspendLayout()
        Me.PnlBMI.SuspendLayout()
        Me.PnlWeight.SuspendLayout()
        Me.PnlHeight.SuspendLayout()
        Me.PnlBP.SuspendLayout()
        Me.PnlDisplay.SuspendLayout()
        CType(Me.PicOff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicOn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlDisplay1.SuspendLayout()
        Me.PnlDisplay2.SuspendLayout()
        Me.PnlDisplay3.SuspendLayout()
        Me.PnlAutomatic.SuspendLayout()
        CType(Me.PicAutomatic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlHeating.SuspendLayout()
        CType(Me.PicHeating, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlLeakage.SuspendLayout()
        CType(Me.PicLeakage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlBlower.SuspendLayout()
        Me.PnlBack.SuspendLayout()
        CType(Me.PicBlower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlTherapy.SuspendLayout()
        CType(Me.PicTherapy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlSoftstart.SuspendLayout()
        CType(Me.PicSoftstart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlMasktest.SuspendLayout()
        CType(Me.PicMasktest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlTelsaliat.SuspendLayout()
        CType(Me.PicTelsaliat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlCharacter.SuspendLayout()
        Me.PnlEFlex.SuspendLayout()
        Me.PnlIFlex.SuspendLayout()
        Me.PnlMode.SuspendLayout()
        Me.PnlStartPressure.SuspendLayout()
        Me.PnlMinPressure.SuspendLayout()
        Me.PnlMaxPressure.SuspendLayout()
        Me.PnlSN.SuspendLayout()
        Me.PnlSVersion.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlPatient
        '
        Me.PnlPatient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlPatient.Controls.Add(Me.BtnAccept)
        Me.PnlPatient.Controls.Add(Me.BtnReset)
        Me.PnlPatient.Controls.Add(Me.TxtComment)
        Me.PnlPatient.Controls.Add(Me.PnlPatID)
        Me.PnlPatient.Controls.Add(Me.LblPatient)
        Me.PnlPatient.Controls.Add(Me.PnlLName)
        Me.PnlPatient.Controls.Add(Me.PnlFName)
        Me.PnlPatient.Controls.Add(Me.PnlSex)
        Me.PnlPatient.Controls.Add(Me.PnlBirthday)
        Me.PnlPatient.Controls.Add(Me.PnlStreet)
        Me.PnlPatient.Controls.Add(Me.PnlCity)
        Me.PnlPatient.Controls.Add(Me.PnlZipCode)
        Me.PnlPatient.Controls.Add(Me.PnlPhone)
        Me.PnlPatient.Controls.Add(Me.PnlInsurance)
        Me.PnlPatient.Controls.Add(Me.PnlGP)
        Me.PnlPatient.Controls.Add(Me.PnlBMI)
        Me.PnlPatient.Controls.Add(Me.PnlWeight)
        Me.PnlPatient.Controls.Add(Me.PnlHeight)
        Me.PnlPatient.Controls.Add(Me.PnlBP)
        Me.PnlPatient.Controls.Add(Me.LblComment)
        Me.PnlPatient.Location = New System.Drawing.Point(7, 7)
        Me.PnlPatient.Name = "PnlPatient"
        Me.PnlPatient.Size = New System.Drawing.Size(600, 241)
        Me.PnlPatient.TabIndex = 0
        Me.PnlPatient.Visible = False
        '
        'BtnAccept
        '
        Me.BtnAccept.Location = New System.Drawing.Point(253, 64)
        Me.BtnAccept.Name = "BtnAccept"
        Me.BtnAccept.Size = New System.Drawing.Size(56, 33)
        Me.BtnAccept.TabIndex = 18
        Me.BtnAccept.Text = "Accept"
        '
        'BtnReset
        '
        Me.BtnReset.Location = New System.Drawing.Point(253, 16)
        Me.BtnReset.Name = "BtnReset"
        Me.BtnReset.Size = New System.Drawing.Size(56, 32)
        Me.BtnReset.TabIndex = 19
        Me.BtnReset.Text = "Reset"
        '
        'TxtComment
        '
        Me.TxtComment.Location = New System.Drawing.Point(320, 215)
        Me.TxtComment.MaxLength = 1024
        Me.TxtComment.Name = "TxtComment"
        Me.TxtComment.Size = New System.Drawing.Size(264, 20)
        Me.TxtComment.TabIndex = 17
        '
        'PnlPatID
        '
        Me.PnlPatID.Controls.Add(Me.TxtPatID)
        Me.PnlPatID.Controls.Add(Me.LblPatID)
        Me.PnlPatID.Location = New System.Drawing.Point(8, 16)
        Me.PnlPatID.Name = "PnlPatID"
        Me.PnlPatID.Size = New System.Drawing.Size(224, 16)
        Me.PnlPatID.TabIndex = 1
        Me.PnlPatID.TabStop = True
        '
        'TxtPatID
        '
        Me.TxtPatID.Location = New System.Drawing.Point(128, 0)
        Me.TxtPatID.MaxLength = 32
        Me.TxtPatID.Name = "TxtPatID"
        Me.TxtPatID.Size = New System.Drawing.Size(40, 20)
        Me.TxtPatID.TabIndex = 1
        '
        'LblPatID
        '
        Me.LblPatID.Location = New System.Drawing.Point(8, 0)
        Me.LblPatID.Name = "LblPatID"
        Me.LblPatID.Size = New System.Drawing.Size(72, 16)
        Me.LblPatID.TabIndex = 0
        Me.LblPatID.Text = "Patient ID"
        '
        'LblPatient
        '
        Me.LblPatient.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LblPatient.Location = New System.Drawing.Point(0, 0)
        Me.LblPatient.Name = "LblPatient"
        Me.LblPatient.Size = New System.Drawing.Size(88, 16)
        Me.LblPatient.TabIndex = 0
        Me.LblPatient.Text = "Label1"
        '
        'PnlLName
        '
        Me.PnlLName.Controls.Add(Me.TxtLName)
        Me.PnlLName.Controls.Add(Me.LblLName)
        Me.PnlLName.Location = New System.Drawing.Point(8, 32)
        Me.PnlLName.Name = "PnlLName"
        Me.PnlLName.Size = New System.Drawing.Size(224, 16)
        Me.PnlLName.TabIndex = 2
        Me.PnlLName.TabStop = True
        '
        'TxtLName
        '
        Me.TxtLName.Location = New System.Drawing.Point(128, 0)
        Me.TxtLName.MaxLength = 32
        Me.TxtLName.Name = "TxtLName"
        Me.TxtLName.Size = New System.Drawing.Size(72, 20)
        Me.TxtLName.TabIndex = 2
        '
        'LblLName
        '
        Me.LblLName.Location = New System.Drawing.Point(8, 8)
        Me.LblLName.Name = "LblLName"
        Me.LblLName.Size = New System.Drawing.Size(72, 16)
        Me.LblLName.TabIndex = 0
        Me.LblLName.Text = "Last Name"
        '
        'PnlFName
        '
        Me.PnlFName.Controls.Add(Me.TxtFName)
        Me.PnlFName.Controls.Add(Me.LblFName)
        Me.PnlFName.Location = New System.Drawing.Point(8, 48)
        Me.PnlFName.Name = "PnlFName"
        Me.PnlFName.Size = New System.Drawing.Size(224, 24)
        Me.PnlFName.TabIndex = 3
        Me.PnlFName.TabStop = True
        '
        'TxtFName
        '
        Me.TxtFName.Location = New System.Drawing.Point(128, 0)
        Me.TxtFName.MaxLength = 32
        Me.TxtFName.Name = "TxtFName"
        Me.TxtFName.Size = New System.Drawing.Size(72, 20)
        Me.TxtFName.TabIndex = 3
        '
        'LblFName
        '
        Me.LblFName.Location = New System.Drawing.Point(8, 8)
        Me.LblFName.Name = "LblFName"
        Me.LblFName.Size = New System.Drawing.Size(72, 16)
        Me.LblFName.TabIndex = 0
        Me.LblFName.Text = "First Name"
        '
        'PnlSex
        '
        Me.PnlSex.Controls.Add(Me.RBtnFemale)
        Me.PnlSex.Controls.Add(Me.RBtnMale)
        Me.PnlSex.Controls.Add(Me.LblSex)
        Me.PnlSex.Location = New System.Drawing.Point(8, 80)
        Me.PnlSex.Name = "PnlSex"
        Me.PnlSex.Size = New System.Drawing.Size(216, 32)
        Me.PnlSex.TabIndex = 4
        Me.PnlSex.TabStop = True
        '
        'RBtnFemale
        '
        Me.RBtnFemale.Location = New System.Drawing.Point(136, 0)
        Me.RBtnFemale.Name = "RBtnFemale"
        Me.RBtnFemale.Size = New System.Drawing.Size(104, 24)
        Me.RBtnFemale.TabIndex = 5
        Me.RBtnFemale.TabStop = True
        Me.RBtnFemale.Text = "Female"
        '
        'RBtnMale
        '
        Me.RBtnMale.Location = New System.Drawing.Point(96, 8)
        Me.RBtnMale.Name = "RBtnMale"
        Me.RBtnMale.Size = New System.Drawing.Size(16, 8)
        Me.RBtnMale.TabIndex = 4
        Me.RBtnMale.TabStop = True
        Me.RBtnMale.Text = "Male"
        '
        'LblSex
        '
        Me.LblSex.Location = New System.Drawing.Point(8, 8)
        Me.LblSex.Name = "LblSex"
        Me.LblSex.Size = New System.Drawing.Size(72, 16)
        Me.LblSex.TabIndex = 0
        Me.LblSex.Text = "Sex"
        '
        'PnlBirthday
        '
        Me.PnlBirthday.Controls.Add(Me.TxtBirthday)
        Me.PnlBirthday.Controls.Add(Me.LblBirthday)
        Me.PnlBirthday.Location = New System.Drawing.Point(8, 112)
        Me.PnlBirthday.Name = "PnlBirthday"
        Me.PnlBirthday.Size = New System.Drawing.Size(224, 24)
        Me.PnlBirthday.TabIndex = 5
        Me.PnlBirthday.TabStop = True
        '
        'TxtBirthday
        '
        Me.TxtBirthday.Location = New System.Drawing.Point(128, 0)
        Me.TxtBirthday.MaxLength = 32
        Me.TxtBirthday.Name = "TxtBirthday"
        Me.TxtBirthday.Size = New System.Drawing.Size(72, 20)
        Me.TxtBirthday.TabIndex = 5
        '
        'LblBirthday
        '
        Me.LblBirthday.Location = New System.Drawing.Point(8, 8)
        Me.LblBirthday.Name = "LblBirthday"
        Me.LblBirthday.Size = New System.Drawing.Size(72, 16)
        Me.LblBirthday.TabIndex = 0
        Me.LblBirthday.Text = "Birthday"
        '
        'PnlStreet
        '
        Me.PnlStreet.Controls.Add(Me.TxtStreet)
        Me.PnlStreet.Controls.Add(Me.LblStreet)
        Me.PnlStreet.Location = New System.Drawing.Point(8, 136)
        Me.PnlStreet.Name = "PnlStreet"
        Me.PnlStreet.Size = New System.Drawing.Size(224, 16)
        Me.PnlStreet.TabIndex = 6
        Me.PnlStreet.TabStop = True
        '
        'TxtStreet
        '
        Me.TxtStreet.Location = New System.Drawing.Point(128, 0)
        Me.TxtStreet.MaxLength = 32
        Me.TxtStreet.Name = "TxtStreet"
        Me.TxtStreet.Size = New System.Drawing.Size(72, 20)
        Me.TxtStreet.TabIndex = 6
        '
        'LblStreet
        '
        Me.LblStreet.Location = New System.Drawing.Point(8, 8)
        Me.LblStreet.Name = "LblStreet"
        Me.LblStreet.Size = New System.Drawing.Size(72, 16)
        Me.LblStreet.TabIndex = 0
        Me.LblStreet.Text = "Street"
        '
        'PnlCity
        '
        Me.PnlCity.Controls.Add(Me.TxtCity)
        Me.PnlCity.Controls.Add(Me.LblCity)
        Me.PnlCity.Location = New System.Drawing.Point(8, 160)
        Me.PnlCity.Name = "PnlCity"
        Me.PnlCity.Size = New System.Drawing.Size(224, 16)
        Me.PnlCity.TabIndex = 7
        Me.PnlCity.TabStop = True
        '
        'TxtCity
        '
        Me.TxtCity.Location = New System.Drawing.Point(128, 0)
        Me.TxtCity.MaxLength = 32
        Me.TxtCity.Name = "TxtCity"
        Me.TxtCity.Size = New System.Drawing.Size(72, 20)
        Me.TxtCity.TabIndex = 7
        '
        'LblCity
        '
        Me.LblCity.Location = New System.Drawing.Point(8, 8)
        Me.LblCity.Name = "LblCity"
        Me.LblCity.Size = New System.Drawing.Size(72, 16)
        Me.LblCity.TabIndex = 0
        Me.LblCity.Text = "City"
        '
        'PnlZipCode
        '
        Me.PnlZipCode.Controls.Add(Me.TxtZipCode)
        Me.PnlZipCode.Controls.Add(Me.LblZipCode)
        Me.PnlZipCode.Location = New System.Drawing.Point(8, 184)
        Me.PnlZipCode.Name = "PnlZipCode"
        Me.PnlZipCode.Size = New System.Drawing.Size(224, 16)
        Me.PnlZipCode.TabIndex = 8
        Me.PnlZipCode.TabStop = True
        '
        'TxtZipCode
        '
        Me.TxtZipCode.Location = New System.Drawing.Point(128, 0)
        Me.TxtZipCode.MaxLength = 16
        Me.TxtZipCode.Name = "TxtZipCode"
        Me.TxtZipCode.Size = New System.Drawing.Size(72, 20)
        Me.TxtZipCode.TabIndex = 8
        '
        'LblZipCode
        '
        Me.LblZipCode.Location = New System.Drawing.Point(8, 8)
        Me.LblZipCode.Name = "LblZipCode"
        Me.LblZipCode.Size = New System.Drawing.Size(72, 16)
        Me.LblZipCode.TabIndex = 0
        Me.LblZipCode.Text = "Zip-Code"
        '
        'PnlPhone
        '
        Me.PnlPhone.Controls.Add(Me.TxtPhone)
        Me.PnlPhone.Controls.Add(Me.LblPhone)
        Me.PnlPhone.Location = New System.Drawing.Point(7, 208)
        Me.PnlPhone.Name = "PnlPhone"
        Me.PnlPhone.Size = New System.Drawing.Size(223, 16)
        Me.PnlPhone.TabIndex = 9
        Me.PnlPhone.TabStop = True
        '
        'TxtPhone
        '
        Me.TxtPhone.Location = New System.Drawing.Point(128, 0)
        Me.TxtPhone.MaxLength = 32
        Me.TxtPhone.Name = "TxtPhone"
        Me.TxtPhone.Size = New System.Drawing.Size(72, 20)
        Me.TxtPhone.TabIndex = 9
        '
        'LblPhone
        '
        Me.LblPhone.Location = New System.Drawing.Point(8, 8)
        Me.LblPhone.Name = "LblPhone"
        Me.LblPhone.Size = New System.Drawing.Size(72, 16)
        Me.LblPhone.TabIndex = 0
        Me.LblPhone.Text = "Phone"
        '
        'PnlInsurance
        '
        Me.PnlInsurance.Controls.Add(Me.TxtInsurance)
        Me.PnlInsurance.Controls.Add(Me.LblInsurance)
        Me.PnlInsurance.Location = New System.Drawing.Point(312, 144)
        Me.PnlInsurance.Name = "PnlInsurance"
        Me.PnlInsurance.Size = New System.Drawing.Size(224, 24)
        Me.PnlInsurance.TabIndex = 15
        Me.PnlInsurance.TabStop = True
        '
        'TxtInsurance
        '
        Me.TxtInsurance.Location = New System.Drawing.Point(128, 0)
        Me.TxtInsurance.MaxLength = 32
        Me.TxtInsurance.Name = "TxtInsurance"
        Me.TxtInsurance.Size = New System.Drawing.Size(72, 20)
        Me.TxtInsurance.TabIndex = 15
        '
        'LblInsurance
        '
        Me.LblInsurance.Location = New System.Drawing.Point(8, 8)
        Me.LblInsurance.Name = "LblInsurance"
        Me.LblInsurance.Size = New System.Drawing.Size(72, 16)
        Me.LblInsurance.TabIndex = 0
        Me.LblInsurance.Text = "Insurance"
        '
        'PnlGP
        '
        Me.PnlGP.Controls.Add(Me.TxtGP)
        Me.PnlGP.Controls.Add(Me.LblGP)
        Me.PnlGP.Location = New System.Drawing.Point(312, 168)
        Me.PnlGP.Name = "PnlGP"
        Me.PnlGP.Size = New System.Drawing.Size(224, 16)
        Me.PnlGP.TabIndex = 16
        Me.PnlGP.TabStop = True
        '
        'TxtGP
        '
        Me.TxtGP.Location = New System.Drawing.Point(128, 0)
        Me.TxtGP.MaxLength = 32
        Me.TxtGP.Name = "TxtGP"
        Me.TxtGP.Size = New System.Drawing.Size(72, 20)
        Me.TxtGP.TabIndex = 16
        '
        'LblGP
        '
        Me.LblGP.Location = New System.Drawing.Point(8, 8)
        Me.LblGP.Name = "LblGP"
        Me.LblGP.Size = New System.Drawing.Size(72, 16)
        Me.LblGP.TabIndex = 0
        Me.LblGP.Text = "Genenal Physician"
        '
        'PnlBMI
        '
        Me.PnlBMI.Controls.Add(Me.LblBMIValue)
        Me.PnlBMI.Controls.Add(Me.LblBMI)
        Me.PnlBMI.Location = New System.Drawing.Point(328, 80)
        Me.PnlBMI.Name = "PnlBMI"
        Me.PnlBMI.Size = New System.Drawing.Size(248, 24)
        Me.PnlBMI.TabIndex = 12
        Me.PnlBMI.TabStop = True
        '
        'LblBMIValue
        '
        Me.LblBMIValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBMIValue.Location = New System.Drawing.Point(96, 8)
        Me.LblBMIValue.Name = "LblBMIValue"
        Me.LblBMIValue.Size = New System.Drawing.Size(80, 8)
        Me.LblBMIValue.TabIndex = 1
        '
        'LblBMI
        '
        Me.LblBMI.Location = New System.Drawing.Point(8, 8)
        Me.LblBMI.Name = "LblBMI"
        Me.LblBMI.Size = New System.Drawing.Size(72, 16)
        Me.LblBMI.TabIndex = 0
        Me.LblBMI.Text = "BMI"
        '
        'PnlWeight
        '
        Me.PnlWeight.Controls.Add(Me.RBtnLb)
        Me.PnlWeight.Controls.Add(Me.RBtnKg)
        Me.PnlWeight.Controls.Add(Me.TxtWeight)
        Me.PnlWeight.Controls.Add(Me.LblWeight)
        Me.PnlWeight.Controls.Add(Me.LblWeightUnit)
        Me.PnlWeight.Location = New System.Drawing.Point(328, 8)
        Me.PnlWeight.Name = "PnlWeight"
        Me.PnlWeight.Size = New System.Drawing.Size(224, 32)
        Me.PnlWeight.TabIndex = 10
        Me.PnlWeight.TabStop = True
        '
        'RBtnLb
        '
        Me.RBtnLb.Location = New System.Drawing.Point(176, 0)
        Me.RBtnLb.Name = "RBtnLb"
        Me.RBtnLb.Size = New System.Drawing.Size(48, 24)
        Me.RBtnLb.TabIndex = 12
        Me.RBtnLb.Text = "lb"
        '
        'RBtnKg
        '
        Me.RBtnKg.Location = New System.Drawing.Point(144, 0)
        Me.RBtnKg.Name = "RBtnKg"
        Me.RBtnKg.Size = New System.Drawing.Size(56, 24)
        Me.RBtnKg.TabIndex = 11
        Me.RBtnKg.Text = "kg"
        '
        'TxtWeight
        '
        Me.TxtWeight.Location = New System.Drawing.Point(120, 0)
        Me.TxtWeight.MaxLength = 7
        Me.TxtWeight.Name = "TxtWeight"
        Me.TxtWeight.Size = New System.Drawing.Size(16, 20)
        Me.TxtWeight.TabIndex = 10
        '
        'LblWeight
        '
        Me.LblWeight.Location = New System.Drawing.Point(8, 8)
        Me.LblWeight.Name = "LblWeight"
        Me.LblWeight.Size = New System.Drawing.Size(32, 16)
        Me.LblWeight.TabIndex = 0
        Me.LblWeight.Text = "Weight"
        '
        'LblWeightUnit
        '
        Me.LblWeightUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblWeightUnit.Location = New System.Drawing.Point(72, 0)
        Me.LblWeightUnit.Name = "LblWeightUnit"
        Me.LblWeightUnit.Size = New System.Drawing.Size(40, 23)
        Me.LblWeightUnit.TabIndex = 2
        Me.LblWeightUnit.Text = "kg"
        '
        'PnlHeight
        '
        Me.PnlHeight.Controls.Add(Me.RBtnIn)
        Me.PnlHeight.Controls.Add(Me.RBtnCm)
        Me.PnlHeight.Controls.Add(Me.LblHeightUnit)
        Me.PnlHeight.Controls.Add(Me.TxtHeight)
        Me.PnlHeight.Controls.Add(Me.LblHeight)
        Me.PnlHeight.Location = New System.Drawing.Point(328, 40)
        Me.PnlHeight.Name = "PnlHeight"
        Me.PnlHeight.Size = New System.Drawing.Size(224, 32)
        Me.PnlHeight.TabIndex = 11
        Me.PnlHeight.TabStop = True
        '
        'RBtnIn
        '
        Me.RBtnIn.Location = New System.Drawing.Point(152, 8)
        Me.RBtnIn.Name = "RBtnIn"
        Me.RBtnIn.Size = New System.Drawing.Size(40, 16)
        Me.RBtnIn.TabIndex = 15
        Me.RBtnIn.Text = "in"
        '
        'RBtnCm
        '
        Me.RBtnCm.Location = New System.Drawing.Point(104, 8)
        Me.RBtnCm.Name = "RBtnCm"
        Me.RBtnCm.Size = New System.Drawing.Size(40, 16)
        Me.RBtnCm.TabIndex = 14
        Me.RBtnCm.Text = "cm"
        '
        'LblHeightUnit
        '
        Me.LblHeightUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeightUnit.Location = New System.Drawing.Point(72, 8)
        Me.LblHeightUnit.Name = "LblHeightUnit"
        Me.LblHeightUnit.Size = New System.Drawing.Size(24, 16)
        Me.LblHeightUnit.TabIndex = 2
        Me.LblHeightUnit.Text = "cm"
        '
        'TxtHeight
        '
        Me.TxtHeight.Location = New System.Drawing.Point(56, 8)
        Me.TxtHeight.MaxLength = 3
        Me.TxtHeight.Name = "TxtHeight"
        Me.TxtHeight.Size = New System.Drawing.Size(16, 20)
        Me.TxtHeight.TabIndex = 11
        '
        'LblHeight
        '
        Me.LblHeight.Location = New System.Drawing.Point(8, 8)
        Me.LblHeight.Name = "LblHeight"
        Me.LblHeight.Size = New System.Drawing.Size(40, 16)
        Me.LblHeight.TabIndex = 0
        Me.LblHeight.Text = "Height"
        '
        'PnlBP
        '
        Me.PnlBP.Controls.Add(Me.TxtMax)
        Me.PnlBP.Controls.Add(Me.LblSlash)
        Me.PnlBP.Controls.Add(Me.TxtMin)
        Me.PnlBP.Controls.Add(Me.LblBP)
        Me.PnlBP.Location = New System.Drawing.Point(327, 112)
        Me.PnlBP.Name = "PnlBP"
        Me.PnlBP.Size = New System.Drawing.Size(224, 16)
        Me.PnlBP.TabIndex = 13
        Me.PnlBP.TabStop = True
        '
        'TxtMax
        '
        Me.TxtMax.Location = New System.Drawing.Point(192, 0)
        Me.TxtMax.MaxLength = 3
        Me.TxtMax.Name = "TxtMax"
        Me.TxtMax.Size = New System.Drawing.Size(24, 20)
        Me.TxtMax.TabIndex = 13
        '
        'LblSlash
        '
        Me.LblSlash.Location = New System.Drawing.Point(144, 0)
        Me.LblSlash.Name = "LblSlash"
        Me.LblSlash.Size = New System.Drawing.Size(32, 23)
        Me.LblSlash.TabIndex = 2
        Me.LblSlash.Text = "/"
        '
        'TxtMin
        '
        Me.TxtMin.Location = New System.Drawing.Point(104, 0)
        Me.TxtMin.MaxLength = 3
        Me.TxtMin.Name = "TxtMin"
        Me.TxtMin.Size = New System.Drawing.Size(40, 20)
        Me.TxtMin.TabIndex = 14
        '
        'LblBP
        '
        Me.LblBP.Location = New System.Drawing.Point(8, 8)
        Me.LblBP.Name = "LblBP"
        Me.LblBP.Size = New System.Drawing.Size(72, 16)
        Me.LblBP.TabIndex = 0
        Me.LblBP.Text = "Blood Pressure"
        '
        'LblComment
        '
        Me.LblComment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblComment.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LblComment.Location = New System.Drawing.Point(500, 194)
        Me.LblComment.Name = "LblComment"
        Me.LblComment.Size = New System.Drawing.Size(88, 16)
        Me.LblComment.TabIndex = 0
        Me.LblComment.Text = "Comment"
        '
        'PnlDisplay
        '
        Me.PnlDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlDisplay.Controls.Add(Me.PicOff)
        Me.PnlDisplay.Controls.Add(Me.PicOn)
        Me.PnlDisplay.Controls.Add(Me.PnlDisplay1)
        Me.PnlDisplay.Controls.Add(Me.PnlAutomatic)
        Me.PnlDisplay.Controls.Add(Me.PnlHeating)
        Me.PnlDisplay.Controls.Add(Me.PnlLeakage)
        Me.PnlDisplay.Controls.Add(Me.PnlBlower)
        Me.PnlDisplay.Controls.Add(Me.LblDisplay)
        Me.PnlDisplay.Controls.Add(Me.PnlTherapy)
        Me.PnlDisplay.Controls.Add(Me.PnlSoftstart)
        Me.PnlDisplay.Controls.Add(Me.PnlMasktest)
        Me.PnlDisplay.Controls.Add(Me.PnlTelsaliat)
        Me.PnlDisplay.Location = New System.Drawing.Point(7, 263)
        Me.PnlDisplay.Name = "PnlDisplay"
        Me.PnlDisplay.Size = New System.Drawing.Size(484, 222)
        Me.PnlDisplay.TabIndex = 1
        Me.PnlDisplay.Visible = False
        '
        'PicOff
        '
        Me.PicOff.Image = CType(Resources.GetObject("PicOff.Image"), System.Drawing.Image)
        Me.PicOff.Location = New System.Drawing.Point(293, 146)
        Me.PicOff.Name = "PicOff"
        Me.PicOff.Size = New System.Drawing.Size(16, 16)
        Me.PicOff.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicOff.TabIndex = 10
        Me.PicOff.TabStop = False
        Me.PicOff.Visible = False
        '
        'PicOn
        '
        Me.PicOn.Image = CType(Resources.GetObject("PicOn.Image"), System.Drawing.Image)
        Me.PicOn.Location = New System.Drawing.Point(260, 146)
        Me.PicOn.Name = "PicOn"
        Me.PicOn.Size = New System.Drawing.Size(16, 16)
        Me.PicOn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicOn.TabIndex = 9
        Me.PicOn.TabStop = False
        Me.PicOn.Visible = False
        '
        'PnlDisplay1
        '
        Me.PnlDisplay1.Controls.Add(Me.LblDisplayValue1)
        Me.PnlDisplay1.Controls.Add(Me.LblDisplay1)
        Me.PnlDisplay1.Controls.Add(Me.PnlDisplay2)
        Me.PnlDisplay1.Controls.Add(Me.PnlDisplay3)
        Me.PnlDisplay1.Location = New System.Drawing.Point(7, 146)
        Me.PnlDisplay1.Name = "PnlDisplay1"
        Me.PnlDisplay1.Size = New System.Drawing.Size(231, 20)
        Me.PnlDisplay1.TabIndex = 7
        Me.PnlDisplay1.Visible = False
        '
        'LblDisplayValue1
        '
        Me.LblDisplayValue1.Location = New System.Drawing.Point(120, 7)
        Me.LblDisplayValue1.Name = "LblDisplayValue1"
        Me.LblDisplayValue1.Size = New System.Drawing.Size(72, 16)
        Me.LblDisplayValue1.TabIndex = 1
        Me.LblDisplayValue1.Text = "Patient ID"
        '
        'LblDisplay1
        '
        Me.LblDisplay1.Location = New System.Drawing.Point(16, 7)
        Me.LblDisplay1.Name = "LblDisplay1"
        Me.LblDisplay1.Size = New System.Drawing.Size(72, 16)
        Me.LblDisplay1.TabIndex = 0
        Me.LblDisplay1.Text = "Patient ID"
        '
        'PnlDisplay2
        '
        Me.PnlDisplay2.Controls.Add(Me.LblDisplayValue2)
        Me.PnlDisplay2.Controls.Add(Me.LblDisplay2)
        Me.PnlDisplay2.Location = New System.Drawing.Point(0, 21)
        Me.PnlDisplay2.Name = "PnlDisplay2"
        Me.PnlDisplay2.Size = New System.Drawing.Size(232, 28)
        Me.PnlDisplay2.TabIndex = 6
        Me.PnlDisplay2.Visible = False
        '
        'LblDisplayValue2
        '
        Me.LblDisplayValue2.Location = New System.Drawing.Point(120, 7)
        Me.LblDisplayValue2.Name = "LblDisplayValue2"
        Me.LblDisplayValue2.Size = New System.Drawing.Size(72, 16)
        Me.LblDisplayValue2.TabIndex = 1
        Me.LblDisplayValue2.Text = "Patient ID"
        '
        'LblDisplay2
        '
        Me.LblDisplay2.Location = New System.Drawing.Point(16, 7)
        Me.LblDisplay2.Name = "LblDisplay2"
        Me.LblDisplay2.Size = New System.Drawing.Size(72, 16)
        Me.LblDisplay2.TabIndex = 0
        Me.LblDisplay2.Text = "Patient ID"
        '
        'PnlDisplay3
        '
        Me.PnlDisplay3.Controls.Add(Me.LblDisplayValue3)
        Me.PnlDisplay3.Controls.Add(Me.LblDisplay3)
        Me.PnlDisplay3.Location = New System.Drawing.Point(7, 14)
        Me.PnlDisplay3.Name = "PnlDisplay3"
        Me.PnlDisplay3.Size = New System.Drawing.Size(231, 28)
        Me.PnlDisplay3.TabIndex = 8
        Me.PnlDisplay3.Visible = False
        '
        'LblDisplayValue3
        '
        Me.LblDisplayValue3.Location = New System.Drawing.Point(120, 7)
        Me.LblDisplayValue3.Name = "LblDisplayValue3"
        Me.LblDisplayValue3.Size = New System.Drawing.Size(72, 16)
        Me.LblDisplayValue3.TabIndex = 1
        Me.LblDisplayValue3.Text = "Patient ID"
        '
        'LblDisplay3
        '
        Me.LblDisplay3.Location = New System.Drawing.Point(13, 7)
        Me.LblDisplay3.Name = "LblDisplay3"
        Me.LblDisplay3.Size = New System.Drawing.Size(73, 16)
        Me.LblDisplay3.TabIndex = 0
        Me.LblDisplay3.Text = "Patient ID"
        '
        'PnlAutomatic
        '
        Me.PnlAutomatic.Controls.Add(Me.PicAutomatic)
        Me.PnlAutomatic.Controls.Add(Me.LblAutomatic)
        Me.PnlAutomatic.Location = New System.Drawing.Point(333, 187)
        Me.PnlAutomatic.Name = "PnlAutomatic"
        Me.PnlAutomatic.Size = New System.Drawing.Size(136, 28)
        Me.PnlAutomatic.TabIndex = 5
        Me.PnlAutomatic.Visible = False
        '
        'PicAutomatic
        '
        Me.PicAutomatic.Image = CType(Resources.GetObject("PicAutomatic.Image"), System.Drawing.Image)
        Me.PicAutomatic.Location = New System.Drawing.Point(16, 16)
        Me.PicAutomatic.Name = "PicAutomatic"
        Me.PicAutomatic.Size = New System.Drawing.Size(16, 8)
        Me.PicAutomatic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicAutomatic.TabIndex = 2
        Me.PicAutomatic.TabStop = False
        '
        'LblAutomatic
        '
        Me.LblAutomatic.Location = New System.Drawing.Point(33, 7)
        Me.LblAutomatic.Name = "LblAutomatic"
        Me.LblAutomatic.Size = New System.Drawing.Size(73, 16)
        Me.LblAutomatic.TabIndex = 0
        Me.LblAutomatic.Text = "Patient ID"
        '
        'PnlHeating
        '
        Me.PnlHeating.Controls.Add(Me.PicHeating)
        Me.PnlHeating.Controls.Add(Me.LblHeating)
        Me.PnlHeating.Location = New System.Drawing.Point(333, 153)
        Me.PnlHeating.Name = "PnlHeating"
        Me.PnlHeating.Size = New System.Drawing.Size(136, 26)
        Me.PnlHeating.TabIndex = 4
        Me.PnlHeating.Visible = False
        '
        'PicHeating
        '
        Me.PicHeating.Image = CType(Resources.GetObject("PicHeating.Image"), System.Drawing.Image)
        Me.PicHeating.Location = New System.Drawing.Point(16, 16)
        Me.PicHeating.Name = "PicHeating"
        Me.PicHeating.Size = New System.Drawing.Size(16, 8)
        Me.PicHeating.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicHeating.TabIndex = 2
        Me.PicHeating.TabStop = False
        '
        'LblHeating
        '
        Me.LblHeating.Location = New System.Drawing.Point(33, 7)
        Me.LblHeating.Name = "LblHeating"
        Me.LblHeating.Size = New System.Drawing.Size(73, 16)
        Me.LblHeating.TabIndex = 0
        Me.LblHeating.Text = "Patient ID"
        '
        'PnlLeakage
        '
        Me.PnlLeakage.Controls.Add(Me.PicLeakage)
        Me.PnlLeakage.Controls.Add(Me.LblLeakage)
        Me.PnlLeakage.Location = New System.Drawing.Point(333, 118)
        Me.PnlLeakage.Name = "PnlLeakage"
        Me.PnlLeakage.Size = New System.Drawing.Size(134, 28)
        Me.PnlLeakage.TabIndex = 3
        Me.PnlLeakage.Visible = False
        '
        'PicLeakage
        '
        Me.PicLeakage.Image = CType(Resources.GetObject("PicLeakage.Image"), System.Drawing.Image)
        Me.PicLeakage.Location = New System.Drawing.Point(16, 16)
        Me.PicLeakage.Name = "PicLeakage"
        Me.PicLeakage.Size = New System.Drawing.Size(16, 8)
        Me.PicLeakage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLeakage.TabIndex = 2
        Me.PicLeakage.TabStop = False
        '
        'LblLeakage
        '
        Me.LblLeakage.Location = New System.Drawing.Point(33, 7)
        Me.LblLeakage.Name = "LblLeakage"
        Me.LblLeakage.Size = New System.Drawing.Size(73, 16)
        Me.LblLeakage.TabIndex = 0
        Me.LblLeakage.Text = "Patient ID"
        '
        'PnlBlower
        '
        Me.PnlBlower.Controls.Add(Me.LblEndPress)
        Me.PnlBlower.Controls.Add(Me.LblMiddlePress)
        Me.PnlBlower.Controls.Add(Me.LblFirstPress)
        Me.PnlBlower.Controls.Add(Me.PnlBack)
        Me.PnlBlower.Controls.Add(Me.BtnOnoff)
        Me.PnlBlower.Controls.Add(Me.PicBlower)
        Me.PnlBlower.Controls.Add(Me.LblBlower)
        Me.PnlBlower.Controls.Add(Me.LblPressure)
        Me.PnlBlower.Controls.Add(Me.LblPressureUnit)
        Me.PnlBlower.Location = New System.Drawing.Point(7, 28)
        Me.PnlBlower.Name = "PnlBlower"
        Me.PnlBlower.Size = New System.Drawing.Size(320, 112)
        Me.PnlBlower.TabIndex = 2
        '
        'LblEndPress
        '
        Me.LblEndPress.AutoSize = True
        Me.LblEndPress.Location = New System.Drawing.Point(232, 40)
        Me.LblEndPress.Name = "LblEndPress"
        Me.LblEndPress.Size = New System.Drawing.Size(39, 13)
        Me.LblEndPress.TabIndex = 24
        Me.LblEndPress.Text = "Label1"
        '
        'LblMiddlePress
        '
        Me.LblMiddlePress.AutoSize = True
        Me.LblMiddlePress.Location = New System.Drawing.Point(112, 40)
        Me.LblMiddlePress.Name = "LblMiddlePress"
        Me.LblMiddlePress.Size = New System.Drawing.Size(39, 13)
        Me.LblMiddlePress.TabIndex = 23
        Me.LblMiddlePress.Text = "Label1"
        '
        'LblFirstPress
        '
        Me.LblFirstPress.AutoSize = True
        Me.LblFirstPress.Location = New System.Drawing.Point(24, 40)
        Me.LblFirstPress.Name = "LblFirstPress"
        Me.LblFirstPress.Size = New System.Drawing.Size(39, 13)
        Me.LblFirstPress.TabIndex = 22
        Me.LblFirstPress.Text = "Label1"
        '
        'PnlBack
        '
        Me.PnlBack.Controls.Add(Me.PnlColor)
        Me.PnlBack.Location = New System.Drawing.Point(24, 56)
        Me.PnlBack.Name = "PnlBack"
        Me.PnlBack.Size = New System.Drawing.Size(248, 24)
        Me.PnlBack.TabIndex = 21
        '
        'PnlColor
        '
        Me.PnlColor.Location = New System.Drawing.Point(16, 8)
        Me.PnlColor.Name = "PnlColor"
        Me.PnlColor.Size = New System.Drawing.Size(216, 8)
        Me.PnlColor.TabIndex = 0
        '
        'BtnOnoff
        '
        Me.BtnOnoff.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BtnOnoff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnOnoff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnOnoff.Location = New System.Drawing.Point(224, 8)
        Me.BtnOnoff.Name = "BtnOnoff"
        Me.BtnOnoff.Size = New System.Drawing.Size(88, 20)
        Me.BtnOnoff.TabIndex = 20
        Me.BtnOnoff.Text = "On/Off"
        Me.BtnOnoff.UseVisualStyleBackColor = False
        '
        'PicBlower
        '
        Me.PicBlower.Image = CType(Resources.GetObject("PicBlower.Image"), System.Drawing.Image)
        Me.PicBlower.Location = New System.Drawing.Point(16, 8)
        Me.PicBlower.Name = "PicBlower"
        Me.PicBlower.Size = New System.Drawing.Size(16, 16)
        Me.PicBlower.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicBlower.TabIndex = 2
        Me.PicBlower.TabStop = False
        '
        'LblBlower
        '
        Me.LblBlower.Location = New System.Drawing.Point(56, 8)
        Me.LblBlower.Name = "LblBlower"
        Me.LblBlower.Size = New System.Drawing.Size(72, 16)
        Me.LblBlower.TabIndex = 0
        Me.LblBlower.Text = "Patient ID"
        '
        'LblPressure
        '
        Me.LblPressure.AutoSize = True
        Me.LblPressure.Location = New System.Drawing.Point(24, 88)
        Me.LblPressure.Name = "LblPressure"
        Me.LblPressure.Size = New System.Drawing.Size(48, 13)
        Me.LblPressure.TabIndex = 0
        Me.LblPressure.Text = "Pressure"
        '
        'LblPressureUnit
        '
        Me.LblPressureUnit.AutoSize = True
        Me.LblPressureUnit.Location = New System.Drawing.Point(128, 88)
        Me.LblPressureUnit.Name = "LblPressureUnit"
        Me.LblPressureUnit.Size = New System.Drawing.Size(26, 13)
        Me.LblPressureUnit.TabIndex = 1
        Me.LblPressureUnit.Text = "hPa"
        '
        'LblDisplay
        '
        Me.LblDisplay.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LblDisplay.Location = New System.Drawing.Point(7, 7)
        Me.LblDisplay.Name = "LblDisplay"
        Me.LblDisplay.Size = New System.Drawing.Size(88, 16)
        Me.LblDisplay.TabIndex = 1
        Me.LblDisplay.Text = "Label1"
        '
        'PnlTherapy
        '
        Me.PnlTherapy.Controls.Add(Me.PicTherapy)
        Me.PnlTherapy.Controls.Add(Me.LblTherapy)
        Me.PnlTherapy.Location = New System.Drawing.Point(333, 7)
        Me.PnlTherapy.Name = "PnlTherapy"
        Me.PnlTherapy.Size = New System.Drawing.Size(134, 35)
        Me.PnlTherapy.TabIndex = 2
        Me.PnlTherapy.Visible = False
        '
        'PicTherapy
        '
        Me.PicTherapy.Image = CType(Resources.GetObject("PicTherapy.Image"), System.Drawing.Image)
        Me.PicTherapy.Location = New System.Drawing.Point(16, 16)
        Me.PicTherapy.Name = "PicTherapy"
        Me.PicTherapy.Size = New System.Drawing.Size(16, 8)
        Me.PicTherapy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicTherapy.TabIndex = 2
        Me.PicTherapy.TabStop = False
        '
        'LblTherapy
        '
        Me.LblTherapy.Location = New System.Drawing.Point(33, 7)
        Me.LblTherapy.Name = "LblTherapy"
        Me.LblTherapy.Size = New System.Drawing.Size(73, 16)
        Me.LblTherapy.TabIndex = 0
        Me.LblTherapy.Text = "Patient ID"
        '
        'PnlSoftstart
        '
        Me.PnlSoftstart.Controls.Add(Me.PicSoftstart)
        Me.PnlSoftstart.Controls.Add(Me.LblSoftstart)
        Me.PnlSoftstart.Location = New System.Drawing.Point(333, 49)
        Me.PnlSoftstart.Name = "PnlSoftstart"
        Me.PnlSoftstart.Size = New System.Drawing.Size(134, 27)
        Me.PnlSoftstart.TabIndex = 2
        Me.PnlSoftstart.Visible = False
        '
        'PicSoftstart
        '
        Me.PicSoftstart.Image = CType(Resources.GetObject("PicSoftstart.Image"), System.Drawing.Image)
        Me.PicSoftstart.Location = New System.Drawing.Point(16, 16)
        Me.PicSoftstart.Name = "PicSoftstart"
        Me.PicSoftstart.Size = New System.Drawing.Size(16, 8)
        Me.PicSoftstart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicSoftstart.TabIndex = 2
        Me.PicSoftstart.TabStop = False
        '
        'LblSoftstart
        '
        Me.LblSoftstart.Location = New System.Drawing.Point(33, 7)
        Me.LblSoftstart.Name = "LblSoftstart"
        Me.LblSoftstart.Size = New System.Drawing.Size(73, 16)
        Me.LblSoftstart.TabIndex = 0
        Me.LblSoftstart.Text = "Patient ID"
        '
        'PnlMasktest
        '
        Me.PnlMasktest.Controls.Add(Me.PicMasktest)
        Me.PnlMasktest.Controls.Add(Me.LblMasktest)
        Me.PnlMasktest.Location = New System.Drawing.Point(333, 83)
        Me.PnlMasktest.Name = "PnlMasktest"
        Me.PnlMasktest.Size = New System.Drawing.Size(134, 28)
        Me.PnlMasktest.TabIndex = 2
        Me.PnlMasktest.Visible = False
        '
        'PicMasktest
        '
        Me.PicMasktest.Image = CType(Resources.GetObject("PicMasktest.Image"), System.Drawing.Image)
        Me.PicMasktest.Location = New System.Drawing.Point(16, 16)
        Me.PicMasktest.Name = "PicMasktest"
        Me.PicMasktest.Size = New System.Drawing.Size(16, 8)
        Me.PicMasktest.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMasktest.TabIndex = 2
        Me.PicMasktest.TabStop = False
        '
        'LblMasktest
        '
        Me.LblMasktest.Location = New System.Drawing.Point(40, 7)
        Me.LblMasktest.Name = "LblMasktest"
        Me.LblMasktest.Size = New System.Drawing.Size(72, 16)
        Me.LblMasktest.TabIndex = 0
        Me.LblMasktest.Text = "Patient ID"
        '
        'PnlTelsaliat
        '
        Me.PnlTelsaliat.Controls.Add(Me.PicTelsaliat)
        Me.PnlTelsaliat.Controls.Add(Me.LblTelsaliat)
        Me.PnlTelsaliat.Location = New System.Drawing.Point(333, 117)
        Me.PnlTelsaliat.Name = "PnlTelsaliat"
        Me.PnlTelsaliat.Size = New System.Drawing.Size(134, 28)
        Me.PnlTelsaliat.TabIndex = 2
        Me.PnlTelsaliat.Visible = False
        '
        'PicTelsaliat
        '
        Me.PicTelsaliat.Image = CType(Resources.GetObject("PicMasktest.Image"), System.Drawing.Image)
        Me.PicTelsaliat.Location = New System.Drawing.Point(16, 16)
        Me.PicTelsaliat.Name = "PicTelsaliat"
        Me.PicTelsaliat.Size = New System.Drawing.Size(16, 8)
        Me.PicTelsaliat.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicTelsaliat.TabIndex = 2
        Me.PicTelsaliat.TabStop = False
        '
        'LblTelsaliat
        '
        Me.LblTelsaliat.Location = New System.Drawing.Point(40, 7)
        Me.LblTelsaliat.Name = "LblTelsaliat"
        Me.LblTelsaliat.Size = New System.Drawing.Size(72, 16)
        Me.LblTelsaliat.TabIndex = 0
        Me.LblTelsaliat.Text = "Patient ID"
        '
        'PnlCharacter
        '
        Me.PnlCharacter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlCharacter.Controls.Add(Me.PnlEFlex)
        Me.PnlCharacter.Controls.Add(Me.PnlIFlex)
        Me.PnlCharacter.Controls.Add(Me.PnlMode)
        Me.PnlCharacter.Controls.Add(Me.LblCharacter)
        Me.PnlCharacter.Controls.Add(Me.PnlStartPressure)
        Me.PnlCharacter.Controls.Add(Me.PnlMinPressure)
        Me.PnlCharacter.Controls.Add(Me.PnlMaxPressure)
        Me.PnlCharacter.Controls.Add(Me.PnlSN)
        Me.PnlCharacter.Controls.Add(Me.PnlSVersion)
        Me.PnlCharacter.Location = New System.Drawing.Point(500, 263)
        Me.PnlCharacter.Name = "PnlCharacter"
        Me.PnlCharacter.Size = New System.Drawing.Size(220, 326)
        Me.PnlCharacter.TabIndex = 2
        Me.PnlCharacter.Visible = False
        '
        'PnlEFlex
        '
        Me.PnlEFlex.Controls.Add(Me.LblEFlexValue)
        Me.PnlEFlex.Controls.Add(Me.LblEFlex)
        Me.PnlEFlex.Location = New System.Drawing.Point(7, 269)
        Me.PnlEFlex.Name = "PnlEFlex"
        Me.PnlEFlex.Size = New System.Drawing.Size(200, 28)
        Me.PnlEFlex.TabIndex = 5
        Me.PnlEFlex.Visible = False
        '
        'LblEFlexValue
        '
        Me.LblEFlexValue.Location = New System.Drawing.Point(120, 7)
        Me.LblEFlexValue.Name = "LblEFlexValue"
        Me.LblEFlexValue.Size = New System.Drawing.Size(72, 16)
        Me.LblEFlexValue.TabIndex = 1
        Me.LblEFlexValue.Text = "EFlexValue"
        '
        'LblEFlex
        '
        Me.LblEFlex.Location = New System.Drawing.Point(13, 7)
        Me.LblEFlex.Name = "LblEFlex"
        Me.LblEFlex.Size = New System.Drawing.Size(73, 16)
        Me.LblEFlex.TabIndex = 0
        Me.LblEFlex.Text = "EFlex"
        '
        'PnlIFlex
        '
        Me.PnlIFlex.Controls.Add(Me.LblIFlexValue)
        Me.PnlIFlex.Controls.Add(Me.LblIFlex)
        Me.PnlIFlex.Location = New System.Drawing.Point(7, 235)
        Me.PnlIFlex.Name = "PnlIFlex"
        Me.PnlIFlex.Size = New System.Drawing.Size(200, 28)
        Me.PnlIFlex.TabIndex = 4
        Me.PnlIFlex.Visible = False
        '
        'LblIFlexValue
        '
        Me.LblIFlexValue.Location = New System.Drawing.Point(120, 7)
        Me.LblIFlexValue.Name = "LblIFlexValue"
        Me.LblIFlexValue.Size = New System.Drawing.Size(72, 16)
        Me.LblIFlexValue.TabIndex = 1
        Me.LblIFlexValue.Text = "IFlexValue"
        '
        'LblIFlex
        '
        Me.LblIFlex.Location = New System.Drawing.Point(13, 7)
        Me.LblIFlex.Name = "LblIFlex"
        Me.LblIFlex.Size = New System.Drawing.Size(73, 16)
        Me.LblIFlex.TabIndex = 0
        Me.LblIFlex.Text = "IFlex"
        '
        'PnlMode
        '
        Me.PnlMode.Controls.Add(Me.LblModeValue)
        Me.PnlMode.Controls.Add(Me.LblMode)
        Me.PnlMode.Location = New System.Drawing.Point(7, 28)
        Me.PnlMode.Name = "PnlMode"
        Me.PnlMode.Size = New System.Drawing.Size(200, 27)
        Me.PnlMode.TabIndex = 3
        '
        'LblModeValue
        '
        Me.LblModeValue.Location = New System.Drawing.Point(113, 7)
        Me.LblModeValue.Name = "LblModeValue"
        Me.LblModeValue.Size = New System.Drawing.Size(72, 16)
        Me.LblModeValue.TabIndex = 1
        '
        'LblMode
        '
        Me.LblMode.Location = New System.Drawing.Point(13, 7)
        Me.LblMode.Name = "LblMode"
        Me.LblMode.Size = New System.Drawing.Size(73, 16)
        Me.LblMode.TabIndex = 0
        Me.LblMode.Text = "Patient ID 1"
        '
        'LblCharacter
        '
        Me.LblCharacter.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LblCharacter.Location = New System.Drawing.Point(7, 7)
        Me.LblCharacter.Name = "LblCharacter"
        Me.LblCharacter.Size = New System.Drawing.Size(87, 16)
        Me.LblCharacter.TabIndex = 2
        Me.LblCharacter.Text = "Label1"
        '
        'PnlStartPressure
        '
        Me.PnlStartPressure.Controls.Add(Me.LblStartPressureValue)
        Me.PnlStartPressure.Controls.Add(Me.LblStartPressure)
        Me.PnlStartPressure.Location = New System.Drawing.Point(7, 62)
        Me.PnlStartPressure.Name = "PnlStartPressure"
        Me.PnlStartPressure.Size = New System.Drawing.Size(200, 28)
        Me.PnlStartPressure.TabIndex = 3
        '
        'LblStartPressureValue
        '
        Me.LblStartPressureValue.Location = New System.Drawing.Point(113, 7)
        Me.LblStartPressureValue.Name = "LblStartPressureValue"
        Me.LblStartPressureValue.Size = New System.Drawing.Size(72, 16)
        Me.LblStartPressureValue.TabIndex = 1
        '
        'LblStartPressure
        '
        Me.LblStartPressure.Location = New System.Drawing.Point(16, 7)
        Me.LblStartPressure.Name = "LblStartPressure"
        Me.LblStartPressure.Size = New System.Drawing.Size(72, 16)
        Me.LblStartPressure.TabIndex = 0
        Me.LblStartPressure.Text = "Patient ID 2"
        '
        'PnlMinPressure
        '
        Me.PnlMinPressure.Controls.Add(Me.LblMinPressureValue)
        Me.PnlMinPressure.Controls.Add(Me.LblMinPressure)
        Me.PnlMinPressure.Location = New System.Drawing.Point(7, 97)
        Me.PnlMinPressure.Name = "PnlMinPressure"
        Me.PnlMinPressure.Size = New System.Drawing.Size(200, 28)
        Me.PnlMinPressure.TabIndex = 3
        '
        'LblMinPressureValue
        '
        Me.LblMinPressureValue.Location = New System.Drawing.Point(120, 7)
        Me.LblMinPressureValue.Name = "LblMinPressureValue"
        Me.LblMinPressureValue.Size = New System.Drawing.Size(72, 16)
        Me.LblMinPressureValue.TabIndex = 1
        '
        'LblMinPressure
        '
        Me.LblMinPressure.Location = New System.Drawing.Point(16, 7)
        Me.LblMinPressure.Name = "LblMinPressure"
        Me.LblMinPressure.Size = New System.Drawing.Size(72, 16)
        Me.LblMinPressure.TabIndex = 0
        Me.LblMinPressure.Text = "Patient ID 3"
        '
        'PnlMaxPressure
        '
        Me.PnlMaxPressure.Controls.Add(Me.LblMaxPressureValue)
        Me.PnlMaxPressure.Controls.Add(Me.LblMaxPressure)
        Me.PnlMaxPressure.Location = New System.Drawing.Point(7, 132)
        Me.PnlMaxPressure.Name = "PnlMaxPressure"
        Me.PnlMaxPressure.Size = New System.Drawing.Size(200, 27)
        Me.PnlMaxPressure.TabIndex = 3
        '
        'LblMaxPressureValue
        '
        Me.LblMaxPressureValue.Location = New System.Drawing.Point(120, 7)
        Me.LblMaxPressureValue.Name = "LblMaxPressureValue"
        Me.LblMaxPressureValue.Size = New System.Drawing.Size(72, 16)
        Me.LblMaxPressureValue.TabIndex = 1
        '
        'LblMaxPressure
        '
        Me.LblMaxPressure.Location = New System.Drawing.Point(13, 7)
        Me.LblMaxPressure.Name = "LblMaxPressure"
        Me.LblMaxPressure.Size = New System.Drawing.Size(73, 16)
        Me.LblMaxPressure.TabIndex = 0
        Me.LblMaxPressure.Text = "Patient ID 4"
        '
        'PnlSN
        '
        Me.PnlSN.Controls.Add(Me.LblSNValue)
        Me.PnlSN.Controls.Add(Me.LblSN)
        Me.PnlSN.Location = New System.Drawing.Point(7, 166)
        Me.PnlSN.Name = "PnlSN"
        Me.PnlSN.Size = New System.Drawing.Size(200, 28)
        Me.PnlSN.TabIndex = 3
        '
        'LblSNValue
        '
        Me.LblSNValue.Location = New System.Drawing.Point(120, 7)
        Me.LblSNValue.Name = "LblSNValue"
        Me.LblSNValue.Size = New System.Drawing.Size(72, 16)
        Me.LblSNValue.TabIndex = 1
        '
        'LblSN
        '
        Me.LblSN.Location = New System.Drawing.Point(16, 7)
        Me.LblSN.Name = "LblSN"
        Me.LblSN.Size = New System.Drawing.Size(72, 16)
        Me.LblSN.TabIndex = 0
        Me.LblSN.Text = "Patient ID 5"
        '
        'PnlSVersion
        '
        Me.PnlSVersion.Controls.Add(Me.LblSVersionValue)
        Me.PnlSVersion.Controls.Add(Me.LblSVersion)
        Me.PnlSVersion.Location = New System.Drawing.Point(7, 201)
        Me.PnlSVersion.Name = "PnlSVersion"
        Me.PnlSVersion.Size = New System.Drawing.Size(200, 28)
        Me.PnlSVersion.TabIndex = 3
        '
        'LblSVersionValue
        '
        Me.LblSVersionValue.Location = New System.Drawing.Point(120, 7)
        Me.LblSVersionValue.Name = "LblSVersionValue"
        Me.LblSVersionValue.Size = New System.Drawing.Size(72, 16)
        Me.LblSVersionValue.TabIndex = 1
        '
        'LblSVersion
        '
        Me.LblSVersion.Location = New System.Drawing.Point(13, 7)
        Me.LblSVersion.Name = "LblSVersion"
        Me.LblSVersion.Size = New System.Drawing.Size(73, 16)
        Me.LblSVersion.TabIndex = 0
        Me.LblSVersion.Text = "Patient ID 6"
        '
        'LblTest
        '
        Me.LblTest.Location = New System.Drawing.Point(613, 236)
        Me.LblTest.Name = "LblTest"
        Me.LblTest.Size = New System.Drawing.Size(40, 15)
        Me.LblTest.TabIndex = 3
        Me.LblTest.Text = "Label1"
        Me.LblTest.Visible = False
        '
        'FrmPatient
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(700, 550)
        Me.ClientSize = New System.Drawing.Size(770, 624)
        Me.ControlBox = False
        Me.Controls.Add(Me.PnlCharacter)
        Me.Controls.Add(Me.PnlDisplay)
        Me.Controls.Add(Me.PnlPatient)
        Me.Controls.Add(Me.LblTest)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(700, 550)
        Me.Name = "FrmPatient"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.PnlPatient.ResumeLayout(False)
        Me.PnlPatient.PerformLayout()
        Me.PnlPatID.ResumeLayout(False)
        Me.PnlPatID.PerformLayout()
        Me.PnlLName.ResumeLayout(False)
        Me.PnlLName.PerformLayout()
        Me.PnlFName.ResumeLayout(False)
        Me.PnlFName.PerformLayout()
        Me.PnlSex.ResumeLayout(False)
        Me.PnlBirthday.ResumeLayout(False)
        Me.PnlBirthday.PerformLayout()
        Me.PnlStreet.ResumeLayout(False)
        Me.PnlStreet.PerformLayout()
        Me.PnlCity.ResumeLayout(False)
        Me.PnlCity.PerformLayout()
        Me.PnlZipCode.ResumeLayout(False)
        Me.PnlZipCode.PerformLayout()
        Me.PnlPhone.ResumeLayout(False)
        Me.PnlPhone.PerformLayout()
        Me.PnlInsurance.ResumeLayout(False)
        Me.PnlInsurance.PerformLayout()
        Me.PnlGP.ResumeLayout(False)
        Me.PnlGP.PerformLayout()
        Me.PnlBMI.ResumeLayout(False)
        Me.PnlWeight.ResumeLayout(False)
        Me.PnlWeight.PerformLayout()
        Me.PnlHeight.ResumeLayout(False)
        Me.PnlHeight.PerformLayout()
        Me.PnlBP.ResumeLayout(False)
        Me.PnlBP.PerformLayout()
        Me.PnlDisplay.ResumeLayout(False)
        CType(Me.PicOff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicOn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlDisplay1.ResumeLayout(False)
        Me.PnlDisplay2.ResumeLayout(False)
        Me.PnlDisplay3.ResumeLayout(False)
        Me.PnlAutomatic.ResumeLayout(False)
        CType(Me.PicAutomatic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlHeating.ResumeLayout(False)
        CType(Me.PicHeating, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlLeakage.ResumeLayout(False)
        CType(Me.PicLeakage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlBlower.ResumeLayout(False)
        Me.PnlBlower.PerformLayout()
        Me.PnlBack.ResumeLayout(False)
        CType(Me.PicBlower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlTherapy.ResumeLayout(False)
        CType(Me.PicTherapy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlSoftstart.ResumeLayout(False)
        CType(Me.PicSoftstart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlMasktest.ResumeLayout(False)
        CType(Me.PicMasktest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlTelsaliat.ResumeLayout(False)
        CType(Me.PicTelsaliat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlCharacter.ResumeLayout(False)
        Me.PnlEFlex.ResumeLayout(False)
        Me.PnlIFlex.ResumeLayout(False)
        Me.PnlMode.ResumeLayout(False)
        Me.PnlStartPressure.ResumeLayout(False)
        Me.PnlMinPressure.ResumeLayout(False)
        Me.PnlMaxPressure.ResumeLayout(False)
        Me.PnlSN.ResumeLayout(False)
        Me.PnlSVersion.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
