<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOverpressure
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
        Me.PnlCenterMain = New System.Windows.Forms.Panel
        Me.PnlWhiteFiller = New System.Windows.Forms.Panel
        Me.PnlProgessBar = New System.Windows.Forms.Panel
        Me.ProgBarState = New System.Windows.Forms.ProgressBar
        Me.PnlProgressText = New System.Windows.Forms.Panel
        Me.LblProgressStatus = New System.Windows.Forms.Label
        Me.PnlPictureHolder = New System.Windows.Forms.Panel
        Me.PnlPictures = New System.Windows.Forms.Panel
        Me.PnlTips = New System.Windows.Forms.Panel
        Me.TextBoxResults = New System.Windows.Forms.TextBox
        Me.PnlMainButtons = New System.Windows.Forms.Panel
        Me.PnlStartButton = New System.Windows.Forms.Panel
        Me.BtnStart = New System.Windows.Forms.Button
        Me.PnlButtonCancel = New System.Windows.Forms.Panel
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.PnlCenterMain.SuspendLayout()
        Me.PnlWhiteFiller.SuspendLayout()
        Me.PnlProgessBar.SuspendLayout()
        Me.PnlProgressText.SuspendLayout()
        Me.PnlPictureHolder.SuspendLayout()
        Me.PnlTips.SuspendLayout()
        Me.PnlMainButtons.SuspendLayout()
        Me.PnlStartButton.SuspendLayout()
        Me.PnlButtonCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlCenterMain
        '
        Me.PnlCenterMain.AutoSize = True
        Me.PnlCenterMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlCenterMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlCenterMain.Controls.Add(Me.PnlWhiteFiller)
        Me.PnlCenterMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlCenterMain.Location = New System.Drawing.Point(20, 20)
        Me.PnlCenterMain.Name = "PnlCenterMain"
        Me.PnlCenterMain.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.PnlCenterMain.Size = New System.Drawing.Size(591, 419)
        Me.PnlCenterMain.TabIndex = 0
        '
        'PnlWhiteFiller
        '
        Me.PnlWhiteFiller.AutoSize = True
        Me.PnlWhiteFiller.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlWhiteFiller.BackColor = System.Drawing.Color.White
        Me.PnlWhiteFiller.Controls.Add(Me.PnlProgessBar)
        Me.PnlWhiteFiller.Controls.Add(Me.PnlProgressText)
        Me.PnlWhiteFiller.Controls.Add(Me.PnlPictureHolder)
        Me.PnlWhiteFiller.Controls.Add(Me.PnlTips)
        Me.PnlWhiteFiller.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlWhiteFiller.Location = New System.Drawing.Point(10, 5)
        Me.PnlWhiteFiller.MinimumSize = New System.Drawing.Size(405, 32)
        Me.PnlWhiteFiller.Name = "PnlWhiteFiller"
        Me.PnlWhiteFiller.Padding = New System.Windows.Forms.Padding(10, 11, 10, 10)
        Me.PnlWhiteFiller.Size = New System.Drawing.Size(567, 405)
        Me.PnlWhiteFiller.TabIndex = 0
        '
        'PnlProgessBar
        '
        Me.PnlProgessBar.AutoSize = True
        Me.PnlProgessBar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlProgessBar.Controls.Add(Me.ProgBarState)
        Me.PnlProgessBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlProgessBar.Location = New System.Drawing.Point(10, 362)
        Me.PnlProgessBar.Name = "PnlProgessBar"
        Me.PnlProgessBar.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me.PnlProgessBar.Size = New System.Drawing.Size(547, 33)
        Me.PnlProgessBar.TabIndex = 0
        '
        'ProgBarState
        '
        Me.ProgBarState.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgBarState.Location = New System.Drawing.Point(10, 5)
        Me.ProgBarState.Maximum = 5
        Me.ProgBarState.Name = "ProgBarState"
        Me.ProgBarState.Size = New System.Drawing.Size(527, 18)
        Me.ProgBarState.Step = 1
        Me.ProgBarState.TabIndex = 0
        '
        'PnlProgressText
        '
        Me.PnlProgressText.AutoSize = True
        Me.PnlProgressText.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlProgressText.Controls.Add(Me.LblProgressStatus)
        Me.PnlProgressText.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlProgressText.Location = New System.Drawing.Point(10, 334)
        Me.PnlProgressText.Name = "PnlProgressText"
        Me.PnlProgressText.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.PnlProgressText.Size = New System.Drawing.Size(547, 28)
        Me.PnlProgressText.TabIndex = 0
        '
        'LblProgressStatus
        '
        Me.LblProgressStatus.AutoSize = True
        Me.LblProgressStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblProgressStatus.Location = New System.Drawing.Point(10, 10)
        Me.LblProgressStatus.Name = "LblProgressStatus"
        Me.LblProgressStatus.Size = New System.Drawing.Size(38, 13)
        Me.LblProgressStatus.TabIndex = 0
        Me.LblProgressStatus.Text = "Ready"
        '
        'PnlPictureHolder
        '
        Me.PnlPictureHolder.AutoSize = True
        Me.PnlPictureHolder.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlPictureHolder.Controls.Add(Me.PnlPictures)
        Me.PnlPictureHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlPictureHolder.Location = New System.Drawing.Point(10, 110)
        Me.PnlPictureHolder.Name = "PnlPictureHolder"
        Me.PnlPictureHolder.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlPictureHolder.Size = New System.Drawing.Size(547, 224)
        Me.PnlPictureHolder.TabIndex = 0
        '
        'PnlPictures
        '
        Me.PnlPictures.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlPictures.Location = New System.Drawing.Point(10, 10)
        Me.PnlPictures.Name = "PnlPictures"
        Me.PnlPictures.Size = New System.Drawing.Size(527, 204)
        Me.PnlPictures.TabIndex = 0
        '
        'PnlTips
        '
        Me.PnlTips.AutoSize = True
        Me.PnlTips.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlTips.Controls.Add(Me.TextBoxResults)
        Me.PnlTips.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTips.Location = New System.Drawing.Point(10, 11)
        Me.PnlTips.Name = "PnlTips"
        Me.PnlTips.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.PnlTips.Size = New System.Drawing.Size(547, 99)
        Me.PnlTips.TabIndex = 0
        '
        'TextBoxResults
        '
        Me.TextBoxResults.BackColor = System.Drawing.Color.White
        Me.TextBoxResults.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxResults.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBoxResults.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxResults.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxResults.Location = New System.Drawing.Point(10, 10)
        Me.TextBoxResults.Multiline = True
        Me.TextBoxResults.Name = "TextBoxResults"
        Me.TextBoxResults.ReadOnly = True
        Me.TextBoxResults.Size = New System.Drawing.Size(527, 84)
        Me.TextBoxResults.TabIndex = 0
        Me.TextBoxResults.Text = "How to do..."
        '
        'PnlMainButtons
        '
        Me.PnlMainButtons.Controls.Add(Me.PnlStartButton)
        Me.PnlMainButtons.Controls.Add(Me.PnlButtonCancel)
        Me.PnlMainButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlMainButtons.Location = New System.Drawing.Point(20, 439)
        Me.PnlMainButtons.Name = "PnlMainButtons"
        Me.PnlMainButtons.Size = New System.Drawing.Size(591, 49)
        Me.PnlMainButtons.TabIndex = 0
        '
        'PnlStartButton
        '
        Me.PnlStartButton.AutoSize = True
        Me.PnlStartButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlStartButton.Controls.Add(Me.BtnStart)
        Me.PnlStartButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlStartButton.Location = New System.Drawing.Point(367, 0)
        Me.PnlStartButton.Name = "PnlStartButton"
        Me.PnlStartButton.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlStartButton.Size = New System.Drawing.Size(115, 49)
        Me.PnlStartButton.TabIndex = 1
        '
        'BtnStart
        '
        Me.BtnStart.AutoSize = True
        Me.BtnStart.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnStart.Location = New System.Drawing.Point(10, 10)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(95, 29)
        Me.BtnStart.TabIndex = 1
        Me.BtnStart.Text = "Start"
        Me.BtnStart.UseVisualStyleBackColor = True
        '
        'PnlButtonCancel
        '
        Me.PnlButtonCancel.AutoSize = True
        Me.PnlButtonCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlButtonCancel.Controls.Add(Me.BtnCancel)
        Me.PnlButtonCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlButtonCancel.Location = New System.Drawing.Point(482, 0)
        Me.PnlButtonCancel.Name = "PnlButtonCancel"
        Me.PnlButtonCancel.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlButtonCancel.Size = New System.Drawing.Size(109, 49)
        Me.PnlButtonCancel.TabIndex = 0
        '
        'BtnCancel
        '
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnCancel.Location = New System.Drawing.Point(10, 10)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(89, 29)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'FrmOverpressure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(631, 496)
        Me.Controls.Add(Me.PnlMainButtons)
        Me.Controls.Add(Me.PnlCenterMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOverpressure"
        Me.Padding = New System.Windows.Forms.Padding(20)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FrmOverpressure"
        Me.PnlCenterMain.ResumeLayout(False)
        Me.PnlCenterMain.PerformLayout()
        Me.PnlWhiteFiller.ResumeLayout(False)
        Me.PnlWhiteFiller.PerformLayout()
        Me.PnlProgessBar.ResumeLayout(False)
        Me.PnlProgressText.ResumeLayout(False)
        Me.PnlProgressText.PerformLayout()
        Me.PnlPictureHolder.ResumeLayout(False)
        Me.PnlTips.ResumeLayout(False)
        Me.PnlTips.PerformLayout()
        Me.PnlMainButtons.ResumeLayout(False)
        Me.PnlMainButtons.PerformLayout()
        Me.PnlStartButton.ResumeLayout(False)
        Me.PnlStartButton.PerformLayout()
        Me.PnlButtonCancel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PnlCenterMain As System.Windows.Forms.Panel
    Friend WithEvents PnlWhiteFiller As System.Windows.Forms.Panel
    Friend WithEvents PnlMainButtons As System.Windows.Forms.Panel
    Friend WithEvents PnlStartButton As System.Windows.Forms.Panel
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents PnlButtonCancel As System.Windows.Forms.Panel
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents PnlTips As System.Windows.Forms.Panel
    Friend WithEvents PnlPictureHolder As System.Windows.Forms.Panel
    Friend WithEvents PnlProgessBar As System.Windows.Forms.Panel
    Friend WithEvents ProgBarState As System.Windows.Forms.ProgressBar
    Friend WithEvents PnlProgressText As System.Windows.Forms.Panel
    Friend WithEvents LblProgressStatus As System.Windows.Forms.Label
    Friend WithEvents TextBoxResults As System.Windows.Forms.TextBox
    Friend WithEvents PnlPictures As System.Windows.Forms.Panel
End Class
