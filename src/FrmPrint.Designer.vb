<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPrint
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPrint))
        Me.PanelDrucker = New System.Windows.Forms.Panel()
        Me.PnlDocumentCount = New System.Windows.Forms.Panel()
        Me.PageCount = New System.Windows.Forms.NumericUpDown()
        Me.LblCntDocus = New System.Windows.Forms.Label()
        Me.PnlPrinterName = New System.Windows.Forms.Panel()
        Me.CboPrinterNames = New System.Windows.Forms.ComboBox()
        Me.LblPrinterName = New System.Windows.Forms.Label()
        Me.LblPrinter = New System.Windows.Forms.Label()
        Me.PanelDokumente = New System.Windows.Forms.Panel()
        Me.DocumentPanelDevider5 = New System.Windows.Forms.Panel()
        Me.PnlEvaluation = New System.Windows.Forms.Panel()
        Me.ChkBoxPanel = New System.Windows.Forms.Panel()
        Me.ChkCPAPBasepressureOccurence = New System.Windows.Forms.CheckBox()
        Me.ChkMouthexpirationOccurence = New System.Windows.Forms.CheckBox()
        Me.ChkCommonArtefactOccurence = New System.Windows.Forms.CheckBox()
        Me.ChkLeakageOccurence = New System.Windows.Forms.CheckBox()
        Me.ChkAdjustmentphaseOccurence = New System.Windows.Forms.CheckBox()
        Me.ChkHyperventilationOccurence = New System.Windows.Forms.CheckBox()
        Me.ChkDurationOfSnoring = New System.Windows.Forms.CheckBox()
        Me.ChkAirwayContractionOccurence = New System.Windows.Forms.CheckBox()
        Me.ChkHypopnoeOccurrence = New System.Windows.Forms.CheckBox()
        Me.ChkMergedApnoeOccurrence = New System.Windows.Forms.CheckBox()
        Me.ChkObstructiveApnoeOccurrence = New System.Windows.Forms.CheckBox()
        Me.ChkCentralApnoeOccurrence = New System.Windows.Forms.CheckBox()
        Me.ChkPressEffect = New System.Windows.Forms.CheckBox()
        Me.ChkTempPressureDistribution = New System.Windows.Forms.CheckBox()
        Me.PnlPrintAPC = New System.Windows.Forms.Panel()
        Me.LblAPC2 = New System.Windows.Forms.Label()
        Me.LblAPCtext = New System.Windows.Forms.Label()
        Me.cboAPCprint = New System.Windows.Forms.ComboBox()
        Me.LblAPC1 = New System.Windows.Forms.Label()
        Me.ChkAlertsNEvents = New System.Windows.Forms.CheckBox()
        Me.ChkDataNEvents = New System.Windows.Forms.CheckBox()
        Me.ChkTherapieProtocol = New System.Windows.Forms.CheckBox()
        Me.PnlTherapiecalendar = New System.Windows.Forms.Panel()
        Me.LblTherapyCalendar2 = New System.Windows.Forms.Label()
        Me.chkPrintAllDays = New System.Windows.Forms.CheckBox()
        Me.LblTherapyCalendar1 = New System.Windows.Forms.Label()
        Me.ChkTherapie = New System.Windows.Forms.CheckBox()
        Me.ChkEvaluation = New System.Windows.Forms.CheckBox()
        Me.DocumentPanelDevider4 = New System.Windows.Forms.Panel()
        Me.PnlTimesNCounters = New System.Windows.Forms.Panel()
        Me.ChkTimesNCounters = New System.Windows.Forms.CheckBox()
        Me.DocumentPanelDevider3 = New System.Windows.Forms.Panel()
        Me.PnlDeviceSetting = New System.Windows.Forms.Panel()
        Me.ChkDeviceSettings = New System.Windows.Forms.CheckBox()
        Me.DocumentPanelDevider2 = New System.Windows.Forms.Panel()
        Me.PnlPatientData = New System.Windows.Forms.Panel()
        Me.ChkPatientdata = New System.Windows.Forms.CheckBox()
        Me.DocumentPanelDevider1 = New System.Windows.Forms.Panel()
        Me.LabelDocu = New System.Windows.Forms.Label()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.PnlUp = New System.Windows.Forms.Panel()
        Me.PnlMiddle = New System.Windows.Forms.Panel()
        Me.PanelImageCollection = New System.Windows.Forms.Panel()
        Me.PicChecked = New System.Windows.Forms.PictureBox()
        Me.PicUnchecked = New System.Windows.Forms.PictureBox()
        Me.PicTime = New System.Windows.Forms.PictureBox()
        Me.PicAlert = New System.Windows.Forms.PictureBox()
        Me.PicParameter = New System.Windows.Forms.PictureBox()
        Me.PicDelete = New System.Windows.Forms.PictureBox()
        Me.PicAPC = New System.Windows.Forms.PictureBox()
        Me.PicDataEvents = New System.Windows.Forms.PictureBox()
        Me.PicTherpay = New System.Windows.Forms.PictureBox()
        Me.PicStatistics = New System.Windows.Forms.PictureBox()
        Me.PicTimesCounters = New System.Windows.Forms.PictureBox()
        Me.PicSettings = New System.Windows.Forms.PictureBox()
        Me.PicPatient = New System.Windows.Forms.PictureBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ImagePrintCircle = New System.Windows.Forms.PictureBox()
        Me.ImagePrintTriangle = New System.Windows.Forms.PictureBox()
        Me.ImageHUL = New System.Windows.Forms.PictureBox()
        Me.ImagePrintQuad = New System.Windows.Forms.PictureBox()
        Me.ImageHULset = New System.Windows.Forms.PictureBox()
        Me.ImageNotSelect = New System.Windows.Forms.PictureBox()
        Me.ImageSelect = New System.Windows.Forms.PictureBox()
        Me.ImagePrintTrendSet = New System.Windows.Forms.PictureBox()
        Me.ImagePrintQuateno = New System.Windows.Forms.PictureBox()
        Me.PanelDrucker.SuspendLayout()
        Me.PnlDocumentCount.SuspendLayout()
        CType(Me.PageCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlPrinterName.SuspendLayout()
        Me.PanelDokumente.SuspendLayout()
        Me.DocumentPanelDevider5.SuspendLayout()
        Me.PnlEvaluation.SuspendLayout()
        Me.ChkBoxPanel.SuspendLayout()
        Me.PnlPrintAPC.SuspendLayout()
        Me.PnlTherapiecalendar.SuspendLayout()
        Me.DocumentPanelDevider4.SuspendLayout()
        Me.PnlTimesNCounters.SuspendLayout()
        Me.DocumentPanelDevider3.SuspendLayout()
        Me.PnlDeviceSetting.SuspendLayout()
        Me.DocumentPanelDevider2.SuspendLayout()
        Me.PnlPatientData.SuspendLayout()
        Me.DocumentPanelDevider1.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PnlUp.SuspendLayout()
        Me.PnlMiddle.SuspendLayout()
        Me.PanelImageCollection.SuspendLayout()
        CType(Me.PicChecked, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicUnchecked, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAPC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDataEvents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTherpay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTimesCounters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPatient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagePrintCircle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagePrintTriangle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageHUL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagePrintQuad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageHULset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageNotSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagePrintTrendSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagePrintQuateno, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelDrucker
        '
        Me.PanelDrucker.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelDrucker.Controls.Add(Me.PnlDocumentCount)
        Me.PanelDrucker.Controls.Add(Me.PnlPrinterName)
        Me.PanelDrucker.Controls.Add(Me.LblPrinter)
        Me.PanelDrucker.Location = New System.Drawing.Point(25, 10)
        Me.PanelDrucker.Name = "PanelDrucker"
        Me.PanelDrucker.Size = New System.Drawing.Size(443, 107)
        Me.PanelDrucker.TabIndex = 0
        '
        'PnlDocumentCount
        '
        Me.PnlDocumentCount.BackColor = System.Drawing.Color.White
        Me.PnlDocumentCount.Controls.Add(Me.PageCount)
        Me.PnlDocumentCount.Controls.Add(Me.LblCntDocus)
        Me.PnlDocumentCount.Location = New System.Drawing.Point(18, 62)
        Me.PnlDocumentCount.Name = "PnlDocumentCount"
        Me.PnlDocumentCount.Size = New System.Drawing.Size(405, 32)
        Me.PnlDocumentCount.TabIndex = 2
        '
        'PageCount
        '
        Me.PageCount.Location = New System.Drawing.Point(178, 6)
        Me.PageCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PageCount.Name = "PageCount"
        Me.PageCount.Size = New System.Drawing.Size(208, 20)
        Me.PageCount.TabIndex = 2
        Me.PageCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'LblCntDocus
        '
        Me.LblCntDocus.AutoSize = True
        Me.LblCntDocus.Location = New System.Drawing.Point(14, 10)
        Me.LblCntDocus.Name = "LblCntDocus"
        Me.LblCntDocus.Size = New System.Drawing.Size(109, 13)
        Me.LblCntDocus.TabIndex = 1
        Me.LblCntDocus.Text = "Anzahl der Exemplare"
        '
        'PnlPrinterName
        '
        Me.PnlPrinterName.BackColor = System.Drawing.Color.White
        Me.PnlPrinterName.Controls.Add(Me.CboPrinterNames)
        Me.PnlPrinterName.Controls.Add(Me.LblPrinterName)
        Me.PnlPrinterName.Location = New System.Drawing.Point(18, 27)
        Me.PnlPrinterName.Name = "PnlPrinterName"
        Me.PnlPrinterName.Size = New System.Drawing.Size(405, 32)
        Me.PnlPrinterName.TabIndex = 1
        '
        'CboPrinterNames
        '
        Me.CboPrinterNames.FormattingEnabled = True
        Me.CboPrinterNames.Location = New System.Drawing.Point(69, 6)
        Me.CboPrinterNames.Name = "CboPrinterNames"
        Me.CboPrinterNames.Size = New System.Drawing.Size(317, 21)
        Me.CboPrinterNames.TabIndex = 1
        '
        'LblPrinterName
        '
        Me.LblPrinterName.AutoSize = True
        Me.LblPrinterName.Location = New System.Drawing.Point(14, 10)
        Me.LblPrinterName.Name = "LblPrinterName"
        Me.LblPrinterName.Size = New System.Drawing.Size(35, 13)
        Me.LblPrinterName.TabIndex = 0
        Me.LblPrinterName.Text = "Name"
        '
        'LblPrinter
        '
        Me.LblPrinter.AutoSize = True
        Me.LblPrinter.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPrinter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblPrinter.Location = New System.Drawing.Point(17, 4)
        Me.LblPrinter.Name = "LblPrinter"
        Me.LblPrinter.Size = New System.Drawing.Size(76, 20)
        Me.LblPrinter.TabIndex = 0
        Me.LblPrinter.Text = "Drucken"
        '
        'PanelDokumente
        '
        Me.PanelDokumente.AutoSize = True
        Me.PanelDokumente.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelDokumente.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelDokumente.Controls.Add(Me.DocumentPanelDevider5)
        Me.PanelDokumente.Controls.Add(Me.DocumentPanelDevider4)
        Me.PanelDokumente.Controls.Add(Me.DocumentPanelDevider3)
        Me.PanelDokumente.Controls.Add(Me.DocumentPanelDevider2)
        Me.PanelDokumente.Controls.Add(Me.DocumentPanelDevider1)
        Me.PanelDokumente.Location = New System.Drawing.Point(25, 7)
        Me.PanelDokumente.MinimumSize = New System.Drawing.Size(443, 4)
        Me.PanelDokumente.Name = "PanelDokumente"
        Me.PanelDokumente.Size = New System.Drawing.Size(443, 484)
        Me.PanelDokumente.TabIndex = 1
        '
        'DocumentPanelDevider5
        '
        Me.DocumentPanelDevider5.AutoSize = True
        Me.DocumentPanelDevider5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DocumentPanelDevider5.Controls.Add(Me.PnlEvaluation)
        Me.DocumentPanelDevider5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentPanelDevider5.Location = New System.Drawing.Point(0, 132)
        Me.DocumentPanelDevider5.Name = "DocumentPanelDevider5"
        Me.DocumentPanelDevider5.Size = New System.Drawing.Size(439, 348)
        Me.DocumentPanelDevider5.TabIndex = 9
        '
        'PnlEvaluation
        '
        Me.PnlEvaluation.AutoSize = True
        Me.PnlEvaluation.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlEvaluation.BackColor = System.Drawing.Color.White
        Me.PnlEvaluation.Controls.Add(Me.ChkBoxPanel)
        Me.PnlEvaluation.Controls.Add(Me.ChkEvaluation)
        Me.PnlEvaluation.Location = New System.Drawing.Point(18, 0)
        Me.PnlEvaluation.MinimumSize = New System.Drawing.Size(405, 32)
        Me.PnlEvaluation.Name = "PnlEvaluation"
        Me.PnlEvaluation.Size = New System.Drawing.Size(405, 345)
        Me.PnlEvaluation.TabIndex = 4
        '
        'ChkBoxPanel
        '
        Me.ChkBoxPanel.AutoSize = True
        Me.ChkBoxPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ChkBoxPanel.Controls.Add(Me.ChkCPAPBasepressureOccurence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkMouthexpirationOccurence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkCommonArtefactOccurence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkLeakageOccurence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkAdjustmentphaseOccurence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkHyperventilationOccurence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkDurationOfSnoring)
        Me.ChkBoxPanel.Controls.Add(Me.ChkAirwayContractionOccurence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkHypopnoeOccurrence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkMergedApnoeOccurrence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkObstructiveApnoeOccurrence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkCentralApnoeOccurrence)
        Me.ChkBoxPanel.Controls.Add(Me.ChkPressEffect)
        Me.ChkBoxPanel.Controls.Add(Me.ChkTempPressureDistribution)
        Me.ChkBoxPanel.Controls.Add(Me.PnlPrintAPC)
        Me.ChkBoxPanel.Controls.Add(Me.ChkDataNEvents)
        Me.ChkBoxPanel.Controls.Add(Me.ChkTherapieProtocol)
        Me.ChkBoxPanel.Controls.Add(Me.PnlTherapiecalendar)
        Me.ChkBoxPanel.Location = New System.Drawing.Point(48, 30)
        Me.ChkBoxPanel.MinimumSize = New System.Drawing.Size(338, 0)
        Me.ChkBoxPanel.Name = "ChkBoxPanel"
        Me.ChkBoxPanel.Size = New System.Drawing.Size(338, 312)
        Me.ChkBoxPanel.TabIndex = 3
        '
        'ChkCPAPBasepressureOccurence
        '
        Me.ChkCPAPBasepressureOccurence.AutoSize = True
        Me.ChkCPAPBasepressureOccurence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkCPAPBasepressureOccurence.Location = New System.Drawing.Point(0, 295)
        Me.ChkCPAPBasepressureOccurence.Name = "ChkCPAPBasepressureOccurence"
        Me.ChkCPAPBasepressureOccurence.Size = New System.Drawing.Size(338, 17)
        Me.ChkCPAPBasepressureOccurence.TabIndex = 44
        Me.ChkCPAPBasepressureOccurence.Text = "Häufigkeit der CPAP-Basisdrücke"
        Me.ChkCPAPBasepressureOccurence.UseVisualStyleBackColor = True
        '
        'ChkMouthexpirationOccurence
        '
        Me.ChkMouthexpirationOccurence.AutoSize = True
        Me.ChkMouthexpirationOccurence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkMouthexpirationOccurence.Location = New System.Drawing.Point(0, 278)
        Me.ChkMouthexpirationOccurence.Name = "ChkMouthexpirationOccurence"
        Me.ChkMouthexpirationOccurence.Size = New System.Drawing.Size(338, 17)
        Me.ChkMouthexpirationOccurence.TabIndex = 43
        Me.ChkMouthexpirationOccurence.Text = "Häufigkeit der Mundexpiration"
        Me.ChkMouthexpirationOccurence.UseVisualStyleBackColor = True
        '
        'ChkCommonArtefactOccurence
        '
        Me.ChkCommonArtefactOccurence.AutoSize = True
        Me.ChkCommonArtefactOccurence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkCommonArtefactOccurence.Location = New System.Drawing.Point(0, 261)
        Me.ChkCommonArtefactOccurence.Name = "ChkCommonArtefactOccurence"
        Me.ChkCommonArtefactOccurence.Size = New System.Drawing.Size(338, 17)
        Me.ChkCommonArtefactOccurence.TabIndex = 42
        Me.ChkCommonArtefactOccurence.Text = "Häufigkeit der allg. Artefakte"
        Me.ChkCommonArtefactOccurence.UseVisualStyleBackColor = True
        '
        'ChkLeakageOccurence
        '
        Me.ChkLeakageOccurence.AutoSize = True
        Me.ChkLeakageOccurence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkLeakageOccurence.Location = New System.Drawing.Point(0, 244)
        Me.ChkLeakageOccurence.Name = "ChkLeakageOccurence"
        Me.ChkLeakageOccurence.Size = New System.Drawing.Size(338, 17)
        Me.ChkLeakageOccurence.TabIndex = 41
        Me.ChkLeakageOccurence.Text = "Häufigkeit der Leckage"
        Me.ChkLeakageOccurence.UseVisualStyleBackColor = True
        '
        'ChkAdjustmentphaseOccurence
        '
        Me.ChkAdjustmentphaseOccurence.AutoSize = True
        Me.ChkAdjustmentphaseOccurence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkAdjustmentphaseOccurence.Location = New System.Drawing.Point(0, 227)
        Me.ChkAdjustmentphaseOccurence.Name = "ChkAdjustmentphaseOccurence"
        Me.ChkAdjustmentphaseOccurence.Size = New System.Drawing.Size(338, 17)
        Me.ChkAdjustmentphaseOccurence.TabIndex = 40
        Me.ChkAdjustmentphaseOccurence.Text = "Häufigkeit der Anpassungsphase"
        Me.ChkAdjustmentphaseOccurence.UseVisualStyleBackColor = True
        '
        'ChkHyperventilationOccurence
        '
        Me.ChkHyperventilationOccurence.AutoSize = True
        Me.ChkHyperventilationOccurence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkHyperventilationOccurence.Location = New System.Drawing.Point(0, 210)
        Me.ChkHyperventilationOccurence.Name = "ChkHyperventilationOccurence"
        Me.ChkHyperventilationOccurence.Size = New System.Drawing.Size(338, 17)
        Me.ChkHyperventilationOccurence.TabIndex = 38
        Me.ChkHyperventilationOccurence.Text = "Häufigkeit der Hyperventilation"
        Me.ChkHyperventilationOccurence.UseVisualStyleBackColor = True
        '
        'ChkDurationOfSnoring
        '
        Me.ChkDurationOfSnoring.AutoSize = True
        Me.ChkDurationOfSnoring.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkDurationOfSnoring.Location = New System.Drawing.Point(0, 193)
        Me.ChkDurationOfSnoring.Name = "ChkDurationOfSnoring"
        Me.ChkDurationOfSnoring.Size = New System.Drawing.Size(338, 17)
        Me.ChkDurationOfSnoring.TabIndex = 37
        Me.ChkDurationOfSnoring.Text = "Dauer der Schnarchphasen"
        Me.ChkDurationOfSnoring.UseVisualStyleBackColor = True
        '
        'ChkAirwayContractionOccurence
        '
        Me.ChkAirwayContractionOccurence.AutoSize = True
        Me.ChkAirwayContractionOccurence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkAirwayContractionOccurence.Location = New System.Drawing.Point(0, 176)
        Me.ChkAirwayContractionOccurence.Name = "ChkAirwayContractionOccurence"
        Me.ChkAirwayContractionOccurence.Size = New System.Drawing.Size(338, 17)
        Me.ChkAirwayContractionOccurence.TabIndex = 36
        Me.ChkAirwayContractionOccurence.Text = "Häufigkeit der Atemwegsverengungen"
        Me.ChkAirwayContractionOccurence.UseVisualStyleBackColor = True
        '
        'ChkHypopnoeOccurrence
        '
        Me.ChkHypopnoeOccurrence.AutoSize = True
        Me.ChkHypopnoeOccurrence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkHypopnoeOccurrence.Location = New System.Drawing.Point(0, 159)
        Me.ChkHypopnoeOccurrence.Name = "ChkHypopnoeOccurrence"
        Me.ChkHypopnoeOccurrence.Size = New System.Drawing.Size(338, 17)
        Me.ChkHypopnoeOccurrence.TabIndex = 35
        Me.ChkHypopnoeOccurrence.Text = "Häufigkeit der Hypopnoen"
        Me.ChkHypopnoeOccurrence.UseVisualStyleBackColor = True
        '
        'ChkMergedApnoeOccurrence
        '
        Me.ChkMergedApnoeOccurrence.AutoSize = True
        Me.ChkMergedApnoeOccurrence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkMergedApnoeOccurrence.Location = New System.Drawing.Point(0, 142)
        Me.ChkMergedApnoeOccurrence.Name = "ChkMergedApnoeOccurrence"
        Me.ChkMergedApnoeOccurrence.Size = New System.Drawing.Size(338, 17)
        Me.ChkMergedApnoeOccurrence.TabIndex = 34
        Me.ChkMergedApnoeOccurrence.Text = "Häufigkeit gemischter Apnoe"
        Me.ChkMergedApnoeOccurrence.UseVisualStyleBackColor = True
        '
        'ChkObstructiveApnoeOccurrence
        '
        Me.ChkObstructiveApnoeOccurrence.AutoSize = True
        Me.ChkObstructiveApnoeOccurrence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkObstructiveApnoeOccurrence.Location = New System.Drawing.Point(0, 125)
        Me.ChkObstructiveApnoeOccurrence.Name = "ChkObstructiveApnoeOccurrence"
        Me.ChkObstructiveApnoeOccurrence.Size = New System.Drawing.Size(338, 17)
        Me.ChkObstructiveApnoeOccurrence.TabIndex = 33
        Me.ChkObstructiveApnoeOccurrence.Text = "Häufigkeit obstruktiver Apnoe"
        Me.ChkObstructiveApnoeOccurrence.UseVisualStyleBackColor = True
        '
        'ChkCentralApnoeOccurrence
        '
        Me.ChkCentralApnoeOccurrence.AutoSize = True
        Me.ChkCentralApnoeOccurrence.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkCentralApnoeOccurrence.Location = New System.Drawing.Point(0, 108)
        Me.ChkCentralApnoeOccurrence.Name = "ChkCentralApnoeOccurrence"
        Me.ChkCentralApnoeOccurrence.Size = New System.Drawing.Size(338, 17)
        Me.ChkCentralApnoeOccurrence.TabIndex = 32
        Me.ChkCentralApnoeOccurrence.Text = "Häufigkeit zentraler Apnoe"
        Me.ChkCentralApnoeOccurrence.UseVisualStyleBackColor = True
        '
        'ChkPressEffect
        '
        Me.ChkPressEffect.AutoSize = True
        Me.ChkPressEffect.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkPressEffect.Location = New System.Drawing.Point(0, 91)
        Me.ChkPressEffect.Name = "ChkPressEffect"
        Me.ChkPressEffect.Size = New System.Drawing.Size(338, 17)
        Me.ChkPressEffect.TabIndex = 31
        Me.ChkPressEffect.Text = "Wirkung des Therapiedrucks"
        Me.ChkPressEffect.UseVisualStyleBackColor = True
        '
        'ChkTempPressureDistribution
        '
        Me.ChkTempPressureDistribution.AutoSize = True
        Me.ChkTempPressureDistribution.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkTempPressureDistribution.Location = New System.Drawing.Point(0, 74)
        Me.ChkTempPressureDistribution.Name = "ChkTempPressureDistribution"
        Me.ChkTempPressureDistribution.Size = New System.Drawing.Size(338, 17)
        Me.ChkTempPressureDistribution.TabIndex = 30
        Me.ChkTempPressureDistribution.Text = "Zeitliche Druckverteilung"
        Me.ChkTempPressureDistribution.UseVisualStyleBackColor = True
        '
        'PnlPrintAPC
        '
        Me.PnlPrintAPC.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlPrintAPC.Controls.Add(Me.LblAPC2)
        Me.PnlPrintAPC.Controls.Add(Me.LblAPCtext)
        Me.PnlPrintAPC.Controls.Add(Me.cboAPCprint)
        Me.PnlPrintAPC.Controls.Add(Me.LblAPC1)
        Me.PnlPrintAPC.Controls.Add(Me.ChkAlertsNEvents)
        Me.PnlPrintAPC.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlPrintAPC.Location = New System.Drawing.Point(0, 54)
        Me.PnlPrintAPC.Name = "PnlPrintAPC"
        Me.PnlPrintAPC.Size = New System.Drawing.Size(338, 20)
        Me.PnlPrintAPC.TabIndex = 45
        '
        'LblAPC2
        '
        Me.LblAPC2.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblAPC2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAPC2.Location = New System.Drawing.Point(273, 0)
        Me.LblAPC2.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.LblAPC2.Name = "LblAPC2"
        Me.LblAPC2.Size = New System.Drawing.Size(10, 20)
        Me.LblAPC2.TabIndex = 30
        Me.LblAPC2.Text = ")"
        '
        'LblAPCtext
        '
        Me.LblAPCtext.AutoSize = True
        Me.LblAPCtext.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblAPCtext.Location = New System.Drawing.Point(173, 0)
        Me.LblAPCtext.Name = "LblAPCtext"
        Me.LblAPCtext.Padding = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.LblAPCtext.Size = New System.Drawing.Size(100, 19)
        Me.LblAPCtext.TabIndex = 32
        Me.LblAPCtext.Text = "Ereignisse drucken"
        '
        'cboAPCprint
        '
        Me.cboAPCprint.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboAPCprint.FormattingEnabled = True
        Me.cboAPCprint.Items.AddRange(New Object() {"25", "51", "alle"})
        Me.cboAPCprint.Location = New System.Drawing.Point(134, 0)
        Me.cboAPCprint.Name = "cboAPCprint"
        Me.cboAPCprint.Size = New System.Drawing.Size(39, 21)
        Me.cboAPCprint.TabIndex = 33
        '
        'LblAPC1
        '
        Me.LblAPC1.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblAPC1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAPC1.Location = New System.Drawing.Point(124, 0)
        Me.LblAPC1.Name = "LblAPC1"
        Me.LblAPC1.Size = New System.Drawing.Size(10, 20)
        Me.LblAPC1.TabIndex = 29
        Me.LblAPC1.Text = "("
        '
        'ChkAlertsNEvents
        '
        Me.ChkAlertsNEvents.AutoSize = True
        Me.ChkAlertsNEvents.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkAlertsNEvents.Location = New System.Drawing.Point(0, 0)
        Me.ChkAlertsNEvents.Name = "ChkAlertsNEvents"
        Me.ChkAlertsNEvents.Size = New System.Drawing.Size(124, 20)
        Me.ChkAlertsNEvents.TabIndex = 27
        Me.ChkAlertsNEvents.Text = "Alarme und Parmater"
        Me.ChkAlertsNEvents.UseVisualStyleBackColor = True
        '
        'ChkDataNEvents
        '
        Me.ChkDataNEvents.AutoSize = True
        Me.ChkDataNEvents.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkDataNEvents.Location = New System.Drawing.Point(0, 37)
        Me.ChkDataNEvents.Name = "ChkDataNEvents"
        Me.ChkDataNEvents.Size = New System.Drawing.Size(338, 17)
        Me.ChkDataNEvents.TabIndex = 29
        Me.ChkDataNEvents.Text = "Daten und Ereignisse (druckt den ausgewählten Bereich)"
        Me.ChkDataNEvents.UseVisualStyleBackColor = True
        '
        'ChkTherapieProtocol
        '
        Me.ChkTherapieProtocol.AutoSize = True
        Me.ChkTherapieProtocol.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkTherapieProtocol.Location = New System.Drawing.Point(0, 20)
        Me.ChkTherapieProtocol.Name = "ChkTherapieProtocol"
        Me.ChkTherapieProtocol.Size = New System.Drawing.Size(338, 17)
        Me.ChkTherapieProtocol.TabIndex = 28
        Me.ChkTherapieProtocol.Text = "Protokoll des Therapiekalenders"
        Me.ChkTherapieProtocol.UseVisualStyleBackColor = True
        '
        'PnlTherapiecalendar
        '
        Me.PnlTherapiecalendar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlTherapiecalendar.Controls.Add(Me.LblTherapyCalendar2)
        Me.PnlTherapiecalendar.Controls.Add(Me.chkPrintAllDays)
        Me.PnlTherapiecalendar.Controls.Add(Me.LblTherapyCalendar1)
        Me.PnlTherapiecalendar.Controls.Add(Me.ChkTherapie)
        Me.PnlTherapiecalendar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTherapiecalendar.Location = New System.Drawing.Point(0, 0)
        Me.PnlTherapiecalendar.Name = "PnlTherapiecalendar"
        Me.PnlTherapiecalendar.Size = New System.Drawing.Size(338, 20)
        Me.PnlTherapiecalendar.TabIndex = 39
        '
        'LblTherapyCalendar2
        '
        Me.LblTherapyCalendar2.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTherapyCalendar2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTherapyCalendar2.Location = New System.Drawing.Point(234, 0)
        Me.LblTherapyCalendar2.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.LblTherapyCalendar2.Name = "LblTherapyCalendar2"
        Me.LblTherapyCalendar2.Size = New System.Drawing.Size(10, 20)
        Me.LblTherapyCalendar2.TabIndex = 30
        Me.LblTherapyCalendar2.Text = ")"
        '
        'chkPrintAllDays
        '
        Me.chkPrintAllDays.AutoSize = True
        Me.chkPrintAllDays.Checked = True
        Me.chkPrintAllDays.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintAllDays.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkPrintAllDays.Location = New System.Drawing.Point(119, 0)
        Me.chkPrintAllDays.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkPrintAllDays.Name = "chkPrintAllDays"
        Me.chkPrintAllDays.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.chkPrintAllDays.Size = New System.Drawing.Size(115, 20)
        Me.chkPrintAllDays.TabIndex = 28
        Me.chkPrintAllDays.Text = "alle Tage drucken"
        Me.chkPrintAllDays.UseVisualStyleBackColor = True
        '
        'LblTherapyCalendar1
        '
        Me.LblTherapyCalendar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTherapyCalendar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTherapyCalendar1.Location = New System.Drawing.Point(109, 0)
        Me.LblTherapyCalendar1.Name = "LblTherapyCalendar1"
        Me.LblTherapyCalendar1.Size = New System.Drawing.Size(10, 20)
        Me.LblTherapyCalendar1.TabIndex = 29
        Me.LblTherapyCalendar1.Text = "("
        '
        'ChkTherapie
        '
        Me.ChkTherapie.AutoSize = True
        Me.ChkTherapie.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkTherapie.Location = New System.Drawing.Point(0, 0)
        Me.ChkTherapie.Name = "ChkTherapie"
        Me.ChkTherapie.Size = New System.Drawing.Size(109, 20)
        Me.ChkTherapie.TabIndex = 27
        Me.ChkTherapie.Text = "Therapiekalender"
        Me.ChkTherapie.UseVisualStyleBackColor = True
        '
        'ChkEvaluation
        '
        Me.ChkEvaluation.AutoSize = True
        Me.ChkEvaluation.Location = New System.Drawing.Point(13, 7)
        Me.ChkEvaluation.Name = "ChkEvaluation"
        Me.ChkEvaluation.Size = New System.Drawing.Size(82, 17)
        Me.ChkEvaluation.TabIndex = 2
        Me.ChkEvaluation.Text = "Auswertung"
        Me.ChkEvaluation.UseVisualStyleBackColor = True
        '
        'DocumentPanelDevider4
        '
        Me.DocumentPanelDevider4.Controls.Add(Me.PnlTimesNCounters)
        Me.DocumentPanelDevider4.Dock = System.Windows.Forms.DockStyle.Top
        Me.DocumentPanelDevider4.Location = New System.Drawing.Point(0, 97)
        Me.DocumentPanelDevider4.Name = "DocumentPanelDevider4"
        Me.DocumentPanelDevider4.Size = New System.Drawing.Size(439, 35)
        Me.DocumentPanelDevider4.TabIndex = 8
        '
        'PnlTimesNCounters
        '
        Me.PnlTimesNCounters.BackColor = System.Drawing.Color.White
        Me.PnlTimesNCounters.Controls.Add(Me.ChkTimesNCounters)
        Me.PnlTimesNCounters.Location = New System.Drawing.Point(18, 0)
        Me.PnlTimesNCounters.MinimumSize = New System.Drawing.Size(405, 32)
        Me.PnlTimesNCounters.Name = "PnlTimesNCounters"
        Me.PnlTimesNCounters.Size = New System.Drawing.Size(405, 32)
        Me.PnlTimesNCounters.TabIndex = 3
        '
        'ChkTimesNCounters
        '
        Me.ChkTimesNCounters.AutoSize = True
        Me.ChkTimesNCounters.Location = New System.Drawing.Point(13, 7)
        Me.ChkTimesNCounters.Name = "ChkTimesNCounters"
        Me.ChkTimesNCounters.Size = New System.Drawing.Size(110, 17)
        Me.ChkTimesNCounters.TabIndex = 1
        Me.ChkTimesNCounters.Text = "Zeiten und Zähler"
        Me.ChkTimesNCounters.UseVisualStyleBackColor = True
        '
        'DocumentPanelDevider3
        '
        Me.DocumentPanelDevider3.Controls.Add(Me.PnlDeviceSetting)
        Me.DocumentPanelDevider3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DocumentPanelDevider3.Location = New System.Drawing.Point(0, 62)
        Me.DocumentPanelDevider3.Name = "DocumentPanelDevider3"
        Me.DocumentPanelDevider3.Size = New System.Drawing.Size(439, 35)
        Me.DocumentPanelDevider3.TabIndex = 7
        '
        'PnlDeviceSetting
        '
        Me.PnlDeviceSetting.BackColor = System.Drawing.Color.White
        Me.PnlDeviceSetting.Controls.Add(Me.ChkDeviceSettings)
        Me.PnlDeviceSetting.Location = New System.Drawing.Point(18, 0)
        Me.PnlDeviceSetting.MinimumSize = New System.Drawing.Size(405, 32)
        Me.PnlDeviceSetting.Name = "PnlDeviceSetting"
        Me.PnlDeviceSetting.Size = New System.Drawing.Size(405, 32)
        Me.PnlDeviceSetting.TabIndex = 3
        '
        'ChkDeviceSettings
        '
        Me.ChkDeviceSettings.AutoSize = True
        Me.ChkDeviceSettings.Location = New System.Drawing.Point(12, 7)
        Me.ChkDeviceSettings.Name = "ChkDeviceSettings"
        Me.ChkDeviceSettings.Size = New System.Drawing.Size(120, 17)
        Me.ChkDeviceSettings.TabIndex = 0
        Me.ChkDeviceSettings.Text = "Geräteeinstellungen"
        Me.ChkDeviceSettings.UseVisualStyleBackColor = True
        '
        'DocumentPanelDevider2
        '
        Me.DocumentPanelDevider2.Controls.Add(Me.PnlPatientData)
        Me.DocumentPanelDevider2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DocumentPanelDevider2.Location = New System.Drawing.Point(0, 27)
        Me.DocumentPanelDevider2.Name = "DocumentPanelDevider2"
        Me.DocumentPanelDevider2.Size = New System.Drawing.Size(439, 35)
        Me.DocumentPanelDevider2.TabIndex = 6
        '
        'PnlPatientData
        '
        Me.PnlPatientData.BackColor = System.Drawing.Color.White
        Me.PnlPatientData.Controls.Add(Me.ChkPatientdata)
        Me.PnlPatientData.Location = New System.Drawing.Point(18, 0)
        Me.PnlPatientData.MinimumSize = New System.Drawing.Size(405, 32)
        Me.PnlPatientData.Name = "PnlPatientData"
        Me.PnlPatientData.Size = New System.Drawing.Size(405, 32)
        Me.PnlPatientData.TabIndex = 2
        '
        'ChkPatientdata
        '
        Me.ChkPatientdata.AutoSize = True
        Me.ChkPatientdata.Location = New System.Drawing.Point(12, 8)
        Me.ChkPatientdata.Name = "ChkPatientdata"
        Me.ChkPatientdata.Size = New System.Drawing.Size(98, 17)
        Me.ChkPatientdata.TabIndex = 0
        Me.ChkPatientdata.Text = "Patientendaten"
        Me.ChkPatientdata.UseVisualStyleBackColor = True
        '
        'DocumentPanelDevider1
        '
        Me.DocumentPanelDevider1.Controls.Add(Me.LabelDocu)
        Me.DocumentPanelDevider1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DocumentPanelDevider1.Location = New System.Drawing.Point(0, 0)
        Me.DocumentPanelDevider1.Name = "DocumentPanelDevider1"
        Me.DocumentPanelDevider1.Size = New System.Drawing.Size(439, 27)
        Me.DocumentPanelDevider1.TabIndex = 5
        '
        'LabelDocu
        '
        Me.LabelDocu.AutoSize = True
        Me.LabelDocu.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDocu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LabelDocu.Location = New System.Drawing.Point(17, 4)
        Me.LabelDocu.Name = "LabelDocu"
        Me.LabelDocu.Size = New System.Drawing.Size(101, 20)
        Me.LabelDocu.TabIndex = 0
        Me.LabelDocu.Text = "Dokumente"
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.BtnCancel)
        Me.PanelButtons.Controls.Add(Me.BtnOK)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelButtons.Location = New System.Drawing.Point(0, 718)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(947, 62)
        Me.PanelButtons.TabIndex = 2
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(271, 17)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(123, 29)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(111, 17)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(123, 29)
        Me.BtnOK.TabIndex = 0
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'PnlUp
        '
        Me.PnlUp.Controls.Add(Me.PanelDrucker)
        Me.PnlUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlUp.Location = New System.Drawing.Point(0, 0)
        Me.PnlUp.Name = "PnlUp"
        Me.PnlUp.Size = New System.Drawing.Size(947, 124)
        Me.PnlUp.TabIndex = 3
        '
        'PnlMiddle
        '
        Me.PnlMiddle.AutoSize = True
        Me.PnlMiddle.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlMiddle.Controls.Add(Me.PanelImageCollection)
        Me.PnlMiddle.Controls.Add(Me.PanelDokumente)
        Me.PnlMiddle.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlMiddle.Location = New System.Drawing.Point(0, 124)
        Me.PnlMiddle.Name = "PnlMiddle"
        Me.PnlMiddle.Size = New System.Drawing.Size(947, 594)
        Me.PnlMiddle.TabIndex = 4
        '
        'PanelImageCollection
        '
        Me.PanelImageCollection.Controls.Add(Me.PicChecked)
        Me.PanelImageCollection.Controls.Add(Me.PicUnchecked)
        Me.PanelImageCollection.Controls.Add(Me.PicTime)
        Me.PanelImageCollection.Controls.Add(Me.PicAlert)
        Me.PanelImageCollection.Controls.Add(Me.PicParameter)
        Me.PanelImageCollection.Controls.Add(Me.PicDelete)
        Me.PanelImageCollection.Controls.Add(Me.PicAPC)
        Me.PanelImageCollection.Controls.Add(Me.PicDataEvents)
        Me.PanelImageCollection.Controls.Add(Me.PicTherpay)
        Me.PanelImageCollection.Controls.Add(Me.PicStatistics)
        Me.PanelImageCollection.Controls.Add(Me.PicTimesCounters)
        Me.PanelImageCollection.Controls.Add(Me.PicSettings)
        Me.PanelImageCollection.Controls.Add(Me.PicPatient)
        Me.PanelImageCollection.Controls.Add(Me.FlowLayoutPanel1)
        Me.PanelImageCollection.Controls.Add(Me.ImagePrintCircle)
        Me.PanelImageCollection.Controls.Add(Me.ImagePrintTriangle)
        Me.PanelImageCollection.Controls.Add(Me.ImageHUL)
        Me.PanelImageCollection.Controls.Add(Me.ImagePrintQuad)
        Me.PanelImageCollection.Controls.Add(Me.ImageHULset)
        Me.PanelImageCollection.Controls.Add(Me.ImageNotSelect)
        Me.PanelImageCollection.Controls.Add(Me.ImageSelect)
        Me.PanelImageCollection.Controls.Add(Me.ImagePrintTrendSet)
        Me.PanelImageCollection.Controls.Add(Me.ImagePrintQuateno)
        Me.PanelImageCollection.Location = New System.Drawing.Point(507, 44)
        Me.PanelImageCollection.Name = "PanelImageCollection"
        Me.PanelImageCollection.Size = New System.Drawing.Size(428, 547)
        Me.PanelImageCollection.TabIndex = 5
        Me.PanelImageCollection.Visible = False
        '
        'PicChecked
        '
        Me.PicChecked.Image = CType(resources.GetObject("PicChecked.Image"), System.Drawing.Image)
        Me.PicChecked.Location = New System.Drawing.Point(152, 495)
        Me.PicChecked.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PicChecked.Name = "PicChecked"
        Me.PicChecked.Size = New System.Drawing.Size(16, 16)
        Me.PicChecked.TabIndex = 47
        Me.PicChecked.TabStop = False
        '
        'PicUnchecked
        '
        Me.PicUnchecked.Image = CType(resources.GetObject("PicUnchecked.Image"), System.Drawing.Image)
        Me.PicUnchecked.Location = New System.Drawing.Point(178, 495)
        Me.PicUnchecked.Name = "PicUnchecked"
        Me.PicUnchecked.Size = New System.Drawing.Size(16, 16)
        Me.PicUnchecked.TabIndex = 48
        Me.PicUnchecked.TabStop = False
        '
        'PicTime
        '
        Me.PicTime.Image = CType(resources.GetObject("PicTime.Image"), System.Drawing.Image)
        Me.PicTime.Location = New System.Drawing.Point(45, 495)
        Me.PicTime.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PicTime.Name = "PicTime"
        Me.PicTime.Size = New System.Drawing.Size(16, 16)
        Me.PicTime.TabIndex = 43
        Me.PicTime.TabStop = False
        '
        'PicAlert
        '
        Me.PicAlert.Image = CType(resources.GetObject("PicAlert.Image"), System.Drawing.Image)
        Me.PicAlert.Location = New System.Drawing.Point(74, 495)
        Me.PicAlert.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PicAlert.Name = "PicAlert"
        Me.PicAlert.Size = New System.Drawing.Size(16, 16)
        Me.PicAlert.TabIndex = 44
        Me.PicAlert.TabStop = False
        '
        'PicParameter
        '
        Me.PicParameter.Image = CType(resources.GetObject("PicParameter.Image"), System.Drawing.Image)
        Me.PicParameter.Location = New System.Drawing.Point(104, 495)
        Me.PicParameter.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PicParameter.Name = "PicParameter"
        Me.PicParameter.Size = New System.Drawing.Size(16, 16)
        Me.PicParameter.TabIndex = 45
        Me.PicParameter.TabStop = False
        '
        'PicDelete
        '
        Me.PicDelete.Image = CType(resources.GetObject("PicDelete.Image"), System.Drawing.Image)
        Me.PicDelete.Location = New System.Drawing.Point(130, 495)
        Me.PicDelete.Name = "PicDelete"
        Me.PicDelete.Size = New System.Drawing.Size(16, 16)
        Me.PicDelete.TabIndex = 46
        Me.PicDelete.TabStop = False
        '
        'PicAPC
        '
        Me.PicAPC.Image = CType(resources.GetObject("PicAPC.Image"), System.Drawing.Image)
        Me.PicAPC.Location = New System.Drawing.Point(364, 479)
        Me.PicAPC.Name = "PicAPC"
        Me.PicAPC.Size = New System.Drawing.Size(32, 32)
        Me.PicAPC.TabIndex = 42
        Me.PicAPC.TabStop = False
        Me.PicAPC.Visible = False
        '
        'PicDataEvents
        '
        Me.PicDataEvents.Image = CType(resources.GetObject("PicDataEvents.Image"), System.Drawing.Image)
        Me.PicDataEvents.Location = New System.Drawing.Point(364, 433)
        Me.PicDataEvents.Name = "PicDataEvents"
        Me.PicDataEvents.Size = New System.Drawing.Size(32, 32)
        Me.PicDataEvents.TabIndex = 41
        Me.PicDataEvents.TabStop = False
        Me.PicDataEvents.Visible = False
        '
        'PicTherpay
        '
        Me.PicTherpay.Image = CType(resources.GetObject("PicTherpay.Image"), System.Drawing.Image)
        Me.PicTherpay.Location = New System.Drawing.Point(364, 387)
        Me.PicTherpay.Name = "PicTherpay"
        Me.PicTherpay.Size = New System.Drawing.Size(32, 32)
        Me.PicTherpay.TabIndex = 40
        Me.PicTherpay.TabStop = False
        Me.PicTherpay.Visible = False
        '
        'PicStatistics
        '
        Me.PicStatistics.Image = CType(resources.GetObject("PicStatistics.Image"), System.Drawing.Image)
        Me.PicStatistics.Location = New System.Drawing.Point(364, 341)
        Me.PicStatistics.Name = "PicStatistics"
        Me.PicStatistics.Size = New System.Drawing.Size(32, 32)
        Me.PicStatistics.TabIndex = 39
        Me.PicStatistics.TabStop = False
        Me.PicStatistics.Visible = False
        '
        'PicTimesCounters
        '
        Me.PicTimesCounters.Image = CType(resources.GetObject("PicTimesCounters.Image"), System.Drawing.Image)
        Me.PicTimesCounters.Location = New System.Drawing.Point(364, 295)
        Me.PicTimesCounters.Name = "PicTimesCounters"
        Me.PicTimesCounters.Size = New System.Drawing.Size(32, 32)
        Me.PicTimesCounters.TabIndex = 38
        Me.PicTimesCounters.TabStop = False
        Me.PicTimesCounters.Visible = False
        '
        'PicSettings
        '
        Me.PicSettings.Image = CType(resources.GetObject("PicSettings.Image"), System.Drawing.Image)
        Me.PicSettings.Location = New System.Drawing.Point(364, 249)
        Me.PicSettings.Name = "PicSettings"
        Me.PicSettings.Size = New System.Drawing.Size(32, 32)
        Me.PicSettings.TabIndex = 34
        Me.PicSettings.TabStop = False
        Me.PicSettings.Visible = False
        '
        'PicPatient
        '
        Me.PicPatient.Image = CType(resources.GetObject("PicPatient.Image"), System.Drawing.Image)
        Me.PicPatient.Location = New System.Drawing.Point(364, 202)
        Me.PicPatient.Name = "PicPatient"
        Me.PicPatient.Size = New System.Drawing.Size(32, 32)
        Me.PicPatient.TabIndex = 33
        Me.PicPatient.TabStop = False
        Me.PicPatient.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(25, 448)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(0, 0)
        Me.FlowLayoutPanel1.TabIndex = 19
        '
        'ImagePrintCircle
        '
        Me.ImagePrintCircle.Image = CType(resources.GetObject("ImagePrintCircle.Image"), System.Drawing.Image)
        Me.ImagePrintCircle.Location = New System.Drawing.Point(58, 65)
        Me.ImagePrintCircle.Name = "ImagePrintCircle"
        Me.ImagePrintCircle.Size = New System.Drawing.Size(32, 32)
        Me.ImagePrintCircle.TabIndex = 12
        Me.ImagePrintCircle.TabStop = False
        Me.ImagePrintCircle.Visible = False
        '
        'ImagePrintTriangle
        '
        Me.ImagePrintTriangle.Image = CType(resources.GetObject("ImagePrintTriangle.Image"), System.Drawing.Image)
        Me.ImagePrintTriangle.Location = New System.Drawing.Point(185, 65)
        Me.ImagePrintTriangle.Name = "ImagePrintTriangle"
        Me.ImagePrintTriangle.Size = New System.Drawing.Size(32, 32)
        Me.ImagePrintTriangle.TabIndex = 13
        Me.ImagePrintTriangle.TabStop = False
        Me.ImagePrintTriangle.Visible = False
        '
        'ImageHUL
        '
        Me.ImageHUL.Image = CType(resources.GetObject("ImageHUL.Image"), System.Drawing.Image)
        Me.ImageHUL.Location = New System.Drawing.Point(11, 125)
        Me.ImageHUL.Name = "ImageHUL"
        Me.ImageHUL.Size = New System.Drawing.Size(304, 48)
        Me.ImageHUL.TabIndex = 18
        Me.ImageHUL.TabStop = False
        Me.ImageHUL.Visible = False
        '
        'ImagePrintQuad
        '
        Me.ImagePrintQuad.Image = CType(resources.GetObject("ImagePrintQuad.Image"), System.Drawing.Image)
        Me.ImagePrintQuad.Location = New System.Drawing.Point(114, 71)
        Me.ImagePrintQuad.Name = "ImagePrintQuad"
        Me.ImagePrintQuad.Size = New System.Drawing.Size(32, 32)
        Me.ImagePrintQuad.TabIndex = 14
        Me.ImagePrintQuad.TabStop = False
        Me.ImagePrintQuad.Visible = False
        '
        'ImageHULset
        '
        Me.ImageHULset.Image = CType(resources.GetObject("ImageHULset.Image"), System.Drawing.Image)
        Me.ImageHULset.Location = New System.Drawing.Point(11, 179)
        Me.ImageHULset.Name = "ImageHULset"
        Me.ImageHULset.Size = New System.Drawing.Size(224, 48)
        Me.ImageHULset.TabIndex = 17
        Me.ImageHULset.TabStop = False
        Me.ImageHULset.Visible = False
        '
        'ImageNotSelect
        '
        Me.ImageNotSelect.Image = CType(resources.GetObject("ImageNotSelect.Image"), System.Drawing.Image)
        Me.ImageNotSelect.Location = New System.Drawing.Point(304, 80)
        Me.ImageNotSelect.Name = "ImageNotSelect"
        Me.ImageNotSelect.Size = New System.Drawing.Size(11, 12)
        Me.ImageNotSelect.TabIndex = 16
        Me.ImageNotSelect.TabStop = False
        Me.ImageNotSelect.Visible = False
        '
        'ImageSelect
        '
        Me.ImageSelect.Image = CType(resources.GetObject("ImageSelect.Image"), System.Drawing.Image)
        Me.ImageSelect.Location = New System.Drawing.Point(246, 80)
        Me.ImageSelect.Name = "ImageSelect"
        Me.ImageSelect.Size = New System.Drawing.Size(11, 12)
        Me.ImageSelect.TabIndex = 15
        Me.ImageSelect.TabStop = False
        Me.ImageSelect.Visible = False
        '
        'ImagePrintTrendSet
        '
        Me.ImagePrintTrendSet.Image = CType(resources.GetObject("ImagePrintTrendSet.Image"), System.Drawing.Image)
        Me.ImagePrintTrendSet.Location = New System.Drawing.Point(11, 369)
        Me.ImagePrintTrendSet.Name = "ImagePrintTrendSet"
        Me.ImagePrintTrendSet.Size = New System.Drawing.Size(246, 62)
        Me.ImagePrintTrendSet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImagePrintTrendSet.TabIndex = 11
        Me.ImagePrintTrendSet.TabStop = False
        Me.ImagePrintTrendSet.Visible = False
        '
        'ImagePrintQuateno
        '
        Me.ImagePrintQuateno.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ImagePrintQuateno.Image = CType(resources.GetObject("ImagePrintQuateno.Image"), System.Drawing.Image)
        Me.ImagePrintQuateno.Location = New System.Drawing.Point(11, 284)
        Me.ImagePrintQuateno.Name = "ImagePrintQuateno"
        Me.ImagePrintQuateno.Size = New System.Drawing.Size(129, 31)
        Me.ImagePrintQuateno.TabIndex = 10
        Me.ImagePrintQuateno.TabStop = False
        '
        'FrmPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(947, 840)
        Me.Controls.Add(Me.PanelButtons)
        Me.Controls.Add(Me.PnlMiddle)
        Me.Controls.Add(Me.PnlUp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(496, 32)
        Me.Name = "FrmPrint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Document"
        Me.PanelDrucker.ResumeLayout(False)
        Me.PanelDrucker.PerformLayout()
        Me.PnlDocumentCount.ResumeLayout(False)
        Me.PnlDocumentCount.PerformLayout()
        CType(Me.PageCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlPrinterName.ResumeLayout(False)
        Me.PnlPrinterName.PerformLayout()
        Me.PanelDokumente.ResumeLayout(False)
        Me.PanelDokumente.PerformLayout()
        Me.DocumentPanelDevider5.ResumeLayout(False)
        Me.DocumentPanelDevider5.PerformLayout()
        Me.PnlEvaluation.ResumeLayout(False)
        Me.PnlEvaluation.PerformLayout()
        Me.ChkBoxPanel.ResumeLayout(False)
        Me.ChkBoxPanel.PerformLayout()
        Me.PnlPrintAPC.ResumeLayout(False)
        Me.PnlPrintAPC.PerformLayout()
        Me.PnlTherapiecalendar.ResumeLayout(False)
        Me.PnlTherapiecalendar.PerformLayout()
        Me.DocumentPanelDevider4.ResumeLayout(False)
        Me.PnlTimesNCounters.ResumeLayout(False)
        Me.PnlTimesNCounters.PerformLayout()
        Me.DocumentPanelDevider3.ResumeLayout(False)
        Me.PnlDeviceSetting.ResumeLayout(False)
        Me.PnlDeviceSetting.PerformLayout()
        Me.DocumentPanelDevider2.ResumeLayout(False)
        Me.PnlPatientData.ResumeLayout(False)
        Me.PnlPatientData.PerformLayout()
        Me.DocumentPanelDevider1.ResumeLayout(False)
        Me.DocumentPanelDevider1.PerformLayout()
        Me.PanelButtons.ResumeLayout(False)
        Me.PnlUp.ResumeLayout(False)
        Me.PnlMiddle.ResumeLayout(False)
        Me.PnlMiddle.PerformLayout()
        Me.PanelImageCollection.ResumeLayout(False)
        Me.PanelImageCollection.PerformLayout()
        CType(Me.PicChecked, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicUnchecked, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAlert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicParameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAPC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDataEvents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTherpay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTimesCounters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSettings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPatient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagePrintCircle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagePrintTriangle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageHUL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagePrintQuad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageHULset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageNotSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagePrintTrendSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagePrintQuateno, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelDrucker As System.Windows.Forms.Panel
    Friend WithEvents PanelDokumente As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents LblPrinter As System.Windows.Forms.Label
    Friend WithEvents PnlDocumentCount As System.Windows.Forms.Panel
    Friend WithEvents LblCntDocus As System.Windows.Forms.Label
    Friend WithEvents PnlPrinterName As System.Windows.Forms.Panel
    Friend WithEvents LblPrinterName As System.Windows.Forms.Label
    Friend WithEvents PageCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents CboPrinterNames As System.Windows.Forms.ComboBox
    Friend WithEvents PnlTimesNCounters As System.Windows.Forms.Panel
    Friend WithEvents LabelDocu As System.Windows.Forms.Label
    Friend WithEvents PnlEvaluation As System.Windows.Forms.Panel
    Friend WithEvents ChkEvaluation As System.Windows.Forms.CheckBox
    Friend WithEvents ChkTimesNCounters As System.Windows.Forms.CheckBox
    Friend WithEvents PnlUp As System.Windows.Forms.Panel
    Friend WithEvents PnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents ChkBoxPanel As System.Windows.Forms.Panel
    Friend WithEvents ChkHyperventilationOccurence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDurationOfSnoring As System.Windows.Forms.CheckBox
    Friend WithEvents ChkHypopnoeOccurrence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkMergedApnoeOccurrence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkObstructiveApnoeOccurrence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCentralApnoeOccurrence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkTempPressureDistribution As System.Windows.Forms.CheckBox
    Friend WithEvents ChkTherapie As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDataNEvents As System.Windows.Forms.CheckBox
    Friend WithEvents DocumentPanelDevider1 As System.Windows.Forms.Panel
    Friend WithEvents DocumentPanelDevider5 As System.Windows.Forms.Panel
    Friend WithEvents DocumentPanelDevider4 As System.Windows.Forms.Panel
    Friend WithEvents ChkAirwayContractionOccurence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPressEffect As System.Windows.Forms.CheckBox
    Friend WithEvents ChkTherapieProtocol As System.Windows.Forms.CheckBox
    Friend WithEvents DocumentPanelDevider3 As System.Windows.Forms.Panel
    Friend WithEvents PnlDeviceSetting As System.Windows.Forms.Panel
    Friend WithEvents ChkDeviceSettings As System.Windows.Forms.CheckBox
    Friend WithEvents DocumentPanelDevider2 As System.Windows.Forms.Panel
    Friend WithEvents PnlPatientData As System.Windows.Forms.Panel
    Friend WithEvents ChkPatientdata As System.Windows.Forms.CheckBox
    Friend WithEvents PanelImageCollection As System.Windows.Forms.Panel
    Friend WithEvents ImageHUL As System.Windows.Forms.PictureBox
    Friend WithEvents ImageHULset As System.Windows.Forms.PictureBox
    Friend WithEvents ImageNotSelect As System.Windows.Forms.PictureBox
    Friend WithEvents ImageSelect As System.Windows.Forms.PictureBox
    Friend WithEvents ImagePrintQuad As System.Windows.Forms.PictureBox
    Friend WithEvents ImagePrintTriangle As System.Windows.Forms.PictureBox
    Friend WithEvents ImagePrintCircle As System.Windows.Forms.PictureBox
    Friend WithEvents ImagePrintTrendSet As System.Windows.Forms.PictureBox
    Friend WithEvents ImagePrintQuateno As System.Windows.Forms.PictureBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PicPatient As System.Windows.Forms.PictureBox
    Friend WithEvents PicSettings As System.Windows.Forms.PictureBox
    Friend WithEvents PicTimesCounters As System.Windows.Forms.PictureBox
    Friend WithEvents PicStatistics As System.Windows.Forms.PictureBox
    Friend WithEvents PicTherpay As System.Windows.Forms.PictureBox
    Friend WithEvents PnlTherapiecalendar As System.Windows.Forms.Panel
    Friend WithEvents chkPrintAllDays As System.Windows.Forms.CheckBox
    Friend WithEvents LblTherapyCalendar2 As System.Windows.Forms.Label
    Friend WithEvents LblTherapyCalendar1 As System.Windows.Forms.Label
    Friend WithEvents PicDataEvents As System.Windows.Forms.PictureBox
    Friend WithEvents ChkCPAPBasepressureOccurence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkMouthexpirationOccurence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCommonArtefactOccurence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLeakageOccurence As System.Windows.Forms.CheckBox
    Friend WithEvents ChkAdjustmentphaseOccurence As System.Windows.Forms.CheckBox
    Friend WithEvents PicAPC As System.Windows.Forms.PictureBox
    Friend WithEvents PnlPrintAPC As System.Windows.Forms.Panel
    Friend WithEvents LblAPC2 As System.Windows.Forms.Label
    Friend WithEvents LblAPCtext As System.Windows.Forms.Label
    Friend WithEvents LblAPC1 As System.Windows.Forms.Label
    Friend WithEvents ChkAlertsNEvents As System.Windows.Forms.CheckBox
    Friend WithEvents PicTime As System.Windows.Forms.PictureBox
    Friend WithEvents PicAlert As System.Windows.Forms.PictureBox
    Friend WithEvents PicParameter As System.Windows.Forms.PictureBox
    Friend WithEvents PicDelete As System.Windows.Forms.PictureBox
    Friend WithEvents cboAPCprint As System.Windows.Forms.ComboBox
    Friend WithEvents PicChecked As System.Windows.Forms.PictureBox
    Friend WithEvents PicUnchecked As System.Windows.Forms.PictureBox

End Class
