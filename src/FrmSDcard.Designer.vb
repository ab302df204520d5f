Partial Class FrmSDcard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' overrides the dispose method to close instance properly on dispose
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents InfoBox As System.Windows.Forms.TextBox
    Friend WithEvents PanelAdditional As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PnlInfo As System.Windows.Forms.Panel
    Friend WithEvents TextBoxInfo As System.Windows.Forms.TextBox
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PnlDown = New System.Windows.Forms.Panel
        Me.PnlButton = New System.Windows.Forms.Panel
        Me.BtnFinish = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.BtnClosebutton = New System.Windows.Forms.Button
        Me.BtnStart = New System.Windows.Forms.Button
        Me.PnlMiddle = New System.Windows.Forms.Panel
        Me.PanelContent = New System.Windows.Forms.Panel
        Me.ListView = New System.Windows.Forms.ListView
        Me.LblHead = New System.Windows.Forms.Label
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.InfoBox = New System.Windows.Forms.TextBox
        Me.PanelAdditional = New System.Windows.Forms.Panel
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.TextBoxInfo = New System.Windows.Forms.TextBox
        Me.PnlInfo = New System.Windows.Forms.Panel
        Me.PnlDown.SuspendLayout()
        Me.PnlButton.SuspendLayout()
        Me.PnlMiddle.SuspendLayout()
        Me.PanelContent.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PanelAdditional.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PnlInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlDown
        '
        Me.PnlDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlDown.AutoSize = True
        Me.PnlDown.Controls.Add(Me.PnlButton)
        Me.PnlDown.Location = New System.Drawing.Point(0, 378)
        Me.PnlDown.Name = "PnlDown"
        Me.PnlDown.Size = New System.Drawing.Size(517, 72)
        Me.PnlDown.TabIndex = 7
        '
        'PnlButton
        '
        Me.PnlButton.Controls.Add(Me.BtnFinish)
        Me.PnlButton.Controls.Add(Me.BtnCancel)
        Me.PnlButton.Controls.Add(Me.BtnOK)
        Me.PnlButton.Controls.Add(Me.BtnClosebutton)
        Me.PnlButton.Controls.Add(Me.BtnStart)
        Me.PnlButton.Location = New System.Drawing.Point(112, 16)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.Size = New System.Drawing.Size(293, 32)
        Me.PnlButton.TabIndex = 5
        '
        'BtnFinish
        '
        Me.BtnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFinish.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnFinish.Location = New System.Drawing.Point(83, 0)
        Me.BtnFinish.Name = "BtnFinish"
        Me.BtnFinish.Size = New System.Drawing.Size(134, 32)
        Me.BtnFinish.TabIndex = 1
        Me.BtnFinish.Tag = "39"
        Me.BtnFinish.Text = "finish"
        Me.BtnFinish.Visible = False
        '
        'BtnCancel
        '
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnCancel.Location = New System.Drawing.Point(25, 0)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(134, 32)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Tag = "53"
        Me.BtnCancel.Text = "cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        Me.BtnCancel.Visible = False
        '
        'BtnOK
        '
        Me.BtnOK.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnOK.Location = New System.Drawing.Point(134, 0)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(134, 32)
        Me.BtnOK.TabIndex = 0
        Me.BtnOK.Tag = "23"
        Me.BtnOK.Text = "ok"
        Me.BtnOK.Visible = False
        '
        'BtnClosebutton
        '
        Me.BtnClosebutton.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnClosebutton.Location = New System.Drawing.Point(159, 0)
        Me.BtnClosebutton.Name = "BtnClosebutton"
        Me.BtnClosebutton.Size = New System.Drawing.Size(134, 32)
        Me.BtnClosebutton.TabIndex = 3
        Me.BtnClosebutton.Tag = "39"
        Me.BtnClosebutton.Text = "close"
        Me.BtnClosebutton.Visible = False
        '
        'BtnStart
        '
        Me.BtnStart.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnStart.Location = New System.Drawing.Point(0, 0)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(134, 32)
        Me.BtnStart.TabIndex = 2
        Me.BtnStart.Tag = "23"
        Me.BtnStart.Text = "start"
        Me.BtnStart.Visible = False
        '
        'PnlMiddle
        '
        Me.PnlMiddle.AutoSize = True
        Me.PnlMiddle.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlMiddle.Controls.Add(Me.PanelContent)
        Me.PnlMiddle.Location = New System.Drawing.Point(0, 0)
        Me.PnlMiddle.Name = "PnlMiddle"
        Me.PnlMiddle.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlMiddle.Size = New System.Drawing.Size(516, 379)
        Me.PnlMiddle.TabIndex = 0
        '
        'PanelContent
        '
        Me.PanelContent.AutoSize = True
        Me.PanelContent.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelContent.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelContent.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelContent.Controls.Add(Me.PnlInfo)
        Me.PanelContent.Controls.Add(Me.ListView)
        Me.PanelContent.Controls.Add(Me.LblHead)
        Me.PanelContent.Location = New System.Drawing.Point(13, 13)
        Me.PanelContent.MaximumSize = New System.Drawing.Size(0, 353)
        Me.PanelContent.Name = "PanelContent"
        Me.PanelContent.Size = New System.Drawing.Size(490, 353)
        Me.PanelContent.TabIndex = 8
        '
        'ListView
        '
        Me.ListView.AllowColumnReorder = True
        Me.ListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView.CheckBoxes = True
        Me.ListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView.FullRowSelect = True
        Me.ListView.GridLines = True
        Me.ListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ListView.Location = New System.Drawing.Point(0, 51)
        Me.ListView.MinimumSize = New System.Drawing.Size(483, 0)
        Me.ListView.MultiSelect = False
        Me.ListView.Name = "ListView"
        Me.ListView.ShowGroups = False
        Me.ListView.Size = New System.Drawing.Size(483, 295)
        Me.ListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView.TabIndex = 7
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'LblHead
        '
        Me.LblHead.AutoSize = True
        Me.LblHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHead.Location = New System.Drawing.Point(3, 8)
        Me.LblHead.Name = "LblHead"
        Me.LblHead.Size = New System.Drawing.Size(87, 18)
        Me.LblHead.TabIndex = 0
        Me.LblHead.Text = "lblheadline"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 2)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(15, 0)
        Me.StatusStrip1.Stretch = False
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 0)
        Me.ToolStripStatusLabel1.Visible = False
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 15)
        Me.ToolStripProgressBar1.Visible = False
        '
        'InfoBox
        '
        Me.InfoBox.AcceptsReturn = True
        Me.InfoBox.BackColor = System.Drawing.SystemColors.Control
        Me.InfoBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.InfoBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoBox.Location = New System.Drawing.Point(0, 0)
        Me.InfoBox.Multiline = True
        Me.InfoBox.Name = "InfoBox"
        Me.InfoBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.InfoBox.Size = New System.Drawing.Size(516, 133)
        Me.InfoBox.TabIndex = 6
        '
        'PanelAdditional
        '
        Me.PanelAdditional.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelAdditional.AutoSize = True
        Me.PanelAdditional.Controls.Add(Me.InfoBox)
        Me.PanelAdditional.Location = New System.Drawing.Point(0, 456)
        Me.PanelAdditional.MinimumSize = New System.Drawing.Size(0, 133)
        Me.PanelAdditional.Name = "PanelAdditional"
        Me.PanelAdditional.Size = New System.Drawing.Size(516, 133)
        Me.PanelAdditional.TabIndex = 8
        '
        'PanelBottom
        '
        Me.PanelBottom.AutoSize = True
        Me.PanelBottom.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelBottom.Controls.Add(Me.StatusStrip1)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 605)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(516, 2)
        Me.PanelBottom.TabIndex = 9
        '
        'TextBoxInfo
        '
        Me.TextBoxInfo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TextBoxInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxInfo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBoxInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxInfo.Location = New System.Drawing.Point(6, 3)
        Me.TextBoxInfo.Multiline = True
        Me.TextBoxInfo.Name = "TextBoxInfo"
        Me.TextBoxInfo.ReadOnly = True
        Me.TextBoxInfo.Size = New System.Drawing.Size(474, 53)
        Me.TextBoxInfo.TabIndex = 8
        Me.TextBoxInfo.Text = "Info Text"
        '
        'PnlInfo
        '
        Me.PnlInfo.Controls.Add(Me.TextBoxInfo)
        Me.PnlInfo.Location = New System.Drawing.Point(0, 29)
        Me.PnlInfo.Name = "PnlInfo"
        Me.PnlInfo.Size = New System.Drawing.Size(483, 63)
        Me.PnlInfo.TabIndex = 9
        Me.PnlInfo.Visible = False
        '
        'FrmSDcard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(516, 607)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelAdditional)
        Me.Controls.Add(Me.PnlDown)
        Me.Controls.Add(Me.PnlMiddle)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(524, 479)
        Me.Name = "FrmSDcard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DATAbox"
        Me.PnlDown.ResumeLayout(False)
        Me.PnlButton.ResumeLayout(False)
        Me.PnlMiddle.ResumeLayout(False)
        Me.PnlMiddle.PerformLayout()
        Me.PanelContent.ResumeLayout(False)
        Me.PanelContent.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PanelAdditional.ResumeLayout(False)
        Me.PanelAdditional.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.PnlInfo.ResumeLayout(False)
        Me.PnlInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents LblHead As System.Windows.Forms.Label
    Friend WithEvents PnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents BtnFinish As System.Windows.Forms.Button
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents BtnClosebutton As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents PnlDown As System.Windows.Forms.Panel
    Friend WithEvents PanelContent As System.Windows.Forms.Panel
    Friend WithEvents PnlButton As System.Windows.Forms.Panel
End Class
