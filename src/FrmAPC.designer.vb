<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAPC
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObdeRa.FrmAPC))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.PnlAPCListLeft = New System.Windows.Forms.Panel
        Me.PnlAPCEventHolder = New System.Windows.Forms.Panel
        Me.PnlAPCInfo = New System.Windows.Forms.Panel
        Me.LblAPCName = New System.Windows.Forms.Label
        Me.LblAPCDate = New System.Windows.Forms.Label
        Me.PicAPC = New System.Windows.Forms.PictureBox
        Me.PnlAPCfilter = New System.Windows.Forms.FlowLayoutPanel
        Me.ChkTime = New System.Windows.Forms.CheckBox
        Me.PicTime = New System.Windows.Forms.PictureBox
        Me.ChkAlert = New System.Windows.Forms.CheckBox
        Me.PicAlert = New System.Windows.Forms.PictureBox
        Me.ChkParameter = New System.Windows.Forms.CheckBox
        Me.PicParameter = New System.Windows.Forms.PictureBox
        Me.ChkDelete = New System.Windows.Forms.CheckBox
        Me.PicDelete = New System.Windows.Forms.PictureBox
        Me.PnlAPCRight = New System.Windows.Forms.Panel
        Me.FlowPnlEventInfoRight = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.ParaName = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PnlAPCListLeft.SuspendLayout()
        Me.PnlAPCEventHolder.SuspendLayout()
        Me.PnlAPCInfo.SuspendLayout()
        CType(Me.PicAPC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlAPCfilter.SuspendLayout()
        CType(Me.PicTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlAPCRight.SuspendLayout()
        Me.FlowPnlEventInfoRight.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(20, 20)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PnlAPCListLeft)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PnlAPCfilter)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PnlAPCRight)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(30, 0, 0, 0)
        Me.SplitContainer1.Size = New System.Drawing.Size(1057, 715)
        Me.SplitContainer1.SplitterDistance = 496
        Me.SplitContainer1.TabIndex = 1
        '
        'PnlAPCListLeft
        '
        Me.PnlAPCListLeft.AutoScroll = True
        Me.PnlAPCListLeft.Controls.Add(Me.PnlAPCEventHolder)
        Me.PnlAPCListLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlAPCListLeft.Location = New System.Drawing.Point(0, 0)
        Me.PnlAPCListLeft.Name = "PnlAPCListLeft"
        Me.PnlAPCListLeft.Size = New System.Drawing.Size(492, 687)
        Me.PnlAPCListLeft.TabIndex = 2
        '
        'PnlAPCEventHolder
        '
        Me.PnlAPCEventHolder.Controls.Add(Me.PnlAPCInfo)
        Me.PnlAPCEventHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlAPCEventHolder.Location = New System.Drawing.Point(0, 0)
        Me.PnlAPCEventHolder.Name = "PnlAPCEventHolder"
        Me.PnlAPCEventHolder.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.PnlAPCEventHolder.Size = New System.Drawing.Size(492, 44)
        Me.PnlAPCEventHolder.TabIndex = 1
        '
        'PnlAPCInfo
        '
        Me.PnlAPCInfo.BackColor = System.Drawing.Color.White
        Me.PnlAPCInfo.Controls.Add(Me.LblAPCName)
        Me.PnlAPCInfo.Controls.Add(Me.LblAPCDate)
        Me.PnlAPCInfo.Controls.Add(Me.PicAPC)
        Me.PnlAPCInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlAPCInfo.Location = New System.Drawing.Point(0, 0)
        Me.PnlAPCInfo.MinimumSize = New System.Drawing.Size(0, 30)
        Me.PnlAPCInfo.Name = "PnlAPCInfo"
        Me.PnlAPCInfo.Size = New System.Drawing.Size(492, 38)
        Me.PnlAPCInfo.TabIndex = 0
        '
        'LblAPCName
        '
        Me.LblAPCName.AutoSize = True
        Me.LblAPCName.Location = New System.Drawing.Point(225, 11)
        Me.LblAPCName.Name = "LblAPCName"
        Me.LblAPCName.Size = New System.Drawing.Size(59, 13)
        Me.LblAPCName.TabIndex = 2
        Me.LblAPCName.Text = "APC Name"
        '
        'LblAPCDate
        '
        Me.LblAPCDate.AutoSize = True
        Me.LblAPCDate.Location = New System.Drawing.Point(62, 11)
        Me.LblAPCDate.Name = "LblAPCDate"
        Me.LblAPCDate.Size = New System.Drawing.Size(68, 13)
        Me.LblAPCDate.TabIndex = 1
        Me.LblAPCDate.Text = "1 Date, Time"
        '
        'PicAPC
        '
        Me.PicAPC.BackColor = System.Drawing.Color.White
        Me.PicAPC.BackgroundImage = CType(resources.GetObject("PicAPC.BackgroundImage"), System.Drawing.Image)
        Me.PicAPC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicAPC.InitialImage = Nothing
        Me.PicAPC.Location = New System.Drawing.Point(16, 11)
        Me.PicAPC.Name = "PicAPC"
        Me.PicAPC.Size = New System.Drawing.Size(16, 16)
        Me.PicAPC.TabIndex = 0
        Me.PicAPC.TabStop = False
        '
        'PnlAPCfilter
        '
        Me.PnlAPCfilter.Controls.Add(Me.ChkTime)
        Me.PnlAPCfilter.Controls.Add(Me.PicTime)
        Me.PnlAPCfilter.Controls.Add(Me.ChkAlert)
        Me.PnlAPCfilter.Controls.Add(Me.PicAlert)
        Me.PnlAPCfilter.Controls.Add(Me.ChkParameter)
        Me.PnlAPCfilter.Controls.Add(Me.PicParameter)
        Me.PnlAPCfilter.Controls.Add(Me.ChkDelete)
        Me.PnlAPCfilter.Controls.Add(Me.PicDelete)
        Me.PnlAPCfilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlAPCfilter.Location = New System.Drawing.Point(0, 687)
        Me.PnlAPCfilter.Name = "PnlAPCfilter"
        Me.PnlAPCfilter.Size = New System.Drawing.Size(492, 24)
        Me.PnlAPCfilter.TabIndex = 3
        '
        'ChkTime
        '
        Me.ChkTime.AutoSize = True
        Me.ChkTime.Location = New System.Drawing.Point(3, 3)
        Me.ChkTime.Name = "ChkTime"
        Me.ChkTime.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.ChkTime.Size = New System.Drawing.Size(17, 18)
        Me.ChkTime.TabIndex = 0
        Me.ChkTime.UseVisualStyleBackColor = True
        '
        'PicTime
        '
        Me.PicTime.BackgroundImage = CType(resources.GetObject("PicTime.BackgroundImage"), System.Drawing.Image)
        Me.PicTime.Location = New System.Drawing.Point(26, 3)
        Me.PicTime.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PicTime.Name = "PicTime"
        Me.PicTime.Size = New System.Drawing.Size(16, 16)
        Me.PicTime.TabIndex = 1
        Me.PicTime.TabStop = False
        '
        'ChkAlert
        '
        Me.ChkAlert.AutoSize = True
        Me.ChkAlert.Location = New System.Drawing.Point(65, 3)
        Me.ChkAlert.Name = "ChkAlert"
        Me.ChkAlert.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.ChkAlert.Size = New System.Drawing.Size(17, 18)
        Me.ChkAlert.TabIndex = 2
        Me.ChkAlert.UseVisualStyleBackColor = True
        '
        'PicAlert
        '
        Me.PicAlert.BackgroundImage = CType(resources.GetObject("PicAlert.BackgroundImage"), System.Drawing.Image)
        Me.PicAlert.Location = New System.Drawing.Point(88, 3)
        Me.PicAlert.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PicAlert.Name = "PicAlert"
        Me.PicAlert.Size = New System.Drawing.Size(16, 16)
        Me.PicAlert.TabIndex = 3
        Me.PicAlert.TabStop = False
        '
        'ChkParameter
        '
        Me.ChkParameter.AutoSize = True
        Me.ChkParameter.Location = New System.Drawing.Point(127, 3)
        Me.ChkParameter.Name = "ChkParameter"
        Me.ChkParameter.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.ChkParameter.Size = New System.Drawing.Size(17, 18)
        Me.ChkParameter.TabIndex = 6
        Me.ChkParameter.UseVisualStyleBackColor = True
        '
        'PicParameter
        '
        Me.PicParameter.BackgroundImage = CType(resources.GetObject("PicParameter.BackgroundImage"), System.Drawing.Image)
        Me.PicParameter.Location = New System.Drawing.Point(150, 3)
        Me.PicParameter.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PicParameter.Name = "PicParameter"
        Me.PicParameter.Size = New System.Drawing.Size(16, 16)
        Me.PicParameter.TabIndex = 7
        Me.PicParameter.TabStop = False
        '
        'ChkDelete
        '
        Me.ChkDelete.AutoSize = True
        Me.ChkDelete.Location = New System.Drawing.Point(189, 3)
        Me.ChkDelete.Name = "ChkDelete"
        Me.ChkDelete.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.ChkDelete.Size = New System.Drawing.Size(17, 18)
        Me.ChkDelete.TabIndex = 8
        Me.ChkDelete.UseVisualStyleBackColor = True
        '
        'PicDelete
        '
        Me.PicDelete.BackgroundImage = CType(resources.GetObject("PicDelete.BackgroundImage"), System.Drawing.Image)
        Me.PicDelete.Location = New System.Drawing.Point(212, 3)
        Me.PicDelete.Name = "PicDelete"
        Me.PicDelete.Size = New System.Drawing.Size(16, 16)
        Me.PicDelete.TabIndex = 9
        Me.PicDelete.TabStop = False
        '
        'PnlAPCRight
        '
        Me.PnlAPCRight.Controls.Add(Me.FlowPnlEventInfoRight)
        Me.PnlAPCRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlAPCRight.Location = New System.Drawing.Point(30, 0)
        Me.PnlAPCRight.Name = "PnlAPCRight"
        Me.PnlAPCRight.Size = New System.Drawing.Size(523, 711)
        Me.PnlAPCRight.TabIndex = 0
        '
        'FlowPnlEventInfoRight
        '
        Me.FlowPnlEventInfoRight.Controls.Add(Me.Panel1)
        Me.FlowPnlEventInfoRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowPnlEventInfoRight.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowPnlEventInfoRight.Location = New System.Drawing.Point(0, 0)
        Me.FlowPnlEventInfoRight.Name = "FlowPnlEventInfoRight"
        Me.FlowPnlEventInfoRight.Size = New System.Drawing.Size(523, 711)
        Me.FlowPnlEventInfoRight.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.ParaName)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.MinimumSize = New System.Drawing.Size(0, 26)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Panel1.Size = New System.Drawing.Size(210, 26)
        Me.Panel1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(118, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "ParameterValue"
        '
        'ParaName
        '
        Me.ParaName.Dock = System.Windows.Forms.DockStyle.Left
        Me.ParaName.Location = New System.Drawing.Point(0, 6)
        Me.ParaName.Name = "ParaName"
        Me.ParaName.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ParaName.Size = New System.Drawing.Size(118, 20)
        Me.ParaName.TabIndex = 0
        Me.ParaName.Text = "ParameterName"
        '
        'ToolTip
        '
        Me.ToolTip.AutomaticDelay = 1
        Me.ToolTip.AutoPopDelay = 5000
        Me.ToolTip.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ToolTip.InitialDelay = 1
        Me.ToolTip.ReshowDelay = 0
        '
        'FrmAPC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1097, 755)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmAPC"
        Me.Padding = New System.Windows.Forms.Padding(20)
        Me.Text = "FrmAPC"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PnlAPCListLeft.ResumeLayout(False)
        Me.PnlAPCEventHolder.ResumeLayout(False)
        Me.PnlAPCInfo.ResumeLayout(False)
        Me.PnlAPCInfo.PerformLayout()
        CType(Me.PicAPC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlAPCfilter.ResumeLayout(False)
        Me.PnlAPCfilter.PerformLayout()
        CType(Me.PicTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAlert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicParameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDelete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlAPCRight.ResumeLayout(False)
        Me.FlowPnlEventInfoRight.ResumeLayout(False)
        Me.FlowPnlEventInfoRight.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PnlAPCEventHolder As System.Windows.Forms.Panel
    Friend WithEvents PnlAPCInfo As System.Windows.Forms.Panel
    Friend WithEvents LblAPCName As System.Windows.Forms.Label
    Friend WithEvents LblAPCDate As System.Windows.Forms.Label
    Friend WithEvents PicAPC As System.Windows.Forms.PictureBox
    Friend WithEvents PnlAPCListLeft As System.Windows.Forms.Panel
    Friend WithEvents PnlAPCRight As System.Windows.Forms.Panel
    Friend WithEvents FlowPnlEventInfoRight As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ParaName As System.Windows.Forms.Label
    Friend WithEvents PnlAPCfilter As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ChkTime As System.Windows.Forms.CheckBox
    Friend WithEvents PicTime As System.Windows.Forms.PictureBox
    Friend WithEvents ChkAlert As System.Windows.Forms.CheckBox
    Friend WithEvents PicAlert As System.Windows.Forms.PictureBox
    Friend WithEvents ChkParameter As System.Windows.Forms.CheckBox
    Friend WithEvents PicParameter As System.Windows.Forms.PictureBox
    Friend WithEvents ChkDelete As System.Windows.Forms.CheckBox
    Friend WithEvents PicDelete As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
