<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSplashScreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSplashScreen))
        Me.PnlHULLogo = New System.Windows.Forms.Panel()
        Me.PnlHulVersionHolder = New System.Windows.Forms.Panel()
        Me.LblVersionHUL = New System.Windows.Forms.Label()
        Me.LogoHUL = New System.Windows.Forms.PictureBox()
        Me.LblVersionTRENDset = New System.Windows.Forms.Label()
        Me.LogoTRENDSet = New System.Windows.Forms.PictureBox()
        Me.PnlTRENDsetVersionHolder = New System.Windows.Forms.Panel()
        Me.PnlTRENDsetLogo = New System.Windows.Forms.Panel()
        Me.PnlHULLogo.SuspendLayout()
        Me.PnlHulVersionHolder.SuspendLayout()
        CType(Me.LogoHUL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoTRENDSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlTRENDsetVersionHolder.SuspendLayout()
        Me.PnlTRENDsetLogo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlHULLogo
        '
        Me.PnlHULLogo.AutoSize = True
        Me.PnlHULLogo.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PnlHULLogo.Controls.Add(Me.PnlHulVersionHolder)
        Me.PnlHULLogo.Controls.Add(Me.LogoHUL)
        Me.PnlHULLogo.Location = New System.Drawing.Point(0, 0)
        Me.PnlHULLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.PnlHULLogo.Name = "PnlHULLogo"
        Me.PnlHULLogo.Size = New System.Drawing.Size(400, 334)
        Me.PnlHULLogo.TabIndex = 0
        '
        'PnlHulVersionHolder
        '
        Me.PnlHulVersionHolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.PnlHulVersionHolder.Controls.Add(Me.LblVersionHUL)
        Me.PnlHulVersionHolder.Location = New System.Drawing.Point(256, 299)
        Me.PnlHulVersionHolder.Margin = New System.Windows.Forms.Padding(0)
        Me.PnlHulVersionHolder.Name = "PnlHulVersionHolder"
        Me.PnlHulVersionHolder.Size = New System.Drawing.Size(144, 33)
        Me.PnlHulVersionHolder.TabIndex = 7
        '
        'LblVersionHUL
        '
        Me.LblVersionHUL.AutoSize = True
        Me.LblVersionHUL.BackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.LblVersionHUL.Dock = System.Windows.Forms.DockStyle.Right
        Me.LblVersionHUL.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.LblVersionHUL.ForeColor = System.Drawing.Color.White
        Me.LblVersionHUL.Location = New System.Drawing.Point(-2, 0)
        Me.LblVersionHUL.Margin = New System.Windows.Forms.Padding(0)
        Me.LblVersionHUL.Name = "LblVersionHUL"
        Me.LblVersionHUL.Size = New System.Drawing.Size(146, 16)
        Me.LblVersionHUL.TabIndex = 4
        Me.LblVersionHUL.Text = "Version {0}.{1}.{2}{3}"
        '
        'LogoHUL
        '
        Me.LogoHUL.BackColor = System.Drawing.Color.AntiqueWhite
        Me.LogoHUL.BackgroundImage = CType(resources.GetObject("LogoHUL.BackgroundImage"), System.Drawing.Image)
        Me.LogoHUL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LogoHUL.Location = New System.Drawing.Point(0, 0)
        Me.LogoHUL.Margin = New System.Windows.Forms.Padding(0)
        Me.LogoHUL.Name = "LogoHUL"
        Me.LogoHUL.Size = New System.Drawing.Size(400, 334)
        Me.LogoHUL.TabIndex = 3
        Me.LogoHUL.TabStop = False
        '
        'LblVersionTRENDset
        '
        Me.LblVersionTRENDset.AutoSize = True
        Me.LblVersionTRENDset.BackColor = System.Drawing.Color.Maroon
        Me.LblVersionTRENDset.Dock = System.Windows.Forms.DockStyle.Right
        Me.LblVersionTRENDset.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold)
        Me.LblVersionTRENDset.ForeColor = System.Drawing.Color.White
        Me.LblVersionTRENDset.Location = New System.Drawing.Point(-2, 0)
        Me.LblVersionTRENDset.Margin = New System.Windows.Forms.Padding(0)
        Me.LblVersionTRENDset.Name = "LblVersionTRENDset"
        Me.LblVersionTRENDset.Size = New System.Drawing.Size(146, 16)
        Me.LblVersionTRENDset.TabIndex = 5
        Me.LblVersionTRENDset.Text = "Version {0}.{1}.{2}{3}"
        '
        'LogoTRENDSet
        '
        Me.LogoTRENDSet.BackColor = System.Drawing.Color.Transparent
        Me.LogoTRENDSet.BackgroundImage = CType(resources.GetObject("LogoTRENDSet.BackgroundImage"), System.Drawing.Image)
        Me.LogoTRENDSet.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LogoTRENDSet.Location = New System.Drawing.Point(0, 0)
        Me.LogoTRENDSet.Margin = New System.Windows.Forms.Padding(0)
        Me.LogoTRENDSet.Name = "LogoTRENDSet"
        Me.LogoTRENDSet.Size = New System.Drawing.Size(400, 334)
        Me.LogoTRENDSet.TabIndex = 1
        Me.LogoTRENDSet.TabStop = False
        '
        'PnlTRENDsetVersionHolder
        '
        Me.PnlTRENDsetVersionHolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlTRENDsetVersionHolder.BackColor = System.Drawing.Color.Maroon
        Me.PnlTRENDsetVersionHolder.Controls.Add(Me.LblVersionTRENDset)
        Me.PnlTRENDsetVersionHolder.Location = New System.Drawing.Point(256, 301)
        Me.PnlTRENDsetVersionHolder.Margin = New System.Windows.Forms.Padding(0)
        Me.PnlTRENDsetVersionHolder.Name = "PnlTRENDsetVersionHolder"
        Me.PnlTRENDsetVersionHolder.Size = New System.Drawing.Size(144, 33)
        Me.PnlTRENDsetVersionHolder.TabIndex = 6
        '
        'PnlTRENDsetLogo
        '
        Me.PnlTRENDsetLogo.AutoSize = True
        Me.PnlTRENDsetLogo.Controls.Add(Me.PnlTRENDsetVersionHolder)
        Me.PnlTRENDsetLogo.Controls.Add(Me.LogoTRENDSet)
        Me.PnlTRENDsetLogo.Location = New System.Drawing.Point(0, 0)
        Me.PnlTRENDsetLogo.Name = "PnlTRENDsetLogo"
        Me.PnlTRENDsetLogo.Size = New System.Drawing.Size(502, 354)
        Me.PnlTRENDsetLogo.TabIndex = 1
        '
        'SplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(398, 332)
        Me.ControlBox = False
        Me.Controls.Add(Me.PnlTRENDsetLogo)
        Me.Controls.Add(Me.PnlHULLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(400, 334)
        Me.MinimizeBox = False
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.PnlHULLogo.ResumeLayout(False)
        Me.PnlHulVersionHolder.ResumeLayout(False)
        Me.PnlHulVersionHolder.PerformLayout()
        CType(Me.LogoHUL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoTRENDSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlTRENDsetVersionHolder.ResumeLayout(False)
        Me.PnlTRENDsetVersionHolder.PerformLayout()
        Me.PnlTRENDsetLogo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PnlHULLogo As System.Windows.Forms.Panel
    Friend WithEvents LogoHUL As System.Windows.Forms.PictureBox
    Friend WithEvents LblVersionHUL As System.Windows.Forms.Label
    Friend WithEvents LogoTRENDSet As System.Windows.Forms.PictureBox
    Friend WithEvents LblVersionTRENDset As System.Windows.Forms.Label
    Friend WithEvents PnlHulVersionHolder As System.Windows.Forms.Panel
    Friend WithEvents PnlTRENDsetVersionHolder As System.Windows.Forms.Panel
    Friend WithEvents PnlTRENDsetLogo As System.Windows.Forms.Panel

End Class
