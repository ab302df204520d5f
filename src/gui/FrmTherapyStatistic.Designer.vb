Namespace gui
Partial Class FrmTherapyStatistic
	Inherits System.Windows.Forms.Form

	'Das Formular überschreibt den Löschvorgang des Basisklassenformulars.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten kann mit dem Windows Form-Designer erfolgen.  Das
	'Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.groupAmount = New System.Windows.Forms.GroupBox()
        Me.radioPerHour = New System.Windows.Forms.RadioButton()
        Me.radioCompleteNumber = New System.Windows.Forms.RadioButton()
        Me.groupEvents = New System.Windows.Forms.GroupBox()
        Me.radioSnoring = New System.Windows.Forms.RadioButton()
        Me.radioResistance = New System.Windows.Forms.RadioButton()
        Me.radioObstructiveHypopnoe = New System.Windows.Forms.RadioButton()
        Me.radioHypopnoe = New System.Windows.Forms.RadioButton()
        Me.radioMixedApnoe = New System.Windows.Forms.RadioButton()
        Me.radioObstructiveApnoe = New System.Windows.Forms.RadioButton()
        Me.radioCentralApnoe = New System.Windows.Forms.RadioButton()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.groupAmount2 = New System.Windows.Forms.GroupBox()
        Me.RdBtnNumberPerHour2 = New System.Windows.Forms.RadioButton()
        Me.RdBtnCompleteNumber2 = New System.Windows.Forms.RadioButton()
        Me.groupEvents2 = New System.Windows.Forms.GroupBox()
        Me.RdBtnBasePressure = New System.Windows.Forms.RadioButton()
        Me.RdBtnMouthExpiration = New System.Windows.Forms.RadioButton()
        Me.RdBtnCommonArtefact = New System.Windows.Forms.RadioButton()
        Me.RdBtnLeakage = New System.Windows.Forms.RadioButton()
        Me.RdBtnAdjustment = New System.Windows.Forms.RadioButton()
        Me.RdBtnHyperventilation = New System.Windows.Forms.RadioButton()
        Me.lblStatisticAmount = New System.Windows.Forms.Label()
        Me.lblStatisticAmountLabel = New System.Windows.Forms.Label()
        Me.btnStatistic = New System.Windows.Forms.Button()
        Me.btnLastTherapy = New System.Windows.Forms.Button()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.btnNextTherapy = New System.Windows.Forms.Button()
        Me.btnFirstTherapy = New System.Windows.Forms.Button()
        Me.comboTherapy = New System.Windows.Forms.ComboBox()
        Me.btnPreviousTherapy = New System.Windows.Forms.Button()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.groupAmount.SuspendLayout()
        Me.groupEvents.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.groupAmount2.SuspendLayout()
        Me.groupEvents2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblStatisticAmount)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblStatisticAmountLabel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnStatistic)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnLastTherapy)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblDay)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnNextTherapy)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnFirstTherapy)
        Me.SplitContainer1.Panel2.Controls.Add(Me.comboTherapy)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnPreviousTherapy)
        Me.SplitContainer1.Size = New System.Drawing.Size(897, 573)
        Me.SplitContainer1.SplitterDistance = 502
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Size = New System.Drawing.Size(897, 502)
        Me.SplitContainer2.SplitterDistance = 405
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer3.Size = New System.Drawing.Size(405, 502)
        Me.SplitContainer3.SplitterDistance = 251
        Me.SplitContainer3.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.SplitContainer5)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.SplitContainer6)
        Me.SplitContainer4.Size = New System.Drawing.Size(488, 502)
        Me.SplitContainer4.SplitterDistance = 251
        Me.SplitContainer4.TabIndex = 0
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer5.IsSplitterFixed = True
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.groupAmount)
        Me.SplitContainer5.Panel2.Controls.Add(Me.groupEvents)
        Me.SplitContainer5.Size = New System.Drawing.Size(484, 247)
        Me.SplitContainer5.SplitterDistance = 321
        Me.SplitContainer5.TabIndex = 0
        '
        'groupAmount
        '
        Me.groupAmount.Controls.Add(Me.radioPerHour)
        Me.groupAmount.Controls.Add(Me.radioCompleteNumber)
        Me.groupAmount.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.groupAmount.Location = New System.Drawing.Point(0, 174)
        Me.groupAmount.Name = "groupAmount"
        Me.groupAmount.Size = New System.Drawing.Size(159, 73)
        Me.groupAmount.TabIndex = 3
        Me.groupAmount.TabStop = False
        '
        'radioPerHour
        '
        Me.radioPerHour.AutoSize = True
        Me.radioPerHour.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioPerHour.Location = New System.Drawing.Point(3, 38)
        Me.radioPerHour.Name = "radioPerHour"
        Me.radioPerHour.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioPerHour.Size = New System.Drawing.Size(153, 22)
        Me.radioPerHour.TabIndex = 1
        Me.radioPerHour.Text = "Number per Hour"
        Me.radioPerHour.UseVisualStyleBackColor = True
        '
        'radioCompleteNumber
        '
        Me.radioCompleteNumber.AutoSize = True
        Me.radioCompleteNumber.Checked = True
        Me.radioCompleteNumber.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioCompleteNumber.Location = New System.Drawing.Point(3, 16)
        Me.radioCompleteNumber.Name = "radioCompleteNumber"
        Me.radioCompleteNumber.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioCompleteNumber.Size = New System.Drawing.Size(153, 22)
        Me.radioCompleteNumber.TabIndex = 0
        Me.radioCompleteNumber.TabStop = True
        Me.radioCompleteNumber.Text = "complete Number"
        Me.radioCompleteNumber.UseVisualStyleBackColor = True
        '
        'groupEvents
        '
        Me.groupEvents.AutoSize = True
        Me.groupEvents.Controls.Add(Me.radioSnoring)
        Me.groupEvents.Controls.Add(Me.radioResistance)
        Me.groupEvents.Controls.Add(Me.radioObstructiveHypopnoe)
        Me.groupEvents.Controls.Add(Me.radioHypopnoe)
        Me.groupEvents.Controls.Add(Me.radioMixedApnoe)
        Me.groupEvents.Controls.Add(Me.radioObstructiveApnoe)
        Me.groupEvents.Controls.Add(Me.radioCentralApnoe)
        Me.groupEvents.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupEvents.Location = New System.Drawing.Point(0, 0)
        Me.groupEvents.Name = "groupEvents"
        Me.groupEvents.Size = New System.Drawing.Size(159, 173)
        Me.groupEvents.TabIndex = 2
        Me.groupEvents.TabStop = False
        '
        'radioSnoring
        '
        Me.radioSnoring.AutoSize = True
        Me.radioSnoring.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioSnoring.Location = New System.Drawing.Point(3, 148)
        Me.radioSnoring.Name = "radioSnoring"
        Me.radioSnoring.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioSnoring.Size = New System.Drawing.Size(153, 22)
        Me.radioSnoring.TabIndex = 5
        Me.radioSnoring.TabStop = True
        Me.radioSnoring.Text = "Snoring"
        Me.radioSnoring.UseVisualStyleBackColor = True
        '
        'radioResistance
        '
        Me.radioResistance.AutoSize = True
        Me.radioResistance.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioResistance.Location = New System.Drawing.Point(3, 126)
        Me.radioResistance.Name = "radioResistance"
        Me.radioResistance.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioResistance.Size = New System.Drawing.Size(153, 22)
        Me.radioResistance.TabIndex = 4
        Me.radioResistance.TabStop = True
        Me.radioResistance.Text = "Airway Constriction"
        Me.radioResistance.UseVisualStyleBackColor = True
        '
        'radioObstructiveHypopnoe
        '
        Me.radioObstructiveHypopnoe.AutoSize = True
        Me.radioObstructiveHypopnoe.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioObstructiveHypopnoe.Location = New System.Drawing.Point(3, 104)
        Me.radioObstructiveHypopnoe.Name = "radioObstructiveHypopnoe"
        Me.radioObstructiveHypopnoe.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioObstructiveHypopnoe.Size = New System.Drawing.Size(153, 22)
        Me.radioObstructiveHypopnoe.TabIndex = 6
        Me.radioObstructiveHypopnoe.TabStop = True
        Me.radioObstructiveHypopnoe.Text = "obstructive Hypopnoe"
        Me.radioObstructiveHypopnoe.UseVisualStyleBackColor = True
        '
        'radioHypopnoe
        '
        Me.radioHypopnoe.AutoSize = True
        Me.radioHypopnoe.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioHypopnoe.Location = New System.Drawing.Point(3, 82)
        Me.radioHypopnoe.Name = "radioHypopnoe"
        Me.radioHypopnoe.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioHypopnoe.Size = New System.Drawing.Size(153, 22)
        Me.radioHypopnoe.TabIndex = 3
        Me.radioHypopnoe.TabStop = True
        Me.radioHypopnoe.Text = "Hypopnoe"
        Me.radioHypopnoe.UseVisualStyleBackColor = True
        '
        'radioMixedApnoe
        '
        Me.radioMixedApnoe.AutoSize = True
        Me.radioMixedApnoe.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioMixedApnoe.Location = New System.Drawing.Point(3, 60)
        Me.radioMixedApnoe.Name = "radioMixedApnoe"
        Me.radioMixedApnoe.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioMixedApnoe.Size = New System.Drawing.Size(153, 22)
        Me.radioMixedApnoe.TabIndex = 2
        Me.radioMixedApnoe.TabStop = True
        Me.radioMixedApnoe.Text = "mixed Apnoe"
        Me.radioMixedApnoe.UseVisualStyleBackColor = True
        '
        'radioObstructiveApnoe
        '
        Me.radioObstructiveApnoe.AutoSize = True
        Me.radioObstructiveApnoe.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioObstructiveApnoe.Location = New System.Drawing.Point(3, 38)
        Me.radioObstructiveApnoe.Name = "radioObstructiveApnoe"
        Me.radioObstructiveApnoe.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioObstructiveApnoe.Size = New System.Drawing.Size(153, 22)
        Me.radioObstructiveApnoe.TabIndex = 1
        Me.radioObstructiveApnoe.TabStop = True
        Me.radioObstructiveApnoe.Text = "obstructive Apnoe"
        Me.radioObstructiveApnoe.UseVisualStyleBackColor = True
        '
        'radioCentralApnoe
        '
        Me.radioCentralApnoe.AutoSize = True
        Me.radioCentralApnoe.Dock = System.Windows.Forms.DockStyle.Top
        Me.radioCentralApnoe.Location = New System.Drawing.Point(3, 16)
        Me.radioCentralApnoe.Name = "radioCentralApnoe"
        Me.radioCentralApnoe.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.radioCentralApnoe.Size = New System.Drawing.Size(153, 22)
        Me.radioCentralApnoe.TabIndex = 0
        Me.radioCentralApnoe.TabStop = True
        Me.radioCentralApnoe.Text = "central Apnoe"
        Me.radioCentralApnoe.UseVisualStyleBackColor = True
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer6.IsSplitterFixed = True
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.groupAmount2)
        Me.SplitContainer6.Panel2.Controls.Add(Me.groupEvents2)
        Me.SplitContainer6.Size = New System.Drawing.Size(484, 243)
        Me.SplitContainer6.SplitterDistance = 321
        Me.SplitContainer6.TabIndex = 0
        '
        'groupAmount2
        '
        Me.groupAmount2.Controls.Add(Me.RdBtnNumberPerHour2)
        Me.groupAmount2.Controls.Add(Me.RdBtnCompleteNumber2)
        Me.groupAmount2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.groupAmount2.Location = New System.Drawing.Point(0, 170)
        Me.groupAmount2.Name = "groupAmount2"
        Me.groupAmount2.Size = New System.Drawing.Size(159, 73)
        Me.groupAmount2.TabIndex = 4
        Me.groupAmount2.TabStop = False
        '
        'RdBtnNumberPerHour2
        '
        Me.RdBtnNumberPerHour2.AutoSize = True
        Me.RdBtnNumberPerHour2.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnNumberPerHour2.Location = New System.Drawing.Point(3, 38)
        Me.RdBtnNumberPerHour2.Name = "RdBtnNumberPerHour2"
        Me.RdBtnNumberPerHour2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnNumberPerHour2.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnNumberPerHour2.TabIndex = 1
        Me.RdBtnNumberPerHour2.Text = "Number per Hour"
        Me.RdBtnNumberPerHour2.UseVisualStyleBackColor = True
        '
        'RdBtnCompleteNumber2
        '
        Me.RdBtnCompleteNumber2.AutoSize = True
        Me.RdBtnCompleteNumber2.Checked = True
        Me.RdBtnCompleteNumber2.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnCompleteNumber2.Location = New System.Drawing.Point(3, 16)
        Me.RdBtnCompleteNumber2.Name = "RdBtnCompleteNumber2"
        Me.RdBtnCompleteNumber2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnCompleteNumber2.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnCompleteNumber2.TabIndex = 0
        Me.RdBtnCompleteNumber2.TabStop = True
        Me.RdBtnCompleteNumber2.Text = "complete Number"
        Me.RdBtnCompleteNumber2.UseVisualStyleBackColor = True
        '
        'groupEvents2
        '
        Me.groupEvents2.AutoSize = True
        Me.groupEvents2.Controls.Add(Me.RdBtnBasePressure)
        Me.groupEvents2.Controls.Add(Me.RdBtnMouthExpiration)
        Me.groupEvents2.Controls.Add(Me.RdBtnCommonArtefact)
        Me.groupEvents2.Controls.Add(Me.RdBtnLeakage)
        Me.groupEvents2.Controls.Add(Me.RdBtnAdjustment)
        Me.groupEvents2.Controls.Add(Me.RdBtnHyperventilation)
        Me.groupEvents2.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupEvents2.Location = New System.Drawing.Point(0, 0)
        Me.groupEvents2.Name = "groupEvents2"
        Me.groupEvents2.Size = New System.Drawing.Size(159, 151)
        Me.groupEvents2.TabIndex = 3
        Me.groupEvents2.TabStop = False
        '
        'RdBtnBasePressure
        '
        Me.RdBtnBasePressure.AutoSize = True
        Me.RdBtnBasePressure.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnBasePressure.Location = New System.Drawing.Point(3, 126)
        Me.RdBtnBasePressure.Name = "RdBtnBasePressure"
        Me.RdBtnBasePressure.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnBasePressure.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnBasePressure.TabIndex = 4
        Me.RdBtnBasePressure.TabStop = True
        Me.RdBtnBasePressure.Text = "CPAP basepressure"
        Me.RdBtnBasePressure.UseVisualStyleBackColor = True
        '
        'RdBtnMouthExpiration
        '
        Me.RdBtnMouthExpiration.AutoSize = True
        Me.RdBtnMouthExpiration.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnMouthExpiration.Location = New System.Drawing.Point(3, 104)
        Me.RdBtnMouthExpiration.Name = "RdBtnMouthExpiration"
        Me.RdBtnMouthExpiration.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnMouthExpiration.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnMouthExpiration.TabIndex = 3
        Me.RdBtnMouthExpiration.TabStop = True
        Me.RdBtnMouthExpiration.Text = "mouth expiration"
        Me.RdBtnMouthExpiration.UseVisualStyleBackColor = True
        '
        'RdBtnCommonArtefact
        '
        Me.RdBtnCommonArtefact.AutoSize = True
        Me.RdBtnCommonArtefact.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnCommonArtefact.Location = New System.Drawing.Point(3, 82)
        Me.RdBtnCommonArtefact.Name = "RdBtnCommonArtefact"
        Me.RdBtnCommonArtefact.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnCommonArtefact.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnCommonArtefact.TabIndex = 5
        Me.RdBtnCommonArtefact.TabStop = True
        Me.RdBtnCommonArtefact.Text = "common artefact"
        Me.RdBtnCommonArtefact.UseVisualStyleBackColor = True
        '
        'RdBtnLeakage
        '
        Me.RdBtnLeakage.AutoSize = True
        Me.RdBtnLeakage.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnLeakage.Location = New System.Drawing.Point(3, 60)
        Me.RdBtnLeakage.Name = "RdBtnLeakage"
        Me.RdBtnLeakage.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnLeakage.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnLeakage.TabIndex = 2
        Me.RdBtnLeakage.TabStop = True
        Me.RdBtnLeakage.Text = "leakage"
        Me.RdBtnLeakage.UseVisualStyleBackColor = True
        '
        'RdBtnAdjustment
        '
        Me.RdBtnAdjustment.AutoSize = True
        Me.RdBtnAdjustment.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnAdjustment.Location = New System.Drawing.Point(3, 38)
        Me.RdBtnAdjustment.Name = "RdBtnAdjustment"
        Me.RdBtnAdjustment.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnAdjustment.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnAdjustment.TabIndex = 1
        Me.RdBtnAdjustment.TabStop = True
        Me.RdBtnAdjustment.Text = "phase of adjustment"
        Me.RdBtnAdjustment.UseVisualStyleBackColor = True
        '
        'RdBtnHyperventilation
        '
        Me.RdBtnHyperventilation.AutoSize = True
        Me.RdBtnHyperventilation.Dock = System.Windows.Forms.DockStyle.Top
        Me.RdBtnHyperventilation.Location = New System.Drawing.Point(3, 16)
        Me.RdBtnHyperventilation.Name = "RdBtnHyperventilation"
        Me.RdBtnHyperventilation.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.RdBtnHyperventilation.Size = New System.Drawing.Size(153, 22)
        Me.RdBtnHyperventilation.TabIndex = 0
        Me.RdBtnHyperventilation.TabStop = True
        Me.RdBtnHyperventilation.Text = "hyperventilation"
        Me.RdBtnHyperventilation.UseVisualStyleBackColor = True
        '
        'lblStatisticAmount
        '
        Me.lblStatisticAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatisticAmount.AutoSize = True
        Me.lblStatisticAmount.Location = New System.Drawing.Point(297, 39)
        Me.lblStatisticAmount.Name = "lblStatisticAmount"
        Me.lblStatisticAmount.Size = New System.Drawing.Size(0, 13)
        Me.lblStatisticAmount.TabIndex = 81
        '
        'lblStatisticAmountLabel
        '
        Me.lblStatisticAmountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatisticAmountLabel.AutoSize = True
        Me.lblStatisticAmountLabel.Location = New System.Drawing.Point(-8, 39)
        Me.lblStatisticAmountLabel.Name = "lblStatisticAmountLabel"
        Me.lblStatisticAmountLabel.Size = New System.Drawing.Size(0, 13)
        Me.lblStatisticAmountLabel.TabIndex = 80
        '
        'btnStatistic
        '
        Me.btnStatistic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStatistic.AutoSize = True
        Me.btnStatistic.Location = New System.Drawing.Point(587, 3)
        Me.btnStatistic.Name = "btnStatistic"
        Me.btnStatistic.Size = New System.Drawing.Size(120, 27)
        Me.btnStatistic.TabIndex = 73
        Me.btnStatistic.Text = "Button1"
        '
        'btnLastTherapy
        '
        Me.btnLastTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLastTherapy.Location = New System.Drawing.Point(502, 3)
        Me.btnLastTherapy.Name = "btnLastTherapy"
        Me.btnLastTherapy.Size = New System.Drawing.Size(24, 24)
        Me.btnLastTherapy.TabIndex = 79
        Me.btnLastTherapy.Text = ">|"
        '
        'lblDay
        '
        Me.lblDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDay.AutoSize = True
        Me.lblDay.Location = New System.Drawing.Point(-8, 8)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(64, 13)
        Me.lblDay.TabIndex = 74
        Me.lblDay.Text = "Therapietag"
        '
        'btnNextTherapy
        '
        Me.btnNextTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextTherapy.Location = New System.Drawing.Point(462, 3)
        Me.btnNextTherapy.Name = "btnNextTherapy"
        Me.btnNextTherapy.Size = New System.Drawing.Size(32, 24)
        Me.btnNextTherapy.TabIndex = 78
        Me.btnNextTherapy.Text = ">>"
        '
        'btnFirstTherapy
        '
        Me.btnFirstTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFirstTherapy.Location = New System.Drawing.Point(224, 3)
        Me.btnFirstTherapy.Name = "btnFirstTherapy"
        Me.btnFirstTherapy.Size = New System.Drawing.Size(24, 24)
        Me.btnFirstTherapy.TabIndex = 75
        Me.btnFirstTherapy.Text = "|<"
        '
        'comboTherapy
        '
        Me.comboTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboTherapy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTherapy.FormattingEnabled = True
        Me.comboTherapy.Location = New System.Drawing.Point(294, 5)
        Me.comboTherapy.Name = "comboTherapy"
        Me.comboTherapy.Size = New System.Drawing.Size(160, 21)
        Me.comboTherapy.TabIndex = 77
        '
        'btnPreviousTherapy
        '
        Me.btnPreviousTherapy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreviousTherapy.Location = New System.Drawing.Point(256, 3)
        Me.btnPreviousTherapy.Name = "btnPreviousTherapy"
        Me.btnPreviousTherapy.Size = New System.Drawing.Size(32, 24)
        Me.btnPreviousTherapy.TabIndex = 76
        Me.btnPreviousTherapy.Text = "<<"
        '
        'FrmTherapyStatistic
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(897, 573)
        Me.Controls.Add(Me.SplitContainer1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 550)
        Me.Name = "FrmTherapyStatistic"
        Me.Text = "FrmTherapyStatistic"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.Panel2.PerformLayout()
        Me.SplitContainer5.ResumeLayout(False)
        Me.groupAmount.ResumeLayout(False)
        Me.groupAmount.PerformLayout()
        Me.groupEvents.ResumeLayout(False)
        Me.groupEvents.PerformLayout()
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.Panel2.PerformLayout()
        Me.SplitContainer6.ResumeLayout(False)
        Me.groupAmount2.ResumeLayout(False)
        Me.groupAmount2.PerformLayout()
        Me.groupEvents2.ResumeLayout(False)
        Me.groupEvents2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblStatisticAmount As System.Windows.Forms.Label
    Friend WithEvents lblStatisticAmountLabel As System.Windows.Forms.Label
    Friend WithEvents btnStatistic As System.Windows.Forms.Button
    Friend WithEvents btnLastTherapy As System.Windows.Forms.Button
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents btnNextTherapy As System.Windows.Forms.Button
    Friend WithEvents btnFirstTherapy As System.Windows.Forms.Button
    Friend WithEvents comboTherapy As System.Windows.Forms.ComboBox
    Friend WithEvents btnPreviousTherapy As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents groupAmount As System.Windows.Forms.GroupBox
    Friend WithEvents radioPerHour As System.Windows.Forms.RadioButton
    Friend WithEvents radioCompleteNumber As System.Windows.Forms.RadioButton
    Friend WithEvents groupEvents As System.Windows.Forms.GroupBox
    Friend WithEvents radioSnoring As System.Windows.Forms.RadioButton
    Friend WithEvents radioResistance As System.Windows.Forms.RadioButton
    Friend WithEvents radioHypopnoe As System.Windows.Forms.RadioButton
    Friend WithEvents radioMixedApnoe As System.Windows.Forms.RadioButton
    Friend WithEvents radioObstructiveApnoe As System.Windows.Forms.RadioButton
    Friend WithEvents radioCentralApnoe As System.Windows.Forms.RadioButton
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents groupAmount2 As System.Windows.Forms.GroupBox
    Friend WithEvents RdBtnNumberPerHour2 As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnCompleteNumber2 As System.Windows.Forms.RadioButton
    Friend WithEvents groupEvents2 As System.Windows.Forms.GroupBox
    Friend WithEvents RdBtnBasePressure As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnMouthExpiration As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnLeakage As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnAdjustment As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnHyperventilation As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnCommonArtefact As System.Windows.Forms.RadioButton
    Friend WithEvents radioObstructiveHypopnoe As System.Windows.Forms.RadioButton

End Class
End Namespace
