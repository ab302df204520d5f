<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEndcheck
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblInternFirmwareNumber As System.Windows.Forms.Label
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents PnlHeadline As System.Windows.Forms.Panel
    Friend WithEvents LblHeadline As System.Windows.Forms.Label
    Friend WithEvents PnlBase As System.Windows.Forms.Panel
    Friend WithEvents PnlItems As System.Windows.Forms.Panel
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents BtnSend As System.Windows.Forms.Button
    Friend WithEvents PnlFactory As System.Windows.Forms.Panel
    Friend WithEvents ChkFactory As System.Windows.Forms.CheckBox
    Friend WithEvents PnlMemory As System.Windows.Forms.Panel
    Friend WithEvents ChkMemory As System.Windows.Forms.CheckBox
    Friend WithEvents PnlCounter As System.Windows.Forms.Panel
    Friend WithEvents ChkCounter As System.Windows.Forms.CheckBox
    Friend WithEvents PnlLanguage As System.Windows.Forms.Panel
    Friend WithEvents ChkLanguage As System.Windows.Forms.CheckBox
    Friend WithEvents CboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents PnlSerial As System.Windows.Forms.Panel
    Friend WithEvents ChkSerial As System.Windows.Forms.CheckBox
    Friend WithEvents TxtSerial1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtSerial2 As System.Windows.Forms.TextBox
    Friend WithEvents LblSeparate As System.Windows.Forms.Label
    Friend WithEvents PnlIntro As System.Windows.Forms.Panel
    Friend WithEvents TxtIntro1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtIntro2 As System.Windows.Forms.TextBox
    Friend WithEvents CboIntroText As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PnlSalesversion As System.Windows.Forms.Panel
    Friend WithEvents ChkSalesVersion As System.Windows.Forms.CheckBox
    Friend WithEvents Lbltest As System.Windows.Forms.Label
    Friend WithEvents NumSalesVersion As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChkIntro As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PnlHeadline = New System.Windows.Forms.Panel
        Me.LblHeadline = New System.Windows.Forms.Label
        Me.PnlBase = New System.Windows.Forms.Panel
        Me.Lbltest = New System.Windows.Forms.Label
        Me.PnlItems = New System.Windows.Forms.Panel
        Me.PnlSalesversion = New System.Windows.Forms.Panel
        Me.LblInternFirmwareNumber = New System.Windows.Forms.Label
        Me.NumSalesVersion = New System.Windows.Forms.NumericUpDown
        Me.ChkSalesVersion = New System.Windows.Forms.CheckBox
        Me.PnlIntro = New System.Windows.Forms.Panel
        Me.TxtIntro1 = New System.Windows.Forms.TextBox
        Me.TxtIntro2 = New System.Windows.Forms.TextBox
        Me.CboIntroText = New System.Windows.Forms.ComboBox
        Me.ChkIntro = New System.Windows.Forms.CheckBox
        Me.PnlSerial = New System.Windows.Forms.Panel
        Me.LblSeparate = New System.Windows.Forms.Label
        Me.TxtSerial2 = New System.Windows.Forms.TextBox
        Me.TxtSerial1 = New System.Windows.Forms.TextBox
        Me.ChkSerial = New System.Windows.Forms.CheckBox
        Me.PnlLanguage = New System.Windows.Forms.Panel
        Me.CboLanguage = New System.Windows.Forms.ComboBox
        Me.ChkLanguage = New System.Windows.Forms.CheckBox
        Me.PnlCounter = New System.Windows.Forms.Panel
        Me.ChkCounter = New System.Windows.Forms.CheckBox
        Me.PnlMemory = New System.Windows.Forms.Panel
        Me.ChkMemory = New System.Windows.Forms.CheckBox
        Me.PnlFactory = New System.Windows.Forms.Panel
        Me.ChkFactory = New System.Windows.Forms.CheckBox
        Me.BtnSend = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PnlHeadline.SuspendLayout()
        Me.PnlBase.SuspendLayout()
        Me.PnlItems.SuspendLayout()
        Me.PnlSalesversion.SuspendLayout()
        CType(Me.NumSalesVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlIntro.SuspendLayout()
        Me.PnlSerial.SuspendLayout()
        Me.PnlLanguage.SuspendLayout()
        Me.PnlCounter.SuspendLayout()
        Me.PnlMemory.SuspendLayout()
        Me.PnlFactory.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlHeadline
        '
        Me.PnlHeadline.Controls.Add(Me.LblHeadline)
        Me.PnlHeadline.Location = New System.Drawing.Point(16, 8)
        Me.PnlHeadline.Name = "PnlHeadline"
        Me.PnlHeadline.Size = New System.Drawing.Size(160, 32)
        Me.PnlHeadline.TabIndex = 10
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.Location = New System.Drawing.Point(8, 8)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(88, 20)
        Me.LblHeadline.TabIndex = 0
        Me.LblHeadline.Text = "Endcheck"
        '
        'PnlBase
        '
        Me.PnlBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlBase.Controls.Add(Me.Lbltest)
        Me.PnlBase.Controls.Add(Me.PnlItems)
        Me.PnlBase.Controls.Add(Me.PnlHeadline)
        Me.PnlBase.Location = New System.Drawing.Point(24, 16)
        Me.PnlBase.Name = "PnlBase"
        Me.PnlBase.Size = New System.Drawing.Size(544, 520)
        Me.PnlBase.TabIndex = 11
        Me.PnlBase.Visible = False
        '
        'Lbltest
        '
        Me.Lbltest.AutoSize = True
        Me.Lbltest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbltest.Location = New System.Drawing.Point(332, 20)
        Me.Lbltest.Name = "Lbltest"
        Me.Lbltest.Size = New System.Drawing.Size(44, 16)
        Me.Lbltest.TabIndex = 12
        Me.Lbltest.Text = "stupid"
        Me.Lbltest.Visible = False
        '
        'PnlItems
        '
        Me.PnlItems.Controls.Add(Me.PnlSalesversion)
        Me.PnlItems.Controls.Add(Me.PnlIntro)
        Me.PnlItems.Controls.Add(Me.PnlSerial)
        Me.PnlItems.Controls.Add(Me.PnlLanguage)
        Me.PnlItems.Controls.Add(Me.PnlCounter)
        Me.PnlItems.Controls.Add(Me.PnlMemory)
        Me.PnlItems.Controls.Add(Me.PnlFactory)
        Me.PnlItems.Location = New System.Drawing.Point(16, 48)
        Me.PnlItems.Name = "PnlItems"
        Me.PnlItems.Size = New System.Drawing.Size(504, 416)
        Me.PnlItems.TabIndex = 11
        '
        'PnlSalesversion
        '
        Me.PnlSalesversion.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PnlSalesversion.Controls.Add(Me.LblInternFirmwareNumber)
        Me.PnlSalesversion.Controls.Add(Me.NumSalesVersion)
        Me.PnlSalesversion.Controls.Add(Me.ChkSalesVersion)
        Me.PnlSalesversion.Location = New System.Drawing.Point(33, 262)
        Me.PnlSalesversion.Name = "PnlSalesversion"
        Me.PnlSalesversion.Size = New System.Drawing.Size(416, 32)
        Me.PnlSalesversion.TabIndex = 6
        Me.PnlSalesversion.Visible = False
        '
        'LblInternFirmwareNumber
        '
        Me.LblInternFirmwareNumber.AutoSize = True
        Me.LblInternFirmwareNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblInternFirmwareNumber.Location = New System.Drawing.Point(290, 8)
        Me.LblInternFirmwareNumber.Name = "LblInternFirmwareNumber"
        Me.LblInternFirmwareNumber.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.LblInternFirmwareNumber.Size = New System.Drawing.Size(58, 16)
        Me.LblInternFirmwareNumber.TabIndex = 3
        Me.LblInternFirmwareNumber.Text = "/ intern: "
        '
        'NumSalesVersion
        '
        Me.NumSalesVersion.DecimalPlaces = 3
        Me.NumSalesVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumSalesVersion.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.NumSalesVersion.Location = New System.Drawing.Point(207, 6)
        Me.NumSalesVersion.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.NumSalesVersion.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumSalesVersion.Name = "NumSalesVersion"
        Me.NumSalesVersion.Size = New System.Drawing.Size(77, 22)
        Me.NumSalesVersion.TabIndex = 2
        Me.NumSalesVersion.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ChkSalesVersion
        '
        Me.ChkSalesVersion.Checked = True
        Me.ChkSalesVersion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSalesVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSalesVersion.Location = New System.Drawing.Point(8, 8)
        Me.ChkSalesVersion.Name = "ChkSalesVersion"
        Me.ChkSalesVersion.Size = New System.Drawing.Size(194, 18)
        Me.ChkSalesVersion.TabIndex = 0
        Me.ChkSalesVersion.Text = "Vertriebsversion"
        '
        'PnlIntro
        '
        Me.PnlIntro.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PnlIntro.Controls.Add(Me.TxtIntro1)
        Me.PnlIntro.Controls.Add(Me.TxtIntro2)
        Me.PnlIntro.Controls.Add(Me.CboIntroText)
        Me.PnlIntro.Controls.Add(Me.ChkIntro)
        Me.PnlIntro.Location = New System.Drawing.Point(32, 309)
        Me.PnlIntro.Name = "PnlIntro"
        Me.PnlIntro.Size = New System.Drawing.Size(416, 67)
        Me.PnlIntro.TabIndex = 5
        '
        'TxtIntro1
        '
        Me.TxtIntro1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtIntro1.Location = New System.Drawing.Point(175, 8)
        Me.TxtIntro1.MaxLength = 16
        Me.TxtIntro1.Name = "TxtIntro1"
        Me.TxtIntro1.Size = New System.Drawing.Size(96, 22)
        Me.TxtIntro1.TabIndex = 21
        '
        'TxtIntro2
        '
        Me.TxtIntro2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtIntro2.Location = New System.Drawing.Point(175, 34)
        Me.TxtIntro2.MaxLength = 16
        Me.TxtIntro2.Name = "TxtIntro2"
        Me.TxtIntro2.Size = New System.Drawing.Size(96, 22)
        Me.TxtIntro2.TabIndex = 22
        '
        'CboIntroText
        '
        Me.CboIntroText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboIntroText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboIntroText.Location = New System.Drawing.Point(277, 6)
        Me.CboIntroText.Name = "CboIntroText"
        Me.CboIntroText.Size = New System.Drawing.Size(136, 24)
        Me.CboIntroText.TabIndex = 23
        '
        'ChkIntro
        '
        Me.ChkIntro.Checked = True
        Me.ChkIntro.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkIntro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkIntro.Location = New System.Drawing.Point(8, 8)
        Me.ChkIntro.Name = "ChkIntro"
        Me.ChkIntro.Size = New System.Drawing.Size(136, 20)
        Me.ChkIntro.TabIndex = 0
        Me.ChkIntro.Text = "Introtext"
        '
        'PnlSerial
        '
        Me.PnlSerial.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PnlSerial.Controls.Add(Me.LblSeparate)
        Me.PnlSerial.Controls.Add(Me.TxtSerial2)
        Me.PnlSerial.Controls.Add(Me.TxtSerial1)
        Me.PnlSerial.Controls.Add(Me.ChkSerial)
        Me.PnlSerial.Location = New System.Drawing.Point(32, 216)
        Me.PnlSerial.Name = "PnlSerial"
        Me.PnlSerial.Size = New System.Drawing.Size(416, 32)
        Me.PnlSerial.TabIndex = 4
        '
        'LblSeparate
        '
        Me.LblSeparate.AutoSize = True
        Me.LblSeparate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSeparate.Location = New System.Drawing.Point(294, 8)
        Me.LblSeparate.Name = "LblSeparate"
        Me.LblSeparate.Size = New System.Drawing.Size(12, 16)
        Me.LblSeparate.TabIndex = 3
        Me.LblSeparate.Text = "/"
        '
        'TxtSerial2
        '
        Me.TxtSerial2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSerial2.Location = New System.Drawing.Point(312, 6)
        Me.TxtSerial2.Name = "TxtSerial2"
        Me.TxtSerial2.Size = New System.Drawing.Size(80, 22)
        Me.TxtSerial2.TabIndex = 2
        '
        'TxtSerial1
        '
        Me.TxtSerial1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSerial1.Location = New System.Drawing.Point(208, 6)
        Me.TxtSerial1.Name = "TxtSerial1"
        Me.TxtSerial1.Size = New System.Drawing.Size(80, 22)
        Me.TxtSerial1.TabIndex = 1
        '
        'ChkSerial
        '
        Me.ChkSerial.Checked = True
        Me.ChkSerial.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSerial.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSerial.Location = New System.Drawing.Point(8, 8)
        Me.ChkSerial.Name = "ChkSerial"
        Me.ChkSerial.Size = New System.Drawing.Size(194, 18)
        Me.ChkSerial.TabIndex = 0
        Me.ChkSerial.Text = "Seriennummer (Gerät/Controler)"
        '
        'PnlLanguage
        '
        Me.PnlLanguage.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PnlLanguage.Controls.Add(Me.CboLanguage)
        Me.PnlLanguage.Controls.Add(Me.ChkLanguage)
        Me.PnlLanguage.Location = New System.Drawing.Point(32, 168)
        Me.PnlLanguage.Name = "PnlLanguage"
        Me.PnlLanguage.Size = New System.Drawing.Size(416, 32)
        Me.PnlLanguage.TabIndex = 3
        '
        'CboLanguage
        '
        Me.CboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboLanguage.Location = New System.Drawing.Point(304, 8)
        Me.CboLanguage.Name = "CboLanguage"
        Me.CboLanguage.Size = New System.Drawing.Size(96, 24)
        Me.CboLanguage.TabIndex = 1
        '
        'ChkLanguage
        '
        Me.ChkLanguage.Checked = True
        Me.ChkLanguage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkLanguage.Location = New System.Drawing.Point(9, 3)
        Me.ChkLanguage.Name = "ChkLanguage"
        Me.ChkLanguage.Size = New System.Drawing.Size(160, 26)
        Me.ChkLanguage.TabIndex = 0
        Me.ChkLanguage.Text = "Sprache"
        '
        'PnlCounter
        '
        Me.PnlCounter.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PnlCounter.Controls.Add(Me.ChkCounter)
        Me.PnlCounter.Location = New System.Drawing.Point(32, 120)
        Me.PnlCounter.Name = "PnlCounter"
        Me.PnlCounter.Size = New System.Drawing.Size(416, 32)
        Me.PnlCounter.TabIndex = 2
        '
        'ChkCounter
        '
        Me.ChkCounter.Checked = True
        Me.ChkCounter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkCounter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCounter.Location = New System.Drawing.Point(9, 3)
        Me.ChkCounter.Name = "ChkCounter"
        Me.ChkCounter.Size = New System.Drawing.Size(208, 26)
        Me.ChkCounter.TabIndex = 0
        Me.ChkCounter.Text = "Zähler löschen"
        '
        'PnlMemory
        '
        Me.PnlMemory.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PnlMemory.Controls.Add(Me.ChkMemory)
        Me.PnlMemory.Location = New System.Drawing.Point(32, 72)
        Me.PnlMemory.Name = "PnlMemory"
        Me.PnlMemory.Size = New System.Drawing.Size(416, 32)
        Me.PnlMemory.TabIndex = 1
        '
        'ChkMemory
        '
        Me.ChkMemory.Checked = True
        Me.ChkMemory.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkMemory.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMemory.Location = New System.Drawing.Point(9, 3)
        Me.ChkMemory.Name = "ChkMemory"
        Me.ChkMemory.Size = New System.Drawing.Size(240, 26)
        Me.ChkMemory.TabIndex = 0
        Me.ChkMemory.Text = "Löschen des Gerätespeichers"
        '
        'PnlFactory
        '
        Me.PnlFactory.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PnlFactory.Controls.Add(Me.ChkFactory)
        Me.PnlFactory.Location = New System.Drawing.Point(32, 24)
        Me.PnlFactory.Name = "PnlFactory"
        Me.PnlFactory.Size = New System.Drawing.Size(416, 32)
        Me.PnlFactory.TabIndex = 0
        '
        'ChkFactory
        '
        Me.ChkFactory.Checked = True
        Me.ChkFactory.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkFactory.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkFactory.Location = New System.Drawing.Point(3, 3)
        Me.ChkFactory.Name = "ChkFactory"
        Me.ChkFactory.Size = New System.Drawing.Size(184, 26)
        Me.ChkFactory.TabIndex = 0
        Me.ChkFactory.Text = "Werkseinstellungen senden"
        '
        'BtnSend
        '
        Me.BtnSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSend.Location = New System.Drawing.Point(324, 9)
        Me.BtnSend.Name = "BtnSend"
        Me.BtnSend.Size = New System.Drawing.Size(64, 24)
        Me.BtnSend.TabIndex = 13
        Me.BtnSend.Text = "Send"
        '
        'BtnClose
        '
        Me.BtnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnClose.Location = New System.Drawing.Point(136, 9)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(56, 24)
        Me.BtnClose.TabIndex = 12
        Me.BtnClose.Text = "Close"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnSend)
        Me.Panel1.Controls.Add(Me.BtnClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 571)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(616, 69)
        Me.Panel1.TabIndex = 15
        '
        'FrmEndcheck
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(616, 640)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PnlBase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmEndcheck"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.PnlHeadline.ResumeLayout(False)
        Me.PnlHeadline.PerformLayout()
        Me.PnlBase.ResumeLayout(False)
        Me.PnlBase.PerformLayout()
        Me.PnlItems.ResumeLayout(False)
        Me.PnlSalesversion.ResumeLayout(False)
        Me.PnlSalesversion.PerformLayout()
        CType(Me.NumSalesVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlIntro.ResumeLayout(False)
        Me.PnlIntro.PerformLayout()
        Me.PnlSerial.ResumeLayout(False)
        Me.PnlSerial.PerformLayout()
        Me.PnlLanguage.ResumeLayout(False)
        Me.PnlCounter.ResumeLayout(False)
        Me.PnlMemory.ResumeLayout(False)
        Me.PnlFactory.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
