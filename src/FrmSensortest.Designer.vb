<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSensortest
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
        Me.PnlMainButtons = New System.Windows.Forms.Panel
        Me.PnlStartButton = New System.Windows.Forms.Panel
        Me.BtnStart = New System.Windows.Forms.Button
        Me.PnlButtonCancel = New System.Windows.Forms.Panel
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.PnlCenterMain = New System.Windows.Forms.Panel
        Me.PnlBaroBackground = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LblTempValue = New System.Windows.Forms.Label
        Me.LblTempName = New System.Windows.Forms.Label
        Me.LblPressValue = New System.Windows.Forms.Label
        Me.LblPressName = New System.Windows.Forms.Label
        Me.LblBaroHeadline = New System.Windows.Forms.Label
        Me.PnlOccupier1 = New System.Windows.Forms.Panel
        Me.PnlWhiteFiller = New System.Windows.Forms.Panel
        Me.PnlProgessBar = New System.Windows.Forms.Panel
        Me.ProgBarState = New System.Windows.Forms.ProgressBar
        Me.PnlProgressText = New System.Windows.Forms.Panel
        Me.LblProgressStatus = New System.Windows.Forms.Label
        Me.PnlPictureHolder = New System.Windows.Forms.Panel
        Me.PnlPictures = New System.Windows.Forms.Panel
        Me.PnlTips = New System.Windows.Forms.Panel
        Me.TextBoxResults = New System.Windows.Forms.TextBox
        Me.PnlResultBackground = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.LblMICTestResultValue = New System.Windows.Forms.Label
        Me.LblMICtestResultName = New System.Windows.Forms.Label
        Me.LblBaroTestResultValue = New System.Windows.Forms.Label
        Me.LblBaroTestResultName = New System.Windows.Forms.Label
        Me.LblResult = New System.Windows.Forms.Label
        Me.PnlOccupier2 = New System.Windows.Forms.Panel
        Me.PnlMainButtons.SuspendLayout()
        Me.PnlStartButton.SuspendLayout()
        Me.PnlButtonCancel.SuspendLayout()
        Me.PnlCenterMain.SuspendLayout()
        Me.PnlBaroBackground.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PnlWhiteFiller.SuspendLayout()
        Me.PnlProgessBar.SuspendLayout()
        Me.PnlProgressText.SuspendLayout()
        Me.PnlPictureHolder.SuspendLayout()
        Me.PnlTips.SuspendLayout()
        Me.PnlResultBackground.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlMainButtons
        '
        Me.PnlMainButtons.Controls.Add(Me.PnlStartButton)
        Me.PnlMainButtons.Controls.Add(Me.PnlButtonCancel)
        Me.PnlMainButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlMainButtons.Location = New System.Drawing.Point(20, 533)
        Me.PnlMainButtons.Name = "PnlMainButtons"
        Me.PnlMainButtons.Size = New System.Drawing.Size(591, 49)
        Me.PnlMainButtons.TabIndex = 2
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
        'PnlCenterMain
        '
        Me.PnlCenterMain.AutoSize = True
        Me.PnlCenterMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlCenterMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlCenterMain.Controls.Add(Me.PnlResultBackground)
        Me.PnlCenterMain.Controls.Add(Me.PnlOccupier2)
        Me.PnlCenterMain.Controls.Add(Me.PnlBaroBackground)
        Me.PnlCenterMain.Controls.Add(Me.PnlOccupier1)
        Me.PnlCenterMain.Controls.Add(Me.PnlWhiteFiller)
        Me.PnlCenterMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlCenterMain.Location = New System.Drawing.Point(20, 20)
        Me.PnlCenterMain.Name = "PnlCenterMain"
        Me.PnlCenterMain.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.PnlCenterMain.Size = New System.Drawing.Size(591, 513)
        Me.PnlCenterMain.TabIndex = 1
        '
        'PnlBaroBackground
        '
        Me.PnlBaroBackground.BackColor = System.Drawing.Color.White
        Me.PnlBaroBackground.Controls.Add(Me.Panel1)
        Me.PnlBaroBackground.Controls.Add(Me.LblBaroHeadline)
        Me.PnlBaroBackground.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlBaroBackground.Location = New System.Drawing.Point(10, 415)
        Me.PnlBaroBackground.Name = "PnlBaroBackground"
        Me.PnlBaroBackground.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlBaroBackground.Size = New System.Drawing.Size(567, 42)
        Me.PnlBaroBackground.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LblTempValue)
        Me.Panel1.Controls.Add(Me.LblTempName)
        Me.Panel1.Controls.Add(Me.LblPressValue)
        Me.Panel1.Controls.Add(Me.LblPressName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(132, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(425, 22)
        Me.Panel1.TabIndex = 1
        '
        'LblTempValue
        '
        Me.LblTempValue.AutoSize = True
        Me.LblTempValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTempValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTempValue.Location = New System.Drawing.Point(271, 0)
        Me.LblTempValue.Name = "LblTempValue"
        Me.LblTempValue.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.LblTempValue.Size = New System.Drawing.Size(102, 18)
        Me.LblTempValue.TabIndex = 3
        Me.LblTempValue.Text = "TempValue"
        '
        'LblTempName
        '
        Me.LblTempName.AutoSize = True
        Me.LblTempName.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTempName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTempName.Location = New System.Drawing.Point(175, 0)
        Me.LblTempName.Name = "LblTempName"
        Me.LblTempName.Size = New System.Drawing.Size(96, 18)
        Me.LblTempName.TabIndex = 2
        Me.LblTempName.Text = "Temperature:"
        '
        'LblPressValue
        '
        Me.LblPressValue.AutoSize = True
        Me.LblPressValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblPressValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPressValue.Location = New System.Drawing.Point(72, 0)
        Me.LblPressValue.Name = "LblPressValue"
        Me.LblPressValue.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.LblPressValue.Size = New System.Drawing.Size(103, 18)
        Me.LblPressValue.TabIndex = 1
        Me.LblPressValue.Text = "PressValue"
        '
        'LblPressName
        '
        Me.LblPressName.AutoSize = True
        Me.LblPressName.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblPressName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPressName.Location = New System.Drawing.Point(0, 0)
        Me.LblPressName.Name = "LblPressName"
        Me.LblPressName.Size = New System.Drawing.Size(72, 18)
        Me.LblPressName.TabIndex = 0
        Me.LblPressName.Text = "Pressure:"
        '
        'LblBaroHeadline
        '
        Me.LblBaroHeadline.AutoSize = True
        Me.LblBaroHeadline.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblBaroHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBaroHeadline.Location = New System.Drawing.Point(10, 10)
        Me.LblBaroHeadline.Name = "LblBaroHeadline"
        Me.LblBaroHeadline.Padding = New System.Windows.Forms.Padding(0, 0, 30, 5)
        Me.LblBaroHeadline.Size = New System.Drawing.Size(122, 23)
        Me.LblBaroHeadline.TabIndex = 0
        Me.LblBaroHeadline.Text = "Barometer:"
        '
        'PnlOccupier1
        '
        Me.PnlOccupier1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlOccupier1.Location = New System.Drawing.Point(10, 410)
        Me.PnlOccupier1.Name = "PnlOccupier1"
        Me.PnlOccupier1.Size = New System.Drawing.Size(567, 5)
        Me.PnlOccupier1.TabIndex = 1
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
        Me.ProgBarState.BackColor = System.Drawing.Color.White
        Me.ProgBarState.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgBarState.Location = New System.Drawing.Point(10, 5)
        Me.ProgBarState.Maximum = 6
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
        'PnlResultBackground
        '
        Me.PnlResultBackground.BackColor = System.Drawing.Color.White
        Me.PnlResultBackground.Controls.Add(Me.Panel3)
        Me.PnlResultBackground.Controls.Add(Me.LblResult)
        Me.PnlResultBackground.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlResultBackground.Location = New System.Drawing.Point(10, 462)
        Me.PnlResultBackground.Name = "PnlResultBackground"
        Me.PnlResultBackground.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlResultBackground.Size = New System.Drawing.Size(567, 42)
        Me.PnlResultBackground.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.LblBaroTestResultValue)
        Me.Panel3.Controls.Add(Me.LblBaroTestResultName)
        Me.Panel3.Controls.Add(Me.LblMICTestResultValue)
        Me.Panel3.Controls.Add(Me.LblMICtestResultName)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(109, 10)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(448, 22)
        Me.Panel3.TabIndex = 1
        '
        'LblMICTestResultValue
        '
        Me.LblMICTestResultValue.AutoSize = True
        Me.LblMICTestResultValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblMICTestResultValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMICTestResultValue.Location = New System.Drawing.Point(63, 0)
        Me.LblMICTestResultValue.Name = "LblMICTestResultValue"
        Me.LblMICTestResultValue.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.LblMICTestResultValue.Size = New System.Drawing.Size(139, 18)
        Me.LblMICTestResultValue.TabIndex = 3
        Me.LblMICTestResultValue.Text = "MICTestResult"
        '
        'LblMICtestResultName
        '
        Me.LblMICtestResultName.AutoSize = True
        Me.LblMICtestResultName.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblMICtestResultName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMICtestResultName.Location = New System.Drawing.Point(0, 0)
        Me.LblMICtestResultName.Name = "LblMICtestResultName"
        Me.LblMICtestResultName.Size = New System.Drawing.Size(63, 18)
        Me.LblMICtestResultName.TabIndex = 2
        Me.LblMICtestResultName.Text = "MICtest:"
        '
        'LblBaroTestResultValue
        '
        Me.LblBaroTestResultValue.AutoSize = True
        Me.LblBaroTestResultValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblBaroTestResultValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBaroTestResultValue.Location = New System.Drawing.Point(313, 0)
        Me.LblBaroTestResultValue.Name = "LblBaroTestResultValue"
        Me.LblBaroTestResultValue.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.LblBaroTestResultValue.Size = New System.Drawing.Size(145, 18)
        Me.LblBaroTestResultValue.TabIndex = 1
        Me.LblBaroTestResultValue.Text = "BaroTestResult"
        '
        'LblBaroTestResultName
        '
        Me.LblBaroTestResultName.AutoSize = True
        Me.LblBaroTestResultName.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblBaroTestResultName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBaroTestResultName.Location = New System.Drawing.Point(202, 0)
        Me.LblBaroTestResultName.Name = "LblBaroTestResultName"
        Me.LblBaroTestResultName.Size = New System.Drawing.Size(111, 18)
        Me.LblBaroTestResultName.TabIndex = 0
        Me.LblBaroTestResultName.Text = "BarometerTest:"
        '
        'LblResult
        '
        Me.LblResult.AutoSize = True
        Me.LblResult.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblResult.Location = New System.Drawing.Point(10, 10)
        Me.LblResult.Name = "LblResult"
        Me.LblResult.Padding = New System.Windows.Forms.Padding(0, 0, 20, 5)
        Me.LblResult.Size = New System.Drawing.Size(99, 23)
        Me.LblResult.TabIndex = 0
        Me.LblResult.Text = "Ergebnis:"
        '
        'PnlOccupier2
        '
        Me.PnlOccupier2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlOccupier2.Location = New System.Drawing.Point(10, 457)
        Me.PnlOccupier2.Name = "PnlOccupier2"
        Me.PnlOccupier2.Size = New System.Drawing.Size(567, 5)
        Me.PnlOccupier2.TabIndex = 4
        '
        'FrmSensortest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(631, 587)
        Me.Controls.Add(Me.PnlMainButtons)
        Me.Controls.Add(Me.PnlCenterMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSensortest"
        Me.Padding = New System.Windows.Forms.Padding(20)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FrmSensortest"
        Me.PnlMainButtons.ResumeLayout(False)
        Me.PnlMainButtons.PerformLayout()
        Me.PnlStartButton.ResumeLayout(False)
        Me.PnlStartButton.PerformLayout()
        Me.PnlButtonCancel.ResumeLayout(False)
        Me.PnlCenterMain.ResumeLayout(False)
        Me.PnlCenterMain.PerformLayout()
        Me.PnlBaroBackground.ResumeLayout(False)
        Me.PnlBaroBackground.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PnlWhiteFiller.ResumeLayout(False)
        Me.PnlWhiteFiller.PerformLayout()
        Me.PnlProgessBar.ResumeLayout(False)
        Me.PnlProgressText.ResumeLayout(False)
        Me.PnlProgressText.PerformLayout()
        Me.PnlPictureHolder.ResumeLayout(False)
        Me.PnlTips.ResumeLayout(False)
        Me.PnlTips.PerformLayout()
        Me.PnlResultBackground.ResumeLayout(False)
        Me.PnlResultBackground.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PnlMainButtons As System.Windows.Forms.Panel
    Friend WithEvents PnlStartButton As System.Windows.Forms.Panel
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents PnlButtonCancel As System.Windows.Forms.Panel
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents PnlCenterMain As System.Windows.Forms.Panel
    Friend WithEvents PnlWhiteFiller As System.Windows.Forms.Panel
    Friend WithEvents PnlProgessBar As System.Windows.Forms.Panel
    Friend WithEvents ProgBarState As System.Windows.Forms.ProgressBar
    Friend WithEvents PnlProgressText As System.Windows.Forms.Panel
    Friend WithEvents LblProgressStatus As System.Windows.Forms.Label
    Friend WithEvents PnlPictureHolder As System.Windows.Forms.Panel
    Friend WithEvents PnlPictures As System.Windows.Forms.Panel
    Friend WithEvents PnlTips As System.Windows.Forms.Panel
    Friend WithEvents TextBoxResults As System.Windows.Forms.TextBox
    Friend WithEvents PnlBaroBackground As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblTempValue As System.Windows.Forms.Label
    Friend WithEvents LblTempName As System.Windows.Forms.Label
    Friend WithEvents LblPressValue As System.Windows.Forms.Label
    Friend WithEvents LblPressName As System.Windows.Forms.Label
    Friend WithEvents LblBaroHeadline As System.Windows.Forms.Label
    Friend WithEvents PnlOccupier1 As System.Windows.Forms.Panel
    Friend WithEvents PnlResultBackground As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents LblMICTestResultValue As System.Windows.Forms.Label
    Friend WithEvents LblMICtestResultName As System.Windows.Forms.Label
    Friend WithEvents LblBaroTestResultValue As System.Windows.Forms.Label
    Friend WithEvents LblBaroTestResultName As System.Windows.Forms.Label
    Friend WithEvents LblResult As System.Windows.Forms.Label
    Friend WithEvents PnlOccupier2 As System.Windows.Forms.Panel
End Class
