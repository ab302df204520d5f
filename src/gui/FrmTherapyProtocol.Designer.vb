Namespace gui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTherapyProtocol
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    Friend WithEvents pnlSpacer0 As System.Windows.Forms.Panel
    Friend WithEvents pnlTherapyDays As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacer1 As System.Windows.Forms.Panel
    Friend WithEvents pnlAllUsage As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacer2 As System.Windows.Forms.Panel
    Friend WithEvents pnlAverageUsage As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacer3 As System.Windows.Forms.Panel
    Friend WithEvents pnlProtocol As System.Windows.Forms.Panel
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlProtocol = New System.Windows.Forms.Panel
        Me.pnlSpacer3 = New System.Windows.Forms.Panel
        Me.pnlAverageUsage = New System.Windows.Forms.Panel
        Me.pnlSpacer2 = New System.Windows.Forms.Panel
        Me.pnlAllUsage = New System.Windows.Forms.Panel
        Me.pnlSpacer1 = New System.Windows.Forms.Panel
        Me.pnlTherapyDays = New System.Windows.Forms.Panel
        Me.pnlSpacer0 = New System.Windows.Forms.Panel
        Me.pnlUsageRange = New System.Windows.Forms.Panel
        Me.PnlSpacer4 = New System.Windows.Forms.Panel
        Me.PnlEDSholder = New System.Windows.Forms.Panel
        Me.PnlEDS = New System.Windows.Forms.Panel
        Me.PnlProtocolHolder = New System.Windows.Forms.Panel
        Me.vscrollProt = New System.Windows.Forms.VScrollBar
        Me.PnlEDSholder.SuspendLayout()
        Me.PnlProtocolHolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlProtocol
        '
        Me.pnlProtocol.AutoScroll = True
        Me.pnlProtocol.BackColor = System.Drawing.SystemColors.Control
        Me.pnlProtocol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProtocol.Location = New System.Drawing.Point(0, 20)
        Me.pnlProtocol.Name = "pnlProtocol"
        Me.pnlProtocol.Size = New System.Drawing.Size(557, 389)
        Me.pnlProtocol.TabIndex = 1
        '
        'pnlSpacer3
        '
        Me.pnlSpacer3.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSpacer3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpacer3.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacer3.Name = "pnlSpacer3"
        Me.pnlSpacer3.Size = New System.Drawing.Size(574, 20)
        Me.pnlSpacer3.TabIndex = 0
        '
        'pnlAverageUsage
        '
        Me.pnlAverageUsage.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAverageUsage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAverageUsage.Location = New System.Drawing.Point(30, 165)
        Me.pnlAverageUsage.Name = "pnlAverageUsage"
        Me.pnlAverageUsage.Size = New System.Drawing.Size(574, 40)
        Me.pnlAverageUsage.TabIndex = 0
        '
        'pnlSpacer2
        '
        Me.pnlSpacer2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSpacer2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpacer2.Location = New System.Drawing.Point(30, 160)
        Me.pnlSpacer2.Name = "pnlSpacer2"
        Me.pnlSpacer2.Size = New System.Drawing.Size(574, 5)
        Me.pnlSpacer2.TabIndex = 0
        '
        'pnlAllUsage
        '
        Me.pnlAllUsage.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAllUsage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAllUsage.Location = New System.Drawing.Point(30, 120)
        Me.pnlAllUsage.Name = "pnlAllUsage"
        Me.pnlAllUsage.Size = New System.Drawing.Size(574, 40)
        Me.pnlAllUsage.TabIndex = 0
        '
        'pnlSpacer1
        '
        Me.pnlSpacer1.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSpacer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpacer1.Location = New System.Drawing.Point(30, 115)
        Me.pnlSpacer1.Name = "pnlSpacer1"
        Me.pnlSpacer1.Size = New System.Drawing.Size(574, 5)
        Me.pnlSpacer1.TabIndex = 0
        '
        'pnlTherapyDays
        '
        Me.pnlTherapyDays.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTherapyDays.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTherapyDays.Location = New System.Drawing.Point(30, 75)
        Me.pnlTherapyDays.Name = "pnlTherapyDays"
        Me.pnlTherapyDays.Size = New System.Drawing.Size(574, 40)
        Me.pnlTherapyDays.TabIndex = 0
        '
        'pnlSpacer0
        '
        Me.pnlSpacer0.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSpacer0.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSpacer0.Location = New System.Drawing.Point(30, 70)
        Me.pnlSpacer0.Name = "pnlSpacer0"
        Me.pnlSpacer0.Size = New System.Drawing.Size(574, 5)
        Me.pnlSpacer0.TabIndex = 0
        '
        'pnlUsageRange
        '
        Me.pnlUsageRange.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.pnlUsageRange.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUsageRange.Location = New System.Drawing.Point(30, 30)
        Me.pnlUsageRange.Name = "pnlUsageRange"
        Me.pnlUsageRange.Size = New System.Drawing.Size(574, 40)
        Me.pnlUsageRange.TabIndex = 0
        '
        'PnlSpacer4
        '
        Me.PnlSpacer4.BackColor = System.Drawing.SystemColors.Control
        Me.PnlSpacer4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlSpacer4.Location = New System.Drawing.Point(0, 0)
        Me.PnlSpacer4.Name = "PnlSpacer4"
        Me.PnlSpacer4.Size = New System.Drawing.Size(574, 20)
        Me.PnlSpacer4.TabIndex = 2
        '
        'PnlEDSholder
        '
        Me.PnlEDSholder.Controls.Add(Me.PnlEDS)
        Me.PnlEDSholder.Controls.Add(Me.pnlSpacer3)
        Me.PnlEDSholder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlEDSholder.Location = New System.Drawing.Point(30, 205)
        Me.PnlEDSholder.Name = "PnlEDSholder"
        Me.PnlEDSholder.Size = New System.Drawing.Size(574, 112)
        Me.PnlEDSholder.TabIndex = 3
        Me.PnlEDSholder.Visible = False
        '
        'PnlEDS
        '
        Me.PnlEDS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlEDS.Location = New System.Drawing.Point(0, 20)
        Me.PnlEDS.Name = "PnlEDS"
        Me.PnlEDS.Size = New System.Drawing.Size(574, 92)
        Me.PnlEDS.TabIndex = 1
        '
        'PnlProtocolHolder
        '
        Me.PnlProtocolHolder.Controls.Add(Me.pnlProtocol)
        Me.PnlProtocolHolder.Controls.Add(Me.vscrollProt)
        Me.PnlProtocolHolder.Controls.Add(Me.PnlSpacer4)
        Me.PnlProtocolHolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlProtocolHolder.Location = New System.Drawing.Point(30, 317)
        Me.PnlProtocolHolder.Name = "PnlProtocolHolder"
        Me.PnlProtocolHolder.Size = New System.Drawing.Size(574, 409)
        Me.PnlProtocolHolder.TabIndex = 4
        '
        'vscrollProt
        '
        Me.vscrollProt.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscrollProt.Location = New System.Drawing.Point(557, 20)
        Me.vscrollProt.Name = "vscrollProt"
        Me.vscrollProt.Size = New System.Drawing.Size(17, 389)
        Me.vscrollProt.TabIndex = 2
        '
        'FrmTherapyProtocol
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 756)
        Me.Controls.Add(Me.PnlProtocolHolder)
        Me.Controls.Add(Me.PnlEDSholder)
        Me.Controls.Add(Me.pnlAverageUsage)
        Me.Controls.Add(Me.pnlSpacer2)
        Me.Controls.Add(Me.pnlAllUsage)
        Me.Controls.Add(Me.pnlSpacer1)
        Me.Controls.Add(Me.pnlTherapyDays)
        Me.Controls.Add(Me.pnlSpacer0)
        Me.Controls.Add(Me.pnlUsageRange)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 550)
        Me.Name = "FrmTherapyProtocol"
        Me.Padding = New System.Windows.Forms.Padding(30)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Protocol"
        Me.PnlEDSholder.ResumeLayout(False)
        Me.PnlProtocolHolder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlUsageRange As System.Windows.Forms.Panel
    Friend WithEvents PnlSpacer4 As System.Windows.Forms.Panel
    Friend WithEvents PnlEDSholder As System.Windows.Forms.Panel
    Friend WithEvents PnlProtocolHolder As System.Windows.Forms.Panel
    Friend WithEvents vscrollProt As System.Windows.Forms.VScrollBar
    Friend WithEvents PnlEDS As System.Windows.Forms.Panel
End Class
End Namespace
