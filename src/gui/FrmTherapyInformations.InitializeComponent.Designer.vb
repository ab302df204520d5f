Namespace gui
Partial Class FrmTherapyInformations
    Inherits System.Windows.Forms.Form

    'NOTE: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTherapyInformations))
        Me.pnlSpacerUpper = New System.Windows.Forms.Panel
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlProt0 = New System.Windows.Forms.Panel
        Me.pnlProt1 = New System.Windows.Forms.Panel
        Me.pnlProt2 = New System.Windows.Forms.Panel
        Me.pnlProt3 = New System.Windows.Forms.Panel
        Me.pnlTherapyInformations = New System.Windows.Forms.Panel
        Me.btnFoldTidalVolume = New System.Windows.Forms.Button
        Me.btnFoldFrequency = New System.Windows.Forms.Button
        Me.btnFoldPulse = New System.Windows.Forms.Button
        Me.btnFoldOxygen = New System.Windows.Forms.Button
        Me.btnFoldRelativeBreathVolume = New System.Windows.Forms.Button
        Me.btnFoldBreathFlow = New System.Windows.Forms.Button
        Me.btnFoldSystemFlow = New System.Windows.Forms.Button
        Me.btnFoldPressure = New System.Windows.Forms.Button
        Me.pnlProt4 = New System.Windows.Forms.Panel
        Me.scrollBar_Therapy = New System.Windows.Forms.HScrollBar
        Me.pnlLeftBesideScroll = New System.Windows.Forms.Panel
        Me.pnlControls = New System.Windows.Forms.Panel
        Me.pnlCtrlRight1 = New System.Windows.Forms.Panel
        Me.pnlCtrlRight2 = New System.Windows.Forms.Panel
        Me.LblEventLimits = New System.Windows.Forms.Label
        Me.btnLastTherapy = New System.Windows.Forms.Button
        Me.btnNextTherapy = New System.Windows.Forms.Button
        Me.comboTherapyDays = New System.Windows.Forms.ComboBox
        Me.btnPreviousTherapy = New System.Windows.Forms.Button
        Me.btnFirstTherapy = New System.Windows.Forms.Button
        Me.lblDay = New System.Windows.Forms.Label
        Me.PnlEventLimits = New System.Windows.Forms.Panel
        Me.BtnEventThreshold = New System.Windows.Forms.Button
        Me.pnlCtrlRight0 = New System.Windows.Forms.Panel
        Me.btnZoomIn = New System.Windows.Forms.Button
        Me.btnZoomOut = New System.Windows.Forms.Button
        Me.lblZoom = New System.Windows.Forms.Label
        Me.comboZoom = New System.Windows.Forms.ComboBox
        Me.pnlCtrlLeft = New System.Windows.Forms.Panel
        Me.btnEzm = New System.Windows.Forms.Button
        Me.pnlSpacerBottom = New System.Windows.Forms.Panel
        Me.lblDebug = New System.Windows.Forms.Label
        Me.pnlSpacerRight = New System.Windows.Forms.Panel
        Me.pnlSpacerLeft = New System.Windows.Forms.Panel
        Me.pnlProt0.SuspendLayout()
        Me.pnlProt1.SuspendLayout()
        Me.pnlProt2.SuspendLayout()
        Me.pnlProt3.SuspendLayout()
        Me.pnlTherapyInformations.SuspendLayout()
        Me.pnlProt4.SuspendLayout()
        Me.pnlControls.SuspendLayout()
        Me.pnlCtrlRight1.SuspendLayout()
        Me.pnlCtrlRight2.SuspendLayout()
        Me.PnlEventLimits.SuspendLayout()
        Me.pnlCtrlRight0.SuspendLayout()
        Me.pnlCtrlLeft.SuspendLayout()
        Me.pnlSpacerBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSpacerUpper
        '
        Me.pnlSpacerUpper.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpacerUpper.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacerUpper.Name = "pnlSpacerUpper"
        Me.pnlSpacerUpper.Size = New System.Drawing.Size(1094, 30)
        Me.pnlSpacerUpper.TabIndex = 0
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "collapse.gif")
        Me.imgList.Images.SetKeyName(1, "expand.gif")
        '
        'pnlProt0
        '
        Me.pnlProt0.Controls.Add(Me.pnlProt1)
        Me.pnlProt0.Controls.Add(Me.pnlSpacerLeft)
        Me.pnlProt0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProt0.Location = New System.Drawing.Point(0, 30)
        Me.pnlProt0.Name = "pnlProt0"
        Me.pnlProt0.Size = New System.Drawing.Size(1094, 519)
        Me.pnlProt0.TabIndex = 1
        '
        'pnlProt1
        '
        Me.pnlProt1.Controls.Add(Me.pnlProt2)
        Me.pnlProt1.Controls.Add(Me.pnlSpacerRight)
        Me.pnlProt1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProt1.Location = New System.Drawing.Point(30, 0)
        Me.pnlProt1.Name = "pnlProt1"
        Me.pnlProt1.Size = New System.Drawing.Size(1064, 519)
        Me.pnlProt1.TabIndex = 1
        '
        'pnlProt2
        '
        Me.pnlProt2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlProt2.Controls.Add(Me.pnlProt3)
        Me.pnlProt2.Controls.Add(Me.pnlControls)
        Me.pnlProt2.Controls.Add(Me.pnlSpacerBottom)
        Me.pnlProt2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProt2.Location = New System.Drawing.Point(0, 0)
        Me.pnlProt2.Name = "pnlProt2"
        Me.pnlProt2.Size = New System.Drawing.Size(1034, 519)
        Me.pnlProt2.TabIndex = 1
        '
        'pnlProt3
        '
        Me.pnlProt3.Controls.Add(Me.pnlTherapyInformations)
        Me.pnlProt3.Controls.Add(Me.pnlProt4)
        Me.pnlProt3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProt3.Location = New System.Drawing.Point(0, 0)
        Me.pnlProt3.Name = "pnlProt3"
        Me.pnlProt3.Size = New System.Drawing.Size(1034, 441)
        Me.pnlProt3.TabIndex = 2
        '
        'pnlTherapyInformations
        '
        Me.pnlTherapyInformations.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTherapyInformations.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldTidalVolume)
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldFrequency)
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldPulse)
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldOxygen)
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldRelativeBreathVolume)
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldBreathFlow)
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldSystemFlow)
        Me.pnlTherapyInformations.Controls.Add(Me.btnFoldPressure)
        Me.pnlTherapyInformations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyInformations.Location = New System.Drawing.Point(0, 0)
        Me.pnlTherapyInformations.Name = "pnlTherapyInformations"
        Me.pnlTherapyInformations.Size = New System.Drawing.Size(1034, 425)
        Me.pnlTherapyInformations.TabIndex = 2
        '
        'btnFoldTidalVolume
        '
        Me.btnFoldTidalVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldTidalVolume.ImageIndex = 0
        Me.btnFoldTidalVolume.ImageList = Me.imgList
        Me.btnFoldTidalVolume.Location = New System.Drawing.Point(228, 8)
        Me.btnFoldTidalVolume.Name = "btnFoldTidalVolume"
        Me.btnFoldTidalVolume.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldTidalVolume.TabIndex = 14
        Me.btnFoldTidalVolume.Visible = False
        '
        'btnFoldFrequency
        '
        Me.btnFoldFrequency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldFrequency.ImageIndex = 0
        Me.btnFoldFrequency.ImageList = Me.imgList
        Me.btnFoldFrequency.Location = New System.Drawing.Point(204, 8)
        Me.btnFoldFrequency.Name = "btnFoldFrequency"
        Me.btnFoldFrequency.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldFrequency.TabIndex = 13
        Me.btnFoldFrequency.Visible = False
        '
        'btnFoldPulse
        '
        Me.btnFoldPulse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldPulse.ImageIndex = 0
        Me.btnFoldPulse.ImageList = Me.imgList
        Me.btnFoldPulse.Location = New System.Drawing.Point(168, 8)
        Me.btnFoldPulse.Name = "btnFoldPulse"
        Me.btnFoldPulse.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldPulse.TabIndex = 12
        Me.btnFoldPulse.Visible = False
        '
        'btnFoldOxygen
        '
        Me.btnFoldOxygen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldOxygen.ImageIndex = 0
        Me.btnFoldOxygen.ImageList = Me.imgList
        Me.btnFoldOxygen.Location = New System.Drawing.Point(136, 8)
        Me.btnFoldOxygen.Name = "btnFoldOxygen"
        Me.btnFoldOxygen.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldOxygen.TabIndex = 11
        Me.btnFoldOxygen.Visible = False
        '
        'btnFoldRelativeBreathVolume
        '
        Me.btnFoldRelativeBreathVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldRelativeBreathVolume.ImageIndex = 0
        Me.btnFoldRelativeBreathVolume.ImageList = Me.imgList
        Me.btnFoldRelativeBreathVolume.Location = New System.Drawing.Point(104, 8)
        Me.btnFoldRelativeBreathVolume.Name = "btnFoldRelativeBreathVolume"
        Me.btnFoldRelativeBreathVolume.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldRelativeBreathVolume.TabIndex = 10
        Me.btnFoldRelativeBreathVolume.Visible = False
        '
        'btnFoldBreathFlow
        '
        Me.btnFoldBreathFlow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldBreathFlow.ImageIndex = 0
        Me.btnFoldBreathFlow.ImageList = Me.imgList
        Me.btnFoldBreathFlow.Location = New System.Drawing.Point(72, 8)
        Me.btnFoldBreathFlow.Name = "btnFoldBreathFlow"
        Me.btnFoldBreathFlow.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldBreathFlow.TabIndex = 9
        Me.btnFoldBreathFlow.Visible = False
        '
        'btnFoldSystemFlow
        '
        Me.btnFoldSystemFlow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldSystemFlow.ImageIndex = 0
        Me.btnFoldSystemFlow.ImageList = Me.imgList
        Me.btnFoldSystemFlow.Location = New System.Drawing.Point(40, 8)
        Me.btnFoldSystemFlow.Name = "btnFoldSystemFlow"
        Me.btnFoldSystemFlow.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldSystemFlow.TabIndex = 8
        Me.btnFoldSystemFlow.Visible = False
        '
        'btnFoldPressure
        '
        Me.btnFoldPressure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnFoldPressure.ImageIndex = 0
        Me.btnFoldPressure.ImageList = Me.imgList
        Me.btnFoldPressure.Location = New System.Drawing.Point(16, 8)
        Me.btnFoldPressure.Name = "btnFoldPressure"
        Me.btnFoldPressure.Size = New System.Drawing.Size(18, 24)
        Me.btnFoldPressure.TabIndex = 7
        Me.btnFoldPressure.Visible = False
        '
        'pnlProt4
        '
        Me.pnlProt4.Controls.Add(Me.scrollBar_Therapy)
        Me.pnlProt4.Controls.Add(Me.pnlLeftBesideScroll)
        Me.pnlProt4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlProt4.Location = New System.Drawing.Point(0, 425)
        Me.pnlProt4.Name = "pnlProt4"
        Me.pnlProt4.Size = New System.Drawing.Size(1034, 16)
        Me.pnlProt4.TabIndex = 0
        '
        'scrollBar_Therapy
        '
        Me.scrollBar_Therapy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scrollBar_Therapy.Location = New System.Drawing.Point(184, 0)
        Me.scrollBar_Therapy.Name = "scrollBar_Therapy"
        Me.scrollBar_Therapy.Size = New System.Drawing.Size(850, 16)
        Me.scrollBar_Therapy.TabIndex = 1
        Me.scrollBar_Therapy.Visible = False
        '
        'pnlLeftBesideScroll
        '
        Me.pnlLeftBesideScroll.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftBesideScroll.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftBesideScroll.Name = "pnlLeftBesideScroll"
        Me.pnlLeftBesideScroll.Size = New System.Drawing.Size(184, 16)
        Me.pnlLeftBesideScroll.TabIndex = 0
        '
        'pnlControls
        '
        Me.pnlControls.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlControls.Controls.Add(Me.pnlCtrlRight1)
        Me.pnlControls.Controls.Add(Me.pnlCtrlRight0)
        Me.pnlControls.Controls.Add(Me.pnlCtrlLeft)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlControls.Location = New System.Drawing.Point(0, 441)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(1034, 48)
        Me.pnlControls.TabIndex = 1
        '
        'pnlCtrlRight1
        '
        Me.pnlCtrlRight1.Controls.Add(Me.pnlCtrlRight2)
        Me.pnlCtrlRight1.Controls.Add(Me.PnlEventLimits)
        Me.pnlCtrlRight1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCtrlRight1.Location = New System.Drawing.Point(179, 0)
        Me.pnlCtrlRight1.Name = "pnlCtrlRight1"
        Me.pnlCtrlRight1.Size = New System.Drawing.Size(615, 44)
        Me.pnlCtrlRight1.TabIndex = 2
        '
        'pnlCtrlRight2
        '
        Me.pnlCtrlRight2.Controls.Add(Me.LblEventLimits)
        Me.pnlCtrlRight2.Controls.Add(Me.btnLastTherapy)
        Me.pnlCtrlRight2.Controls.Add(Me.btnNextTherapy)
        Me.pnlCtrlRight2.Controls.Add(Me.comboTherapyDays)
        Me.pnlCtrlRight2.Controls.Add(Me.btnPreviousTherapy)
        Me.pnlCtrlRight2.Controls.Add(Me.btnFirstTherapy)
        Me.pnlCtrlRight2.Controls.Add(Me.lblDay)
        Me.pnlCtrlRight2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCtrlRight2.Location = New System.Drawing.Point(123, 0)
        Me.pnlCtrlRight2.Name = "pnlCtrlRight2"
        Me.pnlCtrlRight2.Size = New System.Drawing.Size(492, 44)
        Me.pnlCtrlRight2.TabIndex = 0
        '
        'LblEventLimits
        '
        Me.LblEventLimits.AutoSize = True
        Me.LblEventLimits.Location = New System.Drawing.Point(6, 18)
        Me.LblEventLimits.Name = "LblEventLimits"
        Me.LblEventLimits.Size = New System.Drawing.Size(70, 13)
        Me.LblEventLimits.TabIndex = 65
        Me.LblEventLimits.Text = "Current 0 sec"
        '
        'btnLastTherapy
        '
        Me.btnLastTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLastTherapy.Location = New System.Drawing.Point(440, 12)
        Me.btnLastTherapy.Name = "btnLastTherapy"
        Me.btnLastTherapy.Size = New System.Drawing.Size(24, 24)
        Me.btnLastTherapy.TabIndex = 64
        Me.btnLastTherapy.Text = ">|"
        '
        'btnNextTherapy
        '
        Me.btnNextTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextTherapy.Location = New System.Drawing.Point(400, 12)
        Me.btnNextTherapy.Name = "btnNextTherapy"
        Me.btnNextTherapy.Size = New System.Drawing.Size(32, 24)
        Me.btnNextTherapy.TabIndex = 63
        Me.btnNextTherapy.Text = ">>"
        '
        'comboTherapyDays
        '
        Me.comboTherapyDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboTherapyDays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTherapyDays.FormattingEnabled = True
        Me.comboTherapyDays.Location = New System.Drawing.Point(287, 14)
        Me.comboTherapyDays.Name = "comboTherapyDays"
        Me.comboTherapyDays.Size = New System.Drawing.Size(105, 21)
        Me.comboTherapyDays.TabIndex = 61
        '
        'btnPreviousTherapy
        '
        Me.btnPreviousTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreviousTherapy.Location = New System.Drawing.Point(247, 12)
        Me.btnPreviousTherapy.Name = "btnPreviousTherapy"
        Me.btnPreviousTherapy.Size = New System.Drawing.Size(32, 24)
        Me.btnPreviousTherapy.TabIndex = 58
        Me.btnPreviousTherapy.Text = "<<"
        '
        'btnFirstTherapy
        '
        Me.btnFirstTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFirstTherapy.Location = New System.Drawing.Point(215, 12)
        Me.btnFirstTherapy.Name = "btnFirstTherapy"
        Me.btnFirstTherapy.Size = New System.Drawing.Size(24, 24)
        Me.btnFirstTherapy.TabIndex = 57
        Me.btnFirstTherapy.Text = "|<"
        '
        'lblDay
        '
        Me.lblDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDay.AutoSize = True
        Me.lblDay.Location = New System.Drawing.Point(108, 18)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(64, 13)
        Me.lblDay.TabIndex = 56
        Me.lblDay.Text = "Therapietag"
        '
        'PnlEventLimits
        '
        Me.PnlEventLimits.AutoSize = True
        Me.PnlEventLimits.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlEventLimits.Controls.Add(Me.BtnEventThreshold)
        Me.PnlEventLimits.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlEventLimits.Location = New System.Drawing.Point(0, 0)
        Me.PnlEventLimits.Name = "PnlEventLimits"
        Me.PnlEventLimits.Size = New System.Drawing.Size(123, 44)
        Me.PnlEventLimits.TabIndex = 1
        '
        'BtnEventThreshold
        '
        Me.BtnEventThreshold.AutoSize = True
        Me.BtnEventThreshold.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnEventThreshold.Location = New System.Drawing.Point(25, 12)
        Me.BtnEventThreshold.Name = "BtnEventThreshold"
        Me.BtnEventThreshold.Size = New System.Drawing.Size(95, 23)
        Me.BtnEventThreshold.TabIndex = 65
        Me.BtnEventThreshold.Text = "Event Threshold"
        Me.BtnEventThreshold.UseVisualStyleBackColor = True
        '
        'pnlCtrlRight0
        '
        Me.pnlCtrlRight0.Controls.Add(Me.btnZoomIn)
        Me.pnlCtrlRight0.Controls.Add(Me.btnZoomOut)
        Me.pnlCtrlRight0.Controls.Add(Me.lblZoom)
        Me.pnlCtrlRight0.Controls.Add(Me.comboZoom)
        Me.pnlCtrlRight0.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlCtrlRight0.Location = New System.Drawing.Point(794, 0)
        Me.pnlCtrlRight0.Name = "pnlCtrlRight0"
        Me.pnlCtrlRight0.Size = New System.Drawing.Size(236, 44)
        Me.pnlCtrlRight0.TabIndex = 1
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.Location = New System.Drawing.Point(189, 11)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(24, 24)
        Me.btnZoomIn.TabIndex = 55
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.Location = New System.Drawing.Point(162, 11)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(24, 24)
        Me.btnZoomOut.TabIndex = 54
        '
        'lblZoom
        '
        Me.lblZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblZoom.AutoSize = True
        Me.lblZoom.Location = New System.Drawing.Point(32, 16)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(34, 13)
        Me.lblZoom.TabIndex = 53
        Me.lblZoom.Text = "Zoom"
        '
        'comboZoom
        '
        Me.comboZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboZoom.Location = New System.Drawing.Point(84, 14)
        Me.comboZoom.Name = "comboZoom"
        Me.comboZoom.Size = New System.Drawing.Size(72, 21)
        Me.comboZoom.TabIndex = 52
        '
        'pnlCtrlLeft
        '
        Me.pnlCtrlLeft.AutoSize = True
        Me.pnlCtrlLeft.Controls.Add(Me.btnEzm)
        Me.pnlCtrlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCtrlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlCtrlLeft.Name = "pnlCtrlLeft"
        Me.pnlCtrlLeft.Size = New System.Drawing.Size(179, 44)
        Me.pnlCtrlLeft.TabIndex = 0
        '
        'btnEzm
        '
        Me.btnEzm.AutoSize = True
        Me.btnEzm.Location = New System.Drawing.Point(16, 12)
        Me.btnEzm.Name = "btnEzm"
        Me.btnEzm.Size = New System.Drawing.Size(160, 24)
        Me.btnEzm.TabIndex = 12
        Me.btnEzm.Text = "start Realtime monitoring"
        '
        'pnlSpacerBottom
        '
        Me.pnlSpacerBottom.Controls.Add(Me.lblDebug)
        Me.pnlSpacerBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSpacerBottom.Location = New System.Drawing.Point(0, 489)
        Me.pnlSpacerBottom.Name = "pnlSpacerBottom"
        Me.pnlSpacerBottom.Size = New System.Drawing.Size(1034, 30)
        Me.pnlSpacerBottom.TabIndex = 0
        '
        'lblDebug
        '
        Me.lblDebug.AutoSize = True
        Me.lblDebug.Location = New System.Drawing.Point(168, 13)
        Me.lblDebug.Name = "lblDebug"
        Me.lblDebug.Size = New System.Drawing.Size(0, 13)
        Me.lblDebug.TabIndex = 0
        Me.lblDebug.Visible = False
        '
        'pnlSpacerRight
        '
        Me.pnlSpacerRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSpacerRight.Location = New System.Drawing.Point(1034, 0)
        Me.pnlSpacerRight.Name = "pnlSpacerRight"
        Me.pnlSpacerRight.Size = New System.Drawing.Size(30, 519)
        Me.pnlSpacerRight.TabIndex = 0
        '
        'pnlSpacerLeft
        '
        Me.pnlSpacerLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSpacerLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacerLeft.Name = "pnlSpacerLeft"
        Me.pnlSpacerLeft.Size = New System.Drawing.Size(30, 519)
        Me.pnlSpacerLeft.TabIndex = 0
        '
        'FrmTherapyInformations
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1094, 549)
        Me.Controls.Add(Me.pnlProt0)
        Me.Controls.Add(Me.pnlSpacerUpper)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1100, 550)
        Me.Name = "FrmTherapyInformations"
        Me.ShowInTaskbar = False
        Me.Text = "Data and Events"
        Me.TopMost = True
        Me.pnlProt0.ResumeLayout(False)
        Me.pnlProt1.ResumeLayout(False)
        Me.pnlProt2.ResumeLayout(False)
        Me.pnlProt3.ResumeLayout(False)
        Me.pnlTherapyInformations.ResumeLayout(False)
        Me.pnlProt4.ResumeLayout(False)
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        Me.pnlCtrlRight1.ResumeLayout(False)
        Me.pnlCtrlRight1.PerformLayout()
        Me.pnlCtrlRight2.ResumeLayout(False)
        Me.pnlCtrlRight2.PerformLayout()
        Me.PnlEventLimits.ResumeLayout(False)
        Me.PnlEventLimits.PerformLayout()
        Me.pnlCtrlRight0.ResumeLayout(False)
        Me.pnlCtrlRight0.PerformLayout()
        Me.pnlCtrlLeft.ResumeLayout(False)
        Me.pnlCtrlLeft.PerformLayout()
        Me.pnlSpacerBottom.ResumeLayout(False)
        Me.pnlSpacerBottom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
