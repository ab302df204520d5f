Partial Class FrmParameterPopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PnlParameters = New System.Windows.Forms.Panel()
        Me.PnlEFlex = New System.Windows.Forms.Panel()
        Me.LblEFlex = New System.Windows.Forms.Label()
        Me.CboEFLEX = New System.Windows.Forms.ComboBox()
        Me.PnlIFlex = New System.Windows.Forms.Panel()
        Me.LblIFlex = New System.Windows.Forms.Label()
        Me.CboIFLEX = New System.Windows.Forms.ComboBox()
        Me.PnlMaxInspiTime = New System.Windows.Forms.Panel()
        Me.LblMaxInspiTime = New System.Windows.Forms.Label()
        Me.CboMaxInspiTime = New System.Windows.Forms.ComboBox()
        Me.PnlMinInspiTime = New System.Windows.Forms.Panel()
        Me.LblMinInspiTime = New System.Windows.Forms.Label()
        Me.CboMinInspiTime = New System.Windows.Forms.ComboBox()
        Me.PnlAddPressure = New System.Windows.Forms.Panel()
        Me.LblAddPressure = New System.Windows.Forms.Label()
        Me.CboAddPressure = New System.Windows.Forms.ComboBox()
        Me.PnlTargetVolume = New System.Windows.Forms.Panel()
        Me.LblTargetVolume = New System.Windows.Forms.Label()
        Me.CboTargetVolume = New System.Windows.Forms.ComboBox()
        Me.PnlSafetyFrequency = New System.Windows.Forms.Panel()
        Me.LblSafetyFrequency = New System.Windows.Forms.Label()
        Me.CboSafetyFrequency = New System.Windows.Forms.ComboBox()
        Me.PnlPress4 = New System.Windows.Forms.Panel()
        Me.LblPress4 = New System.Windows.Forms.Label()
        Me.CboPress4 = New System.Windows.Forms.ComboBox()
        Me.PnlPress3 = New System.Windows.Forms.Panel()
        Me.CboPress3 = New System.Windows.Forms.ComboBox()
        Me.LblPress3 = New System.Windows.Forms.Label()
        Me.PnlPress7 = New System.Windows.Forms.Panel()
        Me.BtnPress5 = New System.Windows.Forms.CheckBox()
        Me.LblPress7 = New System.Windows.Forms.Label()
        Me.PnlPress5 = New System.Windows.Forms.Panel()
        Me.LblPress5 = New System.Windows.Forms.Label()
        Me.CboPress5 = New System.Windows.Forms.ComboBox()
        Me.PnlMode = New System.Windows.Forms.Panel()
        Me.LblMode = New System.Windows.Forms.Label()
        Me.CboMode = New System.Windows.Forms.ComboBox()
        Me.PnlRsp3 = New System.Windows.Forms.Panel()
        Me.CboRsp3 = New System.Windows.Forms.ComboBox()
        Me.LblRsp3 = New System.Windows.Forms.Label()
        Me.PnlRsp2 = New System.Windows.Forms.Panel()
        Me.CboRsp2 = New System.Windows.Forms.ComboBox()
        Me.LblRsp2 = New System.Windows.Forms.Label()
        Me.PnlRsp1 = New System.Windows.Forms.Panel()
        Me.CboRsp1 = New System.Windows.Forms.ComboBox()
        Me.LblRsp1 = New System.Windows.Forms.Label()
        Me.PnlPress6 = New System.Windows.Forms.Panel()
        Me.LblPress6 = New System.Windows.Forms.Label()
        Me.CboPress6 = New System.Windows.Forms.ComboBox()
        Me.PnlPress2 = New System.Windows.Forms.Panel()
        Me.CboPress2 = New System.Windows.Forms.ComboBox()
        Me.LblPress2 = New System.Windows.Forms.Label()
        Me.PnlPress1 = New System.Windows.Forms.Panel()
        Me.CboPress1 = New System.Windows.Forms.ComboBox()
        Me.LblPress1 = New System.Windows.Forms.Label()
        Me.PnlButtons = New System.Windows.Forms.Panel()
        Me.BtnBlower = New System.Windows.Forms.Button()
        Me.BtnSend = New System.Windows.Forms.Button()
        Me.BtnReset = New System.Windows.Forms.Button()
        Me.PnlParameters.SuspendLayout()
        Me.PnlEFlex.SuspendLayout()
        Me.PnlIFlex.SuspendLayout()
        Me.PnlMaxInspiTime.SuspendLayout()
        Me.PnlMinInspiTime.SuspendLayout()
        Me.PnlAddPressure.SuspendLayout()
        Me.PnlTargetVolume.SuspendLayout()
        Me.PnlSafetyFrequency.SuspendLayout()
        Me.PnlPress4.SuspendLayout()
        Me.PnlPress3.SuspendLayout()
        Me.PnlPress7.SuspendLayout()
        Me.PnlPress5.SuspendLayout()
        Me.PnlMode.SuspendLayout()
        Me.PnlRsp3.SuspendLayout()
        Me.PnlRsp2.SuspendLayout()
        Me.PnlRsp1.SuspendLayout()
        Me.PnlPress6.SuspendLayout()
        Me.PnlPress2.SuspendLayout()
        Me.PnlPress1.SuspendLayout()
        Me.PnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlParameters
        '
        Me.PnlParameters.AutoScroll = True
        Me.PnlParameters.AutoScrollMargin = New System.Drawing.Size(2, 0)
        Me.PnlParameters.AutoScrollMinSize = New System.Drawing.Size(150, 100)
        Me.PnlParameters.Controls.Add(Me.PnlEFlex)
        Me.PnlParameters.Controls.Add(Me.PnlIFlex)
        Me.PnlParameters.Controls.Add(Me.PnlMaxInspiTime)
        Me.PnlParameters.Controls.Add(Me.PnlMinInspiTime)
        Me.PnlParameters.Controls.Add(Me.PnlAddPressure)
        Me.PnlParameters.Controls.Add(Me.PnlTargetVolume)
        Me.PnlParameters.Controls.Add(Me.PnlSafetyFrequency)
        Me.PnlParameters.Controls.Add(Me.PnlPress4)
        Me.PnlParameters.Controls.Add(Me.PnlPress3)
        Me.PnlParameters.Controls.Add(Me.PnlPress7)
        Me.PnlParameters.Controls.Add(Me.PnlPress5)
        Me.PnlParameters.Controls.Add(Me.PnlMode)
        Me.PnlParameters.Controls.Add(Me.PnlRsp3)
        Me.PnlParameters.Controls.Add(Me.PnlRsp2)
        Me.PnlParameters.Controls.Add(Me.PnlRsp1)
        Me.PnlParameters.Controls.Add(Me.PnlPress6)
        Me.PnlParameters.Controls.Add(Me.PnlPress2)
        Me.PnlParameters.Controls.Add(Me.PnlPress1)
        Me.PnlParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlParameters.Location = New System.Drawing.Point(0, 0)
        Me.PnlParameters.Name = "PnlParameters"
        Me.PnlParameters.Size = New System.Drawing.Size(366, 693)
        Me.PnlParameters.TabIndex = 0
        '
        'PnlEFlex
        '
        Me.PnlEFlex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlEFlex.Controls.Add(Me.LblEFlex)
        Me.PnlEFlex.Controls.Add(Me.CboEFLEX)
        Me.PnlEFlex.Location = New System.Drawing.Point(8, 637)
        Me.PnlEFlex.Name = "PnlEFlex"
        Me.PnlEFlex.Size = New System.Drawing.Size(346, 31)
        Me.PnlEFlex.TabIndex = 22
        '
        'LblEFlex
        '
        Me.LblEFlex.Location = New System.Drawing.Point(4, 6)
        Me.LblEFlex.Name = "LblEFlex"
        Me.LblEFlex.Size = New System.Drawing.Size(89, 21)
        Me.LblEFlex.TabIndex = 0
        Me.LblEFlex.Text = "E-FLEX"
        Me.LblEFlex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboEFLEX
        '
        Me.CboEFLEX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboEFLEX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboEFLEX.Location = New System.Drawing.Point(176, 5)
        Me.CboEFLEX.Name = "CboEFLEX"
        Me.CboEFLEX.Size = New System.Drawing.Size(152, 21)
        Me.CboEFLEX.TabIndex = 11
        '
        'PnlIFlex
        '
        Me.PnlIFlex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlIFlex.Controls.Add(Me.LblIFlex)
        Me.PnlIFlex.Controls.Add(Me.CboIFLEX)
        Me.PnlIFlex.Location = New System.Drawing.Point(8, 600)
        Me.PnlIFlex.Name = "PnlIFlex"
        Me.PnlIFlex.Size = New System.Drawing.Size(346, 31)
        Me.PnlIFlex.TabIndex = 22
        '
        'LblIFlex
        '
        Me.LblIFlex.Location = New System.Drawing.Point(4, 6)
        Me.LblIFlex.Name = "LblIFlex"
        Me.LblIFlex.Size = New System.Drawing.Size(55, 21)
        Me.LblIFlex.TabIndex = 0
        Me.LblIFlex.Text = "I-FLEX"
        Me.LblIFlex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboIFLEX
        '
        Me.CboIFLEX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboIFLEX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboIFLEX.Location = New System.Drawing.Point(176, 5)
        Me.CboIFLEX.Name = "CboIFLEX"
        Me.CboIFLEX.Size = New System.Drawing.Size(152, 21)
        Me.CboIFLEX.TabIndex = 11
        '
        'PnlMaxInspiTime
        '
        Me.PnlMaxInspiTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlMaxInspiTime.Controls.Add(Me.LblMaxInspiTime)
        Me.PnlMaxInspiTime.Controls.Add(Me.CboMaxInspiTime)
        Me.PnlMaxInspiTime.Location = New System.Drawing.Point(8, 563)
        Me.PnlMaxInspiTime.Name = "PnlMaxInspiTime"
        Me.PnlMaxInspiTime.Size = New System.Drawing.Size(346, 31)
        Me.PnlMaxInspiTime.TabIndex = 21
        '
        'LblMaxInspiTime
        '
        Me.LblMaxInspiTime.Location = New System.Drawing.Point(4, 6)
        Me.LblMaxInspiTime.Name = "LblMaxInspiTime"
        Me.LblMaxInspiTime.Size = New System.Drawing.Size(160, 21)
        Me.LblMaxInspiTime.TabIndex = 0
        Me.LblMaxInspiTime.Text = "Maximum Inspiration Time"
        Me.LblMaxInspiTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboMaxInspiTime
        '
        Me.CboMaxInspiTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboMaxInspiTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMaxInspiTime.Location = New System.Drawing.Point(176, 5)
        Me.CboMaxInspiTime.Name = "CboMaxInspiTime"
        Me.CboMaxInspiTime.Size = New System.Drawing.Size(152, 21)
        Me.CboMaxInspiTime.TabIndex = 11
        '
        'PnlMinInspiTime
        '
        Me.PnlMinInspiTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlMinInspiTime.Controls.Add(Me.LblMinInspiTime)
        Me.PnlMinInspiTime.Controls.Add(Me.CboMinInspiTime)
        Me.PnlMinInspiTime.Location = New System.Drawing.Point(8, 526)
        Me.PnlMinInspiTime.Name = "PnlMinInspiTime"
        Me.PnlMinInspiTime.Size = New System.Drawing.Size(346, 31)
        Me.PnlMinInspiTime.TabIndex = 20
        '
        'LblMinInspiTime
        '
        Me.LblMinInspiTime.Location = New System.Drawing.Point(4, 6)
        Me.LblMinInspiTime.Name = "LblMinInspiTime"
        Me.LblMinInspiTime.Size = New System.Drawing.Size(160, 21)
        Me.LblMinInspiTime.TabIndex = 0
        Me.LblMinInspiTime.Text = "Minimum Inspiration Time"
        Me.LblMinInspiTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboMinInspiTime
        '
        Me.CboMinInspiTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboMinInspiTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMinInspiTime.Location = New System.Drawing.Point(176, 5)
        Me.CboMinInspiTime.Name = "CboMinInspiTime"
        Me.CboMinInspiTime.Size = New System.Drawing.Size(152, 21)
        Me.CboMinInspiTime.TabIndex = 11
        '
        'PnlAddPressure
        '
        Me.PnlAddPressure.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlAddPressure.Controls.Add(Me.LblAddPressure)
        Me.PnlAddPressure.Controls.Add(Me.CboAddPressure)
        Me.PnlAddPressure.Location = New System.Drawing.Point(8, 489)
        Me.PnlAddPressure.Name = "PnlAddPressure"
        Me.PnlAddPressure.Size = New System.Drawing.Size(346, 31)
        Me.PnlAddPressure.TabIndex = 19
        '
        'LblAddPressure
        '
        Me.LblAddPressure.Location = New System.Drawing.Point(4, 6)
        Me.LblAddPressure.Name = "LblAddPressure"
        Me.LblAddPressure.Size = New System.Drawing.Size(160, 21)
        Me.LblAddPressure.TabIndex = 0
        Me.LblAddPressure.Text = "AdditionalPressure"
        Me.LblAddPressure.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboAddPressure
        '
        Me.CboAddPressure.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboAddPressure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAddPressure.Location = New System.Drawing.Point(176, 5)
        Me.CboAddPressure.Name = "CboAddPressure"
        Me.CboAddPressure.Size = New System.Drawing.Size(152, 21)
        Me.CboAddPressure.TabIndex = 11
        '
        'PnlTargetVolume
        '
        Me.PnlTargetVolume.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlTargetVolume.Controls.Add(Me.LblTargetVolume)
        Me.PnlTargetVolume.Controls.Add(Me.CboTargetVolume)
        Me.PnlTargetVolume.Location = New System.Drawing.Point(8, 452)
        Me.PnlTargetVolume.Name = "PnlTargetVolume"
        Me.PnlTargetVolume.Size = New System.Drawing.Size(346, 31)
        Me.PnlTargetVolume.TabIndex = 18
        '
        'LblTargetVolume
        '
        Me.LblTargetVolume.Location = New System.Drawing.Point(4, 6)
        Me.LblTargetVolume.Name = "LblTargetVolume"
        Me.LblTargetVolume.Size = New System.Drawing.Size(160, 21)
        Me.LblTargetVolume.TabIndex = 0
        Me.LblTargetVolume.Text = "TargetVolume"
        Me.LblTargetVolume.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboTargetVolume
        '
        Me.CboTargetVolume.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboTargetVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboTargetVolume.Location = New System.Drawing.Point(176, 5)
        Me.CboTargetVolume.Name = "CboTargetVolume"
        Me.CboTargetVolume.Size = New System.Drawing.Size(152, 21)
        Me.CboTargetVolume.TabIndex = 11
        '
        'PnlSafetyFrequency
        '
        Me.PnlSafetyFrequency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlSafetyFrequency.Controls.Add(Me.LblSafetyFrequency)
        Me.PnlSafetyFrequency.Controls.Add(Me.CboSafetyFrequency)
        Me.PnlSafetyFrequency.Location = New System.Drawing.Point(8, 415)
        Me.PnlSafetyFrequency.Name = "PnlSafetyFrequency"
        Me.PnlSafetyFrequency.Size = New System.Drawing.Size(346, 31)
        Me.PnlSafetyFrequency.TabIndex = 17
        '
        'LblSafetyFrequency
        '
        Me.LblSafetyFrequency.Location = New System.Drawing.Point(4, 6)
        Me.LblSafetyFrequency.Name = "LblSafetyFrequency"
        Me.LblSafetyFrequency.Size = New System.Drawing.Size(160, 21)
        Me.LblSafetyFrequency.TabIndex = 0
        Me.LblSafetyFrequency.Text = "SafetyFrequency"
        Me.LblSafetyFrequency.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboSafetyFrequency
        '
        Me.CboSafetyFrequency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboSafetyFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSafetyFrequency.Location = New System.Drawing.Point(176, 5)
        Me.CboSafetyFrequency.Name = "CboSafetyFrequency"
        Me.CboSafetyFrequency.Size = New System.Drawing.Size(152, 21)
        Me.CboSafetyFrequency.TabIndex = 11
        '
        'PnlPress4
        '
        Me.PnlPress4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlPress4.Controls.Add(Me.LblPress4)
        Me.PnlPress4.Controls.Add(Me.CboPress4)
        Me.PnlPress4.Location = New System.Drawing.Point(8, 378)
        Me.PnlPress4.Name = "PnlPress4"
        Me.PnlPress4.Size = New System.Drawing.Size(346, 31)
        Me.PnlPress4.TabIndex = 16
        '
        'LblPress4
        '
        Me.LblPress4.Location = New System.Drawing.Point(4, 6)
        Me.LblPress4.Name = "LblPress4"
        Me.LblPress4.Size = New System.Drawing.Size(160, 21)
        Me.LblPress4.TabIndex = 0
        Me.LblPress4.Text = "E-Slope"
        Me.LblPress4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboPress4
        '
        Me.CboPress4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboPress4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress4.Location = New System.Drawing.Point(176, 5)
        Me.CboPress4.Name = "CboPress4"
        Me.CboPress4.Size = New System.Drawing.Size(152, 21)
        Me.CboPress4.TabIndex = 11
        '
        'PnlPress3
        '
        Me.PnlPress3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlPress3.Controls.Add(Me.CboPress3)
        Me.PnlPress3.Controls.Add(Me.LblPress3)
        Me.PnlPress3.Location = New System.Drawing.Point(8, 341)
        Me.PnlPress3.Name = "PnlPress3"
        Me.PnlPress3.Size = New System.Drawing.Size(346, 31)
        Me.PnlPress3.TabIndex = 15
        '
        'CboPress3
        '
        Me.CboPress3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboPress3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress3.Location = New System.Drawing.Point(176, 5)
        Me.CboPress3.Name = "CboPress3"
        Me.CboPress3.Size = New System.Drawing.Size(152, 21)
        Me.CboPress3.TabIndex = 10
        '
        'LblPress3
        '
        Me.LblPress3.Location = New System.Drawing.Point(4, 6)
        Me.LblPress3.Name = "LblPress3"
        Me.LblPress3.Size = New System.Drawing.Size(160, 21)
        Me.LblPress3.TabIndex = 0
        Me.LblPress3.Text = "I-Slope"
        Me.LblPress3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlPress7
        '
        Me.PnlPress7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlPress7.Controls.Add(Me.BtnPress5)
        Me.PnlPress7.Controls.Add(Me.LblPress7)
        Me.PnlPress7.Location = New System.Drawing.Point(8, 156)
        Me.PnlPress7.Name = "PnlPress7"
        Me.PnlPress7.Size = New System.Drawing.Size(346, 31)
        Me.PnlPress7.TabIndex = 4
        '
        'BtnPress5
        '
        Me.BtnPress5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPress5.Appearance = System.Windows.Forms.Appearance.Button
        Me.BtnPress5.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.BtnPress5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.BtnPress5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnPress5.Location = New System.Drawing.Point(176, 5)
        Me.BtnPress5.Name = "BtnPress5"
        Me.BtnPress5.Size = New System.Drawing.Size(152, 21)
        Me.BtnPress5.TabIndex = 5
        Me.BtnPress5.Text = "CheckBox1"
        Me.BtnPress5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblPress7
        '
        Me.LblPress7.Location = New System.Drawing.Point(4, 6)
        Me.LblPress7.Name = "LblPress7"
        Me.LblPress7.Size = New System.Drawing.Size(160, 21)
        Me.LblPress7.TabIndex = 0
        Me.LblPress7.Text = "I-Trigger"
        Me.LblPress7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlPress5
        '
        Me.PnlPress5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlPress5.Controls.Add(Me.LblPress5)
        Me.PnlPress5.Controls.Add(Me.CboPress5)
        Me.PnlPress5.Location = New System.Drawing.Point(8, 119)
        Me.PnlPress5.Name = "PnlPress5"
        Me.PnlPress5.Size = New System.Drawing.Size(346, 31)
        Me.PnlPress5.TabIndex = 3
        '
        'LblPress5
        '
        Me.LblPress5.Location = New System.Drawing.Point(4, 6)
        Me.LblPress5.Name = "LblPress5"
        Me.LblPress5.Size = New System.Drawing.Size(160, 21)
        Me.LblPress5.TabIndex = 0
        Me.LblPress5.Text = "I-Trigger"
        Me.LblPress5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboPress5
        '
        Me.CboPress5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboPress5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress5.Location = New System.Drawing.Point(176, 5)
        Me.CboPress5.Name = "CboPress5"
        Me.CboPress5.Size = New System.Drawing.Size(152, 21)
        Me.CboPress5.TabIndex = 4
        '
        'PnlMode
        '
        Me.PnlMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlMode.Controls.Add(Me.LblMode)
        Me.PnlMode.Controls.Add(Me.CboMode)
        Me.PnlMode.Location = New System.Drawing.Point(8, 8)
        Me.PnlMode.Name = "PnlMode"
        Me.PnlMode.Size = New System.Drawing.Size(346, 31)
        Me.PnlMode.TabIndex = 0
        '
        'LblMode
        '
        Me.LblMode.Location = New System.Drawing.Point(4, 6)
        Me.LblMode.Name = "LblMode"
        Me.LblMode.Size = New System.Drawing.Size(160, 21)
        Me.LblMode.TabIndex = 2
        Me.LblMode.Text = "Mode"
        Me.LblMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboMode
        '
        Me.CboMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMode.Location = New System.Drawing.Point(176, 5)
        Me.CboMode.Name = "CboMode"
        Me.CboMode.Size = New System.Drawing.Size(152, 21)
        Me.CboMode.TabIndex = 1
        '
        'PnlRsp3
        '
        Me.PnlRsp3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlRsp3.Controls.Add(Me.CboRsp3)
        Me.PnlRsp3.Controls.Add(Me.LblRsp3)
        Me.PnlRsp3.Location = New System.Drawing.Point(8, 304)
        Me.PnlRsp3.Name = "PnlRsp3"
        Me.PnlRsp3.Size = New System.Drawing.Size(346, 31)
        Me.PnlRsp3.TabIndex = 10
        '
        'CboRsp3
        '
        Me.CboRsp3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboRsp3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRsp3.Location = New System.Drawing.Point(176, 5)
        Me.CboRsp3.Name = "CboRsp3"
        Me.CboRsp3.Size = New System.Drawing.Size(152, 21)
        Me.CboRsp3.TabIndex = 9
        '
        'LblRsp3
        '
        Me.LblRsp3.Location = New System.Drawing.Point(4, 6)
        Me.LblRsp3.Name = "LblRsp3"
        Me.LblRsp3.Size = New System.Drawing.Size(160, 21)
        Me.LblRsp3.TabIndex = 0
        Me.LblRsp3.Text = "Delay Time"
        Me.LblRsp3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlRsp2
        '
        Me.PnlRsp2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlRsp2.Controls.Add(Me.CboRsp2)
        Me.PnlRsp2.Controls.Add(Me.LblRsp2)
        Me.PnlRsp2.Location = New System.Drawing.Point(8, 267)
        Me.PnlRsp2.Name = "PnlRsp2"
        Me.PnlRsp2.Size = New System.Drawing.Size(346, 31)
        Me.PnlRsp2.TabIndex = 9
        '
        'CboRsp2
        '
        Me.CboRsp2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboRsp2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRsp2.Location = New System.Drawing.Point(176, 5)
        Me.CboRsp2.Name = "CboRsp2"
        Me.CboRsp2.Size = New System.Drawing.Size(152, 21)
        Me.CboRsp2.TabIndex = 8
        '
        'LblRsp2
        '
        Me.LblRsp2.Location = New System.Drawing.Point(4, 6)
        Me.LblRsp2.Name = "LblRsp2"
        Me.LblRsp2.Size = New System.Drawing.Size(160, 21)
        Me.LblRsp2.TabIndex = 0
        Me.LblRsp2.Text = "Inspiration"
        Me.LblRsp2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlRsp1
        '
        Me.PnlRsp1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlRsp1.Controls.Add(Me.CboRsp1)
        Me.PnlRsp1.Controls.Add(Me.LblRsp1)
        Me.PnlRsp1.Location = New System.Drawing.Point(8, 230)
        Me.PnlRsp1.Name = "PnlRsp1"
        Me.PnlRsp1.Size = New System.Drawing.Size(346, 31)
        Me.PnlRsp1.TabIndex = 8
        '
        'CboRsp1
        '
        Me.CboRsp1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboRsp1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRsp1.Location = New System.Drawing.Point(176, 5)
        Me.CboRsp1.Name = "CboRsp1"
        Me.CboRsp1.Size = New System.Drawing.Size(152, 21)
        Me.CboRsp1.TabIndex = 7
        '
        'LblRsp1
        '
        Me.LblRsp1.Location = New System.Drawing.Point(4, 6)
        Me.LblRsp1.Name = "LblRsp1"
        Me.LblRsp1.Size = New System.Drawing.Size(160, 21)
        Me.LblRsp1.TabIndex = 0
        Me.LblRsp1.Text = "Frequency"
        Me.LblRsp1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlPress6
        '
        Me.PnlPress6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlPress6.Controls.Add(Me.LblPress6)
        Me.PnlPress6.Controls.Add(Me.CboPress6)
        Me.PnlPress6.Location = New System.Drawing.Point(8, 193)
        Me.PnlPress6.Name = "PnlPress6"
        Me.PnlPress6.Size = New System.Drawing.Size(346, 31)
        Me.PnlPress6.TabIndex = 7
        Me.PnlPress6.Visible = False
        '
        'LblPress6
        '
        Me.LblPress6.Location = New System.Drawing.Point(4, 6)
        Me.LblPress6.Name = "LblPress6"
        Me.LblPress6.Size = New System.Drawing.Size(160, 21)
        Me.LblPress6.TabIndex = 0
        Me.LblPress6.Text = "I-Trigger/E-Trigger"
        Me.LblPress6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboPress6
        '
        Me.CboPress6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboPress6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress6.Location = New System.Drawing.Point(176, 5)
        Me.CboPress6.Name = "CboPress6"
        Me.CboPress6.Size = New System.Drawing.Size(152, 21)
        Me.CboPress6.TabIndex = 6
        '
        'PnlPress2
        '
        Me.PnlPress2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlPress2.Controls.Add(Me.CboPress2)
        Me.PnlPress2.Controls.Add(Me.LblPress2)
        Me.PnlPress2.Location = New System.Drawing.Point(8, 82)
        Me.PnlPress2.Name = "PnlPress2"
        Me.PnlPress2.Size = New System.Drawing.Size(346, 31)
        Me.PnlPress2.TabIndex = 2
        '
        'CboPress2
        '
        Me.CboPress2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboPress2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress2.Location = New System.Drawing.Point(176, 5)
        Me.CboPress2.Name = "CboPress2"
        Me.CboPress2.Size = New System.Drawing.Size(152, 21)
        Me.CboPress2.TabIndex = 3
        '
        'LblPress2
        '
        Me.LblPress2.Location = New System.Drawing.Point(4, 6)
        Me.LblPress2.Name = "LblPress2"
        Me.LblPress2.Size = New System.Drawing.Size(160, 21)
        Me.LblPress2.TabIndex = 0
        Me.LblPress2.Text = "PressureExpiration"
        Me.LblPress2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlPress1
        '
        Me.PnlPress1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlPress1.Controls.Add(Me.CboPress1)
        Me.PnlPress1.Controls.Add(Me.LblPress1)
        Me.PnlPress1.Location = New System.Drawing.Point(8, 45)
        Me.PnlPress1.Name = "PnlPress1"
        Me.PnlPress1.Size = New System.Drawing.Size(346, 31)
        Me.PnlPress1.TabIndex = 1
        '
        'CboPress1
        '
        Me.CboPress1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CboPress1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPress1.Location = New System.Drawing.Point(176, 5)
        Me.CboPress1.Name = "CboPress1"
        Me.CboPress1.Size = New System.Drawing.Size(152, 21)
        Me.CboPress1.TabIndex = 2
        '
        'LblPress1
        '
        Me.LblPress1.Location = New System.Drawing.Point(4, 6)
        Me.LblPress1.Name = "LblPress1"
        Me.LblPress1.Size = New System.Drawing.Size(160, 21)
        Me.LblPress1.TabIndex = 0
        Me.LblPress1.Text = "Pressure/PressureInsp"
        Me.LblPress1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlButtons
        '
        Me.PnlButtons.Controls.Add(Me.BtnBlower)
        Me.PnlButtons.Controls.Add(Me.BtnSend)
        Me.PnlButtons.Controls.Add(Me.BtnReset)
        Me.PnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlButtons.Location = New System.Drawing.Point(0, 693)
        Me.PnlButtons.Name = "PnlButtons"
        Me.PnlButtons.Size = New System.Drawing.Size(366, 65)
        Me.PnlButtons.TabIndex = 1
        '
        'BtnBlower
        '
        Me.BtnBlower.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBlower.Location = New System.Drawing.Point(165, 36)
        Me.BtnBlower.Name = "BtnBlower"
        Me.BtnBlower.Size = New System.Drawing.Size(198, 24)
        Me.BtnBlower.TabIndex = 15
        Me.BtnBlower.Text = "BlowerOnOff"
        Me.BtnBlower.UseVisualStyleBackColor = True
        '
        'BtnSend
        '
        Me.BtnSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSend.Location = New System.Drawing.Point(165, 6)
        Me.BtnSend.Name = "BtnSend"
        Me.BtnSend.Size = New System.Drawing.Size(96, 24)
        Me.BtnSend.TabIndex = 13
        Me.BtnSend.Text = "Send"
        '
        'BtnReset
        '
        Me.BtnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnReset.Location = New System.Drawing.Point(267, 6)
        Me.BtnReset.Name = "BtnReset"
        Me.BtnReset.Size = New System.Drawing.Size(96, 24)
        Me.BtnReset.TabIndex = 12
        Me.BtnReset.Text = "Reset"
        '
        'FrmParameterPopup
        '
        Me.AllowDrop = True
        Me.ClientSize = New System.Drawing.Size(366, 758)
        Me.Controls.Add(Me.PnlParameters)
        Me.Controls.Add(Me.PnlButtons)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(10, 10)
        Me.Name = "FrmParameterPopup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Parameter-Popup"
        Me.TopMost = True
        Me.PnlParameters.ResumeLayout(False)
        Me.PnlEFlex.ResumeLayout(False)
        Me.PnlIFlex.ResumeLayout(False)
        Me.PnlMaxInspiTime.ResumeLayout(False)
        Me.PnlMinInspiTime.ResumeLayout(False)
        Me.PnlAddPressure.ResumeLayout(False)
        Me.PnlTargetVolume.ResumeLayout(False)
        Me.PnlSafetyFrequency.ResumeLayout(False)
        Me.PnlPress4.ResumeLayout(False)
        Me.PnlPress3.ResumeLayout(False)
        Me.PnlPress7.ResumeLayout(False)
        Me.PnlPress5.ResumeLayout(False)
        Me.PnlMode.ResumeLayout(False)
        Me.PnlRsp3.ResumeLayout(False)
        Me.PnlRsp2.ResumeLayout(False)
        Me.PnlRsp1.ResumeLayout(False)
        Me.PnlPress6.ResumeLayout(False)
        Me.PnlPress2.ResumeLayout(False)
        Me.PnlPress1.ResumeLayout(False)
        Me.PnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlParameters As System.Windows.Forms.Panel
    Friend WithEvents PnlPress1 As System.Windows.Forms.Panel
    Friend WithEvents CboPress1 As System.Windows.Forms.ComboBox
    Friend WithEvents LblPress1 As System.Windows.Forms.Label
    Friend WithEvents PnlPress2 As System.Windows.Forms.Panel
    Friend WithEvents CboPress2 As System.Windows.Forms.ComboBox
    Friend WithEvents LblPress2 As System.Windows.Forms.Label
    Friend WithEvents PnlPress6 As System.Windows.Forms.Panel
    Friend WithEvents LblPress6 As System.Windows.Forms.Label
    Friend WithEvents CboPress6 As System.Windows.Forms.ComboBox
    Friend WithEvents PnlRsp1 As System.Windows.Forms.Panel
    Friend WithEvents CboRsp1 As System.Windows.Forms.ComboBox
    Friend WithEvents LblRsp1 As System.Windows.Forms.Label
    Friend WithEvents PnlRsp2 As System.Windows.Forms.Panel
    Friend WithEvents CboRsp2 As System.Windows.Forms.ComboBox
    Friend WithEvents LblRsp2 As System.Windows.Forms.Label
    Friend WithEvents PnlRsp3 As System.Windows.Forms.Panel
    Friend WithEvents CboRsp3 As System.Windows.Forms.ComboBox
    Friend WithEvents LblRsp3 As System.Windows.Forms.Label
    Friend WithEvents PnlButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnReset As System.Windows.Forms.Button
    Friend WithEvents BtnSend As System.Windows.Forms.Button
    Friend WithEvents PnlMode As System.Windows.Forms.Panel
    Friend WithEvents CboMode As System.Windows.Forms.ComboBox
    Friend WithEvents PnlPress5 As System.Windows.Forms.Panel
    Friend WithEvents LblPress5 As System.Windows.Forms.Label
    Friend WithEvents CboPress5 As System.Windows.Forms.ComboBox
    Friend WithEvents PnlPress7 As System.Windows.Forms.Panel
    Friend WithEvents LblPress7 As System.Windows.Forms.Label
    Friend WithEvents BtnPress5 As System.Windows.Forms.CheckBox
    Friend WithEvents PnlPress4 As System.Windows.Forms.Panel
    Friend WithEvents LblPress4 As System.Windows.Forms.Label
    Friend WithEvents CboPress4 As System.Windows.Forms.ComboBox
    Friend WithEvents PnlPress3 As System.Windows.Forms.Panel
    Friend WithEvents CboPress3 As System.Windows.Forms.ComboBox
    Friend WithEvents LblPress3 As System.Windows.Forms.Label
    Friend WithEvents LblMode As System.Windows.Forms.Label
    Friend WithEvents BtnBlower As System.Windows.Forms.Button
    Friend WithEvents PnlMaxInspiTime As System.Windows.Forms.Panel
    Friend WithEvents LblMaxInspiTime As System.Windows.Forms.Label
    Friend WithEvents CboMaxInspiTime As System.Windows.Forms.ComboBox
    Friend WithEvents PnlMinInspiTime As System.Windows.Forms.Panel
    Friend WithEvents LblMinInspiTime As System.Windows.Forms.Label
    Friend WithEvents CboMinInspiTime As System.Windows.Forms.ComboBox
    Friend WithEvents PnlAddPressure As System.Windows.Forms.Panel
    Friend WithEvents LblAddPressure As System.Windows.Forms.Label
    Friend WithEvents CboAddPressure As System.Windows.Forms.ComboBox
    Friend WithEvents PnlTargetVolume As System.Windows.Forms.Panel
    Friend WithEvents LblTargetVolume As System.Windows.Forms.Label
    Friend WithEvents CboTargetVolume As System.Windows.Forms.ComboBox
    Friend WithEvents PnlSafetyFrequency As Windows.Forms.Panel
    Friend WithEvents LblSafetyFrequency As Windows.Forms.Label
    Friend WithEvents CboSafetyFrequency As Windows.Forms.ComboBox
    Friend WithEvents PnlEFlex As System.Windows.Forms.Panel
    Friend WithEvents LblEFlex As System.Windows.Forms.Label
    Friend WithEvents CboEFLEX As System.Windows.Forms.ComboBox
    Friend WithEvents PnlIFlex As System.Windows.Forms.Panel
    Friend WithEvents LblIFlex As System.Windows.Forms.Label
    Friend WithEvents CboIFLEX As System.Windows.Forms.ComboBox
End Class
