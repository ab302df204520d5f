<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEventsLimit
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
        Me.PnlBackground = New System.Windows.Forms.Panel
        Me.PnlLimitSetting = New System.Windows.Forms.Panel
        Me.RdBtnTenSeconds = New System.Windows.Forms.RadioButton
        Me.RdBtnZeroSeconds = New System.Windows.Forms.RadioButton
        Me.PnlSpaceFiller1 = New System.Windows.Forms.Panel
        Me.PnlEventThresholdHeadLine = New System.Windows.Forms.Panel
        Me.TextBoxInfo = New System.Windows.Forms.TextBox
        Me.LblEventsLimitHeadline = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PnlBackground.SuspendLayout()
        Me.PnlLimitSetting.SuspendLayout()
        Me.PnlSpaceFiller1.SuspendLayout()
        Me.PnlEventThresholdHeadLine.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlBackground
        '
        Me.PnlBackground.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlBackground.Controls.Add(Me.PnlLimitSetting)
        Me.PnlBackground.Controls.Add(Me.PnlSpaceFiller1)
        Me.PnlBackground.Controls.Add(Me.Panel3)
        Me.PnlBackground.Controls.Add(Me.Panel2)
        Me.PnlBackground.Controls.Add(Me.PnlEventThresholdHeadLine)
        Me.PnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBackground.Location = New System.Drawing.Point(10, 20)
        Me.PnlBackground.Margin = New System.Windows.Forms.Padding(20)
        Me.PnlBackground.Name = "PnlBackground"
        Me.PnlBackground.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlBackground.Size = New System.Drawing.Size(421, 212)
        Me.PnlBackground.TabIndex = 14
        '
        'PnlLimitSetting
        '
        Me.PnlLimitSetting.BackColor = System.Drawing.Color.White
        Me.PnlLimitSetting.Controls.Add(Me.RdBtnTenSeconds)
        Me.PnlLimitSetting.Controls.Add(Me.RdBtnZeroSeconds)
        Me.PnlLimitSetting.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlLimitSetting.Location = New System.Drawing.Point(10, 116)
        Me.PnlLimitSetting.Name = "PnlLimitSetting"
        Me.PnlLimitSetting.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlLimitSetting.Size = New System.Drawing.Size(397, 85)
        Me.PnlLimitSetting.TabIndex = 12
        '
        'RdBtnTenSeconds
        '
        Me.RdBtnTenSeconds.AutoSize = True
        Me.RdBtnTenSeconds.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdBtnTenSeconds.Location = New System.Drawing.Point(12, 46)
        Me.RdBtnTenSeconds.Name = "RdBtnTenSeconds"
        Me.RdBtnTenSeconds.Size = New System.Drawing.Size(215, 20)
        Me.RdBtnTenSeconds.TabIndex = 1
        Me.RdBtnTenSeconds.TabStop = True
        Me.RdBtnTenSeconds.Text = "(10 sec) Events used for scoring"
        Me.RdBtnTenSeconds.UseVisualStyleBackColor = True
        '
        'RdBtnZeroSeconds
        '
        Me.RdBtnZeroSeconds.AutoSize = True
        Me.RdBtnZeroSeconds.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdBtnZeroSeconds.Location = New System.Drawing.Point(12, 20)
        Me.RdBtnZeroSeconds.Name = "RdBtnZeroSeconds"
        Me.RdBtnZeroSeconds.Size = New System.Drawing.Size(272, 20)
        Me.RdBtnZeroSeconds.TabIndex = 0
        Me.RdBtnZeroSeconds.TabStop = True
        Me.RdBtnZeroSeconds.Text = "(0 sec) Events used for device responses"
        Me.RdBtnZeroSeconds.UseVisualStyleBackColor = True
        '
        'PnlSpaceFiller1
        '
        Me.PnlSpaceFiller1.Controls.Add(Me.Panel1)
        Me.PnlSpaceFiller1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSpaceFiller1.Location = New System.Drawing.Point(10, 111)
        Me.PnlSpaceFiller1.Name = "PnlSpaceFiller1"
        Me.PnlSpaceFiller1.Size = New System.Drawing.Size(397, 5)
        Me.PnlSpaceFiller1.TabIndex = 14
        '
        'PnlEventThresholdHeadLine
        '
        Me.PnlEventThresholdHeadLine.BackColor = System.Drawing.SystemColors.Control
        Me.PnlEventThresholdHeadLine.Controls.Add(Me.LblEventsLimitHeadline)
        Me.PnlEventThresholdHeadLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlEventThresholdHeadLine.Location = New System.Drawing.Point(10, 10)
        Me.PnlEventThresholdHeadLine.Name = "PnlEventThresholdHeadLine"
        Me.PnlEventThresholdHeadLine.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlEventThresholdHeadLine.Size = New System.Drawing.Size(397, 39)
        Me.PnlEventThresholdHeadLine.TabIndex = 18
        '
        'TextBoxInfo
        '
        Me.TextBoxInfo.BackColor = System.Drawing.Color.White
        Me.TextBoxInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxInfo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBoxInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxInfo.Location = New System.Drawing.Point(12, 11)
        Me.TextBoxInfo.Multiline = True
        Me.TextBoxInfo.Name = "TextBoxInfo"
        Me.TextBoxInfo.ReadOnly = True
        Me.TextBoxInfo.Size = New System.Drawing.Size(374, 41)
        Me.TextBoxInfo.TabIndex = 5
        Me.TextBoxInfo.Text = "Info Text"
        '
        'LblEventsLimitHeadline
        '
        Me.LblEventsLimitHeadline.AutoSize = True
        Me.LblEventsLimitHeadline.BackColor = System.Drawing.Color.Transparent
        Me.LblEventsLimitHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEventsLimitHeadline.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblEventsLimitHeadline.Location = New System.Drawing.Point(8, 9)
        Me.LblEventsLimitHeadline.Name = "LblEventsLimitHeadline"
        Me.LblEventsLimitHeadline.Size = New System.Drawing.Size(192, 20)
        Me.LblEventsLimitHeadline.TabIndex = 1
        Me.LblEventsLimitHeadline.Text = "Lower Event Threshold"
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(291, 241)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(128, 30)
        Me.BtnCancel.TabIndex = 17
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.Location = New System.Drawing.Point(157, 241)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(128, 30)
        Me.BtnOK.TabIndex = 16
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(397, 5)
        Me.Panel1.TabIndex = 15
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(10, 49)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(397, 5)
        Me.Panel2.TabIndex = 19
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.TextBoxInfo)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(10, 54)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.Panel3.Size = New System.Drawing.Size(397, 57)
        Me.Panel3.TabIndex = 20
        '
        'FrmEventsLimit
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(441, 282)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.PnlBackground)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmEventsLimit"
        Me.Padding = New System.Windows.Forms.Padding(10, 20, 10, 50)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.PnlBackground.ResumeLayout(False)
        Me.PnlLimitSetting.ResumeLayout(False)
        Me.PnlLimitSetting.PerformLayout()
        Me.PnlSpaceFiller1.ResumeLayout(False)
        Me.PnlEventThresholdHeadLine.ResumeLayout(False)
        Me.PnlEventThresholdHeadLine.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlBackground As System.Windows.Forms.Panel
    Friend WithEvents PnlLimitSetting As System.Windows.Forms.Panel
    Friend WithEvents PnlSpaceFiller1 As System.Windows.Forms.Panel
    Friend WithEvents PnlEventThresholdHeadLine As System.Windows.Forms.Panel
    Friend WithEvents LblEventsLimitHeadline As System.Windows.Forms.Label
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents RdBtnTenSeconds As System.Windows.Forms.RadioButton
    Friend WithEvents RdBtnZeroSeconds As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxInfo As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
