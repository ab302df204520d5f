Namespace gui
Partial Class FrmTherapyCalendar
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlSpacerLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyL0 As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerUpper As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyL1 As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerRight As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyL2 As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyL3 As System.Windows.Forms.Panel
    Friend WithEvents pnlUpper As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyL4 As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerUpper0 As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyL5 As System.Windows.Forms.Panel
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerUpper1 As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyL6 As System.Windows.Forms.Panel
    Friend WithEvents vscrollTherapy As System.Windows.Forms.VScrollBar
    Friend WithEvents pnlTherapy As System.Windows.Forms.Panel
    Friend WithEvents PnlTimesValues As System.Windows.Forms.Panel
    Friend WithEvents PnlTimes As System.Windows.Forms.Panel
    Friend WithEvents PnlRadioBtns2 As System.Windows.Forms.Panel
    Friend WithEvents RdBtnAll As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtn60Days As System.Windows.Forms.RadioButton
    Friend WithEvents PnlRadioBtns1 As System.Windows.Forms.Panel
    Friend WithEvents RdBtn30Days As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtn14Days As System.Windows.Forms.RadioButton
    Friend WithEvents PnlAllDaysShowing As System.Windows.Forms.Panel
    Friend WithEvents PnlSpaceDivider As System.Windows.Forms.Panel
    Friend WithEvents btnCalProtocol As System.Windows.Forms.Button
    Friend WithEvents PnlRadioBtns0 As System.Windows.Forms.Panel
    Friend WithEvents LblDaySelection As System.Windows.Forms.Label
    Friend WithEvents RdBtnNoDays As System.Windows.Forms.RadioButton
    Friend WithEvents PnlSpaceDivider2 As System.Windows.Forms.Panel
    Friend WithEvents RdBtnOnlyTheraDays As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnDisplayAllDays As System.Windows.Forms.RadioButton
    Friend WithEvents PnlAllDaysShowingLabel As System.Windows.Forms.Panel
    Friend WithEvents LblShowAllDays As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPnlTimeValues As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents picSelect As System.Windows.Forms.PictureBox
    Friend WithEvents picSelectDeactive As System.Windows.Forms.PictureBox
    Friend WithEvents lblTotalTime As System.Windows.Forms.Label
    Friend WithEvents lblAverageTime As System.Windows.Forms.Label
    Private WithEvents lblTotalTimeValue As System.Windows.Forms.Label
    Friend WithEvents lblAverageTimeValue As System.Windows.Forms.Label
    Friend WithEvents btnProtocol As System.Windows.Forms.Button

    ''' <summary>
    ''' Initialisiert die Komponenten
    ''' Warnhinweis: Die Lage der folgenden Prozedur ist im Form-Designer erforderlich.
    '''              Die Anpassung bzw. Änderung ist nur mit Hilfe des Form-Designers möglich.
    '''              Die Verwendung des Code-Editors ist nicht möglich.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTherapyCalendar))
        Me.pnlSpacerLeft = New System.Windows.Forms.Panel
        Me.pnlTherapyL0 = New System.Windows.Forms.Panel
        Me.pnlTherapyL1 = New System.Windows.Forms.Panel
        Me.pnlTherapyL2 = New System.Windows.Forms.Panel
        Me.pnlTherapyL3 = New System.Windows.Forms.Panel
        Me.pnlTherapyL4 = New System.Windows.Forms.Panel
        Me.pnlTherapyL5 = New System.Windows.Forms.Panel
        Me.pnlTherapyL6 = New System.Windows.Forms.Panel
        Me.pnlTherapy = New System.Windows.Forms.Panel
        Me.vscrollTherapy = New System.Windows.Forms.VScrollBar
        Me.pnlSpacerUpper1 = New System.Windows.Forms.Panel
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.PnlTimesValues = New System.Windows.Forms.Panel
        Me.FlowLayoutPnlTimeValues = New System.Windows.Forms.FlowLayoutPanel
        Me.lblTotalTimeValue = New System.Windows.Forms.Label
        Me.lblAverageTimeValue = New System.Windows.Forms.Label
        Me.PnlTimes = New System.Windows.Forms.Panel
        Me.lblTotalTime = New System.Windows.Forms.Label
        Me.lblAverageTime = New System.Windows.Forms.Label
        Me.PnlSpaceDivider2 = New System.Windows.Forms.Panel
        Me.PnlAllDaysShowing = New System.Windows.Forms.Panel
        Me.RdBtnOnlyTheraDays = New System.Windows.Forms.RadioButton
        Me.RdBtnDisplayAllDays = New System.Windows.Forms.RadioButton
        Me.PnlAllDaysShowingLabel = New System.Windows.Forms.Panel
        Me.LblShowAllDays = New System.Windows.Forms.Label
        Me.btnProtocol = New System.Windows.Forms.Button
        Me.PnlSpaceDivider = New System.Windows.Forms.Panel
        Me.PnlRadioBtns2 = New System.Windows.Forms.Panel
        Me.RdBtnAll = New System.Windows.Forms.RadioButton
        Me.RdBtn60Days = New System.Windows.Forms.RadioButton
        Me.PnlRadioBtns1 = New System.Windows.Forms.Panel
        Me.RdBtn30Days = New System.Windows.Forms.RadioButton
        Me.RdBtn14Days = New System.Windows.Forms.RadioButton
        Me.PnlRadioBtns0 = New System.Windows.Forms.Panel
        Me.LblDaySelection = New System.Windows.Forms.Label
        Me.RdBtnNoDays = New System.Windows.Forms.RadioButton
        Me.pnlSpacerUpper0 = New System.Windows.Forms.Panel
        Me.pnlUpper = New System.Windows.Forms.Panel
        Me.pnlSpacerBottom = New System.Windows.Forms.Panel
        Me.pnlSpacerRight = New System.Windows.Forms.Panel
        Me.pnlSpacerUpper = New System.Windows.Forms.Panel
        Me.picSelectDeactive = New System.Windows.Forms.PictureBox
        Me.picSelect = New System.Windows.Forms.PictureBox
        Me.btnCalProtocol = New System.Windows.Forms.Button
        Me.pnlTherapyL0.SuspendLayout()
        Me.pnlTherapyL1.SuspendLayout()
        Me.pnlTherapyL2.SuspendLayout()
        Me.pnlTherapyL3.SuspendLayout()
        Me.pnlTherapyL4.SuspendLayout()
        Me.pnlTherapyL5.SuspendLayout()
        Me.pnlTherapyL6.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.PnlTimesValues.SuspendLayout()
        Me.FlowLayoutPnlTimeValues.SuspendLayout()
        Me.PnlTimes.SuspendLayout()
        Me.PnlAllDaysShowing.SuspendLayout()
        Me.PnlAllDaysShowingLabel.SuspendLayout()
        Me.PnlRadioBtns2.SuspendLayout()
        Me.PnlRadioBtns1.SuspendLayout()
        Me.PnlRadioBtns0.SuspendLayout()
        Me.pnlSpacerUpper.SuspendLayout()
        CType(Me.picSelectDeactive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlSpacerLeft
        '
        Me.pnlSpacerLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSpacerLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacerLeft.Name = "pnlSpacerLeft"
        Me.pnlSpacerLeft.Size = New System.Drawing.Size(30, 512)
        Me.pnlSpacerLeft.TabIndex = 0
        '
        'pnlTherapyL0
        '
        Me.pnlTherapyL0.Controls.Add(Me.pnlTherapyL1)
        Me.pnlTherapyL0.Controls.Add(Me.pnlSpacerUpper)
        Me.pnlTherapyL0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyL0.Location = New System.Drawing.Point(30, 0)
        Me.pnlTherapyL0.Name = "pnlTherapyL0"
        Me.pnlTherapyL0.Size = New System.Drawing.Size(1254, 512)
        Me.pnlTherapyL0.TabIndex = 1
        '
        'pnlTherapyL1
        '
        Me.pnlTherapyL1.Controls.Add(Me.pnlTherapyL2)
        Me.pnlTherapyL1.Controls.Add(Me.pnlSpacerRight)
        Me.pnlTherapyL1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyL1.Location = New System.Drawing.Point(0, 30)
        Me.pnlTherapyL1.Name = "pnlTherapyL1"
        Me.pnlTherapyL1.Size = New System.Drawing.Size(1254, 482)
        Me.pnlTherapyL1.TabIndex = 1
        '
        'pnlTherapyL2
        '
        Me.pnlTherapyL2.Controls.Add(Me.pnlTherapyL3)
        Me.pnlTherapyL2.Controls.Add(Me.pnlSpacerBottom)
        Me.pnlTherapyL2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyL2.Location = New System.Drawing.Point(0, 0)
        Me.pnlTherapyL2.Name = "pnlTherapyL2"
        Me.pnlTherapyL2.Size = New System.Drawing.Size(1224, 482)
        Me.pnlTherapyL2.TabIndex = 1
        '
        'pnlTherapyL3
        '
        Me.pnlTherapyL3.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTherapyL3.Controls.Add(Me.pnlTherapyL4)
        Me.pnlTherapyL3.Controls.Add(Me.pnlUpper)
        Me.pnlTherapyL3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyL3.Location = New System.Drawing.Point(0, 0)
        Me.pnlTherapyL3.Name = "pnlTherapyL3"
        Me.pnlTherapyL3.Size = New System.Drawing.Size(1224, 452)
        Me.pnlTherapyL3.TabIndex = 1
        '
        'pnlTherapyL4
        '
        Me.pnlTherapyL4.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTherapyL4.Controls.Add(Me.pnlTherapyL5)
        Me.pnlTherapyL4.Controls.Add(Me.pnlSpacerUpper0)
        Me.pnlTherapyL4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyL4.Location = New System.Drawing.Point(0, 60)
        Me.pnlTherapyL4.Name = "pnlTherapyL4"
        Me.pnlTherapyL4.Size = New System.Drawing.Size(1224, 392)
        Me.pnlTherapyL4.TabIndex = 1
        '
        'pnlTherapyL5
        '
        Me.pnlTherapyL5.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTherapyL5.Controls.Add(Me.pnlTherapyL6)
        Me.pnlTherapyL5.Controls.Add(Me.pnlSpacerUpper1)
        Me.pnlTherapyL5.Controls.Add(Me.pnlFilter)
        Me.pnlTherapyL5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyL5.Location = New System.Drawing.Point(0, 10)
        Me.pnlTherapyL5.Name = "pnlTherapyL5"
        Me.pnlTherapyL5.Size = New System.Drawing.Size(1224, 382)
        Me.pnlTherapyL5.TabIndex = 1
        '
        'pnlTherapyL6
        '
        Me.pnlTherapyL6.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTherapyL6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTherapyL6.Controls.Add(Me.pnlTherapy)
        Me.pnlTherapyL6.Controls.Add(Me.vscrollTherapy)
        Me.pnlTherapyL6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapyL6.Location = New System.Drawing.Point(0, 0)
        Me.pnlTherapyL6.Name = "pnlTherapyL6"
        Me.pnlTherapyL6.Size = New System.Drawing.Size(1224, 312)
        Me.pnlTherapyL6.TabIndex = 2
        '
        'pnlTherapy
        '
        Me.pnlTherapy.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTherapy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTherapy.Location = New System.Drawing.Point(0, 0)
        Me.pnlTherapy.Name = "pnlTherapy"
        Me.pnlTherapy.Size = New System.Drawing.Size(1204, 308)
        Me.pnlTherapy.TabIndex = 1
        '
        'vscrollTherapy
        '
        Me.vscrollTherapy.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscrollTherapy.Location = New System.Drawing.Point(1204, 0)
        Me.vscrollTherapy.Name = "vscrollTherapy"
        Me.vscrollTherapy.Size = New System.Drawing.Size(16, 308)
        Me.vscrollTherapy.TabIndex = 0
        '
        'pnlSpacerUpper1
        '
        Me.pnlSpacerUpper1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSpacerUpper1.Location = New System.Drawing.Point(0, 312)
        Me.pnlSpacerUpper1.Name = "pnlSpacerUpper1"
        Me.pnlSpacerUpper1.Size = New System.Drawing.Size(1224, 10)
        Me.pnlSpacerUpper1.TabIndex = 1
        '
        'pnlFilter
        '
        Me.pnlFilter.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFilter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFilter.Controls.Add(Me.PnlTimesValues)
        Me.pnlFilter.Controls.Add(Me.PnlTimes)
        Me.pnlFilter.Controls.Add(Me.PnlSpaceDivider2)
        Me.pnlFilter.Controls.Add(Me.PnlAllDaysShowing)
        Me.pnlFilter.Controls.Add(Me.PnlAllDaysShowingLabel)
        Me.pnlFilter.Controls.Add(Me.btnProtocol)
        Me.pnlFilter.Controls.Add(Me.PnlSpaceDivider)
        Me.pnlFilter.Controls.Add(Me.PnlRadioBtns2)
        Me.pnlFilter.Controls.Add(Me.PnlRadioBtns1)
        Me.pnlFilter.Controls.Add(Me.PnlRadioBtns0)
        Me.pnlFilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFilter.Location = New System.Drawing.Point(0, 322)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(1224, 60)
        Me.pnlFilter.TabIndex = 0
        '
        'PnlTimesValues
        '
        Me.PnlTimesValues.AutoSize = True
        Me.PnlTimesValues.Controls.Add(Me.FlowLayoutPnlTimeValues)
        Me.PnlTimesValues.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTimesValues.Location = New System.Drawing.Point(609, 0)
        Me.PnlTimesValues.Name = "PnlTimesValues"
        Me.PnlTimesValues.Size = New System.Drawing.Size(113, 56)
        Me.PnlTimesValues.TabIndex = 10
        '
        'FlowLayoutPnlTimeValues
        '
        Me.FlowLayoutPnlTimeValues.AutoSize = True
        Me.FlowLayoutPnlTimeValues.Controls.Add(Me.lblTotalTimeValue)
        Me.FlowLayoutPnlTimeValues.Controls.Add(Me.lblAverageTimeValue)
        Me.FlowLayoutPnlTimeValues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPnlTimeValues.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPnlTimeValues.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPnlTimeValues.Name = "FlowLayoutPnlTimeValues"
        Me.FlowLayoutPnlTimeValues.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.FlowLayoutPnlTimeValues.Size = New System.Drawing.Size(113, 56)
        Me.FlowLayoutPnlTimeValues.TabIndex = 6
        '
        'lblTotalTimeValue
        '
        Me.lblTotalTimeValue.AutoSize = True
        Me.lblTotalTimeValue.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblTotalTimeValue.Location = New System.Drawing.Point(19, 3)
        Me.lblTotalTimeValue.Name = "lblTotalTimeValue"
        Me.lblTotalTimeValue.Padding = New System.Windows.Forms.Padding(5)
        Me.lblTotalTimeValue.Size = New System.Drawing.Size(91, 23)
        Me.lblTotalTimeValue.TabIndex = 4
        Me.lblTotalTimeValue.Text = "TotalTimeValue"
        '
        'lblAverageTimeValue
        '
        Me.lblAverageTimeValue.AutoSize = True
        Me.lblAverageTimeValue.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblAverageTimeValue.Location = New System.Drawing.Point(3, 26)
        Me.lblAverageTimeValue.Name = "lblAverageTimeValue"
        Me.lblAverageTimeValue.Padding = New System.Windows.Forms.Padding(5, 7, 5, 5)
        Me.lblAverageTimeValue.Size = New System.Drawing.Size(107, 25)
        Me.lblAverageTimeValue.TabIndex = 5
        Me.lblAverageTimeValue.Text = "AverageTimeValue"
        '
        'PnlTimes
        '
        Me.PnlTimes.AutoSize = True
        Me.PnlTimes.Controls.Add(Me.lblTotalTime)
        Me.PnlTimes.Controls.Add(Me.lblAverageTime)
        Me.PnlTimes.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTimes.Location = New System.Drawing.Point(526, 0)
        Me.PnlTimes.Name = "PnlTimes"
        Me.PnlTimes.Size = New System.Drawing.Size(83, 56)
        Me.PnlTimes.TabIndex = 9
        '
        'lblTotalTime
        '
        Me.lblTotalTime.AutoSize = True
        Me.lblTotalTime.Location = New System.Drawing.Point(0, 2)
        Me.lblTotalTime.Name = "lblTotalTime"
        Me.lblTotalTime.Padding = New System.Windows.Forms.Padding(5)
        Me.lblTotalTime.Size = New System.Drawing.Size(64, 23)
        Me.lblTotalTime.TabIndex = 2
        Me.lblTotalTime.Text = "TotalTime"
        '
        'lblAverageTime
        '
        Me.lblAverageTime.AutoSize = True
        Me.lblAverageTime.Location = New System.Drawing.Point(0, 29)
        Me.lblAverageTime.Name = "lblAverageTime"
        Me.lblAverageTime.Padding = New System.Windows.Forms.Padding(5)
        Me.lblAverageTime.Size = New System.Drawing.Size(80, 23)
        Me.lblAverageTime.TabIndex = 3
        Me.lblAverageTime.Text = "AverageTime"
        '
        'PnlSpaceDivider2
        '
        Me.PnlSpaceDivider2.BackColor = System.Drawing.SystemColors.Control
        Me.PnlSpaceDivider2.BackgroundImage = CType(resources.GetObject("PnlSpaceDivider2.BackgroundImage"), System.Drawing.Image)
        Me.PnlSpaceDivider2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlSpaceDivider2.Location = New System.Drawing.Point(521, 0)
        Me.PnlSpaceDivider2.Name = "PnlSpaceDivider2"
        Me.PnlSpaceDivider2.Size = New System.Drawing.Size(5, 56)
        Me.PnlSpaceDivider2.TabIndex = 15
        '
        'PnlAllDaysShowing
        '
        Me.PnlAllDaysShowing.AutoSize = True
        Me.PnlAllDaysShowing.Controls.Add(Me.RdBtnOnlyTheraDays)
        Me.PnlAllDaysShowing.Controls.Add(Me.RdBtnDisplayAllDays)
        Me.PnlAllDaysShowing.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlAllDaysShowing.Location = New System.Drawing.Point(393, 0)
        Me.PnlAllDaysShowing.Name = "PnlAllDaysShowing"
        Me.PnlAllDaysShowing.Size = New System.Drawing.Size(128, 56)
        Me.PnlAllDaysShowing.TabIndex = 11
        '
        'RdBtnOnlyTheraDays
        '
        Me.RdBtnOnlyTheraDays.AutoSize = True
        Me.RdBtnOnlyTheraDays.Location = New System.Drawing.Point(0, 27)
        Me.RdBtnOnlyTheraDays.Name = "RdBtnOnlyTheraDays"
        Me.RdBtnOnlyTheraDays.Padding = New System.Windows.Forms.Padding(5)
        Me.RdBtnOnlyTheraDays.Size = New System.Drawing.Size(125, 27)
        Me.RdBtnOnlyTheraDays.TabIndex = 5
        Me.RdBtnOnlyTheraDays.TabStop = True
        Me.RdBtnOnlyTheraDays.Text = "Only Therapy Days"
        Me.RdBtnOnlyTheraDays.UseVisualStyleBackColor = True
        '
        'RdBtnDisplayAllDays
        '
        Me.RdBtnDisplayAllDays.AutoSize = True
        Me.RdBtnDisplayAllDays.Location = New System.Drawing.Point(0, 0)
        Me.RdBtnDisplayAllDays.Name = "RdBtnDisplayAllDays"
        Me.RdBtnDisplayAllDays.Padding = New System.Windows.Forms.Padding(5)
        Me.RdBtnDisplayAllDays.Size = New System.Drawing.Size(73, 27)
        Me.RdBtnDisplayAllDays.TabIndex = 4
        Me.RdBtnDisplayAllDays.TabStop = True
        Me.RdBtnDisplayAllDays.Text = "All Days"
        Me.RdBtnDisplayAllDays.UseVisualStyleBackColor = True
        '
        'PnlAllDaysShowingLabel
        '
        Me.PnlAllDaysShowingLabel.AutoSize = True
        Me.PnlAllDaysShowingLabel.Controls.Add(Me.LblShowAllDays)
        Me.PnlAllDaysShowingLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlAllDaysShowingLabel.Location = New System.Drawing.Point(319, 0)
        Me.PnlAllDaysShowingLabel.Name = "PnlAllDaysShowingLabel"
        Me.PnlAllDaysShowingLabel.Size = New System.Drawing.Size(74, 56)
        Me.PnlAllDaysShowingLabel.TabIndex = 14
        '
        'LblShowAllDays
        '
        Me.LblShowAllDays.AutoSize = True
        Me.LblShowAllDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShowAllDays.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblShowAllDays.Location = New System.Drawing.Point(0, 0)
        Me.LblShowAllDays.Name = "LblShowAllDays"
        Me.LblShowAllDays.Padding = New System.Windows.Forms.Padding(5)
        Me.LblShowAllDays.Size = New System.Drawing.Size(71, 26)
        Me.LblShowAllDays.TabIndex = 5
        Me.LblShowAllDays.Text = "Display"
        '
        'btnProtocol
        '
        Me.btnProtocol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProtocol.Location = New System.Drawing.Point(1092, 16)
        Me.btnProtocol.Name = "btnProtocol"
        Me.btnProtocol.Size = New System.Drawing.Size(120, 24)
        Me.btnProtocol.TabIndex = 6
        Me.btnProtocol.Text = "ShowProtocol"
        '
        'PnlSpaceDivider
        '
        Me.PnlSpaceDivider.BackColor = System.Drawing.SystemColors.Control
        Me.PnlSpaceDivider.BackgroundImage = CType(resources.GetObject("PnlSpaceDivider.BackgroundImage"), System.Drawing.Image)
        Me.PnlSpaceDivider.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlSpaceDivider.Location = New System.Drawing.Point(314, 0)
        Me.PnlSpaceDivider.Name = "PnlSpaceDivider"
        Me.PnlSpaceDivider.Size = New System.Drawing.Size(5, 56)
        Me.PnlSpaceDivider.TabIndex = 12
        '
        'PnlRadioBtns2
        '
        Me.PnlRadioBtns2.AutoSize = True
        Me.PnlRadioBtns2.Controls.Add(Me.RdBtnAll)
        Me.PnlRadioBtns2.Controls.Add(Me.RdBtn60Days)
        Me.PnlRadioBtns2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlRadioBtns2.Location = New System.Drawing.Point(210, 0)
        Me.PnlRadioBtns2.Name = "PnlRadioBtns2"
        Me.PnlRadioBtns2.Size = New System.Drawing.Size(104, 56)
        Me.PnlRadioBtns2.TabIndex = 7
        '
        'RdBtnAll
        '
        Me.RdBtnAll.AutoSize = True
        Me.RdBtnAll.Location = New System.Drawing.Point(0, 27)
        Me.RdBtnAll.Name = "RdBtnAll"
        Me.RdBtnAll.Padding = New System.Windows.Forms.Padding(5)
        Me.RdBtnAll.Size = New System.Drawing.Size(76, 27)
        Me.RdBtnAll.TabIndex = 3
        Me.RdBtnAll.TabStop = True
        Me.RdBtnAll.Text = "SelectAll"
        Me.RdBtnAll.UseVisualStyleBackColor = True
        '
        'RdBtn60Days
        '
        Me.RdBtn60Days.AutoSize = True
        Me.RdBtn60Days.Location = New System.Drawing.Point(0, 0)
        Me.RdBtn60Days.Name = "RdBtn60Days"
        Me.RdBtn60Days.Padding = New System.Windows.Forms.Padding(5)
        Me.RdBtn60Days.Size = New System.Drawing.Size(101, 27)
        Me.RdBtn60Days.TabIndex = 2
        Me.RdBtn60Days.TabStop = True
        Me.RdBtn60Days.Text = "Select60Days"
        Me.RdBtn60Days.UseVisualStyleBackColor = True
        '
        'PnlRadioBtns1
        '
        Me.PnlRadioBtns1.AutoSize = True
        Me.PnlRadioBtns1.Controls.Add(Me.RdBtn30Days)
        Me.PnlRadioBtns1.Controls.Add(Me.RdBtn14Days)
        Me.PnlRadioBtns1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlRadioBtns1.Location = New System.Drawing.Point(106, 0)
        Me.PnlRadioBtns1.Name = "PnlRadioBtns1"
        Me.PnlRadioBtns1.Size = New System.Drawing.Size(104, 56)
        Me.PnlRadioBtns1.TabIndex = 8
        '
        'RdBtn30Days
        '
        Me.RdBtn30Days.AutoSize = True
        Me.RdBtn30Days.Location = New System.Drawing.Point(0, 27)
        Me.RdBtn30Days.Name = "RdBtn30Days"
        Me.RdBtn30Days.Padding = New System.Windows.Forms.Padding(5)
        Me.RdBtn30Days.Size = New System.Drawing.Size(101, 27)
        Me.RdBtn30Days.TabIndex = 3
        Me.RdBtn30Days.TabStop = True
        Me.RdBtn30Days.Text = "Select30Days"
        Me.RdBtn30Days.UseVisualStyleBackColor = True
        '
        'RdBtn14Days
        '
        Me.RdBtn14Days.AutoSize = True
        Me.RdBtn14Days.Location = New System.Drawing.Point(0, 0)
        Me.RdBtn14Days.Name = "RdBtn14Days"
        Me.RdBtn14Days.Padding = New System.Windows.Forms.Padding(5)
        Me.RdBtn14Days.Size = New System.Drawing.Size(101, 27)
        Me.RdBtn14Days.TabIndex = 2
        Me.RdBtn14Days.TabStop = True
        Me.RdBtn14Days.Text = "Select14Days"
        Me.RdBtn14Days.UseVisualStyleBackColor = True
        '
        'PnlRadioBtns0
        '
        Me.PnlRadioBtns0.AutoSize = True
        Me.PnlRadioBtns0.Controls.Add(Me.LblDaySelection)
        Me.PnlRadioBtns0.Controls.Add(Me.RdBtnNoDays)
        Me.PnlRadioBtns0.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlRadioBtns0.Location = New System.Drawing.Point(0, 0)
        Me.PnlRadioBtns0.Name = "PnlRadioBtns0"
        Me.PnlRadioBtns0.Size = New System.Drawing.Size(106, 56)
        Me.PnlRadioBtns0.TabIndex = 13
        '
        'LblDaySelection
        '
        Me.LblDaySelection.AutoSize = True
        Me.LblDaySelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDaySelection.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblDaySelection.Location = New System.Drawing.Point(0, 0)
        Me.LblDaySelection.Name = "LblDaySelection"
        Me.LblDaySelection.Padding = New System.Windows.Forms.Padding(5)
        Me.LblDaySelection.Size = New System.Drawing.Size(83, 26)
        Me.LblDaySelection.TabIndex = 4
        Me.LblDaySelection.Text = "Selection"
        '
        'RdBtnNoDays
        '
        Me.RdBtnNoDays.AutoSize = True
        Me.RdBtnNoDays.Location = New System.Drawing.Point(0, 27)
        Me.RdBtnNoDays.Name = "RdBtnNoDays"
        Me.RdBtnNoDays.Padding = New System.Windows.Forms.Padding(5)
        Me.RdBtnNoDays.Size = New System.Drawing.Size(103, 27)
        Me.RdBtnNoDays.TabIndex = 3
        Me.RdBtnNoDays.TabStop = True
        Me.RdBtnNoDays.Text = "SelectNoDays"
        Me.RdBtnNoDays.UseVisualStyleBackColor = True
        '
        'pnlSpacerUpper0
        '
        Me.pnlSpacerUpper0.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpacerUpper0.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacerUpper0.Name = "pnlSpacerUpper0"
        Me.pnlSpacerUpper0.Size = New System.Drawing.Size(1224, 10)
        Me.pnlSpacerUpper0.TabIndex = 0
        '
        'pnlUpper
        '
        Me.pnlUpper.BackColor = System.Drawing.SystemColors.Control
        Me.pnlUpper.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlUpper.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUpper.Location = New System.Drawing.Point(0, 0)
        Me.pnlUpper.Name = "pnlUpper"
        Me.pnlUpper.Size = New System.Drawing.Size(1224, 60)
        Me.pnlUpper.TabIndex = 0
        '
        'pnlSpacerBottom
        '
        Me.pnlSpacerBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSpacerBottom.Location = New System.Drawing.Point(0, 452)
        Me.pnlSpacerBottom.Name = "pnlSpacerBottom"
        Me.pnlSpacerBottom.Size = New System.Drawing.Size(1224, 30)
        Me.pnlSpacerBottom.TabIndex = 0
        '
        'pnlSpacerRight
        '
        Me.pnlSpacerRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSpacerRight.Location = New System.Drawing.Point(1224, 0)
        Me.pnlSpacerRight.Name = "pnlSpacerRight"
        Me.pnlSpacerRight.Size = New System.Drawing.Size(30, 482)
        Me.pnlSpacerRight.TabIndex = 0
        '
        'pnlSpacerUpper
        '
        Me.pnlSpacerUpper.Controls.Add(Me.picSelectDeactive)
        Me.pnlSpacerUpper.Controls.Add(Me.picSelect)
        Me.pnlSpacerUpper.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpacerUpper.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacerUpper.Name = "pnlSpacerUpper"
        Me.pnlSpacerUpper.Size = New System.Drawing.Size(1254, 30)
        Me.pnlSpacerUpper.TabIndex = 0
        '
        'picSelectDeactive
        '
        Me.picSelectDeactive.Image = CType(resources.GetObject("picSelectDeactive.Image"), System.Drawing.Image)
        Me.picSelectDeactive.Location = New System.Drawing.Point(232, 8)
        Me.picSelectDeactive.Name = "picSelectDeactive"
        Me.picSelectDeactive.Size = New System.Drawing.Size(11, 12)
        Me.picSelectDeactive.TabIndex = 1
        Me.picSelectDeactive.TabStop = False
        Me.picSelectDeactive.Visible = False
        '
        'picSelect
        '
        Me.picSelect.Image = CType(resources.GetObject("picSelect.Image"), System.Drawing.Image)
        Me.picSelect.Location = New System.Drawing.Point(192, 8)
        Me.picSelect.Name = "picSelect"
        Me.picSelect.Size = New System.Drawing.Size(11, 12)
        Me.picSelect.TabIndex = 0
        Me.picSelect.TabStop = False
        Me.picSelect.Visible = False
        '
        'btnCalProtocol
        '
        Me.btnCalProtocol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCalProtocol.Location = New System.Drawing.Point(652, 16)
        Me.btnCalProtocol.Name = "btnCalProtocol"
        Me.btnCalProtocol.Size = New System.Drawing.Size(120, 24)
        Me.btnCalProtocol.TabIndex = 6
        Me.btnCalProtocol.Text = "ShowProtocol"
        '
        'FrmTherapyCalendar
        '
        ' Not scaled to the font: Mono scaled the base size (5, 13) to its wider font, and the widened
        ' spacers, button and auto-sized radio buttons put the filter row's labels over btnProtocol.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1284, 512)
        Me.Controls.Add(Me.pnlTherapyL0)
        Me.Controls.Add(Me.pnlSpacerLeft)
        Me.MinimumSize = New System.Drawing.Size(1260, 550)
        Me.Name = "FrmTherapyCalendar"
        Me.Text = "FrmTherapyCalendar"
        Me.pnlTherapyL0.ResumeLayout(False)
        Me.pnlTherapyL1.ResumeLayout(False)
        Me.pnlTherapyL2.ResumeLayout(False)
        Me.pnlTherapyL3.ResumeLayout(False)
        Me.pnlTherapyL4.ResumeLayout(False)
        Me.pnlTherapyL5.ResumeLayout(False)
        Me.pnlTherapyL6.ResumeLayout(False)
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.PnlTimesValues.ResumeLayout(False)
        Me.PnlTimesValues.PerformLayout()
        Me.FlowLayoutPnlTimeValues.ResumeLayout(False)
        Me.FlowLayoutPnlTimeValues.PerformLayout()
        Me.PnlTimes.ResumeLayout(False)
        Me.PnlTimes.PerformLayout()
        Me.PnlAllDaysShowing.ResumeLayout(False)
        Me.PnlAllDaysShowing.PerformLayout()
        Me.PnlAllDaysShowingLabel.ResumeLayout(False)
        Me.PnlAllDaysShowingLabel.PerformLayout()
        Me.PnlRadioBtns2.ResumeLayout(False)
        Me.PnlRadioBtns2.PerformLayout()
        Me.PnlRadioBtns1.ResumeLayout(False)
        Me.PnlRadioBtns1.PerformLayout()
        Me.PnlRadioBtns0.ResumeLayout(False)
        Me.PnlRadioBtns0.PerformLayout()
        Me.pnlSpacerUpper.ResumeLayout(False)
        CType(Me.picSelectDeactive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
