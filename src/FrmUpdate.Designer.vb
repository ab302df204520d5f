<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlOption As System.Windows.Forms.Panel
    Friend WithEvents pnlOpt5 As System.Windows.Forms.Panel
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Private WithEvents PnlDevice5 As System.Windows.Forms.Panel
    Private WithEvents ChkDevice5 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOPt4 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Private WithEvents PnlDevice4 As System.Windows.Forms.Panel
    Private WithEvents ChkDevice4 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOPt3 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Private WithEvents PnlDevice3 As System.Windows.Forms.Panel
    Private WithEvents ChkDevice3 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOpt2 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Private WithEvents PnlDevice2 As System.Windows.Forms.Panel
    Private WithEvents ChkDevice2 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOpt1 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Private WithEvents PnlDevice1 As System.Windows.Forms.Panel
    Private WithEvents ChkDevice1 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOptDevices As System.Windows.Forms.Panel
    Private WithEvents LblHead1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PnlState As System.Windows.Forms.Panel
    Friend WithEvents Tmr As System.Windows.Forms.Timer
    Friend WithEvents LblHeadline As System.Windows.Forms.Label
    Private WithEvents PnlHead As System.Windows.Forms.Panel
    Private WithEvents PnlUpdate As System.Windows.Forms.Panel
    Private WithEvents PnlMiddle As System.Windows.Forms.Panel
    Private WithEvents BtnStart As System.Windows.Forms.Button
    Private WithEvents TxtInfo As System.Windows.Forms.TextBox
    Private WithEvents BtnManual As System.Windows.Forms.Button
    Private WithEvents BtnRecover As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.PnlHead = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlOption = New System.Windows.Forms.Panel
        Me.pnlOpt5 = New System.Windows.Forms.Panel
        Me.Panel19 = New System.Windows.Forms.Panel
        Me.PnlDevice5 = New System.Windows.Forms.Panel
        Me.ChkDevice5 = New System.Windows.Forms.RadioButton
        Me.pnlOPt4 = New System.Windows.Forms.Panel
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.PnlDevice4 = New System.Windows.Forms.Panel
        Me.ChkDevice4 = New System.Windows.Forms.RadioButton
        Me.pnlOPt3 = New System.Windows.Forms.Panel
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.PnlDevice3 = New System.Windows.Forms.Panel
        Me.ChkDevice3 = New System.Windows.Forms.RadioButton
        Me.pnlOpt2 = New System.Windows.Forms.Panel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.PnlDevice2 = New System.Windows.Forms.Panel
        Me.ChkDevice2 = New System.Windows.Forms.RadioButton
        Me.pnlOpt1 = New System.Windows.Forms.Panel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.PnlDevice1 = New System.Windows.Forms.Panel
        Me.ChkDevice1 = New System.Windows.Forms.RadioButton
        Me.pnlOptDevices = New System.Windows.Forms.Panel
        Me.LblHead1 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PnlUpdate = New System.Windows.Forms.Panel
        Me.LblHeadline = New System.Windows.Forms.Label
        Me.PnlState = New System.Windows.Forms.Panel
        Me.TxtInfo = New System.Windows.Forms.TextBox
        Me.PnlMiddle = New System.Windows.Forms.Panel
        Me.BtnManual = New System.Windows.Forms.Button
        Me.BtnRecover = New System.Windows.Forms.Button
        Me.BtnStart = New System.Windows.Forms.Button
        Me.Tmr = New System.Windows.Forms.Timer(Me.components)
        Me.PnlHead.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlOption.SuspendLayout()
        Me.pnlOpt5.SuspendLayout()
        Me.PnlDevice5.SuspendLayout()
        Me.pnlOPt4.SuspendLayout()
        Me.PnlDevice4.SuspendLayout()
        Me.pnlOPt3.SuspendLayout()
        Me.PnlDevice3.SuspendLayout()
        Me.pnlOpt2.SuspendLayout()
        Me.PnlDevice2.SuspendLayout()
        Me.pnlOpt1.SuspendLayout()
        Me.PnlDevice1.SuspendLayout()
        Me.pnlOptDevices.SuspendLayout()
        Me.PnlUpdate.SuspendLayout()
        Me.PnlState.SuspendLayout()
        Me.PnlMiddle.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlHead
        '
        Me.PnlHead.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlHead.Controls.Add(Me.Panel2)
        Me.PnlHead.Controls.Add(Me.Panel1)
        Me.PnlHead.Location = New System.Drawing.Point(40, 16)
        Me.PnlHead.Name = "PnlHead"
        Me.PnlHead.Size = New System.Drawing.Size(672, 267)
        Me.PnlHead.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlOption)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(20, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(648, 263)
        Me.Panel2.TabIndex = 1
        '
        'pnlOption
        '
        Me.pnlOption.AutoScroll = True
        Me.pnlOption.Controls.Add(Me.pnlOpt5)
        Me.pnlOption.Controls.Add(Me.pnlOPt4)
        Me.pnlOption.Controls.Add(Me.pnlOPt3)
        Me.pnlOption.Controls.Add(Me.pnlOpt2)
        Me.pnlOption.Controls.Add(Me.pnlOpt1)
        Me.pnlOption.Controls.Add(Me.pnlOptDevices)
        Me.pnlOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOption.Location = New System.Drawing.Point(0, 20)
        Me.pnlOption.Name = "pnlOption"
        Me.pnlOption.Size = New System.Drawing.Size(628, 243)
        Me.pnlOption.TabIndex = 2
        '
        'pnlOpt5
        '
        Me.pnlOpt5.Controls.Add(Me.Panel19)
        Me.pnlOpt5.Controls.Add(Me.PnlDevice5)
        Me.pnlOpt5.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOpt5.Location = New System.Drawing.Point(0, 186)
        Me.pnlOpt5.Name = "pnlOpt5"
        Me.pnlOpt5.Size = New System.Drawing.Size(628, 40)
        Me.pnlOpt5.TabIndex = 8
        '
        'Panel19
        '
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel19.Location = New System.Drawing.Point(0, 32)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(628, 8)
        Me.Panel19.TabIndex = 28
        '
        'PnlDevice5
        '
        Me.PnlDevice5.BackColor = System.Drawing.SystemColors.Control
        Me.PnlDevice5.Controls.Add(Me.ChkDevice5)
        Me.PnlDevice5.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDevice5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PnlDevice5.Location = New System.Drawing.Point(0, 0)
        Me.PnlDevice5.Name = "PnlDevice5"
        Me.PnlDevice5.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.PnlDevice5.Size = New System.Drawing.Size(628, 32)
        Me.PnlDevice5.TabIndex = 27
        '
        'ChkDevice5
        '
        Me.ChkDevice5.AutoSize = True
        Me.ChkDevice5.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkDevice5.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDevice5.Location = New System.Drawing.Point(5, 5)
        Me.ChkDevice5.Name = "ChkDevice5"
        Me.ChkDevice5.Size = New System.Drawing.Size(14, 27)
        Me.ChkDevice5.TabIndex = 18
        Me.ChkDevice5.Tag = "5"
        '
        'pnlOPt4
        '
        Me.pnlOPt4.Controls.Add(Me.Panel16)
        Me.pnlOPt4.Controls.Add(Me.PnlDevice4)
        Me.pnlOPt4.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOPt4.Location = New System.Drawing.Point(0, 146)
        Me.pnlOPt4.Name = "pnlOPt4"
        Me.pnlOPt4.Size = New System.Drawing.Size(628, 40)
        Me.pnlOPt4.TabIndex = 7
        '
        'Panel16
        '
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel16.Location = New System.Drawing.Point(0, 32)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(628, 8)
        Me.Panel16.TabIndex = 28
        '
        'PnlDevice4
        '
        Me.PnlDevice4.BackColor = System.Drawing.SystemColors.Control
        Me.PnlDevice4.Controls.Add(Me.ChkDevice4)
        Me.PnlDevice4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDevice4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PnlDevice4.Location = New System.Drawing.Point(0, 0)
        Me.PnlDevice4.Name = "PnlDevice4"
        Me.PnlDevice4.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.PnlDevice4.Size = New System.Drawing.Size(628, 32)
        Me.PnlDevice4.TabIndex = 27
        '
        'ChkDevice4
        '
        Me.ChkDevice4.AutoSize = True
        Me.ChkDevice4.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkDevice4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDevice4.Location = New System.Drawing.Point(5, 5)
        Me.ChkDevice4.Name = "ChkDevice4"
        Me.ChkDevice4.Size = New System.Drawing.Size(14, 27)
        Me.ChkDevice4.TabIndex = 18
        Me.ChkDevice4.Tag = "4"
        '
        'pnlOPt3
        '
        Me.pnlOPt3.Controls.Add(Me.Panel13)
        Me.pnlOPt3.Controls.Add(Me.PnlDevice3)
        Me.pnlOPt3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOPt3.Location = New System.Drawing.Point(0, 106)
        Me.pnlOPt3.Name = "pnlOPt3"
        Me.pnlOPt3.Size = New System.Drawing.Size(628, 40)
        Me.pnlOPt3.TabIndex = 6
        '
        'Panel13
        '
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(0, 32)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(628, 8)
        Me.Panel13.TabIndex = 28
        '
        'PnlDevice3
        '
        Me.PnlDevice3.BackColor = System.Drawing.SystemColors.Control
        Me.PnlDevice3.Controls.Add(Me.ChkDevice3)
        Me.PnlDevice3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDevice3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PnlDevice3.Location = New System.Drawing.Point(0, 0)
        Me.PnlDevice3.Name = "PnlDevice3"
        Me.PnlDevice3.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.PnlDevice3.Size = New System.Drawing.Size(628, 32)
        Me.PnlDevice3.TabIndex = 27
        '
        'ChkDevice3
        '
        Me.ChkDevice3.AutoSize = True
        Me.ChkDevice3.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkDevice3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDevice3.Location = New System.Drawing.Point(5, 5)
        Me.ChkDevice3.Name = "ChkDevice3"
        Me.ChkDevice3.Size = New System.Drawing.Size(14, 27)
        Me.ChkDevice3.TabIndex = 18
        Me.ChkDevice3.Tag = "3"
        '
        'pnlOpt2
        '
        Me.pnlOpt2.Controls.Add(Me.Panel10)
        Me.pnlOpt2.Controls.Add(Me.PnlDevice2)
        Me.pnlOpt2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOpt2.Location = New System.Drawing.Point(0, 66)
        Me.pnlOpt2.Name = "pnlOpt2"
        Me.pnlOpt2.Size = New System.Drawing.Size(628, 40)
        Me.pnlOpt2.TabIndex = 5
        '
        'Panel10
        '
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(0, 32)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(628, 8)
        Me.Panel10.TabIndex = 28
        '
        'PnlDevice2
        '
        Me.PnlDevice2.BackColor = System.Drawing.SystemColors.Control
        Me.PnlDevice2.Controls.Add(Me.ChkDevice2)
        Me.PnlDevice2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDevice2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PnlDevice2.Location = New System.Drawing.Point(0, 0)
        Me.PnlDevice2.Name = "PnlDevice2"
        Me.PnlDevice2.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.PnlDevice2.Size = New System.Drawing.Size(628, 32)
        Me.PnlDevice2.TabIndex = 27
        '
        'ChkDevice2
        '
        Me.ChkDevice2.AutoSize = True
        Me.ChkDevice2.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkDevice2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDevice2.Location = New System.Drawing.Point(5, 5)
        Me.ChkDevice2.Name = "ChkDevice2"
        Me.ChkDevice2.Size = New System.Drawing.Size(14, 27)
        Me.ChkDevice2.TabIndex = 18
        Me.ChkDevice2.Tag = "2"
        '
        'pnlOpt1
        '
        Me.pnlOpt1.Controls.Add(Me.Panel8)
        Me.pnlOpt1.Controls.Add(Me.PnlDevice1)
        Me.pnlOpt1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOpt1.Location = New System.Drawing.Point(0, 26)
        Me.pnlOpt1.Name = "pnlOpt1"
        Me.pnlOpt1.Size = New System.Drawing.Size(628, 40)
        Me.pnlOpt1.TabIndex = 4
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(0, 32)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(628, 8)
        Me.Panel8.TabIndex = 28
        '
        'PnlDevice1
        '
        Me.PnlDevice1.BackColor = System.Drawing.SystemColors.Control
        Me.PnlDevice1.Controls.Add(Me.ChkDevice1)
        Me.PnlDevice1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDevice1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PnlDevice1.Location = New System.Drawing.Point(0, 0)
        Me.PnlDevice1.Name = "PnlDevice1"
        Me.PnlDevice1.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.PnlDevice1.Size = New System.Drawing.Size(628, 32)
        Me.PnlDevice1.TabIndex = 27
        '
        'ChkDevice1
        '
        Me.ChkDevice1.AutoSize = True
        Me.ChkDevice1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkDevice1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDevice1.Location = New System.Drawing.Point(5, 5)
        Me.ChkDevice1.Name = "ChkDevice1"
        Me.ChkDevice1.Size = New System.Drawing.Size(14, 27)
        Me.ChkDevice1.TabIndex = 18
        Me.ChkDevice1.Tag = "1"
        '
        'pnlOptDevices
        '
        Me.pnlOptDevices.Controls.Add(Me.LblHead1)
        Me.pnlOptDevices.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOptDevices.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlOptDevices.Location = New System.Drawing.Point(0, 0)
        Me.pnlOptDevices.Name = "pnlOptDevices"
        Me.pnlOptDevices.Size = New System.Drawing.Size(628, 26)
        Me.pnlOptDevices.TabIndex = 3
        '
        'LblHead1
        '
        Me.LblHead1.AutoSize = True
        Me.LblHead1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHead1.Location = New System.Drawing.Point(0, 5)
        Me.LblHead1.Name = "LblHead1"
        Me.LblHead1.Size = New System.Drawing.Size(160, 20)
        Me.LblHead1.TabIndex = 26
        Me.LblHead1.Text = "Gefundene Geräte"
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(628, 20)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(20, 243)
        Me.Panel4.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(648, 20)
        Me.Panel3.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(20, 263)
        Me.Panel1.TabIndex = 0
        '
        'PnlUpdate
        '
        Me.PnlUpdate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlUpdate.Controls.Add(Me.LblHeadline)
        Me.PnlUpdate.Controls.Add(Me.PnlState)
        Me.PnlUpdate.Controls.Add(Me.PnlMiddle)
        Me.PnlUpdate.Controls.Add(Me.PnlHead)
        Me.PnlUpdate.Location = New System.Drawing.Point(8, 8)
        Me.PnlUpdate.Name = "PnlUpdate"
        Me.PnlUpdate.Size = New System.Drawing.Size(752, 568)
        Me.PnlUpdate.TabIndex = 1
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.30189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.Location = New System.Drawing.Point(248, 8)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(0, 26)
        Me.LblHeadline.TabIndex = 4
        '
        'PnlState
        '
        Me.PnlState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlState.Controls.Add(Me.TxtInfo)
        Me.PnlState.Location = New System.Drawing.Point(40, 387)
        Me.PnlState.Name = "PnlState"
        Me.PnlState.Size = New System.Drawing.Size(672, 176)
        Me.PnlState.TabIndex = 3
        '
        'TxtInfo
        '
        Me.TxtInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtInfo.HideSelection = False
        Me.TxtInfo.Location = New System.Drawing.Point(3, 3)
        Me.TxtInfo.Multiline = True
        Me.TxtInfo.Name = "TxtInfo"
        Me.TxtInfo.ReadOnly = True
        Me.TxtInfo.Size = New System.Drawing.Size(662, 166)
        Me.TxtInfo.TabIndex = 0
        '
        'PnlMiddle
        '
        Me.PnlMiddle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlMiddle.Controls.Add(Me.BtnManual)
        Me.PnlMiddle.Controls.Add(Me.BtnRecover)
        Me.PnlMiddle.Controls.Add(Me.BtnStart)
        Me.PnlMiddle.Location = New System.Drawing.Point(38, 297)
        Me.PnlMiddle.Name = "PnlMiddle"
        Me.PnlMiddle.Size = New System.Drawing.Size(672, 72)
        Me.PnlMiddle.TabIndex = 2
        '
        'BtnManual
        '
        Me.BtnManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnManual.Location = New System.Drawing.Point(267, 14)
        Me.BtnManual.Name = "BtnManual"
        Me.BtnManual.Size = New System.Drawing.Size(140, 35)
        Me.BtnManual.TabIndex = 2
        Me.BtnManual.Text = "BtnManual"
        '
        'BtnRecover
        '
        Me.BtnRecover.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRecover.Location = New System.Drawing.Point(487, 14)
        Me.BtnRecover.Name = "BtnRecover"
        Me.BtnRecover.Size = New System.Drawing.Size(135, 32)
        Me.BtnRecover.TabIndex = 1
        Me.BtnRecover.Text = "Wiederherstellen"
        '
        'BtnStart
        '
        Me.BtnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnStart.Location = New System.Drawing.Point(32, 16)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(160, 32)
        Me.BtnStart.TabIndex = 0
        Me.BtnStart.Text = "Start"
        '
        'Tmr
        '
        Me.Tmr.Interval = 1000
        '
        'FrmUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(775, 588)
        Me.Controls.Add(Me.PnlUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmUpdate"
        Me.ShowInTaskbar = False
        Me.Text = "Updater"
        Me.PnlHead.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlOption.ResumeLayout(False)
        Me.pnlOpt5.ResumeLayout(False)
        Me.PnlDevice5.ResumeLayout(False)
        Me.PnlDevice5.PerformLayout()
        Me.pnlOPt4.ResumeLayout(False)
        Me.PnlDevice4.ResumeLayout(False)
        Me.PnlDevice4.PerformLayout()
        Me.pnlOPt3.ResumeLayout(False)
        Me.PnlDevice3.ResumeLayout(False)
        Me.PnlDevice3.PerformLayout()
        Me.pnlOpt2.ResumeLayout(False)
        Me.PnlDevice2.ResumeLayout(False)
        Me.PnlDevice2.PerformLayout()
        Me.pnlOpt1.ResumeLayout(False)
        Me.PnlDevice1.ResumeLayout(False)
        Me.PnlDevice1.PerformLayout()
        Me.pnlOptDevices.ResumeLayout(False)
        Me.pnlOptDevices.PerformLayout()
        Me.PnlUpdate.ResumeLayout(False)
        Me.PnlUpdate.PerformLayout()
        Me.PnlState.ResumeLayout(False)
        Me.PnlState.PerformLayout()
        Me.PnlMiddle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
