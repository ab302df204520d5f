<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSettingsNew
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblPressure = New System.Windows.Forms.Label()
        Me.CboPressure = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PnlFiller = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.LblPressure)
        Me.Panel1.Controls.Add(Me.CboPressure)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(20, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(20)
        Me.Panel1.Size = New System.Drawing.Size(1073, 55)
        Me.Panel1.TabIndex = 0
        '
        'LblPressure
        '
        Me.LblPressure.AutoSize = True
        Me.LblPressure.Location = New System.Drawing.Point(137, 14)
        Me.LblPressure.Name = "LblPressure"
        Me.LblPressure.Size = New System.Drawing.Size(48, 13)
        Me.LblPressure.TabIndex = 1
        Me.LblPressure.Text = "Pressure"
        '
        'CboPressure
        '
        Me.CboPressure.FormattingEnabled = True
        Me.CboPressure.Location = New System.Drawing.Point(191, 11)
        Me.CboPressure.Name = "CboPressure"
        Me.CboPressure.Size = New System.Drawing.Size(121, 21)
        Me.CboPressure.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(20, 75)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1073, 698)
        Me.Panel2.TabIndex = 1
        '
        'PnlFiller
        '
        Me.PnlFiller.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFiller.Location = New System.Drawing.Point(20, 75)
        Me.PnlFiller.MaximumSize = New System.Drawing.Size(0, 20)
        Me.PnlFiller.MinimumSize = New System.Drawing.Size(0, 20)
        Me.PnlFiller.Name = "PnlFiller"
        Me.PnlFiller.Size = New System.Drawing.Size(1073, 20)
        Me.PnlFiller.TabIndex = 2
        '
        'FrmSettingsNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1113, 793)
        Me.Controls.Add(Me.PnlFiller)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmSettingsNew"
        Me.Padding = New System.Windows.Forms.Padding(20)
        Me.Text = "FrmSettingsNew"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblPressure As System.Windows.Forms.Label
    Friend WithEvents CboPressure As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PnlFiller As System.Windows.Forms.Panel
End Class
