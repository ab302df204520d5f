<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStart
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStart))
        Me.PnlUp = New System.Windows.Forms.Panel()
        Me.PnlAktion = New System.Windows.Forms.Panel()
        Me.PnlLoadSdHolder = New System.Windows.Forms.Panel()
        Me.PnlSDLoading = New System.Windows.Forms.Panel()
        Me.LblLoadSD = New System.Windows.Forms.Label()
        Me.PicSD = New System.Windows.Forms.PictureBox()
        Me.PnlOpenPanelHolder = New System.Windows.Forms.Panel()
        Me.PnlFileOpen = New System.Windows.Forms.Panel()
        Me.LblFileOpen = New System.Windows.Forms.Label()
        Me.PicOpen = New System.Windows.Forms.PictureBox()
        Me.PnlLabelActionHolder = New System.Windows.Forms.Panel()
        Me.LblAction = New System.Windows.Forms.Label()
        Me.PnlMiddle = New System.Windows.Forms.Panel()
        Me.PnlDevices = New System.Windows.Forms.Panel()
        Me.PnlAllFoundDevices = New System.Windows.Forms.Panel()
        Me.PnlFoundDevicesLabelHolder = New System.Windows.Forms.Panel()
        Me.LabelFoundDevices = New System.Windows.Forms.Label()
        Me.PnlPatientData = New System.Windows.Forms.Panel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.PictureHolderPanel = New System.Windows.Forms.Panel()
        Me.PicDevice = New System.Windows.Forms.PictureBox()
        Me.PnlUp.SuspendLayout()
        Me.PnlAktion.SuspendLayout()
        Me.PnlLoadSdHolder.SuspendLayout()
        Me.PnlSDLoading.SuspendLayout()
        CType(Me.PicSD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlOpenPanelHolder.SuspendLayout()
        Me.PnlFileOpen.SuspendLayout()
        CType(Me.PicOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlLabelActionHolder.SuspendLayout()
        Me.PnlMiddle.SuspendLayout()
        Me.PnlDevices.SuspendLayout()
        Me.PnlFoundDevicesLabelHolder.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PictureHolderPanel.SuspendLayout()
        CType(Me.PicDevice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlUp
        '
        Me.PnlUp.AutoSize = True
        Me.PnlUp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlUp.Controls.Add(Me.PnlAktion)
        Me.PnlUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlUp.Location = New System.Drawing.Point(0, 0)
        Me.PnlUp.MinimumSize = New System.Drawing.Size(496, 32)
        Me.PnlUp.Name = "PnlUp"
        Me.PnlUp.Size = New System.Drawing.Size(496, 120)
        Me.PnlUp.TabIndex = 4
        '
        'PnlAktion
        '
        Me.PnlAktion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlAktion.Controls.Add(Me.PnlLoadSdHolder)
        Me.PnlAktion.Controls.Add(Me.PnlOpenPanelHolder)
        Me.PnlAktion.Controls.Add(Me.PnlLabelActionHolder)
        Me.PnlAktion.Location = New System.Drawing.Point(25, 10)
        Me.PnlAktion.Name = "PnlAktion"
        Me.PnlAktion.Padding = New System.Windows.Forms.Padding(10, 4, 10, 0)
        Me.PnlAktion.Size = New System.Drawing.Size(443, 107)
        Me.PnlAktion.TabIndex = 0
        '
        'PnlLoadSdHolder
        '
        Me.PnlLoadSdHolder.Controls.Add(Me.PnlSDLoading)
        Me.PnlLoadSdHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlLoadSdHolder.Location = New System.Drawing.Point(10, 68)
        Me.PnlLoadSdHolder.Name = "PnlLoadSdHolder"
        Me.PnlLoadSdHolder.Padding = New System.Windows.Forms.Padding(2)
        Me.PnlLoadSdHolder.Size = New System.Drawing.Size(419, 32)
        Me.PnlLoadSdHolder.TabIndex = 5
        '
        'PnlSDLoading
        '
        Me.PnlSDLoading.BackColor = System.Drawing.Color.White
        Me.PnlSDLoading.Controls.Add(Me.LblLoadSD)
        Me.PnlSDLoading.Controls.Add(Me.PicSD)
        Me.PnlSDLoading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlSDLoading.Location = New System.Drawing.Point(2, 2)
        Me.PnlSDLoading.Name = "PnlSDLoading"
        Me.PnlSDLoading.Padding = New System.Windows.Forms.Padding(5, 2, 2, 2)
        Me.PnlSDLoading.Size = New System.Drawing.Size(415, 28)
        Me.PnlSDLoading.TabIndex = 2
        '
        'LblLoadSD
        '
        Me.LblLoadSD.AutoSize = True
        Me.LblLoadSD.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblLoadSD.Location = New System.Drawing.Point(21, 2)
        Me.LblLoadSD.Name = "LblLoadSD"
        Me.LblLoadSD.Padding = New System.Windows.Forms.Padding(5, 5, 0, 5)
        Me.LblLoadSD.Size = New System.Drawing.Size(80, 23)
        Me.LblLoadSD.TabIndex = 6
        Me.LblLoadSD.Text = "Load SD-Data"
        '
        'PicSD
        '
        Me.PicSD.BackColor = System.Drawing.Color.White
        Me.PicSD.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicSD.Dock = System.Windows.Forms.DockStyle.Left
        Me.PicSD.Image = CType(resources.GetObject("PicSD.Image"), System.Drawing.Image)
        Me.PicSD.InitialImage = Nothing
        Me.PicSD.Location = New System.Drawing.Point(5, 2)
        Me.PicSD.Name = "PicSD"
        Me.PicSD.Padding = New System.Windows.Forms.Padding(0, 3, 0, 5)
        Me.PicSD.Size = New System.Drawing.Size(16, 24)
        Me.PicSD.TabIndex = 5
        Me.PicSD.TabStop = False
        '
        'PnlOpenPanelHolder
        '
        Me.PnlOpenPanelHolder.Controls.Add(Me.PnlFileOpen)
        Me.PnlOpenPanelHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlOpenPanelHolder.Location = New System.Drawing.Point(10, 36)
        Me.PnlOpenPanelHolder.Name = "PnlOpenPanelHolder"
        Me.PnlOpenPanelHolder.Padding = New System.Windows.Forms.Padding(2)
        Me.PnlOpenPanelHolder.Size = New System.Drawing.Size(419, 32)
        Me.PnlOpenPanelHolder.TabIndex = 4
        '
        'PnlFileOpen
        '
        Me.PnlFileOpen.BackColor = System.Drawing.Color.White
        Me.PnlFileOpen.Controls.Add(Me.LblFileOpen)
        Me.PnlFileOpen.Controls.Add(Me.PicOpen)
        Me.PnlFileOpen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlFileOpen.Location = New System.Drawing.Point(2, 2)
        Me.PnlFileOpen.Name = "PnlFileOpen"
        Me.PnlFileOpen.Padding = New System.Windows.Forms.Padding(5, 2, 2, 2)
        Me.PnlFileOpen.Size = New System.Drawing.Size(415, 28)
        Me.PnlFileOpen.TabIndex = 1
        '
        'LblFileOpen
        '
        Me.LblFileOpen.AutoSize = True
        Me.LblFileOpen.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblFileOpen.Location = New System.Drawing.Point(21, 2)
        Me.LblFileOpen.Name = "LblFileOpen"
        Me.LblFileOpen.Padding = New System.Windows.Forms.Padding(5, 5, 0, 5)
        Me.LblFileOpen.Size = New System.Drawing.Size(66, 23)
        Me.LblFileOpen.TabIndex = 3
        Me.LblFileOpen.Text = "Open a File"
        '
        'PicOpen
        '
        Me.PicOpen.BackColor = System.Drawing.Color.White
        Me.PicOpen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicOpen.Dock = System.Windows.Forms.DockStyle.Left
        Me.PicOpen.Image = CType(resources.GetObject("PicOpen.Image"), System.Drawing.Image)
        Me.PicOpen.InitialImage = Nothing
        Me.PicOpen.Location = New System.Drawing.Point(5, 2)
        Me.PicOpen.Name = "PicOpen"
        Me.PicOpen.Padding = New System.Windows.Forms.Padding(0, 3, 0, 5)
        Me.PicOpen.Size = New System.Drawing.Size(16, 24)
        Me.PicOpen.TabIndex = 4
        Me.PicOpen.TabStop = False
        '
        'PnlLabelActionHolder
        '
        Me.PnlLabelActionHolder.Controls.Add(Me.LblAction)
        Me.PnlLabelActionHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlLabelActionHolder.Location = New System.Drawing.Point(10, 4)
        Me.PnlLabelActionHolder.Name = "PnlLabelActionHolder"
        Me.PnlLabelActionHolder.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlLabelActionHolder.Size = New System.Drawing.Size(419, 32)
        Me.PnlLabelActionHolder.TabIndex = 3
        '
        'LblAction
        '
        Me.LblAction.AutoSize = True
        Me.LblAction.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAction.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblAction.Location = New System.Drawing.Point(2, 5)
        Me.LblAction.Name = "LblAction"
        Me.LblAction.Size = New System.Drawing.Size(60, 20)
        Me.LblAction.TabIndex = 0
        Me.LblAction.Text = "Aktion"
        '
        'PnlMiddle
        '
        Me.PnlMiddle.AutoSize = True
        Me.PnlMiddle.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlMiddle.Controls.Add(Me.PnlDevices)
        Me.PnlMiddle.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlMiddle.Location = New System.Drawing.Point(0, 120)
        Me.PnlMiddle.Name = "PnlMiddle"
        Me.PnlMiddle.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.PnlMiddle.Size = New System.Drawing.Size(490, 69)
        Me.PnlMiddle.TabIndex = 5
        '
        'PnlDevices
        '
        Me.PnlDevices.AutoSize = True
        Me.PnlDevices.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlDevices.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlDevices.Controls.Add(Me.PnlAllFoundDevices)
        Me.PnlDevices.Controls.Add(Me.PnlFoundDevicesLabelHolder)
        Me.PnlDevices.Location = New System.Drawing.Point(25, 7)
        Me.PnlDevices.MinimumSize = New System.Drawing.Size(443, 4)
        Me.PnlDevices.Name = "PnlDevices"
        Me.PnlDevices.Padding = New System.Windows.Forms.Padding(10, 4, 10, 5)
        Me.PnlDevices.Size = New System.Drawing.Size(443, 49)
        Me.PnlDevices.TabIndex = 1
        '
        'PnlAllFoundDevices
        '
        Me.PnlAllFoundDevices.AutoSize = True
        Me.PnlAllFoundDevices.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlAllFoundDevices.BackColor = System.Drawing.SystemColors.Control
        Me.PnlAllFoundDevices.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlAllFoundDevices.Location = New System.Drawing.Point(10, 36)
        Me.PnlAllFoundDevices.MinimumSize = New System.Drawing.Size(403, 4)
        Me.PnlAllFoundDevices.Name = "PnlAllFoundDevices"
        Me.PnlAllFoundDevices.Size = New System.Drawing.Size(419, 4)
        Me.PnlAllFoundDevices.TabIndex = 6
        '
        'PnlFoundDevicesLabelHolder
        '
        Me.PnlFoundDevicesLabelHolder.Controls.Add(Me.LabelFoundDevices)
        Me.PnlFoundDevicesLabelHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFoundDevicesLabelHolder.Location = New System.Drawing.Point(10, 4)
        Me.PnlFoundDevicesLabelHolder.Name = "PnlFoundDevicesLabelHolder"
        Me.PnlFoundDevicesLabelHolder.Padding = New System.Windows.Forms.Padding(2, 5, 2, 2)
        Me.PnlFoundDevicesLabelHolder.Size = New System.Drawing.Size(419, 32)
        Me.PnlFoundDevicesLabelHolder.TabIndex = 5
        '
        'LabelFoundDevices
        '
        Me.LabelFoundDevices.AutoSize = True
        Me.LabelFoundDevices.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelFoundDevices.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFoundDevices.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LabelFoundDevices.Location = New System.Drawing.Point(2, 5)
        Me.LabelFoundDevices.Name = "LabelFoundDevices"
        Me.LabelFoundDevices.Size = New System.Drawing.Size(128, 20)
        Me.LabelFoundDevices.TabIndex = 0
        Me.LabelFoundDevices.Text = "Found Devices"
        '
        'PnlPatientData
        '
        Me.PnlPatientData.Location = New System.Drawing.Point(0, 0)
        Me.PnlPatientData.Name = "PnlPatientData"
        Me.PnlPatientData.Size = New System.Drawing.Size(200, 100)
        Me.PnlPatientData.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel, Me.ToolStripProgressBar})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 189)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(490, 21)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 49
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Size = New System.Drawing.Size(79, 15)
        Me.ToolStripStatusLabel.Text = "search Device"
        '
        'ToolStripProgressBar
        '
        Me.ToolStripProgressBar.Maximum = 1000
        Me.ToolStripProgressBar.Name = "ToolStripProgressBar"
        Me.ToolStripProgressBar.Size = New System.Drawing.Size(300, 15)
        Me.ToolStripProgressBar.Step = 5
        '
        'PictureHolderPanel
        '
        Me.PictureHolderPanel.BackColor = System.Drawing.Color.White
        Me.PictureHolderPanel.Controls.Add(Me.PicDevice)
        Me.PictureHolderPanel.Location = New System.Drawing.Point(39, 218)
        Me.PictureHolderPanel.Name = "PictureHolderPanel"
        Me.PictureHolderPanel.Size = New System.Drawing.Size(394, 28)
        Me.PictureHolderPanel.TabIndex = 50
        Me.PictureHolderPanel.Visible = False
        '
        'PicDevice
        '
        Me.PicDevice.BackColor = System.Drawing.Color.White
        Me.PicDevice.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PicDevice.Dock = System.Windows.Forms.DockStyle.Left
        Me.PicDevice.Image = CType(resources.GetObject("PicDevice.Image"), System.Drawing.Image)
        Me.PicDevice.InitialImage = Nothing
        Me.PicDevice.Location = New System.Drawing.Point(0, 0)
        Me.PicDevice.Name = "PicDevice"
        Me.PicDevice.Padding = New System.Windows.Forms.Padding(0, 3, 0, 5)
        Me.PicDevice.Size = New System.Drawing.Size(16, 28)
        Me.PicDevice.TabIndex = 6
        Me.PicDevice.TabStop = False
        '
        'FrmStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(490, 265)
        Me.Controls.Add(Me.PictureHolderPanel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PnlMiddle)
        Me.Controls.Add(Me.PnlUp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(496, 111)
        Me.Name = "FrmStart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TRENDset start"
        Me.PnlUp.ResumeLayout(False)
        Me.PnlAktion.ResumeLayout(False)
        Me.PnlLoadSdHolder.ResumeLayout(False)
        Me.PnlSDLoading.ResumeLayout(False)
        Me.PnlSDLoading.PerformLayout()
        CType(Me.PicSD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlOpenPanelHolder.ResumeLayout(False)
        Me.PnlFileOpen.ResumeLayout(False)
        Me.PnlFileOpen.PerformLayout()
        CType(Me.PicOpen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlLabelActionHolder.ResumeLayout(False)
        Me.PnlLabelActionHolder.PerformLayout()
        Me.PnlMiddle.ResumeLayout(False)
        Me.PnlMiddle.PerformLayout()
        Me.PnlDevices.ResumeLayout(False)
        Me.PnlDevices.PerformLayout()
        Me.PnlFoundDevicesLabelHolder.ResumeLayout(False)
        Me.PnlFoundDevicesLabelHolder.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PictureHolderPanel.ResumeLayout(False)
        CType(Me.PicDevice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PnlUp As System.Windows.Forms.Panel
    Friend WithEvents PnlAktion As System.Windows.Forms.Panel
    Friend WithEvents PnlSDLoading As System.Windows.Forms.Panel
    Friend WithEvents PnlFileOpen As System.Windows.Forms.Panel
    Friend WithEvents LblAction As System.Windows.Forms.Label
    Friend WithEvents PnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents PnlDevices As System.Windows.Forms.Panel
    Friend WithEvents PnlFoundDevicesLabelHolder As System.Windows.Forms.Panel
    Friend WithEvents LabelFoundDevices As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents PnlPatientData As System.Windows.Forms.Panel
    Friend WithEvents PnlAllFoundDevices As System.Windows.Forms.Panel
    Friend WithEvents PnlLoadSdHolder As System.Windows.Forms.Panel
    Friend WithEvents PnlOpenPanelHolder As System.Windows.Forms.Panel
    Friend WithEvents PnlLabelActionHolder As System.Windows.Forms.Panel
    Friend WithEvents PictureHolderPanel As System.Windows.Forms.Panel
    Friend WithEvents PicOpen As System.Windows.Forms.PictureBox
    Friend WithEvents LblFileOpen As System.Windows.Forms.Label
    Friend WithEvents LblLoadSD As System.Windows.Forms.Label
    Friend WithEvents PicSD As System.Windows.Forms.PictureBox
    Friend WithEvents PicDevice As System.Windows.Forms.PictureBox

End Class
