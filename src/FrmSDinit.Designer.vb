<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSDinit
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.PnlBackground = New System.Windows.Forms.Panel
        Me.PnlSerialNumber = New System.Windows.Forms.Panel
        Me.PicThumb = New System.Windows.Forms.PictureBox
        Me.PicArrow = New System.Windows.Forms.PictureBox
        Me.TextBoxInfo = New System.Windows.Forms.TextBox
        Me.TxtSerial = New System.Windows.Forms.TextBox
        Me.LblSerial = New System.Windows.Forms.Label
        Me.PnlSpaceFiller3 = New System.Windows.Forms.Panel
        Me.PnlDevName = New System.Windows.Forms.Panel
        Me.CboDeviceName = New System.Windows.Forms.ComboBox
        Me.LblDevName = New System.Windows.Forms.Label
        Me.PnlSpaceFiller2 = New System.Windows.Forms.Panel
        Me.PnlDevType = New System.Windows.Forms.Panel
        Me.CboDeviceGroup = New System.Windows.Forms.ComboBox
        Me.LblDevType = New System.Windows.Forms.Label
        Me.PnlSpaceFiller1 = New System.Windows.Forms.Panel
        Me.PnlSdinitHeadLine = New System.Windows.Forms.Panel
        Me.LblSDinitHeadLine = New System.Windows.Forms.Label
        Me.PicSDinitLogo = New System.Windows.Forms.PictureBox
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PnlBackground.SuspendLayout()
        Me.PnlSerialNumber.SuspendLayout()
        CType(Me.PicThumb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlDevName.SuspendLayout()
        Me.PnlDevType.SuspendLayout()
        Me.PnlSdinitHeadLine.SuspendLayout()
        CType(Me.PicSDinitLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(295, 383)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(128, 30)
        Me.BtnCancel.TabIndex = 15
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.Enabled = False
        Me.BtnOK.Location = New System.Drawing.Point(28, 383)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(128, 30)
        Me.BtnOK.TabIndex = 14
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'PnlBackground
        '
        Me.PnlBackground.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlBackground.Controls.Add(Me.PnlSerialNumber)
        Me.PnlBackground.Controls.Add(Me.PnlSpaceFiller3)
        Me.PnlBackground.Controls.Add(Me.PnlDevName)
        Me.PnlBackground.Controls.Add(Me.PnlSpaceFiller2)
        Me.PnlBackground.Controls.Add(Me.PnlDevType)
        Me.PnlBackground.Controls.Add(Me.PnlSpaceFiller1)
        Me.PnlBackground.Controls.Add(Me.PnlSdinitHeadLine)
        Me.PnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBackground.Location = New System.Drawing.Point(10, 20)
        Me.PnlBackground.Margin = New System.Windows.Forms.Padding(20)
        Me.PnlBackground.Name = "PnlBackground"
        Me.PnlBackground.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlBackground.Size = New System.Drawing.Size(430, 354)
        Me.PnlBackground.TabIndex = 13
        '
        'PnlSerialNumber
        '
        Me.PnlSerialNumber.BackColor = System.Drawing.Color.White
        Me.PnlSerialNumber.Controls.Add(Me.PicThumb)
        Me.PnlSerialNumber.Controls.Add(Me.PicArrow)
        Me.PnlSerialNumber.Controls.Add(Me.TextBoxInfo)
        Me.PnlSerialNumber.Controls.Add(Me.TxtSerial)
        Me.PnlSerialNumber.Controls.Add(Me.LblSerial)
        Me.PnlSerialNumber.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSerialNumber.Location = New System.Drawing.Point(10, 228)
        Me.PnlSerialNumber.Name = "PnlSerialNumber"
        Me.PnlSerialNumber.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlSerialNumber.Size = New System.Drawing.Size(406, 117)
        Me.PnlSerialNumber.TabIndex = 16
        '
        'PicThumb
        '
        Me.PicThumb.BackgroundImage = My.Resources.Resources.daumen_runter_16_16
        Me.PicThumb.Location = New System.Drawing.Point(248, 90)
        Me.PicThumb.Name = "PicThumb"
        Me.PicThumb.Size = New System.Drawing.Size(16, 16)
        Me.PicThumb.TabIndex = 6
        Me.PicThumb.TabStop = False
        Me.PicThumb.Visible = False
        '
        'PicArrow
        '
        Me.PicArrow.BackgroundImage = My.Resources.Resources.runter
        Me.PicArrow.Location = New System.Drawing.Point(380, 9)
        Me.PicArrow.Name = "PicArrow"
        Me.PicArrow.Size = New System.Drawing.Size(16, 16)
        Me.PicArrow.TabIndex = 5
        Me.PicArrow.TabStop = False
        '
        'TextBoxInfo
        '
        Me.TextBoxInfo.BackColor = System.Drawing.Color.White
        Me.TextBoxInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxInfo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBoxInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxInfo.Location = New System.Drawing.Point(6, 28)
        Me.TextBoxInfo.Multiline = True
        Me.TextBoxInfo.Name = "TextBoxInfo"
        Me.TextBoxInfo.ReadOnly = True
        Me.TextBoxInfo.Size = New System.Drawing.Size(390, 53)
        Me.TextBoxInfo.TabIndex = 4
        Me.TextBoxInfo.Text = "Info Text"
        '
        'TxtSerial
        '
        Me.TxtSerial.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtSerial.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSerial.Location = New System.Drawing.Point(6, 87)
        Me.TxtSerial.MaxLength = 16
        Me.TxtSerial.Name = "TxtSerial"
        Me.TxtSerial.Size = New System.Drawing.Size(236, 22)
        Me.TxtSerial.TabIndex = 2
        '
        'LblSerial
        '
        Me.LblSerial.AutoSize = True
        Me.LblSerial.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblSerial.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSerial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblSerial.Location = New System.Drawing.Point(2, 5)
        Me.LblSerial.Name = "LblSerial"
        Me.LblSerial.Size = New System.Drawing.Size(198, 20)
        Me.LblSerial.TabIndex = 0
        Me.LblSerial.Text = "serial number (optional)"
        '
        'PnlSpaceFiller3
        '
        Me.PnlSpaceFiller3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSpaceFiller3.Location = New System.Drawing.Point(10, 223)
        Me.PnlSpaceFiller3.Name = "PnlSpaceFiller3"
        Me.PnlSpaceFiller3.Size = New System.Drawing.Size(406, 5)
        Me.PnlSpaceFiller3.TabIndex = 19
        '
        'PnlDevName
        '
        Me.PnlDevName.BackColor = System.Drawing.Color.White
        Me.PnlDevName.Controls.Add(Me.CboDeviceName)
        Me.PnlDevName.Controls.Add(Me.LblDevName)
        Me.PnlDevName.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDevName.Location = New System.Drawing.Point(10, 160)
        Me.PnlDevName.Name = "PnlDevName"
        Me.PnlDevName.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlDevName.Size = New System.Drawing.Size(406, 63)
        Me.PnlDevName.TabIndex = 15
        '
        'CboDeviceName
        '
        Me.CboDeviceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDeviceName.FormattingEnabled = True
        Me.CboDeviceName.Location = New System.Drawing.Point(6, 36)
        Me.CboDeviceName.Name = "CboDeviceName"
        Me.CboDeviceName.Size = New System.Drawing.Size(395, 21)
        Me.CboDeviceName.TabIndex = 1
        '
        'LblDevName
        '
        Me.LblDevName.AutoSize = True
        Me.LblDevName.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblDevName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDevName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblDevName.Location = New System.Drawing.Point(2, 5)
        Me.LblDevName.Name = "LblDevName"
        Me.LblDevName.Size = New System.Drawing.Size(109, 20)
        Me.LblDevName.TabIndex = 0
        Me.LblDevName.Text = "device name"
        '
        'PnlSpaceFiller2
        '
        Me.PnlSpaceFiller2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSpaceFiller2.Location = New System.Drawing.Point(10, 155)
        Me.PnlSpaceFiller2.Name = "PnlSpaceFiller2"
        Me.PnlSpaceFiller2.Size = New System.Drawing.Size(406, 5)
        Me.PnlSpaceFiller2.TabIndex = 17
        '
        'PnlDevType
        '
        Me.PnlDevType.BackColor = System.Drawing.Color.White
        Me.PnlDevType.Controls.Add(Me.CboDeviceGroup)
        Me.PnlDevType.Controls.Add(Me.LblDevType)
        Me.PnlDevType.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDevType.Location = New System.Drawing.Point(10, 92)
        Me.PnlDevType.Name = "PnlDevType"
        Me.PnlDevType.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlDevType.Size = New System.Drawing.Size(406, 63)
        Me.PnlDevType.TabIndex = 12
        '
        'CboDeviceGroup
        '
        Me.CboDeviceGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDeviceGroup.FormattingEnabled = True
        Me.CboDeviceGroup.Location = New System.Drawing.Point(6, 36)
        Me.CboDeviceGroup.Name = "CboDeviceGroup"
        Me.CboDeviceGroup.Size = New System.Drawing.Size(395, 21)
        Me.CboDeviceGroup.TabIndex = 1
        '
        'LblDevType
        '
        Me.LblDevType.AutoSize = True
        Me.LblDevType.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblDevType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDevType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblDevType.Location = New System.Drawing.Point(2, 5)
        Me.LblDevType.Name = "LblDevType"
        Me.LblDevType.Size = New System.Drawing.Size(99, 20)
        Me.LblDevType.TabIndex = 0
        Me.LblDevType.Text = "device type"
        '
        'PnlSpaceFiller1
        '
        Me.PnlSpaceFiller1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSpaceFiller1.Location = New System.Drawing.Point(10, 87)
        Me.PnlSpaceFiller1.Name = "PnlSpaceFiller1"
        Me.PnlSpaceFiller1.Size = New System.Drawing.Size(406, 5)
        Me.PnlSpaceFiller1.TabIndex = 14
        '
        'PnlSdinitHeadLine
        '
        Me.PnlSdinitHeadLine.BackColor = System.Drawing.SystemColors.Control
        Me.PnlSdinitHeadLine.Controls.Add(Me.LblSDinitHeadLine)
        Me.PnlSdinitHeadLine.Controls.Add(Me.PicSDinitLogo)
        Me.PnlSdinitHeadLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSdinitHeadLine.Location = New System.Drawing.Point(10, 10)
        Me.PnlSdinitHeadLine.Name = "PnlSdinitHeadLine"
        Me.PnlSdinitHeadLine.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlSdinitHeadLine.Size = New System.Drawing.Size(406, 77)
        Me.PnlSdinitHeadLine.TabIndex = 18
        '
        'LblSDinitHeadLine
        '
        Me.LblSDinitHeadLine.AutoSize = True
        Me.LblSDinitHeadLine.BackColor = System.Drawing.Color.Transparent
        Me.LblSDinitHeadLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSDinitHeadLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblSDinitHeadLine.Location = New System.Drawing.Point(44, 8)
        Me.LblSDinitHeadLine.Name = "LblSDinitHeadLine"
        Me.LblSDinitHeadLine.Size = New System.Drawing.Size(180, 20)
        Me.LblSDinitHeadLine.TabIndex = 1
        Me.LblSDinitHeadLine.Text = "SD-Card Initialization"
        '
        'PicSDinitLogo
        '
        Me.PicSDinitLogo.BackColor = System.Drawing.Color.Transparent
        Me.PicSDinitLogo.BackgroundImage = My.Resources.Resources.SD_Karte
        Me.PicSDinitLogo.Location = New System.Drawing.Point(6, 8)
        Me.PicSDinitLogo.Name = "PicSDinitLogo"
        Me.PicSDinitLogo.Size = New System.Drawing.Size(32, 32)
        Me.PicSDinitLogo.TabIndex = 0
        Me.PicSDinitLogo.TabStop = False
        '
        'ToolTip
        '
        Me.ToolTip.BackColor = System.Drawing.Color.White
        '
        'FrmSDinit
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(450, 424)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.PnlBackground)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSDinit"
        Me.Padding = New System.Windows.Forms.Padding(10, 20, 10, 50)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.PnlBackground.ResumeLayout(False)
        Me.PnlSerialNumber.ResumeLayout(False)
        Me.PnlSerialNumber.PerformLayout()
        CType(Me.PicThumb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlDevName.ResumeLayout(False)
        Me.PnlDevName.PerformLayout()
        Me.PnlDevType.ResumeLayout(False)
        Me.PnlDevType.PerformLayout()
        Me.PnlSdinitHeadLine.ResumeLayout(False)
        Me.PnlSdinitHeadLine.PerformLayout()
        CType(Me.PicSDinitLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents PnlBackground As System.Windows.Forms.Panel
    Friend WithEvents PnlDevType As System.Windows.Forms.Panel
    Friend WithEvents LblDevType As System.Windows.Forms.Label
    Friend WithEvents PnlDevName As System.Windows.Forms.Panel
    Friend WithEvents CboDeviceName As System.Windows.Forms.ComboBox
    Friend WithEvents LblDevName As System.Windows.Forms.Label
    Friend WithEvents CboDeviceGroup As System.Windows.Forms.ComboBox
    Friend WithEvents PnlSerialNumber As System.Windows.Forms.Panel
    Friend WithEvents LblSerial As System.Windows.Forms.Label
    Friend WithEvents TxtSerial As System.Windows.Forms.TextBox
    Friend WithEvents PnlSpaceFiller2 As System.Windows.Forms.Panel
    Friend WithEvents PnlSpaceFiller3 As System.Windows.Forms.Panel
    Friend WithEvents PnlSdinitHeadLine As System.Windows.Forms.Panel
    Friend WithEvents LblSDinitHeadLine As System.Windows.Forms.Label
    Friend WithEvents PicSDinitLogo As System.Windows.Forms.PictureBox
    Friend WithEvents PicArrow As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxInfo As System.Windows.Forms.TextBox
    Friend WithEvents PicThumb As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents PnlSpaceFiller1 As System.Windows.Forms.Panel
End Class
