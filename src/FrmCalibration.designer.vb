<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCalibration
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
        Me.PnlCalibration = New System.Windows.Forms.Panel
        Me.PnlCalibrationContent = New System.Windows.Forms.Panel
        Me.PnlCalibrationValues = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LblCalibrationDemandUnit = New System.Windows.Forms.Label
        Me.LblCalibrationDemandValue = New System.Windows.Forms.Label
        Me.LblCalibrationDemandCap = New System.Windows.Forms.Label
        Me.LblCalibDemandValueText = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PnlCalibrationActualValue = New System.Windows.Forms.Panel
        Me.LblCalibrationActualUnit = New System.Windows.Forms.Label
        Me.LblCalibrationActualValue = New System.Windows.Forms.Label
        Me.LblCalibrationActualCap = New System.Windows.Forms.Label
        Me.LblCalibActualValueText = New System.Windows.Forms.Label
        Me.PnlCalibrationStateHolder = New System.Windows.Forms.Panel
        Me.LblCalibrationState = New System.Windows.Forms.Label
        Me.BtnCalibrationStart = New System.Windows.Forms.Button
        Me.PnlCalibrationLbl = New System.Windows.Forms.Panel
        Me.LblCalibration = New System.Windows.Forms.Label
        Me.PnlADCValues = New System.Windows.Forms.Panel
        Me.PnlADCValuesFiller = New System.Windows.Forms.Panel
        Me.PnlMotor = New System.Windows.Forms.Panel
        Me.LblMotorUnit = New System.Windows.Forms.Label
        Me.LblMotorValue = New System.Windows.Forms.Label
        Me.LblMotorCap = New System.Windows.Forms.Label
        Me.CboPressure = New System.Windows.Forms.ComboBox
        Me.PnlADCPressureLbl = New System.Windows.Forms.Panel
        Me.LblPressure = New System.Windows.Forms.Label
        Me.PnlCenterMain.SuspendLayout()
        Me.PnlCalibration.SuspendLayout()
        Me.PnlCalibrationContent.SuspendLayout()
        Me.PnlCalibrationValues.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PnlCalibrationActualValue.SuspendLayout()
        Me.PnlCalibrationStateHolder.SuspendLayout()
        Me.PnlCalibrationLbl.SuspendLayout()
        Me.PnlADCValues.SuspendLayout()
        Me.PnlADCValuesFiller.SuspendLayout()
        Me.PnlMotor.SuspendLayout()
        Me.PnlADCPressureLbl.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlCenterMain
        '
        Me.PnlCenterMain.AutoSize = True
        Me.PnlCenterMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlCenterMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlCenterMain.Controls.Add(Me.PnlCalibration)
        Me.PnlCenterMain.Controls.Add(Me.PnlADCValues)
        Me.PnlCenterMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlCenterMain.Location = New System.Drawing.Point(20, 20)
        Me.PnlCenterMain.Name = "PnlCenterMain"
        Me.PnlCenterMain.Size = New System.Drawing.Size(654, 109)
        Me.PnlCenterMain.TabIndex = 1
        '
        'PnlCalibration
        '
        Me.PnlCalibration.Controls.Add(Me.PnlCalibrationContent)
        Me.PnlCalibration.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlCalibration.Location = New System.Drawing.Point(0, 55)
        Me.PnlCalibration.Name = "PnlCalibration"
        Me.PnlCalibration.Padding = New System.Windows.Forms.Padding(10, 0, 10, 5)
        Me.PnlCalibration.Size = New System.Drawing.Size(650, 50)
        Me.PnlCalibration.TabIndex = 11
        '
        'PnlCalibrationContent
        '
        Me.PnlCalibrationContent.BackColor = System.Drawing.Color.White
        Me.PnlCalibrationContent.Controls.Add(Me.PnlCalibrationValues)
        Me.PnlCalibrationContent.Controls.Add(Me.PnlCalibrationStateHolder)
        Me.PnlCalibrationContent.Controls.Add(Me.BtnCalibrationStart)
        Me.PnlCalibrationContent.Controls.Add(Me.PnlCalibrationLbl)
        Me.PnlCalibrationContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlCalibrationContent.Location = New System.Drawing.Point(10, 0)
        Me.PnlCalibrationContent.MinimumSize = New System.Drawing.Size(405, 32)
        Me.PnlCalibrationContent.Name = "PnlCalibrationContent"
        Me.PnlCalibrationContent.Padding = New System.Windows.Forms.Padding(10, 11, 10, 10)
        Me.PnlCalibrationContent.Size = New System.Drawing.Size(630, 45)
        Me.PnlCalibrationContent.TabIndex = 10
        '
        'PnlCalibrationValues
        '
        Me.PnlCalibrationValues.Controls.Add(Me.Panel1)
        Me.PnlCalibrationValues.Controls.Add(Me.LblCalibDemandValueText)
        Me.PnlCalibrationValues.Controls.Add(Me.Panel3)
        Me.PnlCalibrationValues.Controls.Add(Me.PnlCalibrationActualValue)
        Me.PnlCalibrationValues.Controls.Add(Me.LblCalibActualValueText)
        Me.PnlCalibrationValues.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlCalibrationValues.Location = New System.Drawing.Point(242, 11)
        Me.PnlCalibrationValues.Name = "PnlCalibrationValues"
        Me.PnlCalibrationValues.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.PnlCalibrationValues.Size = New System.Drawing.Size(513, 24)
        Me.PnlCalibrationValues.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LblCalibrationDemandUnit)
        Me.Panel1.Controls.Add(Me.LblCalibrationDemandValue)
        Me.Panel1.Controls.Add(Me.LblCalibrationDemandCap)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(277, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(137, 19)
        Me.Panel1.TabIndex = 8
        '
        'LblCalibrationDemandUnit
        '
        Me.LblCalibrationDemandUnit.AutoSize = True
        Me.LblCalibrationDemandUnit.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibrationDemandUnit.Location = New System.Drawing.Point(78, 0)
        Me.LblCalibrationDemandUnit.Name = "LblCalibrationDemandUnit"
        Me.LblCalibrationDemandUnit.Size = New System.Drawing.Size(22, 13)
        Me.LblCalibrationDemandUnit.TabIndex = 2
        Me.LblCalibrationDemandUnit.Text = "mV"
        '
        'LblCalibrationDemandValue
        '
        Me.LblCalibrationDemandValue.AutoSize = True
        Me.LblCalibrationDemandValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibrationDemandValue.Location = New System.Drawing.Point(44, 0)
        Me.LblCalibrationDemandValue.Name = "LblCalibrationDemandValue"
        Me.LblCalibrationDemandValue.Size = New System.Drawing.Size(34, 13)
        Me.LblCalibrationDemandValue.TabIndex = 1
        Me.LblCalibrationDemandValue.Text = "Value"
        '
        'LblCalibrationDemandCap
        '
        Me.LblCalibrationDemandCap.AutoSize = True
        Me.LblCalibrationDemandCap.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibrationDemandCap.Location = New System.Drawing.Point(0, 0)
        Me.LblCalibrationDemandCap.Name = "LblCalibrationDemandCap"
        Me.LblCalibrationDemandCap.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.LblCalibrationDemandCap.Size = New System.Drawing.Size(44, 13)
        Me.LblCalibrationDemandCap.TabIndex = 0
        Me.LblCalibrationDemandCap.Text = "Motor"
        '
        'LblCalibDemandValueText
        '
        Me.LblCalibDemandValueText.AutoSize = True
        Me.LblCalibDemandValueText.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibDemandValueText.Location = New System.Drawing.Point(194, 5)
        Me.LblCalibDemandValueText.Name = "LblCalibDemandValueText"
        Me.LblCalibDemandValueText.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.LblCalibDemandValueText.Size = New System.Drawing.Size(83, 13)
        Me.LblCalibDemandValueText.TabIndex = 1
        Me.LblCalibDemandValueText.Text = "Demand Value:"
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(184, 5)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(10, 19)
        Me.Panel3.TabIndex = 9
        '
        'PnlCalibrationActualValue
        '
        Me.PnlCalibrationActualValue.Controls.Add(Me.LblCalibrationActualUnit)
        Me.PnlCalibrationActualValue.Controls.Add(Me.LblCalibrationActualValue)
        Me.PnlCalibrationActualValue.Controls.Add(Me.LblCalibrationActualCap)
        Me.PnlCalibrationActualValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlCalibrationActualValue.Location = New System.Drawing.Point(73, 5)
        Me.PnlCalibrationActualValue.Name = "PnlCalibrationActualValue"
        Me.PnlCalibrationActualValue.Size = New System.Drawing.Size(111, 19)
        Me.PnlCalibrationActualValue.TabIndex = 7
        '
        'LblCalibrationActualUnit
        '
        Me.LblCalibrationActualUnit.AutoSize = True
        Me.LblCalibrationActualUnit.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibrationActualUnit.Location = New System.Drawing.Point(78, 0)
        Me.LblCalibrationActualUnit.Name = "LblCalibrationActualUnit"
        Me.LblCalibrationActualUnit.Size = New System.Drawing.Size(22, 13)
        Me.LblCalibrationActualUnit.TabIndex = 2
        Me.LblCalibrationActualUnit.Text = "mV"
        '
        'LblCalibrationActualValue
        '
        Me.LblCalibrationActualValue.AutoSize = True
        Me.LblCalibrationActualValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibrationActualValue.Location = New System.Drawing.Point(44, 0)
        Me.LblCalibrationActualValue.Name = "LblCalibrationActualValue"
        Me.LblCalibrationActualValue.Size = New System.Drawing.Size(34, 13)
        Me.LblCalibrationActualValue.TabIndex = 1
        Me.LblCalibrationActualValue.Text = "Value"
        '
        'LblCalibrationActualCap
        '
        Me.LblCalibrationActualCap.AutoSize = True
        Me.LblCalibrationActualCap.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibrationActualCap.Location = New System.Drawing.Point(0, 0)
        Me.LblCalibrationActualCap.Name = "LblCalibrationActualCap"
        Me.LblCalibrationActualCap.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.LblCalibrationActualCap.Size = New System.Drawing.Size(44, 13)
        Me.LblCalibrationActualCap.TabIndex = 0
        Me.LblCalibrationActualCap.Text = "Motor"
        '
        'LblCalibActualValueText
        '
        Me.LblCalibActualValueText.AutoSize = True
        Me.LblCalibActualValueText.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibActualValueText.Location = New System.Drawing.Point(0, 5)
        Me.LblCalibActualValueText.Name = "LblCalibActualValueText"
        Me.LblCalibActualValueText.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.LblCalibActualValueText.Size = New System.Drawing.Size(73, 13)
        Me.LblCalibActualValueText.TabIndex = 0
        Me.LblCalibActualValueText.Text = "Actual Value:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'PnlCalibrationStateHolder
        '
        Me.PnlCalibrationStateHolder.AutoSize = True
        Me.PnlCalibrationStateHolder.Controls.Add(Me.LblCalibrationState)
        Me.PnlCalibrationStateHolder.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlCalibrationStateHolder.Location = New System.Drawing.Point(151, 11)
        Me.PnlCalibrationStateHolder.Name = "PnlCalibrationStateHolder"
        Me.PnlCalibrationStateHolder.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.PnlCalibrationStateHolder.Size = New System.Drawing.Size(91, 24)
        Me.PnlCalibrationStateHolder.TabIndex = 10
        '
        'LblCalibrationState
        '
        Me.LblCalibrationState.AutoSize = True
        Me.LblCalibrationState.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibrationState.Location = New System.Drawing.Point(0, 5)
        Me.LblCalibrationState.Name = "LblCalibrationState"
        Me.LblCalibrationState.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LblCalibrationState.Size = New System.Drawing.Size(91, 13)
        Me.LblCalibrationState.TabIndex = 2
        Me.LblCalibrationState.Text = "CalibrationState"
        '
        'BtnCalibrationStart
        '
        Me.BtnCalibrationStart.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnCalibrationStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnCalibrationStart.Location = New System.Drawing.Point(71, 11)
        Me.BtnCalibrationStart.Name = "BtnCalibrationStart"
        Me.BtnCalibrationStart.Size = New System.Drawing.Size(80, 24)
        Me.BtnCalibrationStart.TabIndex = 8
        Me.BtnCalibrationStart.Text = "Start"
        '
        'PnlCalibrationLbl
        '
        Me.PnlCalibrationLbl.AutoSize = True
        Me.PnlCalibrationLbl.Controls.Add(Me.LblCalibration)
        Me.PnlCalibrationLbl.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlCalibrationLbl.Location = New System.Drawing.Point(10, 11)
        Me.PnlCalibrationLbl.Name = "PnlCalibrationLbl"
        Me.PnlCalibrationLbl.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.PnlCalibrationLbl.Size = New System.Drawing.Size(61, 24)
        Me.PnlCalibrationLbl.TabIndex = 11
        '
        'LblCalibration
        '
        Me.LblCalibration.AutoSize = True
        Me.LblCalibration.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCalibration.Location = New System.Drawing.Point(0, 5)
        Me.LblCalibration.Name = "LblCalibration"
        Me.LblCalibration.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.LblCalibration.Size = New System.Drawing.Size(61, 13)
        Me.LblCalibration.TabIndex = 5
        Me.LblCalibration.Text = "Calibration"
        '
        'PnlADCValues
        '
        Me.PnlADCValues.Controls.Add(Me.PnlADCValuesFiller)
        Me.PnlADCValues.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlADCValues.Location = New System.Drawing.Point(0, 0)
        Me.PnlADCValues.Name = "PnlADCValues"
        Me.PnlADCValues.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.PnlADCValues.Size = New System.Drawing.Size(650, 55)
        Me.PnlADCValues.TabIndex = 4
        '
        'PnlADCValuesFiller
        '
        Me.PnlADCValuesFiller.BackColor = System.Drawing.Color.White
        Me.PnlADCValuesFiller.Controls.Add(Me.PnlMotor)
        Me.PnlADCValuesFiller.Controls.Add(Me.CboPressure)
        Me.PnlADCValuesFiller.Controls.Add(Me.PnlADCPressureLbl)
        Me.PnlADCValuesFiller.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlADCValuesFiller.Location = New System.Drawing.Point(10, 5)
        Me.PnlADCValuesFiller.MinimumSize = New System.Drawing.Size(405, 32)
        Me.PnlADCValuesFiller.Name = "PnlADCValuesFiller"
        Me.PnlADCValuesFiller.Padding = New System.Windows.Forms.Padding(10, 11, 10, 10)
        Me.PnlADCValuesFiller.Size = New System.Drawing.Size(630, 45)
        Me.PnlADCValuesFiller.TabIndex = 10
        '
        'PnlMotor
        '
        Me.PnlMotor.Controls.Add(Me.LblMotorUnit)
        Me.PnlMotor.Controls.Add(Me.LblMotorValue)
        Me.PnlMotor.Controls.Add(Me.LblMotorCap)
        Me.PnlMotor.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlMotor.Location = New System.Drawing.Point(151, 11)
        Me.PnlMotor.Name = "PnlMotor"
        Me.PnlMotor.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.PnlMotor.Size = New System.Drawing.Size(137, 24)
        Me.PnlMotor.TabIndex = 7
        '
        'LblMotorUnit
        '
        Me.LblMotorUnit.AutoSize = True
        Me.LblMotorUnit.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblMotorUnit.Location = New System.Drawing.Point(78, 5)
        Me.LblMotorUnit.Name = "LblMotorUnit"
        Me.LblMotorUnit.Size = New System.Drawing.Size(22, 13)
        Me.LblMotorUnit.TabIndex = 2
        Me.LblMotorUnit.Text = "mV"
        '
        'LblMotorValue
        '
        Me.LblMotorValue.AutoSize = True
        Me.LblMotorValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblMotorValue.Location = New System.Drawing.Point(44, 5)
        Me.LblMotorValue.Name = "LblMotorValue"
        Me.LblMotorValue.Size = New System.Drawing.Size(34, 13)
        Me.LblMotorValue.TabIndex = 1
        Me.LblMotorValue.Text = "Value"
        '
        'LblMotorCap
        '
        Me.LblMotorCap.AutoSize = True
        Me.LblMotorCap.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblMotorCap.Location = New System.Drawing.Point(0, 5)
        Me.LblMotorCap.Name = "LblMotorCap"
        Me.LblMotorCap.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LblMotorCap.Size = New System.Drawing.Size(44, 13)
        Me.LblMotorCap.TabIndex = 0
        Me.LblMotorCap.Text = "Motor"
        '
        'CboPressure
        '
        Me.CboPressure.Dock = System.Windows.Forms.DockStyle.Left
        Me.CboPressure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPressure.Location = New System.Drawing.Point(71, 11)
        Me.CboPressure.Name = "CboPressure"
        Me.CboPressure.Size = New System.Drawing.Size(80, 21)
        Me.CboPressure.TabIndex = 6
        '
        'PnlADCPressureLbl
        '
        Me.PnlADCPressureLbl.Controls.Add(Me.LblPressure)
        Me.PnlADCPressureLbl.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlADCPressureLbl.Location = New System.Drawing.Point(10, 11)
        Me.PnlADCPressureLbl.Name = "PnlADCPressureLbl"
        Me.PnlADCPressureLbl.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.PnlADCPressureLbl.Size = New System.Drawing.Size(61, 24)
        Me.PnlADCPressureLbl.TabIndex = 12
        '
        'LblPressure
        '
        Me.LblPressure.AutoSize = True
        Me.LblPressure.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblPressure.Location = New System.Drawing.Point(0, 5)
        Me.LblPressure.Name = "LblPressure"
        Me.LblPressure.Size = New System.Drawing.Size(48, 13)
        Me.LblPressure.TabIndex = 5
        Me.LblPressure.Text = "Pressure"
        '
        'FrmCalibration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(694, 172)
        Me.Controls.Add(Me.PnlCenterMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 28)
        Me.Name = "FrmCalibration"
        Me.Padding = New System.Windows.Forms.Padding(20)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FrmCalibration"
        Me.PnlCenterMain.ResumeLayout(False)
        Me.PnlCalibration.ResumeLayout(False)
        Me.PnlCalibrationContent.ResumeLayout(False)
        Me.PnlCalibrationContent.PerformLayout()
        Me.PnlCalibrationValues.ResumeLayout(False)
        Me.PnlCalibrationValues.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PnlCalibrationActualValue.ResumeLayout(False)
        Me.PnlCalibrationActualValue.PerformLayout()
        Me.PnlCalibrationStateHolder.ResumeLayout(False)
        Me.PnlCalibrationStateHolder.PerformLayout()
        Me.PnlCalibrationLbl.ResumeLayout(False)
        Me.PnlCalibrationLbl.PerformLayout()
        Me.PnlADCValues.ResumeLayout(False)
        Me.PnlADCValuesFiller.ResumeLayout(False)
        Me.PnlMotor.ResumeLayout(False)
        Me.PnlMotor.PerformLayout()
        Me.PnlADCPressureLbl.ResumeLayout(False)
        Me.PnlADCPressureLbl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PnlCenterMain As System.Windows.Forms.Panel
    Friend WithEvents PnlADCValues As System.Windows.Forms.Panel
    Friend WithEvents PnlADCValuesFiller As System.Windows.Forms.Panel
    Friend WithEvents LblPressure As System.Windows.Forms.Label
    Friend WithEvents CboPressure As System.Windows.Forms.ComboBox
    Friend WithEvents PnlMotor As System.Windows.Forms.Panel
    Friend WithEvents LblMotorUnit As System.Windows.Forms.Label
    Friend WithEvents LblMotorValue As System.Windows.Forms.Label
    Friend WithEvents LblMotorCap As System.Windows.Forms.Label
    Friend WithEvents PnlCalibration As System.Windows.Forms.Panel
    Friend WithEvents PnlCalibrationContent As System.Windows.Forms.Panel
    Friend WithEvents PnlCalibrationValues As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblCalibrationDemandUnit As System.Windows.Forms.Label
    Friend WithEvents LblCalibrationDemandValue As System.Windows.Forms.Label
    Friend WithEvents LblCalibrationDemandCap As System.Windows.Forms.Label
    Friend WithEvents LblCalibDemandValueText As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PnlCalibrationActualValue As System.Windows.Forms.Panel
    Friend WithEvents LblCalibrationActualUnit As System.Windows.Forms.Label
    Friend WithEvents LblCalibrationActualValue As System.Windows.Forms.Label
    Friend WithEvents LblCalibrationActualCap As System.Windows.Forms.Label
    Friend WithEvents LblCalibActualValueText As System.Windows.Forms.Label
    Friend WithEvents PnlCalibrationStateHolder As System.Windows.Forms.Panel
    Friend WithEvents LblCalibrationState As System.Windows.Forms.Label
    Friend WithEvents BtnCalibrationStart As System.Windows.Forms.Button
    Friend WithEvents PnlCalibrationLbl As System.Windows.Forms.Panel
    Friend WithEvents LblCalibration As System.Windows.Forms.Label
    Friend WithEvents PnlADCPressureLbl As System.Windows.Forms.Panel
End Class
