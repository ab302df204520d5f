Partial Class FrmStatisticProtocol
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PnlOverviewOnTop = New System.Windows.Forms.Panel()
        Me.PnlOverviewOnTopSplitterRight = New System.Windows.Forms.Panel()
        Me.PnlCntSelectedDaysData = New System.Windows.Forms.Panel()
        Me.LblCountOfSelectedDaysData = New System.Windows.Forms.Label()
        Me.PnlFiller101 = New System.Windows.Forms.Panel()
        Me.PnlTherapeuticUsedDaysData = New System.Windows.Forms.Panel()
        Me.LblTherapeuticUsedDaysData = New System.Windows.Forms.Label()
        Me.PnlFiller100 = New System.Windows.Forms.Panel()
        Me.PnlRecordingPeriodData = New System.Windows.Forms.Panel()
        Me.LblRecordingPeriodData = New System.Windows.Forms.Label()
        Me.PnlOverviewOnTopSplitterLeft = New System.Windows.Forms.Panel()
        Me.PnlCntSelectedDaysText = New System.Windows.Forms.Panel()
        Me.LblCountOfSelectedDays = New System.Windows.Forms.Label()
        Me.PnlFiller2 = New System.Windows.Forms.Panel()
        Me.PnlTherapeuticUsedDaysText = New System.Windows.Forms.Panel()
        Me.LblTherapeuticUsedDays = New System.Windows.Forms.Label()
        Me.PnlFiller = New System.Windows.Forms.Panel()
        Me.PnlRecordingPeriodText = New System.Windows.Forms.Panel()
        Me.LblRecordingPeriod = New System.Windows.Forms.Label()
        Me.LblActualSettings = New System.Windows.Forms.Label()
        Me.PnlActualSettings = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsRow4 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsPart8 = New System.Windows.Forms.Panel()
        Me.PnlEFlexValue = New System.Windows.Forms.Panel()
        Me.LblEFlexValue = New System.Windows.Forms.Label()
        Me.PnlEFlex = New System.Windows.Forms.Panel()
        Me.LblEFLEX = New System.Windows.Forms.Label()
        Me.PnlActualSettingsPart7 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsHoriFiller4 = New System.Windows.Forms.Panel()
        Me.PnlIFlexValue = New System.Windows.Forms.Panel()
        Me.LblIFlexValue = New System.Windows.Forms.Label()
        Me.PnlIFLEX = New System.Windows.Forms.Panel()
        Me.LblIFLEX = New System.Windows.Forms.Label()
        Me.PnlActualSettingsFiller3 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsRow3 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsPart6 = New System.Windows.Forms.Panel()
        Me.PnlBottomPressureBorderForEventsData = New System.Windows.Forms.Panel()
        Me.LblBorderForEventsData = New System.Windows.Forms.Label()
        Me.PnlBottomPressureBorderForEvents = New System.Windows.Forms.Panel()
        Me.LblBorderForEvents = New System.Windows.Forms.Label()
        Me.PnlActualSettingsPart5 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsHoriFiller3 = New System.Windows.Forms.Panel()
        Me.PnlPressureRisingData = New System.Windows.Forms.Panel()
        Me.LblPressureRisingData = New System.Windows.Forms.Label()
        Me.PnlPressureRising = New System.Windows.Forms.Panel()
        Me.LblPressureRising = New System.Windows.Forms.Label()
        Me.PnlActualSettingsFiller2 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsRow2 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsPart4 = New System.Windows.Forms.Panel()
        Me.PnlTopPressureBorderData = New System.Windows.Forms.Panel()
        Me.LblTopPressureBorderData = New System.Windows.Forms.Label()
        Me.PnlTopPressureBorderText = New System.Windows.Forms.Panel()
        Me.LblTopPressureBorder = New System.Windows.Forms.Label()
        Me.PnlActualSettingsPart3 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsHoriFiller2 = New System.Windows.Forms.Panel()
        Me.PnlBottomPressureBorderData = New System.Windows.Forms.Panel()
        Me.LblBottomPressureBorderData = New System.Windows.Forms.Label()
        Me.PnlBottomPressureBorder = New System.Windows.Forms.Panel()
        Me.LblBottomPressureBorder = New System.Windows.Forms.Label()
        Me.PnlActualSettingsFiller1 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsRow1 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsPart2 = New System.Windows.Forms.Panel()
        Me.PnlStartPressureData = New System.Windows.Forms.Panel()
        Me.LblStartPressureData = New System.Windows.Forms.Label()
        Me.PnlStartPressureText = New System.Windows.Forms.Panel()
        Me.LblStartPressureText = New System.Windows.Forms.Label()
        Me.PnlActualSettingsPart1 = New System.Windows.Forms.Panel()
        Me.PnlActualSettingsHoriFiller1 = New System.Windows.Forms.Panel()
        Me.PnlModeData = New System.Windows.Forms.Panel()
        Me.LblModeData = New System.Windows.Forms.Label()
        Me.PnlMode = New System.Windows.Forms.Panel()
        Me.LblMode = New System.Windows.Forms.Label()
        Me.PnlLabelActSettings = New System.Windows.Forms.Panel()
        Me.PnlTableDistancer = New System.Windows.Forms.Panel()
        Me.PnlTableRow1 = New System.Windows.Forms.Panel()
        Me.PnlTableMaximum = New System.Windows.Forms.Panel()
        Me.LblTableMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller3 = New System.Windows.Forms.Panel()
        Me.PnlTableMinimum = New System.Windows.Forms.Panel()
        Me.LblTableMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller2 = New System.Windows.Forms.Panel()
        Me.PnlTableAverage = New System.Windows.Forms.Panel()
        Me.LblTableAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller1 = New System.Windows.Forms.Panel()
        Me.PnlTableTopLeft = New System.Windows.Forms.Panel()
        Me.PnlTableRow2 = New System.Windows.Forms.Panel()
        Me.PnlTableDataPressureMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopPressureMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomPressureMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller6 = New System.Windows.Forms.Panel()
        Me.PnlTableDataPressureMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopPressureMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomPressureMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller5 = New System.Windows.Forms.Panel()
        Me.PnlTableDataPressureAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataPressureAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller4 = New System.Windows.Forms.Panel()
        Me.PnlTablePressure = New System.Windows.Forms.Panel()
        Me.LblTablePressure = New System.Windows.Forms.Label()
        Me.PnlTableRow3 = New System.Windows.Forms.Panel()
        Me.PnlTableDataCApnoeMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopCApnoeMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomCApnoeMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller9 = New System.Windows.Forms.Panel()
        Me.PnlTableDataCApnoeMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopCApnoeMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomCApnoeMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller8 = New System.Windows.Forms.Panel()
        Me.PnlTableDataCApnoeAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataZentralApnoeAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller7 = New System.Windows.Forms.Panel()
        Me.PnlTableZentralApnoe = New System.Windows.Forms.Panel()
        Me.LblTableZentralApnoe = New System.Windows.Forms.Label()
        Me.PnlTableRow4 = New System.Windows.Forms.Panel()
        Me.PnlTableDataObstructMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopObstructMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomObstructMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller12 = New System.Windows.Forms.Panel()
        Me.PnlTableDataObstructMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopObstructMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomObstructMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller11 = New System.Windows.Forms.Panel()
        Me.PnlTableDataObstructApnoeAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataObstructApnoeAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller10 = New System.Windows.Forms.Panel()
        Me.PnlTableObstructiveApnoe = New System.Windows.Forms.Panel()
        Me.LblTableObstructiveApnoe = New System.Windows.Forms.Label()
        Me.PnlTableRow5 = New System.Windows.Forms.Panel()
        Me.PnlTableDataMergedApnoeMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopMergedApnoeMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomMergedApnoeMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller15 = New System.Windows.Forms.Panel()
        Me.PnlTableDataMergedApnoeMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopMergedApnoeMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBotomMergedApnoeMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller14 = New System.Windows.Forms.Panel()
        Me.PnlTableDataMergedApnoeAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataMergedApnoeAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller13 = New System.Windows.Forms.Panel()
        Me.PnlTableMergedApnoe = New System.Windows.Forms.Panel()
        Me.LblTableMergedApnoe = New System.Windows.Forms.Label()
        Me.PnlTableRow6 = New System.Windows.Forms.Panel()
        Me.PnlTableDataHypopnoeMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopHypopnoeMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomHypopnoeMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller18 = New System.Windows.Forms.Panel()
        Me.PnlTableDataHypopnoeMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopHypopnoeMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomHypopnoeMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller17 = New System.Windows.Forms.Panel()
        Me.PnlTableDataHypopnoeAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataHypopnoeAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller16 = New System.Windows.Forms.Panel()
        Me.PnlTableHypopnoe = New System.Windows.Forms.Panel()
        Me.LblTableHypopnoe = New System.Windows.Forms.Label()
        Me.PnlTableRow7 = New System.Windows.Forms.Panel()
        Me.PnlTableDataRespirationMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopRespirationMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomRespirationMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller21 = New System.Windows.Forms.Panel()
        Me.PnlTableDataRespirationMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopRespirationMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomRespirationMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller20 = New System.Windows.Forms.Panel()
        Me.PnlTableDataRespirationAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataRespirationAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller19 = New System.Windows.Forms.Panel()
        Me.PnlTableRespiration = New System.Windows.Forms.Panel()
        Me.LblTableRespiration = New System.Windows.Forms.Label()
        Me.PnlTableRow8 = New System.Windows.Forms.Panel()
        Me.PnlTableDataSnoringMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopSnoringMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomSnoringMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller24 = New System.Windows.Forms.Panel()
        Me.PnlTableDataSnoringMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopSnoringMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomSnoringMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller23 = New System.Windows.Forms.Panel()
        Me.PnlTableDataSnoringAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataSnoringAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller22 = New System.Windows.Forms.Panel()
        Me.PnlTableSnoringPhase = New System.Windows.Forms.Panel()
        Me.LblTableSnoringPhase = New System.Windows.Forms.Label()
        Me.PnlTableRow9 = New System.Windows.Forms.Panel()
        Me.PnlTableDataAHIMaximum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopAHIMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomAHIMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller27 = New System.Windows.Forms.Panel()
        Me.PnlTableDataAHIMinimum = New System.Windows.Forms.Panel()
        Me.LblTableDataTopAHIMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomAHIMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller26 = New System.Windows.Forms.Panel()
        Me.PnlTableDataAHIAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataAHIAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller25 = New System.Windows.Forms.Panel()
        Me.PnlTableAHI = New System.Windows.Forms.Panel()
        Me.LblTableAHI = New System.Windows.Forms.Label()
        Me.PnlTableRowFiller1 = New System.Windows.Forms.Panel()
        Me.PnlTableRowFiller2 = New System.Windows.Forms.Panel()
        Me.PnlTableRowFiller3 = New System.Windows.Forms.Panel()
        Me.PnlTableRowFiller4 = New System.Windows.Forms.Panel()
        Me.PnlTableRowFiller5 = New System.Windows.Forms.Panel()
        Me.PnlTableRowFiller6 = New System.Windows.Forms.Panel()
        Me.PnlTableRowFiller7 = New System.Windows.Forms.Panel()
        Me.PnlTableRowFiller8 = New System.Windows.Forms.Panel()
        Me.PnlBottomTableDistancer = New System.Windows.Forms.Panel()
        Me.PnlFinalText = New System.Windows.Forms.Panel()
        Me.Lbl90percentOfEventUnderSomePRessure = New System.Windows.Forms.Label()
        Me.Lbl90percentUnderSomePressure = New System.Windows.Forms.Label()
        Me.PnlTable = New System.Windows.Forms.Panel()
        Me.PnlTableRow11 = New System.Windows.Forms.Panel()
        Me.PnlTableDataPulseMax = New System.Windows.Forms.Panel()
        Me.LblTableDataTopPulseMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomPulseMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller33 = New System.Windows.Forms.Panel()
        Me.PnlTableDataPulseMin = New System.Windows.Forms.Panel()
        Me.LblTableDataTopPulseMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomPulseMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller32 = New System.Windows.Forms.Panel()
        Me.PnlTableDataPulseAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataPulseAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller31 = New System.Windows.Forms.Panel()
        Me.PnlTablePulse = New System.Windows.Forms.Panel()
        Me.LblTablePulse = New System.Windows.Forms.Label()
        Me.PnlTableRowFiller10 = New System.Windows.Forms.Panel()
        Me.PnlTableRow10 = New System.Windows.Forms.Panel()
        Me.PnlTableDataOxiMax = New System.Windows.Forms.Panel()
        Me.LblTableDataTopOxiMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomOxiMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller30 = New System.Windows.Forms.Panel()
        Me.PnlTableDataOxiMin = New System.Windows.Forms.Panel()
        Me.LblTableDataTopOxiMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomOxiMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller29 = New System.Windows.Forms.Panel()
        Me.PnlTableDataOxigeneAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataOxigeneAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller28 = New System.Windows.Forms.Panel()
        Me.PnlTableOxigene = New System.Windows.Forms.Panel()
        Me.LblTableOxigen = New System.Windows.Forms.Label()
        Me.PnlTableRowFiller9 = New System.Windows.Forms.Panel()
        Me.PnlTableRowApnoe = New System.Windows.Forms.Panel()
        Me.PnlTableDataApnoeMax = New System.Windows.Forms.Panel()
        Me.LblTableDataTopApnoeMaximum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomApnoeMaximum = New System.Windows.Forms.Label()
        Me.PnlTableFiller36 = New System.Windows.Forms.Panel()
        Me.PnlTableDataApnoeMin = New System.Windows.Forms.Panel()
        Me.LblTableDataTopApnoeMinimum = New System.Windows.Forms.Label()
        Me.LblTableDataBottomApnoeMinimum = New System.Windows.Forms.Label()
        Me.PnlTableFiller35 = New System.Windows.Forms.Panel()
        Me.PnlTableDataApnoeAverage = New System.Windows.Forms.Panel()
        Me.LblTableDataApnoeAverage = New System.Windows.Forms.Label()
        Me.PnlTableFiller34 = New System.Windows.Forms.Panel()
        Me.PnlTableApnoe = New System.Windows.Forms.Panel()
        Me.LblTableApnoe = New System.Windows.Forms.Label()
        Me.PnlTableRowFillerApnoe = New System.Windows.Forms.Panel()
        Me.PnlAll = New System.Windows.Forms.Panel()
        Me.PnlOverviewOnTop.SuspendLayout()
        Me.PnlOverviewOnTopSplitterRight.SuspendLayout()
        Me.PnlCntSelectedDaysData.SuspendLayout()
        Me.PnlTherapeuticUsedDaysData.SuspendLayout()
        Me.PnlRecordingPeriodData.SuspendLayout()
        Me.PnlOverviewOnTopSplitterLeft.SuspendLayout()
        Me.PnlCntSelectedDaysText.SuspendLayout()
        Me.PnlTherapeuticUsedDaysText.SuspendLayout()
        Me.PnlRecordingPeriodText.SuspendLayout()
        Me.PnlActualSettings.SuspendLayout()
        Me.PnlActualSettingsRow4.SuspendLayout()
        Me.PnlActualSettingsPart8.SuspendLayout()
        Me.PnlEFlexValue.SuspendLayout()
        Me.PnlEFlex.SuspendLayout()
        Me.PnlActualSettingsPart7.SuspendLayout()
        Me.PnlIFlexValue.SuspendLayout()
        Me.PnlIFLEX.SuspendLayout()
        Me.PnlActualSettingsRow3.SuspendLayout()
        Me.PnlActualSettingsPart6.SuspendLayout()
        Me.PnlBottomPressureBorderForEventsData.SuspendLayout()
        Me.PnlBottomPressureBorderForEvents.SuspendLayout()
        Me.PnlActualSettingsPart5.SuspendLayout()
        Me.PnlPressureRisingData.SuspendLayout()
        Me.PnlPressureRising.SuspendLayout()
        Me.PnlActualSettingsRow2.SuspendLayout()
        Me.PnlActualSettingsPart4.SuspendLayout()
        Me.PnlTopPressureBorderData.SuspendLayout()
        Me.PnlTopPressureBorderText.SuspendLayout()
        Me.PnlActualSettingsPart3.SuspendLayout()
        Me.PnlBottomPressureBorderData.SuspendLayout()
        Me.PnlBottomPressureBorder.SuspendLayout()
        Me.PnlActualSettingsRow1.SuspendLayout()
        Me.PnlActualSettingsPart2.SuspendLayout()
        Me.PnlStartPressureData.SuspendLayout()
        Me.PnlStartPressureText.SuspendLayout()
        Me.PnlActualSettingsPart1.SuspendLayout()
        Me.PnlModeData.SuspendLayout()
        Me.PnlMode.SuspendLayout()
        Me.PnlLabelActSettings.SuspendLayout()
        Me.PnlTableRow1.SuspendLayout()
        Me.PnlTableMaximum.SuspendLayout()
        Me.PnlTableMinimum.SuspendLayout()
        Me.PnlTableAverage.SuspendLayout()
        Me.PnlTableRow2.SuspendLayout()
        Me.PnlTableDataPressureMaximum.SuspendLayout()
        Me.PnlTableDataPressureMinimum.SuspendLayout()
        Me.PnlTableDataPressureAverage.SuspendLayout()
        Me.PnlTablePressure.SuspendLayout()
        Me.PnlTableRow3.SuspendLayout()
        Me.PnlTableDataCApnoeMaximum.SuspendLayout()
        Me.PnlTableDataCApnoeMinimum.SuspendLayout()
        Me.PnlTableDataCApnoeAverage.SuspendLayout()
        Me.PnlTableZentralApnoe.SuspendLayout()
        Me.PnlTableRow4.SuspendLayout()
        Me.PnlTableDataObstructMaximum.SuspendLayout()
        Me.PnlTableDataObstructMinimum.SuspendLayout()
        Me.PnlTableDataObstructApnoeAverage.SuspendLayout()
        Me.PnlTableObstructiveApnoe.SuspendLayout()
        Me.PnlTableRow5.SuspendLayout()
        Me.PnlTableDataMergedApnoeMaximum.SuspendLayout()
        Me.PnlTableDataMergedApnoeMinimum.SuspendLayout()
        Me.PnlTableDataMergedApnoeAverage.SuspendLayout()
        Me.PnlTableMergedApnoe.SuspendLayout()
        Me.PnlTableRow6.SuspendLayout()
        Me.PnlTableDataHypopnoeMaximum.SuspendLayout()
        Me.PnlTableDataHypopnoeMinimum.SuspendLayout()
        Me.PnlTableDataHypopnoeAverage.SuspendLayout()
        Me.PnlTableHypopnoe.SuspendLayout()
        Me.PnlTableRow7.SuspendLayout()
        Me.PnlTableDataRespirationMaximum.SuspendLayout()
        Me.PnlTableDataRespirationMinimum.SuspendLayout()
        Me.PnlTableDataRespirationAverage.SuspendLayout()
        Me.PnlTableRespiration.SuspendLayout()
        Me.PnlTableRow8.SuspendLayout()
        Me.PnlTableDataSnoringMaximum.SuspendLayout()
        Me.PnlTableDataSnoringMinimum.SuspendLayout()
        Me.PnlTableDataSnoringAverage.SuspendLayout()
        Me.PnlTableSnoringPhase.SuspendLayout()
        Me.PnlTableRow9.SuspendLayout()
        Me.PnlTableDataAHIMaximum.SuspendLayout()
        Me.PnlTableDataAHIMinimum.SuspendLayout()
        Me.PnlTableDataAHIAverage.SuspendLayout()
        Me.PnlTableAHI.SuspendLayout()
        Me.PnlFinalText.SuspendLayout()
        Me.PnlTable.SuspendLayout()
        Me.PnlTableRow11.SuspendLayout()
        Me.PnlTableDataPulseMax.SuspendLayout()
        Me.PnlTableDataPulseMin.SuspendLayout()
        Me.PnlTableDataPulseAverage.SuspendLayout()
        Me.PnlTablePulse.SuspendLayout()
        Me.PnlTableRow10.SuspendLayout()
        Me.PnlTableDataOxiMax.SuspendLayout()
        Me.PnlTableDataOxiMin.SuspendLayout()
        Me.PnlTableDataOxigeneAverage.SuspendLayout()
        Me.PnlTableOxigene.SuspendLayout()
        Me.PnlTableRowApnoe.SuspendLayout()
        Me.PnlTableDataApnoeMax.SuspendLayout()
        Me.PnlTableDataApnoeMin.SuspendLayout()
        Me.PnlTableDataApnoeAverage.SuspendLayout()
        Me.PnlTableApnoe.SuspendLayout()
        Me.PnlAll.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlOverviewOnTop
        '
        Me.PnlOverviewOnTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlOverviewOnTop.Controls.Add(Me.PnlOverviewOnTopSplitterRight)
        Me.PnlOverviewOnTop.Controls.Add(Me.PnlOverviewOnTopSplitterLeft)
        Me.PnlOverviewOnTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlOverviewOnTop.Location = New System.Drawing.Point(0, 0)
        Me.PnlOverviewOnTop.Name = "PnlOverviewOnTop"
        Me.PnlOverviewOnTop.Size = New System.Drawing.Size(745, 130)
        Me.PnlOverviewOnTop.TabIndex = 0
        '
        'PnlOverviewOnTopSplitterRight
        '
        Me.PnlOverviewOnTopSplitterRight.Controls.Add(Me.PnlCntSelectedDaysData)
        Me.PnlOverviewOnTopSplitterRight.Controls.Add(Me.PnlFiller101)
        Me.PnlOverviewOnTopSplitterRight.Controls.Add(Me.PnlTherapeuticUsedDaysData)
        Me.PnlOverviewOnTopSplitterRight.Controls.Add(Me.PnlFiller100)
        Me.PnlOverviewOnTopSplitterRight.Controls.Add(Me.PnlRecordingPeriodData)
        Me.PnlOverviewOnTopSplitterRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlOverviewOnTopSplitterRight.Location = New System.Drawing.Point(261, 0)
        Me.PnlOverviewOnTopSplitterRight.Name = "PnlOverviewOnTopSplitterRight"
        Me.PnlOverviewOnTopSplitterRight.Size = New System.Drawing.Size(484, 130)
        Me.PnlOverviewOnTopSplitterRight.TabIndex = 6
        '
        'PnlCntSelectedDaysData
        '
        Me.PnlCntSelectedDaysData.BackColor = System.Drawing.Color.White
        Me.PnlCntSelectedDaysData.Controls.Add(Me.LblCountOfSelectedDaysData)
        Me.PnlCntSelectedDaysData.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlCntSelectedDaysData.Location = New System.Drawing.Point(0, 90)
        Me.PnlCntSelectedDaysData.Name = "PnlCntSelectedDaysData"
        Me.PnlCntSelectedDaysData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlCntSelectedDaysData.Size = New System.Drawing.Size(484, 40)
        Me.PnlCntSelectedDaysData.TabIndex = 4
        '
        'LblCountOfSelectedDaysData
        '
        Me.LblCountOfSelectedDaysData.AutoSize = True
        Me.LblCountOfSelectedDaysData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCountOfSelectedDaysData.Location = New System.Drawing.Point(14, 14)
        Me.LblCountOfSelectedDaysData.Name = "LblCountOfSelectedDaysData"
        Me.LblCountOfSelectedDaysData.Size = New System.Drawing.Size(36, 13)
        Me.LblCountOfSelectedDaysData.TabIndex = 1
        Me.LblCountOfSelectedDaysData.Text = "Daten"
        '
        'PnlFiller101
        '
        Me.PnlFiller101.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFiller101.Location = New System.Drawing.Point(0, 85)
        Me.PnlFiller101.Name = "PnlFiller101"
        Me.PnlFiller101.Size = New System.Drawing.Size(484, 5)
        Me.PnlFiller101.TabIndex = 3
        '
        'PnlTherapeuticUsedDaysData
        '
        Me.PnlTherapeuticUsedDaysData.BackColor = System.Drawing.Color.White
        Me.PnlTherapeuticUsedDaysData.Controls.Add(Me.LblTherapeuticUsedDaysData)
        Me.PnlTherapeuticUsedDaysData.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTherapeuticUsedDaysData.Location = New System.Drawing.Point(0, 45)
        Me.PnlTherapeuticUsedDaysData.Name = "PnlTherapeuticUsedDaysData"
        Me.PnlTherapeuticUsedDaysData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTherapeuticUsedDaysData.Size = New System.Drawing.Size(484, 40)
        Me.PnlTherapeuticUsedDaysData.TabIndex = 2
        '
        'LblTherapeuticUsedDaysData
        '
        Me.LblTherapeuticUsedDaysData.AutoSize = True
        Me.LblTherapeuticUsedDaysData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTherapeuticUsedDaysData.Location = New System.Drawing.Point(14, 14)
        Me.LblTherapeuticUsedDaysData.Name = "LblTherapeuticUsedDaysData"
        Me.LblTherapeuticUsedDaysData.Size = New System.Drawing.Size(36, 13)
        Me.LblTherapeuticUsedDaysData.TabIndex = 0
        Me.LblTherapeuticUsedDaysData.Text = "Daten"
        '
        'PnlFiller100
        '
        Me.PnlFiller100.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFiller100.Location = New System.Drawing.Point(0, 40)
        Me.PnlFiller100.Name = "PnlFiller100"
        Me.PnlFiller100.Size = New System.Drawing.Size(484, 5)
        Me.PnlFiller100.TabIndex = 1
        '
        'PnlRecordingPeriodData
        '
        Me.PnlRecordingPeriodData.BackColor = System.Drawing.Color.White
        Me.PnlRecordingPeriodData.Controls.Add(Me.LblRecordingPeriodData)
        Me.PnlRecordingPeriodData.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlRecordingPeriodData.Location = New System.Drawing.Point(0, 0)
        Me.PnlRecordingPeriodData.Name = "PnlRecordingPeriodData"
        Me.PnlRecordingPeriodData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlRecordingPeriodData.Size = New System.Drawing.Size(484, 40)
        Me.PnlRecordingPeriodData.TabIndex = 0
        '
        'LblRecordingPeriodData
        '
        Me.LblRecordingPeriodData.AutoSize = True
        Me.LblRecordingPeriodData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblRecordingPeriodData.Location = New System.Drawing.Point(14, 14)
        Me.LblRecordingPeriodData.Name = "LblRecordingPeriodData"
        Me.LblRecordingPeriodData.Size = New System.Drawing.Size(36, 13)
        Me.LblRecordingPeriodData.TabIndex = 1
        Me.LblRecordingPeriodData.Text = "Daten"
        '
        'PnlOverviewOnTopSplitterLeft
        '
        Me.PnlOverviewOnTopSplitterLeft.Controls.Add(Me.PnlCntSelectedDaysText)
        Me.PnlOverviewOnTopSplitterLeft.Controls.Add(Me.PnlFiller2)
        Me.PnlOverviewOnTopSplitterLeft.Controls.Add(Me.PnlTherapeuticUsedDaysText)
        Me.PnlOverviewOnTopSplitterLeft.Controls.Add(Me.PnlFiller)
        Me.PnlOverviewOnTopSplitterLeft.Controls.Add(Me.PnlRecordingPeriodText)
        Me.PnlOverviewOnTopSplitterLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlOverviewOnTopSplitterLeft.Location = New System.Drawing.Point(0, 0)
        Me.PnlOverviewOnTopSplitterLeft.Name = "PnlOverviewOnTopSplitterLeft"
        Me.PnlOverviewOnTopSplitterLeft.Size = New System.Drawing.Size(261, 130)
        Me.PnlOverviewOnTopSplitterLeft.TabIndex = 5
        '
        'PnlCntSelectedDaysText
        '
        Me.PnlCntSelectedDaysText.BackColor = System.Drawing.Color.White
        Me.PnlCntSelectedDaysText.Controls.Add(Me.LblCountOfSelectedDays)
        Me.PnlCntSelectedDaysText.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlCntSelectedDaysText.Location = New System.Drawing.Point(0, 90)
        Me.PnlCntSelectedDaysText.Name = "PnlCntSelectedDaysText"
        Me.PnlCntSelectedDaysText.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlCntSelectedDaysText.Size = New System.Drawing.Size(261, 40)
        Me.PnlCntSelectedDaysText.TabIndex = 4
        '
        'LblCountOfSelectedDays
        '
        Me.LblCountOfSelectedDays.AutoSize = True
        Me.LblCountOfSelectedDays.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblCountOfSelectedDays.Location = New System.Drawing.Point(14, 14)
        Me.LblCountOfSelectedDays.Name = "LblCountOfSelectedDays"
        Me.LblCountOfSelectedDays.Size = New System.Drawing.Size(142, 13)
        Me.LblCountOfSelectedDays.TabIndex = 1
        Me.LblCountOfSelectedDays.Text = "Anzahl der selektierten Tage"
        '
        'PnlFiller2
        '
        Me.PnlFiller2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFiller2.Location = New System.Drawing.Point(0, 85)
        Me.PnlFiller2.Name = "PnlFiller2"
        Me.PnlFiller2.Size = New System.Drawing.Size(261, 5)
        Me.PnlFiller2.TabIndex = 3
        '
        'PnlTherapeuticUsedDaysText
        '
        Me.PnlTherapeuticUsedDaysText.BackColor = System.Drawing.Color.White
        Me.PnlTherapeuticUsedDaysText.Controls.Add(Me.LblTherapeuticUsedDays)
        Me.PnlTherapeuticUsedDaysText.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTherapeuticUsedDaysText.Location = New System.Drawing.Point(0, 45)
        Me.PnlTherapeuticUsedDaysText.Name = "PnlTherapeuticUsedDaysText"
        Me.PnlTherapeuticUsedDaysText.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTherapeuticUsedDaysText.Size = New System.Drawing.Size(261, 40)
        Me.PnlTherapeuticUsedDaysText.TabIndex = 2
        '
        'LblTherapeuticUsedDays
        '
        Me.LblTherapeuticUsedDays.AutoSize = True
        Me.LblTherapeuticUsedDays.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTherapeuticUsedDays.Location = New System.Drawing.Point(14, 14)
        Me.LblTherapeuticUsedDays.Name = "LblTherapeuticUsedDays"
        Me.LblTherapeuticUsedDays.Size = New System.Drawing.Size(143, 13)
        Me.LblTherapeuticUsedDays.TabIndex = 1
        Me.LblTherapeuticUsedDays.Text = "therapeutisch genutzte Tage"
        '
        'PnlFiller
        '
        Me.PnlFiller.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFiller.Location = New System.Drawing.Point(0, 40)
        Me.PnlFiller.Name = "PnlFiller"
        Me.PnlFiller.Size = New System.Drawing.Size(261, 5)
        Me.PnlFiller.TabIndex = 1
        '
        'PnlRecordingPeriodText
        '
        Me.PnlRecordingPeriodText.AutoSize = True
        Me.PnlRecordingPeriodText.BackColor = System.Drawing.Color.White
        Me.PnlRecordingPeriodText.Controls.Add(Me.LblRecordingPeriod)
        Me.PnlRecordingPeriodText.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlRecordingPeriodText.Location = New System.Drawing.Point(0, 0)
        Me.PnlRecordingPeriodText.MinimumSize = New System.Drawing.Size(0, 40)
        Me.PnlRecordingPeriodText.Name = "PnlRecordingPeriodText"
        Me.PnlRecordingPeriodText.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlRecordingPeriodText.Size = New System.Drawing.Size(261, 40)
        Me.PnlRecordingPeriodText.TabIndex = 0
        '
        'LblRecordingPeriod
        '
        Me.LblRecordingPeriod.AutoSize = True
        Me.LblRecordingPeriod.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblRecordingPeriod.Location = New System.Drawing.Point(14, 14)
        Me.LblRecordingPeriod.Name = "LblRecordingPeriod"
        Me.LblRecordingPeriod.Size = New System.Drawing.Size(116, 13)
        Me.LblRecordingPeriod.TabIndex = 0
        Me.LblRecordingPeriod.Text = "Aufzeichnungszeitraum"
        '
        'LblActualSettings
        '
        Me.LblActualSettings.AutoSize = True
        Me.LblActualSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblActualSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LblActualSettings.Location = New System.Drawing.Point(16, 14)
        Me.LblActualSettings.Name = "LblActualSettings"
        Me.LblActualSettings.Size = New System.Drawing.Size(188, 20)
        Me.LblActualSettings.TabIndex = 1
        Me.LblActualSettings.Text = "Aktuelle Einstellungen"
        '
        'PnlActualSettings
        '
        Me.PnlActualSettings.AutoSize = True
        Me.PnlActualSettings.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlActualSettings.Controls.Add(Me.PnlActualSettingsRow4)
        Me.PnlActualSettings.Controls.Add(Me.PnlActualSettingsFiller3)
        Me.PnlActualSettings.Controls.Add(Me.PnlActualSettingsRow3)
        Me.PnlActualSettings.Controls.Add(Me.PnlActualSettingsFiller2)
        Me.PnlActualSettings.Controls.Add(Me.PnlActualSettingsRow2)
        Me.PnlActualSettings.Controls.Add(Me.PnlActualSettingsFiller1)
        Me.PnlActualSettings.Controls.Add(Me.PnlActualSettingsRow1)
        Me.PnlActualSettings.Controls.Add(Me.PnlLabelActSettings)
        Me.PnlActualSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettings.Location = New System.Drawing.Point(0, 130)
        Me.PnlActualSettings.Name = "PnlActualSettings"
        Me.PnlActualSettings.Size = New System.Drawing.Size(745, 219)
        Me.PnlActualSettings.TabIndex = 2
        '
        'PnlActualSettingsRow4
        '
        Me.PnlActualSettingsRow4.Controls.Add(Me.PnlActualSettingsPart8)
        Me.PnlActualSettingsRow4.Controls.Add(Me.PnlActualSettingsPart7)
        Me.PnlActualSettingsRow4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettingsRow4.Location = New System.Drawing.Point(0, 179)
        Me.PnlActualSettingsRow4.Name = "PnlActualSettingsRow4"
        Me.PnlActualSettingsRow4.Size = New System.Drawing.Size(745, 40)
        Me.PnlActualSettingsRow4.TabIndex = 12
        '
        'PnlActualSettingsPart8
        '
        Me.PnlActualSettingsPart8.Controls.Add(Me.PnlEFlexValue)
        Me.PnlActualSettingsPart8.Controls.Add(Me.PnlEFlex)
        Me.PnlActualSettingsPart8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlActualSettingsPart8.Location = New System.Drawing.Point(368, 0)
        Me.PnlActualSettingsPart8.Name = "PnlActualSettingsPart8"
        Me.PnlActualSettingsPart8.Size = New System.Drawing.Size(377, 40)
        Me.PnlActualSettingsPart8.TabIndex = 8
        '
        'PnlEFlexValue
        '
        Me.PnlEFlexValue.BackColor = System.Drawing.Color.White
        Me.PnlEFlexValue.Controls.Add(Me.LblEFlexValue)
        Me.PnlEFlexValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlEFlexValue.Location = New System.Drawing.Point(220, 0)
        Me.PnlEFlexValue.Name = "PnlEFlexValue"
        Me.PnlEFlexValue.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlEFlexValue.Size = New System.Drawing.Size(157, 40)
        Me.PnlEFlexValue.TabIndex = 6
        '
        'LblEFlexValue
        '
        Me.LblEFlexValue.AutoSize = True
        Me.LblEFlexValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblEFlexValue.Location = New System.Drawing.Point(14, 14)
        Me.LblEFlexValue.Name = "LblEFlexValue"
        Me.LblEFlexValue.Size = New System.Drawing.Size(60, 13)
        Me.LblEFlexValue.TabIndex = 2
        Me.LblEFlexValue.Text = "EFlexValue"
        '
        'PnlEFlex
        '
        Me.PnlEFlex.BackColor = System.Drawing.Color.White
        Me.PnlEFlex.Controls.Add(Me.LblEFLEX)
        Me.PnlEFlex.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlEFlex.Location = New System.Drawing.Point(0, 0)
        Me.PnlEFlex.Name = "PnlEFlex"
        Me.PnlEFlex.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlEFlex.Size = New System.Drawing.Size(220, 40)
        Me.PnlEFlex.TabIndex = 5
        '
        'LblEFLEX
        '
        Me.LblEFLEX.AutoSize = True
        Me.LblEFLEX.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblEFLEX.Location = New System.Drawing.Point(14, 14)
        Me.LblEFLEX.Name = "LblEFLEX"
        Me.LblEFLEX.Size = New System.Drawing.Size(33, 13)
        Me.LblEFLEX.TabIndex = 2
        Me.LblEFLEX.Text = "EFlex"
        '
        'PnlActualSettingsPart7
        '
        Me.PnlActualSettingsPart7.Controls.Add(Me.PnlActualSettingsHoriFiller4)
        Me.PnlActualSettingsPart7.Controls.Add(Me.PnlIFlexValue)
        Me.PnlActualSettingsPart7.Controls.Add(Me.PnlIFLEX)
        Me.PnlActualSettingsPart7.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlActualSettingsPart7.Location = New System.Drawing.Point(0, 0)
        Me.PnlActualSettingsPart7.Name = "PnlActualSettingsPart7"
        Me.PnlActualSettingsPart7.Size = New System.Drawing.Size(368, 40)
        Me.PnlActualSettingsPart7.TabIndex = 7
        '
        'PnlActualSettingsHoriFiller4
        '
        Me.PnlActualSettingsHoriFiller4.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlActualSettingsHoriFiller4.Location = New System.Drawing.Point(363, 0)
        Me.PnlActualSettingsHoriFiller4.Name = "PnlActualSettingsHoriFiller4"
        Me.PnlActualSettingsHoriFiller4.Size = New System.Drawing.Size(5, 40)
        Me.PnlActualSettingsHoriFiller4.TabIndex = 4
        '
        'PnlIFlexValue
        '
        Me.PnlIFlexValue.BackColor = System.Drawing.Color.White
        Me.PnlIFlexValue.Controls.Add(Me.LblIFlexValue)
        Me.PnlIFlexValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlIFlexValue.Location = New System.Drawing.Point(220, 0)
        Me.PnlIFlexValue.Name = "PnlIFlexValue"
        Me.PnlIFlexValue.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlIFlexValue.Size = New System.Drawing.Size(148, 40)
        Me.PnlIFlexValue.TabIndex = 3
        '
        'LblIFlexValue
        '
        Me.LblIFlexValue.AutoSize = True
        Me.LblIFlexValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblIFlexValue.Location = New System.Drawing.Point(14, 14)
        Me.LblIFlexValue.Name = "LblIFlexValue"
        Me.LblIFlexValue.Size = New System.Drawing.Size(56, 13)
        Me.LblIFlexValue.TabIndex = 1
        Me.LblIFlexValue.Text = "IFlexValue"
        '
        'PnlIFLEX
        '
        Me.PnlIFLEX.BackColor = System.Drawing.Color.White
        Me.PnlIFLEX.Controls.Add(Me.LblIFLEX)
        Me.PnlIFLEX.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlIFLEX.Location = New System.Drawing.Point(0, 0)
        Me.PnlIFLEX.Name = "PnlIFLEX"
        Me.PnlIFLEX.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlIFLEX.Size = New System.Drawing.Size(220, 40)
        Me.PnlIFLEX.TabIndex = 2
        '
        'LblIFLEX
        '
        Me.LblIFLEX.AutoSize = True
        Me.LblIFLEX.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblIFLEX.Location = New System.Drawing.Point(14, 14)
        Me.LblIFLEX.Name = "LblIFLEX"
        Me.LblIFLEX.Size = New System.Drawing.Size(29, 13)
        Me.LblIFLEX.TabIndex = 0
        Me.LblIFLEX.Text = "IFlex"
        '
        'PnlActualSettingsFiller3
        '
        Me.PnlActualSettingsFiller3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettingsFiller3.Location = New System.Drawing.Point(0, 174)
        Me.PnlActualSettingsFiller3.Name = "PnlActualSettingsFiller3"
        Me.PnlActualSettingsFiller3.Size = New System.Drawing.Size(745, 5)
        Me.PnlActualSettingsFiller3.TabIndex = 11
        '
        'PnlActualSettingsRow3
        '
        Me.PnlActualSettingsRow3.Controls.Add(Me.PnlActualSettingsPart6)
        Me.PnlActualSettingsRow3.Controls.Add(Me.PnlActualSettingsPart5)
        Me.PnlActualSettingsRow3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettingsRow3.Location = New System.Drawing.Point(0, 134)
        Me.PnlActualSettingsRow3.Name = "PnlActualSettingsRow3"
        Me.PnlActualSettingsRow3.Size = New System.Drawing.Size(745, 40)
        Me.PnlActualSettingsRow3.TabIndex = 10
        '
        'PnlActualSettingsPart6
        '
        Me.PnlActualSettingsPart6.Controls.Add(Me.PnlBottomPressureBorderForEventsData)
        Me.PnlActualSettingsPart6.Controls.Add(Me.PnlBottomPressureBorderForEvents)
        Me.PnlActualSettingsPart6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlActualSettingsPart6.Location = New System.Drawing.Point(368, 0)
        Me.PnlActualSettingsPart6.Name = "PnlActualSettingsPart6"
        Me.PnlActualSettingsPart6.Size = New System.Drawing.Size(377, 40)
        Me.PnlActualSettingsPart6.TabIndex = 8
        '
        'PnlBottomPressureBorderForEventsData
        '
        Me.PnlBottomPressureBorderForEventsData.BackColor = System.Drawing.Color.White
        Me.PnlBottomPressureBorderForEventsData.Controls.Add(Me.LblBorderForEventsData)
        Me.PnlBottomPressureBorderForEventsData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBottomPressureBorderForEventsData.Location = New System.Drawing.Point(220, 0)
        Me.PnlBottomPressureBorderForEventsData.Name = "PnlBottomPressureBorderForEventsData"
        Me.PnlBottomPressureBorderForEventsData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlBottomPressureBorderForEventsData.Size = New System.Drawing.Size(157, 40)
        Me.PnlBottomPressureBorderForEventsData.TabIndex = 6
        '
        'LblBorderForEventsData
        '
        Me.LblBorderForEventsData.AutoSize = True
        Me.LblBorderForEventsData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblBorderForEventsData.Location = New System.Drawing.Point(14, 14)
        Me.LblBorderForEventsData.Name = "LblBorderForEventsData"
        Me.LblBorderForEventsData.Size = New System.Drawing.Size(39, 13)
        Me.LblBorderForEventsData.TabIndex = 2
        Me.LblBorderForEventsData.Text = "Label7"
        '
        'PnlBottomPressureBorderForEvents
        '
        Me.PnlBottomPressureBorderForEvents.BackColor = System.Drawing.Color.White
        Me.PnlBottomPressureBorderForEvents.Controls.Add(Me.LblBorderForEvents)
        Me.PnlBottomPressureBorderForEvents.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlBottomPressureBorderForEvents.Location = New System.Drawing.Point(0, 0)
        Me.PnlBottomPressureBorderForEvents.Name = "PnlBottomPressureBorderForEvents"
        Me.PnlBottomPressureBorderForEvents.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlBottomPressureBorderForEvents.Size = New System.Drawing.Size(220, 40)
        Me.PnlBottomPressureBorderForEvents.TabIndex = 5
        '
        'LblBorderForEvents
        '
        Me.LblBorderForEvents.AutoSize = True
        Me.LblBorderForEvents.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblBorderForEvents.Location = New System.Drawing.Point(14, 14)
        Me.LblBorderForEvents.Name = "LblBorderForEvents"
        Me.LblBorderForEvents.Size = New System.Drawing.Size(39, 13)
        Me.LblBorderForEvents.TabIndex = 2
        Me.LblBorderForEvents.Text = "Label5"
        '
        'PnlActualSettingsPart5
        '
        Me.PnlActualSettingsPart5.Controls.Add(Me.PnlActualSettingsHoriFiller3)
        Me.PnlActualSettingsPart5.Controls.Add(Me.PnlPressureRisingData)
        Me.PnlActualSettingsPart5.Controls.Add(Me.PnlPressureRising)
        Me.PnlActualSettingsPart5.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlActualSettingsPart5.Location = New System.Drawing.Point(0, 0)
        Me.PnlActualSettingsPart5.Name = "PnlActualSettingsPart5"
        Me.PnlActualSettingsPart5.Size = New System.Drawing.Size(368, 40)
        Me.PnlActualSettingsPart5.TabIndex = 7
        '
        'PnlActualSettingsHoriFiller3
        '
        Me.PnlActualSettingsHoriFiller3.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlActualSettingsHoriFiller3.Location = New System.Drawing.Point(363, 0)
        Me.PnlActualSettingsHoriFiller3.Name = "PnlActualSettingsHoriFiller3"
        Me.PnlActualSettingsHoriFiller3.Size = New System.Drawing.Size(5, 40)
        Me.PnlActualSettingsHoriFiller3.TabIndex = 4
        '
        'PnlPressureRisingData
        '
        Me.PnlPressureRisingData.BackColor = System.Drawing.Color.White
        Me.PnlPressureRisingData.Controls.Add(Me.LblPressureRisingData)
        Me.PnlPressureRisingData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlPressureRisingData.Location = New System.Drawing.Point(220, 0)
        Me.PnlPressureRisingData.Name = "PnlPressureRisingData"
        Me.PnlPressureRisingData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlPressureRisingData.Size = New System.Drawing.Size(148, 40)
        Me.PnlPressureRisingData.TabIndex = 3
        '
        'LblPressureRisingData
        '
        Me.LblPressureRisingData.AutoSize = True
        Me.LblPressureRisingData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblPressureRisingData.Location = New System.Drawing.Point(14, 14)
        Me.LblPressureRisingData.Name = "LblPressureRisingData"
        Me.LblPressureRisingData.Size = New System.Drawing.Size(39, 13)
        Me.LblPressureRisingData.TabIndex = 1
        Me.LblPressureRisingData.Text = "Label3"
        '
        'PnlPressureRising
        '
        Me.PnlPressureRising.BackColor = System.Drawing.Color.White
        Me.PnlPressureRising.Controls.Add(Me.LblPressureRising)
        Me.PnlPressureRising.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlPressureRising.Location = New System.Drawing.Point(0, 0)
        Me.PnlPressureRising.Name = "PnlPressureRising"
        Me.PnlPressureRising.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlPressureRising.Size = New System.Drawing.Size(220, 40)
        Me.PnlPressureRising.TabIndex = 2
        '
        'LblPressureRising
        '
        Me.LblPressureRising.AutoSize = True
        Me.LblPressureRising.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblPressureRising.Location = New System.Drawing.Point(14, 14)
        Me.LblPressureRising.Name = "LblPressureRising"
        Me.LblPressureRising.Size = New System.Drawing.Size(39, 13)
        Me.LblPressureRising.TabIndex = 0
        Me.LblPressureRising.Text = "Label1"
        '
        'PnlActualSettingsFiller2
        '
        Me.PnlActualSettingsFiller2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettingsFiller2.Location = New System.Drawing.Point(0, 129)
        Me.PnlActualSettingsFiller2.Name = "PnlActualSettingsFiller2"
        Me.PnlActualSettingsFiller2.Size = New System.Drawing.Size(745, 5)
        Me.PnlActualSettingsFiller2.TabIndex = 7
        '
        'PnlActualSettingsRow2
        '
        Me.PnlActualSettingsRow2.Controls.Add(Me.PnlActualSettingsPart4)
        Me.PnlActualSettingsRow2.Controls.Add(Me.PnlActualSettingsPart3)
        Me.PnlActualSettingsRow2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettingsRow2.Location = New System.Drawing.Point(0, 89)
        Me.PnlActualSettingsRow2.Name = "PnlActualSettingsRow2"
        Me.PnlActualSettingsRow2.Size = New System.Drawing.Size(745, 40)
        Me.PnlActualSettingsRow2.TabIndex = 9
        '
        'PnlActualSettingsPart4
        '
        Me.PnlActualSettingsPart4.Controls.Add(Me.PnlTopPressureBorderData)
        Me.PnlActualSettingsPart4.Controls.Add(Me.PnlTopPressureBorderText)
        Me.PnlActualSettingsPart4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlActualSettingsPart4.Location = New System.Drawing.Point(368, 0)
        Me.PnlActualSettingsPart4.Name = "PnlActualSettingsPart4"
        Me.PnlActualSettingsPart4.Size = New System.Drawing.Size(377, 40)
        Me.PnlActualSettingsPart4.TabIndex = 8
        '
        'PnlTopPressureBorderData
        '
        Me.PnlTopPressureBorderData.BackColor = System.Drawing.Color.White
        Me.PnlTopPressureBorderData.Controls.Add(Me.LblTopPressureBorderData)
        Me.PnlTopPressureBorderData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTopPressureBorderData.Location = New System.Drawing.Point(220, 0)
        Me.PnlTopPressureBorderData.Name = "PnlTopPressureBorderData"
        Me.PnlTopPressureBorderData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTopPressureBorderData.Size = New System.Drawing.Size(157, 40)
        Me.PnlTopPressureBorderData.TabIndex = 6
        '
        'LblTopPressureBorderData
        '
        Me.LblTopPressureBorderData.AutoSize = True
        Me.LblTopPressureBorderData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTopPressureBorderData.Location = New System.Drawing.Point(14, 14)
        Me.LblTopPressureBorderData.Name = "LblTopPressureBorderData"
        Me.LblTopPressureBorderData.Size = New System.Drawing.Size(39, 13)
        Me.LblTopPressureBorderData.TabIndex = 2
        Me.LblTopPressureBorderData.Text = "Label7"
        '
        'PnlTopPressureBorderText
        '
        Me.PnlTopPressureBorderText.BackColor = System.Drawing.Color.White
        Me.PnlTopPressureBorderText.Controls.Add(Me.LblTopPressureBorder)
        Me.PnlTopPressureBorderText.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTopPressureBorderText.Location = New System.Drawing.Point(0, 0)
        Me.PnlTopPressureBorderText.Name = "PnlTopPressureBorderText"
        Me.PnlTopPressureBorderText.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTopPressureBorderText.Size = New System.Drawing.Size(220, 40)
        Me.PnlTopPressureBorderText.TabIndex = 5
        '
        'LblTopPressureBorder
        '
        Me.LblTopPressureBorder.AutoSize = True
        Me.LblTopPressureBorder.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblTopPressureBorder.Location = New System.Drawing.Point(14, 14)
        Me.LblTopPressureBorder.Name = "LblTopPressureBorder"
        Me.LblTopPressureBorder.Size = New System.Drawing.Size(39, 13)
        Me.LblTopPressureBorder.TabIndex = 2
        Me.LblTopPressureBorder.Text = "Label5"
        '
        'PnlActualSettingsPart3
        '
        Me.PnlActualSettingsPart3.Controls.Add(Me.PnlActualSettingsHoriFiller2)
        Me.PnlActualSettingsPart3.Controls.Add(Me.PnlBottomPressureBorderData)
        Me.PnlActualSettingsPart3.Controls.Add(Me.PnlBottomPressureBorder)
        Me.PnlActualSettingsPart3.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlActualSettingsPart3.Location = New System.Drawing.Point(0, 0)
        Me.PnlActualSettingsPart3.Name = "PnlActualSettingsPart3"
        Me.PnlActualSettingsPart3.Size = New System.Drawing.Size(368, 40)
        Me.PnlActualSettingsPart3.TabIndex = 7
        '
        'PnlActualSettingsHoriFiller2
        '
        Me.PnlActualSettingsHoriFiller2.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlActualSettingsHoriFiller2.Location = New System.Drawing.Point(363, 0)
        Me.PnlActualSettingsHoriFiller2.Name = "PnlActualSettingsHoriFiller2"
        Me.PnlActualSettingsHoriFiller2.Size = New System.Drawing.Size(5, 40)
        Me.PnlActualSettingsHoriFiller2.TabIndex = 4
        '
        'PnlBottomPressureBorderData
        '
        Me.PnlBottomPressureBorderData.BackColor = System.Drawing.Color.White
        Me.PnlBottomPressureBorderData.Controls.Add(Me.LblBottomPressureBorderData)
        Me.PnlBottomPressureBorderData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBottomPressureBorderData.Location = New System.Drawing.Point(220, 0)
        Me.PnlBottomPressureBorderData.Name = "PnlBottomPressureBorderData"
        Me.PnlBottomPressureBorderData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlBottomPressureBorderData.Size = New System.Drawing.Size(148, 40)
        Me.PnlBottomPressureBorderData.TabIndex = 3
        '
        'LblBottomPressureBorderData
        '
        Me.LblBottomPressureBorderData.AutoSize = True
        Me.LblBottomPressureBorderData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblBottomPressureBorderData.Location = New System.Drawing.Point(14, 14)
        Me.LblBottomPressureBorderData.Name = "LblBottomPressureBorderData"
        Me.LblBottomPressureBorderData.Size = New System.Drawing.Size(39, 13)
        Me.LblBottomPressureBorderData.TabIndex = 1
        Me.LblBottomPressureBorderData.Text = "Label3"
        '
        'PnlBottomPressureBorder
        '
        Me.PnlBottomPressureBorder.BackColor = System.Drawing.Color.White
        Me.PnlBottomPressureBorder.Controls.Add(Me.LblBottomPressureBorder)
        Me.PnlBottomPressureBorder.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlBottomPressureBorder.Location = New System.Drawing.Point(0, 0)
        Me.PnlBottomPressureBorder.Name = "PnlBottomPressureBorder"
        Me.PnlBottomPressureBorder.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlBottomPressureBorder.Size = New System.Drawing.Size(220, 40)
        Me.PnlBottomPressureBorder.TabIndex = 2
        '
        'LblBottomPressureBorder
        '
        Me.LblBottomPressureBorder.AutoSize = True
        Me.LblBottomPressureBorder.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblBottomPressureBorder.Location = New System.Drawing.Point(14, 14)
        Me.LblBottomPressureBorder.Name = "LblBottomPressureBorder"
        Me.LblBottomPressureBorder.Size = New System.Drawing.Size(39, 13)
        Me.LblBottomPressureBorder.TabIndex = 0
        Me.LblBottomPressureBorder.Text = "Label1"
        '
        'PnlActualSettingsFiller1
        '
        Me.PnlActualSettingsFiller1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettingsFiller1.Location = New System.Drawing.Point(0, 84)
        Me.PnlActualSettingsFiller1.Name = "PnlActualSettingsFiller1"
        Me.PnlActualSettingsFiller1.Size = New System.Drawing.Size(745, 5)
        Me.PnlActualSettingsFiller1.TabIndex = 8
        '
        'PnlActualSettingsRow1
        '
        Me.PnlActualSettingsRow1.Controls.Add(Me.PnlActualSettingsPart2)
        Me.PnlActualSettingsRow1.Controls.Add(Me.PnlActualSettingsPart1)
        Me.PnlActualSettingsRow1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlActualSettingsRow1.Location = New System.Drawing.Point(0, 44)
        Me.PnlActualSettingsRow1.Name = "PnlActualSettingsRow1"
        Me.PnlActualSettingsRow1.Size = New System.Drawing.Size(745, 40)
        Me.PnlActualSettingsRow1.TabIndex = 4
        '
        'PnlActualSettingsPart2
        '
        Me.PnlActualSettingsPart2.Controls.Add(Me.PnlStartPressureData)
        Me.PnlActualSettingsPart2.Controls.Add(Me.PnlStartPressureText)
        Me.PnlActualSettingsPart2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlActualSettingsPart2.Location = New System.Drawing.Point(368, 0)
        Me.PnlActualSettingsPart2.Name = "PnlActualSettingsPart2"
        Me.PnlActualSettingsPart2.Size = New System.Drawing.Size(377, 40)
        Me.PnlActualSettingsPart2.TabIndex = 8
        '
        'PnlStartPressureData
        '
        Me.PnlStartPressureData.BackColor = System.Drawing.Color.White
        Me.PnlStartPressureData.Controls.Add(Me.LblStartPressureData)
        Me.PnlStartPressureData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStartPressureData.Location = New System.Drawing.Point(220, 0)
        Me.PnlStartPressureData.Name = "PnlStartPressureData"
        Me.PnlStartPressureData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlStartPressureData.Size = New System.Drawing.Size(157, 40)
        Me.PnlStartPressureData.TabIndex = 6
        '
        'LblStartPressureData
        '
        Me.LblStartPressureData.AutoSize = True
        Me.LblStartPressureData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblStartPressureData.Location = New System.Drawing.Point(14, 14)
        Me.LblStartPressureData.Name = "LblStartPressureData"
        Me.LblStartPressureData.Size = New System.Drawing.Size(39, 13)
        Me.LblStartPressureData.TabIndex = 1
        Me.LblStartPressureData.Text = "Label7"
        '
        'PnlStartPressureText
        '
        Me.PnlStartPressureText.BackColor = System.Drawing.Color.White
        Me.PnlStartPressureText.Controls.Add(Me.LblStartPressureText)
        Me.PnlStartPressureText.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlStartPressureText.Location = New System.Drawing.Point(0, 0)
        Me.PnlStartPressureText.Name = "PnlStartPressureText"
        Me.PnlStartPressureText.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlStartPressureText.Size = New System.Drawing.Size(220, 40)
        Me.PnlStartPressureText.TabIndex = 5
        '
        'LblStartPressureText
        '
        Me.LblStartPressureText.AutoSize = True
        Me.LblStartPressureText.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblStartPressureText.Location = New System.Drawing.Point(14, 14)
        Me.LblStartPressureText.Name = "LblStartPressureText"
        Me.LblStartPressureText.Size = New System.Drawing.Size(39, 13)
        Me.LblStartPressureText.TabIndex = 1
        Me.LblStartPressureText.Text = "Label5"
        '
        'PnlActualSettingsPart1
        '
        Me.PnlActualSettingsPart1.Controls.Add(Me.PnlActualSettingsHoriFiller1)
        Me.PnlActualSettingsPart1.Controls.Add(Me.PnlModeData)
        Me.PnlActualSettingsPart1.Controls.Add(Me.PnlMode)
        Me.PnlActualSettingsPart1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlActualSettingsPart1.Location = New System.Drawing.Point(0, 0)
        Me.PnlActualSettingsPart1.Name = "PnlActualSettingsPart1"
        Me.PnlActualSettingsPart1.Size = New System.Drawing.Size(368, 40)
        Me.PnlActualSettingsPart1.TabIndex = 7
        '
        'PnlActualSettingsHoriFiller1
        '
        Me.PnlActualSettingsHoriFiller1.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlActualSettingsHoriFiller1.Location = New System.Drawing.Point(363, 0)
        Me.PnlActualSettingsHoriFiller1.Name = "PnlActualSettingsHoriFiller1"
        Me.PnlActualSettingsHoriFiller1.Size = New System.Drawing.Size(5, 40)
        Me.PnlActualSettingsHoriFiller1.TabIndex = 4
        '
        'PnlModeData
        '
        Me.PnlModeData.BackColor = System.Drawing.Color.White
        Me.PnlModeData.Controls.Add(Me.LblModeData)
        Me.PnlModeData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlModeData.Location = New System.Drawing.Point(220, 0)
        Me.PnlModeData.Name = "PnlModeData"
        Me.PnlModeData.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlModeData.Size = New System.Drawing.Size(148, 40)
        Me.PnlModeData.TabIndex = 3
        '
        'LblModeData
        '
        Me.LblModeData.AutoSize = True
        Me.LblModeData.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblModeData.Location = New System.Drawing.Point(14, 14)
        Me.LblModeData.Name = "LblModeData"
        Me.LblModeData.Size = New System.Drawing.Size(39, 13)
        Me.LblModeData.TabIndex = 1
        Me.LblModeData.Text = "Label3"
        '
        'PnlMode
        '
        Me.PnlMode.BackColor = System.Drawing.Color.White
        Me.PnlMode.Controls.Add(Me.LblMode)
        Me.PnlMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlMode.Location = New System.Drawing.Point(0, 0)
        Me.PnlMode.Name = "PnlMode"
        Me.PnlMode.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlMode.Size = New System.Drawing.Size(220, 40)
        Me.PnlMode.TabIndex = 2
        '
        'LblMode
        '
        Me.LblMode.AutoSize = True
        Me.LblMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblMode.Location = New System.Drawing.Point(14, 14)
        Me.LblMode.Name = "LblMode"
        Me.LblMode.Size = New System.Drawing.Size(39, 13)
        Me.LblMode.TabIndex = 0
        Me.LblMode.Text = "Label1"
        '
        'PnlLabelActSettings
        '
        Me.PnlLabelActSettings.Controls.Add(Me.LblActualSettings)
        Me.PnlLabelActSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlLabelActSettings.Location = New System.Drawing.Point(0, 0)
        Me.PnlLabelActSettings.Name = "PnlLabelActSettings"
        Me.PnlLabelActSettings.Size = New System.Drawing.Size(745, 44)
        Me.PnlLabelActSettings.TabIndex = 3
        '
        'PnlTableDistancer
        '
        Me.PnlTableDistancer.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableDistancer.Location = New System.Drawing.Point(0, 349)
        Me.PnlTableDistancer.Name = "PnlTableDistancer"
        Me.PnlTableDistancer.Size = New System.Drawing.Size(745, 24)
        Me.PnlTableDistancer.TabIndex = 4
        '
        'PnlTableRow1
        '
        Me.PnlTableRow1.Controls.Add(Me.PnlTableMaximum)
        Me.PnlTableRow1.Controls.Add(Me.PnlTableFiller3)
        Me.PnlTableRow1.Controls.Add(Me.PnlTableMinimum)
        Me.PnlTableRow1.Controls.Add(Me.PnlTableFiller2)
        Me.PnlTableRow1.Controls.Add(Me.PnlTableAverage)
        Me.PnlTableRow1.Controls.Add(Me.PnlTableFiller1)
        Me.PnlTableRow1.Controls.Add(Me.PnlTableTopLeft)
        Me.PnlTableRow1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow1.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableRow1.Name = "PnlTableRow1"
        Me.PnlTableRow1.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow1.TabIndex = 5
        '
        'PnlTableMaximum
        '
        Me.PnlTableMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableMaximum.Controls.Add(Me.LblTableMaximum)
        Me.PnlTableMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableMaximum.Name = "PnlTableMaximum"
        Me.PnlTableMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableMaximum.TabIndex = 8
        '
        'LblTableMaximum
        '
        Me.LblTableMaximum.AutoSize = True
        Me.LblTableMaximum.Location = New System.Drawing.Point(67, 14)
        Me.LblTableMaximum.Name = "LblTableMaximum"
        Me.LblTableMaximum.Size = New System.Drawing.Size(77, 13)
        Me.LblTableMaximum.TabIndex = 2
        Me.LblTableMaximum.Text = "LabelMaximum"
        '
        'PnlTableFiller3
        '
        Me.PnlTableFiller3.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller3.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller3.Name = "PnlTableFiller3"
        Me.PnlTableFiller3.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller3.TabIndex = 7
        '
        'PnlTableMinimum
        '
        Me.PnlTableMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableMinimum.Controls.Add(Me.LblTableMinimum)
        Me.PnlTableMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableMinimum.Name = "PnlTableMinimum"
        Me.PnlTableMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableMinimum.TabIndex = 6
        '
        'LblTableMinimum
        '
        Me.LblTableMinimum.AutoSize = True
        Me.LblTableMinimum.Location = New System.Drawing.Point(67, 14)
        Me.LblTableMinimum.Name = "LblTableMinimum"
        Me.LblTableMinimum.Size = New System.Drawing.Size(74, 13)
        Me.LblTableMinimum.TabIndex = 2
        Me.LblTableMinimum.Text = "LabelMinimum"
        '
        'PnlTableFiller2
        '
        Me.PnlTableFiller2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller2.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller2.Name = "PnlTableFiller2"
        Me.PnlTableFiller2.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller2.TabIndex = 5
        '
        'PnlTableAverage
        '
        Me.PnlTableAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableAverage.Controls.Add(Me.LblTableAverage)
        Me.PnlTableAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableAverage.Name = "PnlTableAverage"
        Me.PnlTableAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableAverage.TabIndex = 4
        '
        'LblTableAverage
        '
        Me.LblTableAverage.AutoSize = True
        Me.LblTableAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableAverage.Name = "LblTableAverage"
        Me.LblTableAverage.Size = New System.Drawing.Size(73, 13)
        Me.LblTableAverage.TabIndex = 2
        Me.LblTableAverage.Text = "LabelAverage"
        '
        'PnlTableFiller1
        '
        Me.PnlTableFiller1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller1.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller1.Name = "PnlTableFiller1"
        Me.PnlTableFiller1.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller1.TabIndex = 3
        '
        'PnlTableTopLeft
        '
        Me.PnlTableTopLeft.BackColor = System.Drawing.Color.White
        Me.PnlTableTopLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableTopLeft.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableTopLeft.Name = "PnlTableTopLeft"
        Me.PnlTableTopLeft.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableTopLeft.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableTopLeft.TabIndex = 0
        '
        'PnlTableRow2
        '
        Me.PnlTableRow2.Controls.Add(Me.PnlTableDataPressureMaximum)
        Me.PnlTableRow2.Controls.Add(Me.PnlTableFiller6)
        Me.PnlTableRow2.Controls.Add(Me.PnlTableDataPressureMinimum)
        Me.PnlTableRow2.Controls.Add(Me.PnlTableFiller5)
        Me.PnlTableRow2.Controls.Add(Me.PnlTableDataPressureAverage)
        Me.PnlTableRow2.Controls.Add(Me.PnlTableFiller4)
        Me.PnlTableRow2.Controls.Add(Me.PnlTablePressure)
        Me.PnlTableRow2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow2.Location = New System.Drawing.Point(0, 45)
        Me.PnlTableRow2.Name = "PnlTableRow2"
        Me.PnlTableRow2.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow2.TabIndex = 9
        '
        'PnlTableDataPressureMaximum
        '
        Me.PnlTableDataPressureMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataPressureMaximum.Controls.Add(Me.LblTableDataTopPressureMaximum)
        Me.PnlTableDataPressureMaximum.Controls.Add(Me.LblTableDataBottomPressureMaximum)
        Me.PnlTableDataPressureMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataPressureMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataPressureMaximum.Name = "PnlTableDataPressureMaximum"
        Me.PnlTableDataPressureMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataPressureMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataPressureMaximum.TabIndex = 8
        '
        'LblTableDataTopPressureMaximum
        '
        Me.LblTableDataTopPressureMaximum.AutoSize = True
        Me.LblTableDataTopPressureMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopPressureMaximum.Name = "LblTableDataTopPressureMaximum"
        Me.LblTableDataTopPressureMaximum.Size = New System.Drawing.Size(94, 13)
        Me.LblTableDataTopPressureMaximum.TabIndex = 6
        Me.LblTableDataTopPressureMaximum.Text = "LabelPressureMax"
        '
        'LblTableDataBottomPressureMaximum
        '
        Me.LblTableDataBottomPressureMaximum.AutoSize = True
        Me.LblTableDataBottomPressureMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomPressureMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomPressureMaximum.Name = "LblTableDataBottomPressureMaximum"
        Me.LblTableDataBottomPressureMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomPressureMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomPressureMaximum.TabIndex = 5
        Me.LblTableDataBottomPressureMaximum.Text = "Label21"
        '
        'PnlTableFiller6
        '
        Me.PnlTableFiller6.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller6.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller6.Name = "PnlTableFiller6"
        Me.PnlTableFiller6.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller6.TabIndex = 7
        '
        'PnlTableDataPressureMinimum
        '
        Me.PnlTableDataPressureMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataPressureMinimum.Controls.Add(Me.LblTableDataTopPressureMinimum)
        Me.PnlTableDataPressureMinimum.Controls.Add(Me.LblTableDataBottomPressureMinimum)
        Me.PnlTableDataPressureMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataPressureMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataPressureMinimum.Name = "PnlTableDataPressureMinimum"
        Me.PnlTableDataPressureMinimum.Padding = New System.Windows.Forms.Padding(9)
        Me.PnlTableDataPressureMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataPressureMinimum.TabIndex = 6
        '
        'LblTableDataTopPressureMinimum
        '
        Me.LblTableDataTopPressureMinimum.AutoSize = True
        Me.LblTableDataTopPressureMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopPressureMinimum.Name = "LblTableDataTopPressureMinimum"
        Me.LblTableDataTopPressureMinimum.Size = New System.Drawing.Size(115, 13)
        Me.LblTableDataTopPressureMinimum.TabIndex = 4
        Me.LblTableDataTopPressureMinimum.Text = "LabelPressureMinimum"
        '
        'LblTableDataBottomPressureMinimum
        '
        Me.LblTableDataBottomPressureMinimum.AutoSize = True
        Me.LblTableDataBottomPressureMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomPressureMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomPressureMinimum.Name = "LblTableDataBottomPressureMinimum"
        Me.LblTableDataBottomPressureMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomPressureMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomPressureMinimum.TabIndex = 3
        Me.LblTableDataBottomPressureMinimum.Text = "Label33"
        '
        'PnlTableFiller5
        '
        Me.PnlTableFiller5.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller5.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller5.Name = "PnlTableFiller5"
        Me.PnlTableFiller5.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller5.TabIndex = 5
        '
        'PnlTableDataPressureAverage
        '
        Me.PnlTableDataPressureAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataPressureAverage.Controls.Add(Me.LblTableDataPressureAverage)
        Me.PnlTableDataPressureAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataPressureAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataPressureAverage.Name = "PnlTableDataPressureAverage"
        Me.PnlTableDataPressureAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataPressureAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataPressureAverage.TabIndex = 4
        '
        'LblTableDataPressureAverage
        '
        Me.LblTableDataPressureAverage.AutoSize = True
        Me.LblTableDataPressureAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataPressureAverage.Name = "LblTableDataPressureAverage"
        Me.LblTableDataPressureAverage.Size = New System.Drawing.Size(114, 13)
        Me.LblTableDataPressureAverage.TabIndex = 2
        Me.LblTableDataPressureAverage.Text = "LabelPressureAverage"
        '
        'PnlTableFiller4
        '
        Me.PnlTableFiller4.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller4.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller4.Name = "PnlTableFiller4"
        Me.PnlTableFiller4.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller4.TabIndex = 3
        '
        'PnlTablePressure
        '
        Me.PnlTablePressure.BackColor = System.Drawing.Color.White
        Me.PnlTablePressure.Controls.Add(Me.LblTablePressure)
        Me.PnlTablePressure.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTablePressure.Location = New System.Drawing.Point(0, 0)
        Me.PnlTablePressure.Name = "PnlTablePressure"
        Me.PnlTablePressure.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTablePressure.Size = New System.Drawing.Size(179, 40)
        Me.PnlTablePressure.TabIndex = 0
        '
        'LblTablePressure
        '
        Me.LblTablePressure.AutoSize = True
        Me.LblTablePressure.Location = New System.Drawing.Point(67, 14)
        Me.LblTablePressure.Name = "LblTablePressure"
        Me.LblTablePressure.Size = New System.Drawing.Size(74, 13)
        Me.LblTablePressure.TabIndex = 2
        Me.LblTablePressure.Text = "LabelPressure"
        '
        'PnlTableRow3
        '
        Me.PnlTableRow3.Controls.Add(Me.PnlTableDataCApnoeMaximum)
        Me.PnlTableRow3.Controls.Add(Me.PnlTableFiller9)
        Me.PnlTableRow3.Controls.Add(Me.PnlTableDataCApnoeMinimum)
        Me.PnlTableRow3.Controls.Add(Me.PnlTableFiller8)
        Me.PnlTableRow3.Controls.Add(Me.PnlTableDataCApnoeAverage)
        Me.PnlTableRow3.Controls.Add(Me.PnlTableFiller7)
        Me.PnlTableRow3.Controls.Add(Me.PnlTableZentralApnoe)
        Me.PnlTableRow3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow3.Location = New System.Drawing.Point(0, 135)
        Me.PnlTableRow3.Name = "PnlTableRow3"
        Me.PnlTableRow3.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow3.TabIndex = 10
        '
        'PnlTableDataCApnoeMaximum
        '
        Me.PnlTableDataCApnoeMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataCApnoeMaximum.Controls.Add(Me.LblTableDataTopCApnoeMaximum)
        Me.PnlTableDataCApnoeMaximum.Controls.Add(Me.LblTableDataBottomCApnoeMaximum)
        Me.PnlTableDataCApnoeMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataCApnoeMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataCApnoeMaximum.Name = "PnlTableDataCApnoeMaximum"
        Me.PnlTableDataCApnoeMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataCApnoeMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataCApnoeMaximum.TabIndex = 8
        '
        'LblTableDataTopCApnoeMaximum
        '
        Me.LblTableDataTopCApnoeMaximum.AutoSize = True
        Me.LblTableDataTopCApnoeMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopCApnoeMaximum.Name = "LblTableDataTopCApnoeMaximum"
        Me.LblTableDataTopCApnoeMaximum.Size = New System.Drawing.Size(78, 13)
        Me.LblTableDataTopCApnoeMaximum.TabIndex = 6
        Me.LblTableDataTopCApnoeMaximum.Text = "LabelCentrMax"
        '
        'LblTableDataBottomCApnoeMaximum
        '
        Me.LblTableDataBottomCApnoeMaximum.AutoSize = True
        Me.LblTableDataBottomCApnoeMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomCApnoeMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomCApnoeMaximum.Name = "LblTableDataBottomCApnoeMaximum"
        Me.LblTableDataBottomCApnoeMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomCApnoeMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomCApnoeMaximum.TabIndex = 5
        Me.LblTableDataBottomCApnoeMaximum.Text = "Label36"
        '
        'PnlTableFiller9
        '
        Me.PnlTableFiller9.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller9.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller9.Name = "PnlTableFiller9"
        Me.PnlTableFiller9.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller9.TabIndex = 7
        '
        'PnlTableDataCApnoeMinimum
        '
        Me.PnlTableDataCApnoeMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataCApnoeMinimum.Controls.Add(Me.LblTableDataTopCApnoeMinimum)
        Me.PnlTableDataCApnoeMinimum.Controls.Add(Me.LblTableDataBottomCApnoeMinimum)
        Me.PnlTableDataCApnoeMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataCApnoeMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataCApnoeMinimum.Name = "PnlTableDataCApnoeMinimum"
        Me.PnlTableDataCApnoeMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataCApnoeMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataCApnoeMinimum.TabIndex = 6
        '
        'LblTableDataTopCApnoeMinimum
        '
        Me.LblTableDataTopCApnoeMinimum.AutoSize = True
        Me.LblTableDataTopCApnoeMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopCApnoeMinimum.Name = "LblTableDataTopCApnoeMinimum"
        Me.LblTableDataTopCApnoeMinimum.Size = New System.Drawing.Size(112, 13)
        Me.LblTableDataTopCApnoeMinimum.TabIndex = 6
        Me.LblTableDataTopCApnoeMinimum.Text = "LabelCApnoeMinimum"
        '
        'LblTableDataBottomCApnoeMinimum
        '
        Me.LblTableDataBottomCApnoeMinimum.AutoSize = True
        Me.LblTableDataBottomCApnoeMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomCApnoeMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomCApnoeMinimum.Name = "LblTableDataBottomCApnoeMinimum"
        Me.LblTableDataBottomCApnoeMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomCApnoeMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomCApnoeMinimum.TabIndex = 5
        Me.LblTableDataBottomCApnoeMinimum.Text = "Label34"
        '
        'PnlTableFiller8
        '
        Me.PnlTableFiller8.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller8.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller8.Name = "PnlTableFiller8"
        Me.PnlTableFiller8.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller8.TabIndex = 5
        '
        'PnlTableDataCApnoeAverage
        '
        Me.PnlTableDataCApnoeAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataCApnoeAverage.Controls.Add(Me.LblTableDataZentralApnoeAverage)
        Me.PnlTableDataCApnoeAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataCApnoeAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataCApnoeAverage.Name = "PnlTableDataCApnoeAverage"
        Me.PnlTableDataCApnoeAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataCApnoeAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataCApnoeAverage.TabIndex = 4
        '
        'LblTableDataZentralApnoeAverage
        '
        Me.LblTableDataZentralApnoeAverage.AutoSize = True
        Me.LblTableDataZentralApnoeAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataZentralApnoeAverage.Name = "LblTableDataZentralApnoeAverage"
        Me.LblTableDataZentralApnoeAverage.Size = New System.Drawing.Size(117, 13)
        Me.LblTableDataZentralApnoeAverage.TabIndex = 2
        Me.LblTableDataZentralApnoeAverage.Text = "LabelCentrApnAverage"
        '
        'PnlTableFiller7
        '
        Me.PnlTableFiller7.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller7.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller7.Name = "PnlTableFiller7"
        Me.PnlTableFiller7.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller7.TabIndex = 3
        '
        'PnlTableZentralApnoe
        '
        Me.PnlTableZentralApnoe.BackColor = System.Drawing.Color.White
        Me.PnlTableZentralApnoe.Controls.Add(Me.LblTableZentralApnoe)
        Me.PnlTableZentralApnoe.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableZentralApnoe.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableZentralApnoe.Name = "PnlTableZentralApnoe"
        Me.PnlTableZentralApnoe.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableZentralApnoe.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableZentralApnoe.TabIndex = 0
        '
        'LblTableZentralApnoe
        '
        Me.LblTableZentralApnoe.AutoSize = True
        Me.LblTableZentralApnoe.Location = New System.Drawing.Point(67, 14)
        Me.LblTableZentralApnoe.Name = "LblTableZentralApnoe"
        Me.LblTableZentralApnoe.Size = New System.Drawing.Size(97, 13)
        Me.LblTableZentralApnoe.TabIndex = 2
        Me.LblTableZentralApnoe.Text = "LabelCentralApnoe"
        '
        'PnlTableRow4
        '
        Me.PnlTableRow4.Controls.Add(Me.PnlTableDataObstructMaximum)
        Me.PnlTableRow4.Controls.Add(Me.PnlTableFiller12)
        Me.PnlTableRow4.Controls.Add(Me.PnlTableDataObstructMinimum)
        Me.PnlTableRow4.Controls.Add(Me.PnlTableFiller11)
        Me.PnlTableRow4.Controls.Add(Me.PnlTableDataObstructApnoeAverage)
        Me.PnlTableRow4.Controls.Add(Me.PnlTableFiller10)
        Me.PnlTableRow4.Controls.Add(Me.PnlTableObstructiveApnoe)
        Me.PnlTableRow4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow4.Location = New System.Drawing.Point(0, 180)
        Me.PnlTableRow4.Name = "PnlTableRow4"
        Me.PnlTableRow4.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow4.TabIndex = 11
        '
        'PnlTableDataObstructMaximum
        '
        Me.PnlTableDataObstructMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataObstructMaximum.Controls.Add(Me.LblTableDataTopObstructMaximum)
        Me.PnlTableDataObstructMaximum.Controls.Add(Me.LblTableDataBottomObstructMaximum)
        Me.PnlTableDataObstructMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataObstructMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataObstructMaximum.Name = "PnlTableDataObstructMaximum"
        Me.PnlTableDataObstructMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataObstructMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataObstructMaximum.TabIndex = 8
        '
        'LblTableDataTopObstructMaximum
        '
        Me.LblTableDataTopObstructMaximum.AutoSize = True
        Me.LblTableDataTopObstructMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopObstructMaximum.Name = "LblTableDataTopObstructMaximum"
        Me.LblTableDataTopObstructMaximum.Size = New System.Drawing.Size(78, 13)
        Me.LblTableDataTopObstructMaximum.TabIndex = 6
        Me.LblTableDataTopObstructMaximum.Text = "LabelObstrMax"
        '
        'LblTableDataBottomObstructMaximum
        '
        Me.LblTableDataBottomObstructMaximum.AutoSize = True
        Me.LblTableDataBottomObstructMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomObstructMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomObstructMaximum.Name = "LblTableDataBottomObstructMaximum"
        Me.LblTableDataBottomObstructMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomObstructMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomObstructMaximum.TabIndex = 5
        Me.LblTableDataBottomObstructMaximum.Text = "Label38"
        '
        'PnlTableFiller12
        '
        Me.PnlTableFiller12.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller12.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller12.Name = "PnlTableFiller12"
        Me.PnlTableFiller12.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller12.TabIndex = 7
        '
        'PnlTableDataObstructMinimum
        '
        Me.PnlTableDataObstructMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataObstructMinimum.Controls.Add(Me.LblTableDataTopObstructMinimum)
        Me.PnlTableDataObstructMinimum.Controls.Add(Me.LblTableDataBottomObstructMinimum)
        Me.PnlTableDataObstructMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataObstructMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataObstructMinimum.Name = "PnlTableDataObstructMinimum"
        Me.PnlTableDataObstructMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataObstructMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataObstructMinimum.TabIndex = 6
        '
        'LblTableDataTopObstructMinimum
        '
        Me.LblTableDataTopObstructMinimum.AutoSize = True
        Me.LblTableDataTopObstructMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopObstructMinimum.Name = "LblTableDataTopObstructMinimum"
        Me.LblTableDataTopObstructMinimum.Size = New System.Drawing.Size(99, 13)
        Me.LblTableDataTopObstructMinimum.TabIndex = 6
        Me.LblTableDataTopObstructMinimum.Text = "LabelObstrMinimum"
        '
        'LblTableDataBottomObstructMinimum
        '
        Me.LblTableDataBottomObstructMinimum.AutoSize = True
        Me.LblTableDataBottomObstructMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomObstructMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomObstructMinimum.Name = "LblTableDataBottomObstructMinimum"
        Me.LblTableDataBottomObstructMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomObstructMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomObstructMinimum.TabIndex = 5
        Me.LblTableDataBottomObstructMinimum.Text = "Label40"
        '
        'PnlTableFiller11
        '
        Me.PnlTableFiller11.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller11.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller11.Name = "PnlTableFiller11"
        Me.PnlTableFiller11.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller11.TabIndex = 5
        '
        'PnlTableDataObstructApnoeAverage
        '
        Me.PnlTableDataObstructApnoeAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataObstructApnoeAverage.Controls.Add(Me.LblTableDataObstructApnoeAverage)
        Me.PnlTableDataObstructApnoeAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataObstructApnoeAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataObstructApnoeAverage.Name = "PnlTableDataObstructApnoeAverage"
        Me.PnlTableDataObstructApnoeAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataObstructApnoeAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataObstructApnoeAverage.TabIndex = 4
        '
        'LblTableDataObstructApnoeAverage
        '
        Me.LblTableDataObstructApnoeAverage.AutoSize = True
        Me.LblTableDataObstructApnoeAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataObstructApnoeAverage.Name = "LblTableDataObstructApnoeAverage"
        Me.LblTableDataObstructApnoeAverage.Size = New System.Drawing.Size(108, 13)
        Me.LblTableDataObstructApnoeAverage.TabIndex = 3
        Me.LblTableDataObstructApnoeAverage.Text = "LabelObstApAverage"
        '
        'PnlTableFiller10
        '
        Me.PnlTableFiller10.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller10.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller10.Name = "PnlTableFiller10"
        Me.PnlTableFiller10.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller10.TabIndex = 3
        '
        'PnlTableObstructiveApnoe
        '
        Me.PnlTableObstructiveApnoe.BackColor = System.Drawing.Color.White
        Me.PnlTableObstructiveApnoe.Controls.Add(Me.LblTableObstructiveApnoe)
        Me.PnlTableObstructiveApnoe.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableObstructiveApnoe.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableObstructiveApnoe.Name = "PnlTableObstructiveApnoe"
        Me.PnlTableObstructiveApnoe.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableObstructiveApnoe.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableObstructiveApnoe.TabIndex = 0
        '
        'LblTableObstructiveApnoe
        '
        Me.LblTableObstructiveApnoe.AutoSize = True
        Me.LblTableObstructiveApnoe.Location = New System.Drawing.Point(67, 14)
        Me.LblTableObstructiveApnoe.Name = "LblTableObstructiveApnoe"
        Me.LblTableObstructiveApnoe.Size = New System.Drawing.Size(118, 13)
        Me.LblTableObstructiveApnoe.TabIndex = 2
        Me.LblTableObstructiveApnoe.Text = "LabelObstructiveApnoe"
        '
        'PnlTableRow5
        '
        Me.PnlTableRow5.Controls.Add(Me.PnlTableDataMergedApnoeMaximum)
        Me.PnlTableRow5.Controls.Add(Me.PnlTableFiller15)
        Me.PnlTableRow5.Controls.Add(Me.PnlTableDataMergedApnoeMinimum)
        Me.PnlTableRow5.Controls.Add(Me.PnlTableFiller14)
        Me.PnlTableRow5.Controls.Add(Me.PnlTableDataMergedApnoeAverage)
        Me.PnlTableRow5.Controls.Add(Me.PnlTableFiller13)
        Me.PnlTableRow5.Controls.Add(Me.PnlTableMergedApnoe)
        Me.PnlTableRow5.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow5.Location = New System.Drawing.Point(0, 225)
        Me.PnlTableRow5.Name = "PnlTableRow5"
        Me.PnlTableRow5.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow5.TabIndex = 9
        '
        'PnlTableDataMergedApnoeMaximum
        '
        Me.PnlTableDataMergedApnoeMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataMergedApnoeMaximum.Controls.Add(Me.LblTableDataTopMergedApnoeMaximum)
        Me.PnlTableDataMergedApnoeMaximum.Controls.Add(Me.LblTableDataBottomMergedApnoeMaximum)
        Me.PnlTableDataMergedApnoeMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataMergedApnoeMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataMergedApnoeMaximum.Name = "PnlTableDataMergedApnoeMaximum"
        Me.PnlTableDataMergedApnoeMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataMergedApnoeMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataMergedApnoeMaximum.TabIndex = 8
        '
        'LblTableDataTopMergedApnoeMaximum
        '
        Me.LblTableDataTopMergedApnoeMaximum.AutoSize = True
        Me.LblTableDataTopMergedApnoeMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopMergedApnoeMaximum.Name = "LblTableDataTopMergedApnoeMaximum"
        Me.LblTableDataTopMergedApnoeMaximum.Size = New System.Drawing.Size(89, 13)
        Me.LblTableDataTopMergedApnoeMaximum.TabIndex = 6
        Me.LblTableDataTopMergedApnoeMaximum.Text = "LabelMergedMax"
        '
        'LblTableDataBottomMergedApnoeMaximum
        '
        Me.LblTableDataBottomMergedApnoeMaximum.AutoSize = True
        Me.LblTableDataBottomMergedApnoeMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomMergedApnoeMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomMergedApnoeMaximum.Name = "LblTableDataBottomMergedApnoeMaximum"
        Me.LblTableDataBottomMergedApnoeMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomMergedApnoeMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomMergedApnoeMaximum.TabIndex = 5
        Me.LblTableDataBottomMergedApnoeMaximum.Text = "Label44"
        '
        'PnlTableFiller15
        '
        Me.PnlTableFiller15.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller15.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller15.Name = "PnlTableFiller15"
        Me.PnlTableFiller15.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller15.TabIndex = 7
        '
        'PnlTableDataMergedApnoeMinimum
        '
        Me.PnlTableDataMergedApnoeMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataMergedApnoeMinimum.Controls.Add(Me.LblTableDataTopMergedApnoeMinimum)
        Me.PnlTableDataMergedApnoeMinimum.Controls.Add(Me.LblTableDataBotomMergedApnoeMinimum)
        Me.PnlTableDataMergedApnoeMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataMergedApnoeMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataMergedApnoeMinimum.Name = "PnlTableDataMergedApnoeMinimum"
        Me.PnlTableDataMergedApnoeMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataMergedApnoeMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataMergedApnoeMinimum.TabIndex = 6
        '
        'LblTableDataTopMergedApnoeMinimum
        '
        Me.LblTableDataTopMergedApnoeMinimum.AutoSize = True
        Me.LblTableDataTopMergedApnoeMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopMergedApnoeMinimum.Name = "LblTableDataTopMergedApnoeMinimum"
        Me.LblTableDataTopMergedApnoeMinimum.Size = New System.Drawing.Size(86, 13)
        Me.LblTableDataTopMergedApnoeMinimum.TabIndex = 6
        Me.LblTableDataTopMergedApnoeMinimum.Text = "LabelMergedMin"
        '
        'LblTableDataBotomMergedApnoeMinimum
        '
        Me.LblTableDataBotomMergedApnoeMinimum.AutoSize = True
        Me.LblTableDataBotomMergedApnoeMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBotomMergedApnoeMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBotomMergedApnoeMinimum.Name = "LblTableDataBotomMergedApnoeMinimum"
        Me.LblTableDataBotomMergedApnoeMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBotomMergedApnoeMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBotomMergedApnoeMinimum.TabIndex = 5
        Me.LblTableDataBotomMergedApnoeMinimum.Text = "Label42"
        '
        'PnlTableFiller14
        '
        Me.PnlTableFiller14.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller14.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller14.Name = "PnlTableFiller14"
        Me.PnlTableFiller14.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller14.TabIndex = 5
        '
        'PnlTableDataMergedApnoeAverage
        '
        Me.PnlTableDataMergedApnoeAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataMergedApnoeAverage.Controls.Add(Me.LblTableDataMergedApnoeAverage)
        Me.PnlTableDataMergedApnoeAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataMergedApnoeAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataMergedApnoeAverage.Name = "PnlTableDataMergedApnoeAverage"
        Me.PnlTableDataMergedApnoeAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataMergedApnoeAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataMergedApnoeAverage.TabIndex = 4
        '
        'LblTableDataMergedApnoeAverage
        '
        Me.LblTableDataMergedApnoeAverage.AutoSize = True
        Me.LblTableDataMergedApnoeAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataMergedApnoeAverage.Name = "LblTableDataMergedApnoeAverage"
        Me.LblTableDataMergedApnoeAverage.Size = New System.Drawing.Size(109, 13)
        Me.LblTableDataMergedApnoeAverage.TabIndex = 3
        Me.LblTableDataMergedApnoeAverage.Text = "LabelMergedAverage"
        '
        'PnlTableFiller13
        '
        Me.PnlTableFiller13.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller13.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller13.Name = "PnlTableFiller13"
        Me.PnlTableFiller13.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller13.TabIndex = 3
        '
        'PnlTableMergedApnoe
        '
        Me.PnlTableMergedApnoe.BackColor = System.Drawing.Color.White
        Me.PnlTableMergedApnoe.Controls.Add(Me.LblTableMergedApnoe)
        Me.PnlTableMergedApnoe.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableMergedApnoe.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableMergedApnoe.Name = "PnlTableMergedApnoe"
        Me.PnlTableMergedApnoe.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableMergedApnoe.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableMergedApnoe.TabIndex = 0
        '
        'LblTableMergedApnoe
        '
        Me.LblTableMergedApnoe.AutoSize = True
        Me.LblTableMergedApnoe.Location = New System.Drawing.Point(67, 14)
        Me.LblTableMergedApnoe.Name = "LblTableMergedApnoe"
        Me.LblTableMergedApnoe.Size = New System.Drawing.Size(100, 13)
        Me.LblTableMergedApnoe.TabIndex = 2
        Me.LblTableMergedApnoe.Text = "LabelMergedApnoe"
        '
        'PnlTableRow6
        '
        Me.PnlTableRow6.Controls.Add(Me.PnlTableDataHypopnoeMaximum)
        Me.PnlTableRow6.Controls.Add(Me.PnlTableFiller18)
        Me.PnlTableRow6.Controls.Add(Me.PnlTableDataHypopnoeMinimum)
        Me.PnlTableRow6.Controls.Add(Me.PnlTableFiller17)
        Me.PnlTableRow6.Controls.Add(Me.PnlTableDataHypopnoeAverage)
        Me.PnlTableRow6.Controls.Add(Me.PnlTableFiller16)
        Me.PnlTableRow6.Controls.Add(Me.PnlTableHypopnoe)
        Me.PnlTableRow6.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow6.Location = New System.Drawing.Point(0, 270)
        Me.PnlTableRow6.Name = "PnlTableRow6"
        Me.PnlTableRow6.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow6.TabIndex = 9
        '
        'PnlTableDataHypopnoeMaximum
        '
        Me.PnlTableDataHypopnoeMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataHypopnoeMaximum.Controls.Add(Me.LblTableDataTopHypopnoeMaximum)
        Me.PnlTableDataHypopnoeMaximum.Controls.Add(Me.LblTableDataBottomHypopnoeMaximum)
        Me.PnlTableDataHypopnoeMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataHypopnoeMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataHypopnoeMaximum.Name = "PnlTableDataHypopnoeMaximum"
        Me.PnlTableDataHypopnoeMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataHypopnoeMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataHypopnoeMaximum.TabIndex = 8
        '
        'LblTableDataTopHypopnoeMaximum
        '
        Me.LblTableDataTopHypopnoeMaximum.AutoSize = True
        Me.LblTableDataTopHypopnoeMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopHypopnoeMaximum.Name = "LblTableDataTopHypopnoeMaximum"
        Me.LblTableDataTopHypopnoeMaximum.Size = New System.Drawing.Size(72, 13)
        Me.LblTableDataTopHypopnoeMaximum.TabIndex = 6
        Me.LblTableDataTopHypopnoeMaximum.Text = "LabelHypMax"
        '
        'LblTableDataBottomHypopnoeMaximum
        '
        Me.LblTableDataBottomHypopnoeMaximum.AutoSize = True
        Me.LblTableDataBottomHypopnoeMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomHypopnoeMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomHypopnoeMaximum.Name = "LblTableDataBottomHypopnoeMaximum"
        Me.LblTableDataBottomHypopnoeMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomHypopnoeMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomHypopnoeMaximum.TabIndex = 5
        Me.LblTableDataBottomHypopnoeMaximum.Text = "Label46"
        '
        'PnlTableFiller18
        '
        Me.PnlTableFiller18.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller18.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller18.Name = "PnlTableFiller18"
        Me.PnlTableFiller18.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller18.TabIndex = 7
        '
        'PnlTableDataHypopnoeMinimum
        '
        Me.PnlTableDataHypopnoeMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataHypopnoeMinimum.Controls.Add(Me.LblTableDataTopHypopnoeMinimum)
        Me.PnlTableDataHypopnoeMinimum.Controls.Add(Me.LblTableDataBottomHypopnoeMinimum)
        Me.PnlTableDataHypopnoeMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataHypopnoeMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataHypopnoeMinimum.Name = "PnlTableDataHypopnoeMinimum"
        Me.PnlTableDataHypopnoeMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataHypopnoeMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataHypopnoeMinimum.TabIndex = 6
        '
        'LblTableDataTopHypopnoeMinimum
        '
        Me.LblTableDataTopHypopnoeMinimum.AutoSize = True
        Me.LblTableDataTopHypopnoeMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopHypopnoeMinimum.Name = "LblTableDataTopHypopnoeMinimum"
        Me.LblTableDataTopHypopnoeMinimum.Size = New System.Drawing.Size(81, 13)
        Me.LblTableDataTopHypopnoeMinimum.TabIndex = 6
        Me.LblTableDataTopHypopnoeMinimum.Text = "LabelHypopMin"
        '
        'LblTableDataBottomHypopnoeMinimum
        '
        Me.LblTableDataBottomHypopnoeMinimum.AutoSize = True
        Me.LblTableDataBottomHypopnoeMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomHypopnoeMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomHypopnoeMinimum.Name = "LblTableDataBottomHypopnoeMinimum"
        Me.LblTableDataBottomHypopnoeMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomHypopnoeMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomHypopnoeMinimum.TabIndex = 5
        Me.LblTableDataBottomHypopnoeMinimum.Text = "Label48"
        '
        'PnlTableFiller17
        '
        Me.PnlTableFiller17.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller17.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller17.Name = "PnlTableFiller17"
        Me.PnlTableFiller17.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller17.TabIndex = 5
        '
        'PnlTableDataHypopnoeAverage
        '
        Me.PnlTableDataHypopnoeAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataHypopnoeAverage.Controls.Add(Me.LblTableDataHypopnoeAverage)
        Me.PnlTableDataHypopnoeAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataHypopnoeAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataHypopnoeAverage.Name = "PnlTableDataHypopnoeAverage"
        Me.PnlTableDataHypopnoeAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataHypopnoeAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataHypopnoeAverage.TabIndex = 4
        '
        'LblTableDataHypopnoeAverage
        '
        Me.LblTableDataHypopnoeAverage.AutoSize = True
        Me.LblTableDataHypopnoeAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataHypopnoeAverage.Name = "LblTableDataHypopnoeAverage"
        Me.LblTableDataHypopnoeAverage.Size = New System.Drawing.Size(104, 13)
        Me.LblTableDataHypopnoeAverage.TabIndex = 3
        Me.LblTableDataHypopnoeAverage.Text = "LabelHypopAverage"
        '
        'PnlTableFiller16
        '
        Me.PnlTableFiller16.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller16.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller16.Name = "PnlTableFiller16"
        Me.PnlTableFiller16.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller16.TabIndex = 3
        '
        'PnlTableHypopnoe
        '
        Me.PnlTableHypopnoe.BackColor = System.Drawing.Color.White
        Me.PnlTableHypopnoe.Controls.Add(Me.LblTableHypopnoe)
        Me.PnlTableHypopnoe.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableHypopnoe.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableHypopnoe.Name = "PnlTableHypopnoe"
        Me.PnlTableHypopnoe.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableHypopnoe.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableHypopnoe.TabIndex = 0
        '
        'LblTableHypopnoe
        '
        Me.LblTableHypopnoe.AutoSize = True
        Me.LblTableHypopnoe.Location = New System.Drawing.Point(67, 14)
        Me.LblTableHypopnoe.Name = "LblTableHypopnoe"
        Me.LblTableHypopnoe.Size = New System.Drawing.Size(82, 13)
        Me.LblTableHypopnoe.TabIndex = 2
        Me.LblTableHypopnoe.Text = "LabelHypopnoe"
        '
        'PnlTableRow7
        '
        Me.PnlTableRow7.Controls.Add(Me.PnlTableDataRespirationMaximum)
        Me.PnlTableRow7.Controls.Add(Me.PnlTableFiller21)
        Me.PnlTableRow7.Controls.Add(Me.PnlTableDataRespirationMinimum)
        Me.PnlTableRow7.Controls.Add(Me.PnlTableFiller20)
        Me.PnlTableRow7.Controls.Add(Me.PnlTableDataRespirationAverage)
        Me.PnlTableRow7.Controls.Add(Me.PnlTableFiller19)
        Me.PnlTableRow7.Controls.Add(Me.PnlTableRespiration)
        Me.PnlTableRow7.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow7.Location = New System.Drawing.Point(0, 315)
        Me.PnlTableRow7.Name = "PnlTableRow7"
        Me.PnlTableRow7.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow7.TabIndex = 9
        '
        'PnlTableDataRespirationMaximum
        '
        Me.PnlTableDataRespirationMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataRespirationMaximum.Controls.Add(Me.LblTableDataTopRespirationMaximum)
        Me.PnlTableDataRespirationMaximum.Controls.Add(Me.LblTableDataBottomRespirationMaximum)
        Me.PnlTableDataRespirationMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataRespirationMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataRespirationMaximum.Name = "PnlTableDataRespirationMaximum"
        Me.PnlTableDataRespirationMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataRespirationMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataRespirationMaximum.TabIndex = 8
        '
        'LblTableDataTopRespirationMaximum
        '
        Me.LblTableDataTopRespirationMaximum.AutoSize = True
        Me.LblTableDataTopRespirationMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopRespirationMaximum.Name = "LblTableDataTopRespirationMaximum"
        Me.LblTableDataTopRespirationMaximum.Size = New System.Drawing.Size(76, 13)
        Me.LblTableDataTopRespirationMaximum.TabIndex = 6
        Me.LblTableDataTopRespirationMaximum.Text = "LabeRespMax"
        '
        'LblTableDataBottomRespirationMaximum
        '
        Me.LblTableDataBottomRespirationMaximum.AutoSize = True
        Me.LblTableDataBottomRespirationMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomRespirationMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomRespirationMaximum.Name = "LblTableDataBottomRespirationMaximum"
        Me.LblTableDataBottomRespirationMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomRespirationMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomRespirationMaximum.TabIndex = 5
        Me.LblTableDataBottomRespirationMaximum.Text = "Label52"
        '
        'PnlTableFiller21
        '
        Me.PnlTableFiller21.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller21.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller21.Name = "PnlTableFiller21"
        Me.PnlTableFiller21.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller21.TabIndex = 7
        '
        'PnlTableDataRespirationMinimum
        '
        Me.PnlTableDataRespirationMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataRespirationMinimum.Controls.Add(Me.LblTableDataTopRespirationMinimum)
        Me.PnlTableDataRespirationMinimum.Controls.Add(Me.LblTableDataBottomRespirationMinimum)
        Me.PnlTableDataRespirationMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataRespirationMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataRespirationMinimum.Name = "PnlTableDataRespirationMinimum"
        Me.PnlTableDataRespirationMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataRespirationMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataRespirationMinimum.TabIndex = 6
        '
        'LblTableDataTopRespirationMinimum
        '
        Me.LblTableDataTopRespirationMinimum.AutoSize = True
        Me.LblTableDataTopRespirationMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopRespirationMinimum.Name = "LblTableDataTopRespirationMinimum"
        Me.LblTableDataTopRespirationMinimum.Size = New System.Drawing.Size(77, 13)
        Me.LblTableDataTopRespirationMinimum.TabIndex = 6
        Me.LblTableDataTopRespirationMinimum.Text = "LabelRespiMin"
        '
        'LblTableDataBottomRespirationMinimum
        '
        Me.LblTableDataBottomRespirationMinimum.AutoSize = True
        Me.LblTableDataBottomRespirationMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomRespirationMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomRespirationMinimum.Name = "LblTableDataBottomRespirationMinimum"
        Me.LblTableDataBottomRespirationMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomRespirationMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomRespirationMinimum.TabIndex = 5
        Me.LblTableDataBottomRespirationMinimum.Text = "Label50"
        '
        'PnlTableFiller20
        '
        Me.PnlTableFiller20.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller20.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller20.Name = "PnlTableFiller20"
        Me.PnlTableFiller20.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller20.TabIndex = 5
        '
        'PnlTableDataRespirationAverage
        '
        Me.PnlTableDataRespirationAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataRespirationAverage.Controls.Add(Me.LblTableDataRespirationAverage)
        Me.PnlTableDataRespirationAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataRespirationAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataRespirationAverage.Name = "PnlTableDataRespirationAverage"
        Me.PnlTableDataRespirationAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataRespirationAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataRespirationAverage.TabIndex = 4
        '
        'LblTableDataRespirationAverage
        '
        Me.LblTableDataRespirationAverage.AutoSize = True
        Me.LblTableDataRespirationAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataRespirationAverage.Name = "LblTableDataRespirationAverage"
        Me.LblTableDataRespirationAverage.Size = New System.Drawing.Size(100, 13)
        Me.LblTableDataRespirationAverage.TabIndex = 3
        Me.LblTableDataRespirationAverage.Text = "LabelRespiAverage"
        '
        'PnlTableFiller19
        '
        Me.PnlTableFiller19.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller19.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller19.Name = "PnlTableFiller19"
        Me.PnlTableFiller19.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller19.TabIndex = 3
        '
        'PnlTableRespiration
        '
        Me.PnlTableRespiration.BackColor = System.Drawing.Color.White
        Me.PnlTableRespiration.Controls.Add(Me.LblTableRespiration)
        Me.PnlTableRespiration.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableRespiration.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableRespiration.Name = "PnlTableRespiration"
        Me.PnlTableRespiration.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableRespiration.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableRespiration.TabIndex = 0
        '
        'LblTableRespiration
        '
        Me.LblTableRespiration.AutoSize = True
        Me.LblTableRespiration.Location = New System.Drawing.Point(67, 14)
        Me.LblTableRespiration.Name = "LblTableRespiration"
        Me.LblTableRespiration.Size = New System.Drawing.Size(86, 13)
        Me.LblTableRespiration.TabIndex = 2
        Me.LblTableRespiration.Text = "LabelRespiration"
        '
        'PnlTableRow8
        '
        Me.PnlTableRow8.Controls.Add(Me.PnlTableDataSnoringMaximum)
        Me.PnlTableRow8.Controls.Add(Me.PnlTableFiller24)
        Me.PnlTableRow8.Controls.Add(Me.PnlTableDataSnoringMinimum)
        Me.PnlTableRow8.Controls.Add(Me.PnlTableFiller23)
        Me.PnlTableRow8.Controls.Add(Me.PnlTableDataSnoringAverage)
        Me.PnlTableRow8.Controls.Add(Me.PnlTableFiller22)
        Me.PnlTableRow8.Controls.Add(Me.PnlTableSnoringPhase)
        Me.PnlTableRow8.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow8.Location = New System.Drawing.Point(0, 360)
        Me.PnlTableRow8.Name = "PnlTableRow8"
        Me.PnlTableRow8.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow8.TabIndex = 9
        '
        'PnlTableDataSnoringMaximum
        '
        Me.PnlTableDataSnoringMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataSnoringMaximum.Controls.Add(Me.LblTableDataTopSnoringMaximum)
        Me.PnlTableDataSnoringMaximum.Controls.Add(Me.LblTableDataBottomSnoringMaximum)
        Me.PnlTableDataSnoringMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataSnoringMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataSnoringMaximum.Name = "PnlTableDataSnoringMaximum"
        Me.PnlTableDataSnoringMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataSnoringMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataSnoringMaximum.TabIndex = 8
        '
        'LblTableDataTopSnoringMaximum
        '
        Me.LblTableDataTopSnoringMaximum.AutoSize = True
        Me.LblTableDataTopSnoringMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopSnoringMaximum.Name = "LblTableDataTopSnoringMaximum"
        Me.LblTableDataTopSnoringMaximum.Size = New System.Drawing.Size(89, 13)
        Me.LblTableDataTopSnoringMaximum.TabIndex = 6
        Me.LblTableDataTopSnoringMaximum.Text = "LabelSnoringMax"
        '
        'LblTableDataBottomSnoringMaximum
        '
        Me.LblTableDataBottomSnoringMaximum.AutoSize = True
        Me.LblTableDataBottomSnoringMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomSnoringMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomSnoringMaximum.Name = "LblTableDataBottomSnoringMaximum"
        Me.LblTableDataBottomSnoringMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomSnoringMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomSnoringMaximum.TabIndex = 5
        Me.LblTableDataBottomSnoringMaximum.Text = "Label54"
        '
        'PnlTableFiller24
        '
        Me.PnlTableFiller24.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller24.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller24.Name = "PnlTableFiller24"
        Me.PnlTableFiller24.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller24.TabIndex = 7
        '
        'PnlTableDataSnoringMinimum
        '
        Me.PnlTableDataSnoringMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataSnoringMinimum.Controls.Add(Me.LblTableDataTopSnoringMinimum)
        Me.PnlTableDataSnoringMinimum.Controls.Add(Me.LblTableDataBottomSnoringMinimum)
        Me.PnlTableDataSnoringMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataSnoringMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataSnoringMinimum.Name = "PnlTableDataSnoringMinimum"
        Me.PnlTableDataSnoringMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataSnoringMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataSnoringMinimum.TabIndex = 6
        '
        'LblTableDataTopSnoringMinimum
        '
        Me.LblTableDataTopSnoringMinimum.AutoSize = True
        Me.LblTableDataTopSnoringMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopSnoringMinimum.Name = "LblTableDataTopSnoringMinimum"
        Me.LblTableDataTopSnoringMinimum.Size = New System.Drawing.Size(86, 13)
        Me.LblTableDataTopSnoringMinimum.TabIndex = 6
        Me.LblTableDataTopSnoringMinimum.Text = "LabelSnoringMin"
        '
        'LblTableDataBottomSnoringMinimum
        '
        Me.LblTableDataBottomSnoringMinimum.AutoSize = True
        Me.LblTableDataBottomSnoringMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomSnoringMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomSnoringMinimum.Name = "LblTableDataBottomSnoringMinimum"
        Me.LblTableDataBottomSnoringMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomSnoringMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomSnoringMinimum.TabIndex = 5
        Me.LblTableDataBottomSnoringMinimum.Text = "Label56"
        '
        'PnlTableFiller23
        '
        Me.PnlTableFiller23.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller23.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller23.Name = "PnlTableFiller23"
        Me.PnlTableFiller23.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller23.TabIndex = 5
        '
        'PnlTableDataSnoringAverage
        '
        Me.PnlTableDataSnoringAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataSnoringAverage.Controls.Add(Me.LblTableDataSnoringAverage)
        Me.PnlTableDataSnoringAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataSnoringAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataSnoringAverage.Name = "PnlTableDataSnoringAverage"
        Me.PnlTableDataSnoringAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataSnoringAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataSnoringAverage.TabIndex = 4
        '
        'LblTableDataSnoringAverage
        '
        Me.LblTableDataSnoringAverage.AutoSize = True
        Me.LblTableDataSnoringAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataSnoringAverage.Name = "LblTableDataSnoringAverage"
        Me.LblTableDataSnoringAverage.Size = New System.Drawing.Size(109, 13)
        Me.LblTableDataSnoringAverage.TabIndex = 3
        Me.LblTableDataSnoringAverage.Text = "LabelSnoringAverage"
        '
        'PnlTableFiller22
        '
        Me.PnlTableFiller22.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller22.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller22.Name = "PnlTableFiller22"
        Me.PnlTableFiller22.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller22.TabIndex = 3
        '
        'PnlTableSnoringPhase
        '
        Me.PnlTableSnoringPhase.BackColor = System.Drawing.Color.White
        Me.PnlTableSnoringPhase.Controls.Add(Me.LblTableSnoringPhase)
        Me.PnlTableSnoringPhase.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableSnoringPhase.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableSnoringPhase.Name = "PnlTableSnoringPhase"
        Me.PnlTableSnoringPhase.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableSnoringPhase.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableSnoringPhase.TabIndex = 0
        '
        'LblTableSnoringPhase
        '
        Me.LblTableSnoringPhase.AutoSize = True
        Me.LblTableSnoringPhase.Location = New System.Drawing.Point(67, 14)
        Me.LblTableSnoringPhase.Name = "LblTableSnoringPhase"
        Me.LblTableSnoringPhase.Size = New System.Drawing.Size(69, 13)
        Me.LblTableSnoringPhase.TabIndex = 2
        Me.LblTableSnoringPhase.Text = "LabelSnoring"
        '
        'PnlTableRow9
        '
        Me.PnlTableRow9.Controls.Add(Me.PnlTableDataAHIMaximum)
        Me.PnlTableRow9.Controls.Add(Me.PnlTableFiller27)
        Me.PnlTableRow9.Controls.Add(Me.PnlTableDataAHIMinimum)
        Me.PnlTableRow9.Controls.Add(Me.PnlTableFiller26)
        Me.PnlTableRow9.Controls.Add(Me.PnlTableDataAHIAverage)
        Me.PnlTableRow9.Controls.Add(Me.PnlTableFiller25)
        Me.PnlTableRow9.Controls.Add(Me.PnlTableAHI)
        Me.PnlTableRow9.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow9.Location = New System.Drawing.Point(0, 405)
        Me.PnlTableRow9.Name = "PnlTableRow9"
        Me.PnlTableRow9.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow9.TabIndex = 9
        '
        'PnlTableDataAHIMaximum
        '
        Me.PnlTableDataAHIMaximum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataAHIMaximum.Controls.Add(Me.LblTableDataTopAHIMaximum)
        Me.PnlTableDataAHIMaximum.Controls.Add(Me.LblTableDataBottomAHIMaximum)
        Me.PnlTableDataAHIMaximum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataAHIMaximum.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataAHIMaximum.Name = "PnlTableDataAHIMaximum"
        Me.PnlTableDataAHIMaximum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataAHIMaximum.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataAHIMaximum.TabIndex = 8
        '
        'LblTableDataTopAHIMaximum
        '
        Me.LblTableDataTopAHIMaximum.AutoSize = True
        Me.LblTableDataTopAHIMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopAHIMaximum.Name = "LblTableDataTopAHIMaximum"
        Me.LblTableDataTopAHIMaximum.Size = New System.Drawing.Size(70, 13)
        Me.LblTableDataTopAHIMaximum.TabIndex = 6
        Me.LblTableDataTopAHIMaximum.Text = "LabelAHImax"
        '
        'LblTableDataBottomAHIMaximum
        '
        Me.LblTableDataBottomAHIMaximum.AutoSize = True
        Me.LblTableDataBottomAHIMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomAHIMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomAHIMaximum.Name = "LblTableDataBottomAHIMaximum"
        Me.LblTableDataBottomAHIMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomAHIMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomAHIMaximum.TabIndex = 5
        Me.LblTableDataBottomAHIMaximum.Text = "Label60"
        '
        'PnlTableFiller27
        '
        Me.PnlTableFiller27.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller27.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller27.Name = "PnlTableFiller27"
        Me.PnlTableFiller27.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller27.TabIndex = 7
        '
        'PnlTableDataAHIMinimum
        '
        Me.PnlTableDataAHIMinimum.BackColor = System.Drawing.Color.White
        Me.PnlTableDataAHIMinimum.Controls.Add(Me.LblTableDataTopAHIMinimum)
        Me.PnlTableDataAHIMinimum.Controls.Add(Me.LblTableDataBottomAHIMinimum)
        Me.PnlTableDataAHIMinimum.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataAHIMinimum.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataAHIMinimum.Name = "PnlTableDataAHIMinimum"
        Me.PnlTableDataAHIMinimum.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataAHIMinimum.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataAHIMinimum.TabIndex = 6
        '
        'LblTableDataTopAHIMinimum
        '
        Me.LblTableDataTopAHIMinimum.AutoSize = True
        Me.LblTableDataTopAHIMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopAHIMinimum.Name = "LblTableDataTopAHIMinimum"
        Me.LblTableDataTopAHIMinimum.Size = New System.Drawing.Size(67, 13)
        Me.LblTableDataTopAHIMinimum.TabIndex = 6
        Me.LblTableDataTopAHIMinimum.Text = "LabelAHImin"
        '
        'LblTableDataBottomAHIMinimum
        '
        Me.LblTableDataBottomAHIMinimum.AutoSize = True
        Me.LblTableDataBottomAHIMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomAHIMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomAHIMinimum.Name = "LblTableDataBottomAHIMinimum"
        Me.LblTableDataBottomAHIMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomAHIMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomAHIMinimum.TabIndex = 5
        Me.LblTableDataBottomAHIMinimum.Text = "Label58"
        '
        'PnlTableFiller26
        '
        Me.PnlTableFiller26.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller26.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller26.Name = "PnlTableFiller26"
        Me.PnlTableFiller26.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller26.TabIndex = 5
        '
        'PnlTableDataAHIAverage
        '
        Me.PnlTableDataAHIAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataAHIAverage.Controls.Add(Me.LblTableDataAHIAverage)
        Me.PnlTableDataAHIAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataAHIAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataAHIAverage.Name = "PnlTableDataAHIAverage"
        Me.PnlTableDataAHIAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataAHIAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataAHIAverage.TabIndex = 4
        '
        'LblTableDataAHIAverage
        '
        Me.LblTableDataAHIAverage.AutoSize = True
        Me.LblTableDataAHIAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataAHIAverage.Name = "LblTableDataAHIAverage"
        Me.LblTableDataAHIAverage.Size = New System.Drawing.Size(90, 13)
        Me.LblTableDataAHIAverage.TabIndex = 3
        Me.LblTableDataAHIAverage.Text = "LabelAHIaverage"
        '
        'PnlTableFiller25
        '
        Me.PnlTableFiller25.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller25.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller25.Name = "PnlTableFiller25"
        Me.PnlTableFiller25.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller25.TabIndex = 3
        '
        'PnlTableAHI
        '
        Me.PnlTableAHI.BackColor = System.Drawing.Color.White
        Me.PnlTableAHI.Controls.Add(Me.LblTableAHI)
        Me.PnlTableAHI.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableAHI.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableAHI.Name = "PnlTableAHI"
        Me.PnlTableAHI.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableAHI.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableAHI.TabIndex = 0
        '
        'LblTableAHI
        '
        Me.LblTableAHI.AutoSize = True
        Me.LblTableAHI.Location = New System.Drawing.Point(67, 14)
        Me.LblTableAHI.Name = "LblTableAHI"
        Me.LblTableAHI.Size = New System.Drawing.Size(51, 13)
        Me.LblTableAHI.TabIndex = 2
        Me.LblTableAHI.Text = "LabelAHI"
        '
        'PnlTableRowFiller1
        '
        Me.PnlTableRowFiller1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller1.Location = New System.Drawing.Point(0, 40)
        Me.PnlTableRowFiller1.Name = "PnlTableRowFiller1"
        Me.PnlTableRowFiller1.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller1.TabIndex = 12
        '
        'PnlTableRowFiller2
        '
        Me.PnlTableRowFiller2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller2.Location = New System.Drawing.Point(0, 130)
        Me.PnlTableRowFiller2.Name = "PnlTableRowFiller2"
        Me.PnlTableRowFiller2.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller2.TabIndex = 13
        '
        'PnlTableRowFiller3
        '
        Me.PnlTableRowFiller3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller3.Location = New System.Drawing.Point(0, 175)
        Me.PnlTableRowFiller3.Name = "PnlTableRowFiller3"
        Me.PnlTableRowFiller3.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller3.TabIndex = 14
        '
        'PnlTableRowFiller4
        '
        Me.PnlTableRowFiller4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller4.Location = New System.Drawing.Point(0, 220)
        Me.PnlTableRowFiller4.Name = "PnlTableRowFiller4"
        Me.PnlTableRowFiller4.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller4.TabIndex = 15
        '
        'PnlTableRowFiller5
        '
        Me.PnlTableRowFiller5.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller5.Location = New System.Drawing.Point(0, 265)
        Me.PnlTableRowFiller5.Name = "PnlTableRowFiller5"
        Me.PnlTableRowFiller5.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller5.TabIndex = 16
        '
        'PnlTableRowFiller6
        '
        Me.PnlTableRowFiller6.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller6.Location = New System.Drawing.Point(0, 310)
        Me.PnlTableRowFiller6.Name = "PnlTableRowFiller6"
        Me.PnlTableRowFiller6.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller6.TabIndex = 14
        '
        'PnlTableRowFiller7
        '
        Me.PnlTableRowFiller7.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller7.Location = New System.Drawing.Point(0, 355)
        Me.PnlTableRowFiller7.Name = "PnlTableRowFiller7"
        Me.PnlTableRowFiller7.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller7.TabIndex = 14
        '
        'PnlTableRowFiller8
        '
        Me.PnlTableRowFiller8.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller8.Location = New System.Drawing.Point(0, 400)
        Me.PnlTableRowFiller8.Name = "PnlTableRowFiller8"
        Me.PnlTableRowFiller8.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller8.TabIndex = 14
        '
        'PnlBottomTableDistancer
        '
        Me.PnlBottomTableDistancer.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlBottomTableDistancer.Location = New System.Drawing.Point(0, 908)
        Me.PnlBottomTableDistancer.Name = "PnlBottomTableDistancer"
        Me.PnlBottomTableDistancer.Size = New System.Drawing.Size(745, 24)
        Me.PnlBottomTableDistancer.TabIndex = 17
        '
        'PnlFinalText
        '
        Me.PnlFinalText.BackColor = System.Drawing.Color.White
        Me.PnlFinalText.Controls.Add(Me.Lbl90percentOfEventUnderSomePRessure)
        Me.PnlFinalText.Controls.Add(Me.Lbl90percentUnderSomePressure)
        Me.PnlFinalText.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFinalText.Location = New System.Drawing.Point(0, 932)
        Me.PnlFinalText.Name = "PnlFinalText"
        Me.PnlFinalText.Padding = New System.Windows.Forms.Padding(8)
        Me.PnlFinalText.Size = New System.Drawing.Size(745, 58)
        Me.PnlFinalText.TabIndex = 18
        '
        'Lbl90percentOfEventUnderSomePRessure
        '
        Me.Lbl90percentOfEventUnderSomePRessure.AutoSize = True
        Me.Lbl90percentOfEventUnderSomePRessure.Dock = System.Windows.Forms.DockStyle.Top
        Me.Lbl90percentOfEventUnderSomePRessure.Location = New System.Drawing.Point(8, 31)
        Me.Lbl90percentOfEventUnderSomePRessure.Name = "Lbl90percentOfEventUnderSomePRessure"
        Me.Lbl90percentOfEventUnderSomePRessure.Padding = New System.Windows.Forms.Padding(5)
        Me.Lbl90percentOfEventUnderSomePRessure.Size = New System.Drawing.Size(55, 23)
        Me.Lbl90percentOfEventUnderSomePRessure.TabIndex = 3
        Me.Lbl90percentOfEventUnderSomePRessure.Text = "Label30"
        '
        'Lbl90percentUnderSomePressure
        '
        Me.Lbl90percentUnderSomePressure.AutoSize = True
        Me.Lbl90percentUnderSomePressure.Dock = System.Windows.Forms.DockStyle.Top
        Me.Lbl90percentUnderSomePressure.Location = New System.Drawing.Point(8, 8)
        Me.Lbl90percentUnderSomePressure.Margin = New System.Windows.Forms.Padding(0)
        Me.Lbl90percentUnderSomePressure.Name = "Lbl90percentUnderSomePressure"
        Me.Lbl90percentUnderSomePressure.Padding = New System.Windows.Forms.Padding(5)
        Me.Lbl90percentUnderSomePressure.Size = New System.Drawing.Size(55, 23)
        Me.Lbl90percentUnderSomePressure.TabIndex = 2
        Me.Lbl90percentUnderSomePressure.Text = "Label29"
        '
        'PnlTable
        '
        Me.PnlTable.AutoSize = True
        Me.PnlTable.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlTable.Controls.Add(Me.PnlTableRow11)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller10)
        Me.PnlTable.Controls.Add(Me.PnlTableRow10)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller9)
        Me.PnlTable.Controls.Add(Me.PnlTableRow9)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller8)
        Me.PnlTable.Controls.Add(Me.PnlTableRow8)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller7)
        Me.PnlTable.Controls.Add(Me.PnlTableRow7)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller6)
        Me.PnlTable.Controls.Add(Me.PnlTableRow6)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller5)
        Me.PnlTable.Controls.Add(Me.PnlTableRow5)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller4)
        Me.PnlTable.Controls.Add(Me.PnlTableRow4)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller3)
        Me.PnlTable.Controls.Add(Me.PnlTableRow3)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller2)
        Me.PnlTable.Controls.Add(Me.PnlTableRowApnoe)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFillerApnoe)
        Me.PnlTable.Controls.Add(Me.PnlTableRow2)
        Me.PnlTable.Controls.Add(Me.PnlTableRowFiller1)
        Me.PnlTable.Controls.Add(Me.PnlTableRow1)
        Me.PnlTable.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTable.Location = New System.Drawing.Point(0, 373)
        Me.PnlTable.Name = "PnlTable"
        Me.PnlTable.Size = New System.Drawing.Size(745, 535)
        Me.PnlTable.TabIndex = 0
        '
        'PnlTableRow11
        '
        Me.PnlTableRow11.Controls.Add(Me.PnlTableDataPulseMax)
        Me.PnlTableRow11.Controls.Add(Me.PnlTableFiller33)
        Me.PnlTableRow11.Controls.Add(Me.PnlTableDataPulseMin)
        Me.PnlTableRow11.Controls.Add(Me.PnlTableFiller32)
        Me.PnlTableRow11.Controls.Add(Me.PnlTableDataPulseAverage)
        Me.PnlTableRow11.Controls.Add(Me.PnlTableFiller31)
        Me.PnlTableRow11.Controls.Add(Me.PnlTablePulse)
        Me.PnlTableRow11.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow11.Location = New System.Drawing.Point(0, 495)
        Me.PnlTableRow11.Name = "PnlTableRow11"
        Me.PnlTableRow11.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow11.TabIndex = 20
        '
        'PnlTableDataPulseMax
        '
        Me.PnlTableDataPulseMax.BackColor = System.Drawing.Color.White
        Me.PnlTableDataPulseMax.Controls.Add(Me.LblTableDataTopPulseMaximum)
        Me.PnlTableDataPulseMax.Controls.Add(Me.LblTableDataBottomPulseMaximum)
        Me.PnlTableDataPulseMax.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataPulseMax.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataPulseMax.Name = "PnlTableDataPulseMax"
        Me.PnlTableDataPulseMax.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataPulseMax.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataPulseMax.TabIndex = 8
        '
        'LblTableDataTopPulseMaximum
        '
        Me.LblTableDataTopPulseMaximum.AutoSize = True
        Me.LblTableDataTopPulseMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopPulseMaximum.Name = "LblTableDataTopPulseMaximum"
        Me.LblTableDataTopPulseMaximum.Size = New System.Drawing.Size(79, 13)
        Me.LblTableDataTopPulseMaximum.TabIndex = 6
        Me.LblTableDataTopPulseMaximum.Text = "LabelPulseMax"
        '
        'LblTableDataBottomPulseMaximum
        '
        Me.LblTableDataBottomPulseMaximum.AutoSize = True
        Me.LblTableDataBottomPulseMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomPulseMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomPulseMaximum.Name = "LblTableDataBottomPulseMaximum"
        Me.LblTableDataBottomPulseMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomPulseMaximum.Size = New System.Drawing.Size(72, 14)
        Me.LblTableDataBottomPulseMaximum.TabIndex = 5
        Me.LblTableDataBottomPulseMaximum.Text = "LabelDatePulse"
        '
        'PnlTableFiller33
        '
        Me.PnlTableFiller33.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller33.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller33.Name = "PnlTableFiller33"
        Me.PnlTableFiller33.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller33.TabIndex = 7
        '
        'PnlTableDataPulseMin
        '
        Me.PnlTableDataPulseMin.BackColor = System.Drawing.Color.White
        Me.PnlTableDataPulseMin.Controls.Add(Me.LblTableDataTopPulseMinimum)
        Me.PnlTableDataPulseMin.Controls.Add(Me.LblTableDataBottomPulseMinimum)
        Me.PnlTableDataPulseMin.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataPulseMin.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataPulseMin.Name = "PnlTableDataPulseMin"
        Me.PnlTableDataPulseMin.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataPulseMin.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataPulseMin.TabIndex = 6
        '
        'LblTableDataTopPulseMinimum
        '
        Me.LblTableDataTopPulseMinimum.AutoSize = True
        Me.LblTableDataTopPulseMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopPulseMinimum.Name = "LblTableDataTopPulseMinimum"
        Me.LblTableDataTopPulseMinimum.Size = New System.Drawing.Size(76, 13)
        Me.LblTableDataTopPulseMinimum.TabIndex = 6
        Me.LblTableDataTopPulseMinimum.Text = "LabelPulseMin"
        '
        'LblTableDataBottomPulseMinimum
        '
        Me.LblTableDataBottomPulseMinimum.AutoSize = True
        Me.LblTableDataBottomPulseMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomPulseMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomPulseMinimum.Name = "LblTableDataBottomPulseMinimum"
        Me.LblTableDataBottomPulseMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomPulseMinimum.Size = New System.Drawing.Size(62, 14)
        Me.LblTableDataBottomPulseMinimum.TabIndex = 5
        Me.LblTableDataBottomPulseMinimum.Text = "LblDatePulse"
        '
        'PnlTableFiller32
        '
        Me.PnlTableFiller32.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller32.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller32.Name = "PnlTableFiller32"
        Me.PnlTableFiller32.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller32.TabIndex = 5
        '
        'PnlTableDataPulseAverage
        '
        Me.PnlTableDataPulseAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataPulseAverage.Controls.Add(Me.LblTableDataPulseAverage)
        Me.PnlTableDataPulseAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataPulseAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataPulseAverage.Name = "PnlTableDataPulseAverage"
        Me.PnlTableDataPulseAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataPulseAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataPulseAverage.TabIndex = 4
        '
        'LblTableDataPulseAverage
        '
        Me.LblTableDataPulseAverage.AutoSize = True
        Me.LblTableDataPulseAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataPulseAverage.Name = "LblTableDataPulseAverage"
        Me.LblTableDataPulseAverage.Size = New System.Drawing.Size(99, 13)
        Me.LblTableDataPulseAverage.TabIndex = 3
        Me.LblTableDataPulseAverage.Text = "LabelPulseAverage"
        '
        'PnlTableFiller31
        '
        Me.PnlTableFiller31.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller31.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller31.Name = "PnlTableFiller31"
        Me.PnlTableFiller31.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller31.TabIndex = 3
        '
        'PnlTablePulse
        '
        Me.PnlTablePulse.BackColor = System.Drawing.Color.White
        Me.PnlTablePulse.Controls.Add(Me.LblTablePulse)
        Me.PnlTablePulse.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTablePulse.Location = New System.Drawing.Point(0, 0)
        Me.PnlTablePulse.Name = "PnlTablePulse"
        Me.PnlTablePulse.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTablePulse.Size = New System.Drawing.Size(179, 40)
        Me.PnlTablePulse.TabIndex = 0
        '
        'LblTablePulse
        '
        Me.LblTablePulse.AutoSize = True
        Me.LblTablePulse.Location = New System.Drawing.Point(67, 14)
        Me.LblTablePulse.Name = "LblTablePulse"
        Me.LblTablePulse.Size = New System.Drawing.Size(53, 13)
        Me.LblTablePulse.TabIndex = 2
        Me.LblTablePulse.Text = "LabelPuls"
        '
        'PnlTableRowFiller10
        '
        Me.PnlTableRowFiller10.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller10.Location = New System.Drawing.Point(0, 490)
        Me.PnlTableRowFiller10.Name = "PnlTableRowFiller10"
        Me.PnlTableRowFiller10.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller10.TabIndex = 19
        '
        'PnlTableRow10
        '
        Me.PnlTableRow10.Controls.Add(Me.PnlTableDataOxiMax)
        Me.PnlTableRow10.Controls.Add(Me.PnlTableFiller30)
        Me.PnlTableRow10.Controls.Add(Me.PnlTableDataOxiMin)
        Me.PnlTableRow10.Controls.Add(Me.PnlTableFiller29)
        Me.PnlTableRow10.Controls.Add(Me.PnlTableDataOxigeneAverage)
        Me.PnlTableRow10.Controls.Add(Me.PnlTableFiller28)
        Me.PnlTableRow10.Controls.Add(Me.PnlTableOxigene)
        Me.PnlTableRow10.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRow10.Location = New System.Drawing.Point(0, 450)
        Me.PnlTableRow10.Name = "PnlTableRow10"
        Me.PnlTableRow10.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRow10.TabIndex = 17
        '
        'PnlTableDataOxiMax
        '
        Me.PnlTableDataOxiMax.BackColor = System.Drawing.Color.White
        Me.PnlTableDataOxiMax.Controls.Add(Me.LblTableDataTopOxiMaximum)
        Me.PnlTableDataOxiMax.Controls.Add(Me.LblTableDataBottomOxiMaximum)
        Me.PnlTableDataOxiMax.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataOxiMax.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataOxiMax.Name = "PnlTableDataOxiMax"
        Me.PnlTableDataOxiMax.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataOxiMax.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataOxiMax.TabIndex = 8
        '
        'LblTableDataTopOxiMaximum
        '
        Me.LblTableDataTopOxiMaximum.AutoSize = True
        Me.LblTableDataTopOxiMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopOxiMaximum.Name = "LblTableDataTopOxiMaximum"
        Me.LblTableDataTopOxiMaximum.Size = New System.Drawing.Size(68, 13)
        Me.LblTableDataTopOxiMaximum.TabIndex = 6
        Me.LblTableDataTopOxiMaximum.Text = "LabelOxiMax"
        '
        'LblTableDataBottomOxiMaximum
        '
        Me.LblTableDataBottomOxiMaximum.AutoSize = True
        Me.LblTableDataBottomOxiMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomOxiMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomOxiMaximum.Name = "LblTableDataBottomOxiMaximum"
        Me.LblTableDataBottomOxiMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomOxiMaximum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomOxiMaximum.TabIndex = 5
        Me.LblTableDataBottomOxiMaximum.Text = "Label60"
        '
        'PnlTableFiller30
        '
        Me.PnlTableFiller30.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller30.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller30.Name = "PnlTableFiller30"
        Me.PnlTableFiller30.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller30.TabIndex = 7
        '
        'PnlTableDataOxiMin
        '
        Me.PnlTableDataOxiMin.BackColor = System.Drawing.Color.White
        Me.PnlTableDataOxiMin.Controls.Add(Me.LblTableDataTopOxiMinimum)
        Me.PnlTableDataOxiMin.Controls.Add(Me.LblTableDataBottomOxiMinimum)
        Me.PnlTableDataOxiMin.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataOxiMin.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataOxiMin.Name = "PnlTableDataOxiMin"
        Me.PnlTableDataOxiMin.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataOxiMin.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataOxiMin.TabIndex = 6
        '
        'LblTableDataTopOxiMinimum
        '
        Me.LblTableDataTopOxiMinimum.AutoSize = True
        Me.LblTableDataTopOxiMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopOxiMinimum.Name = "LblTableDataTopOxiMinimum"
        Me.LblTableDataTopOxiMinimum.Size = New System.Drawing.Size(65, 13)
        Me.LblTableDataTopOxiMinimum.TabIndex = 6
        Me.LblTableDataTopOxiMinimum.Text = "LabelOxiMin"
        '
        'LblTableDataBottomOxiMinimum
        '
        Me.LblTableDataBottomOxiMinimum.AutoSize = True
        Me.LblTableDataBottomOxiMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomOxiMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomOxiMinimum.Name = "LblTableDataBottomOxiMinimum"
        Me.LblTableDataBottomOxiMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomOxiMinimum.Size = New System.Drawing.Size(39, 14)
        Me.LblTableDataBottomOxiMinimum.TabIndex = 5
        Me.LblTableDataBottomOxiMinimum.Text = "Label58"
        '
        'PnlTableFiller29
        '
        Me.PnlTableFiller29.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller29.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller29.Name = "PnlTableFiller29"
        Me.PnlTableFiller29.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller29.TabIndex = 5
        '
        'PnlTableDataOxigeneAverage
        '
        Me.PnlTableDataOxigeneAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataOxigeneAverage.Controls.Add(Me.LblTableDataOxigeneAverage)
        Me.PnlTableDataOxigeneAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataOxigeneAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataOxigeneAverage.Name = "PnlTableDataOxigeneAverage"
        Me.PnlTableDataOxigeneAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataOxigeneAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataOxigeneAverage.TabIndex = 4
        '
        'LblTableDataOxigeneAverage
        '
        Me.LblTableDataOxigeneAverage.AutoSize = True
        Me.LblTableDataOxigeneAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataOxigeneAverage.Name = "LblTableDataOxigeneAverage"
        Me.LblTableDataOxigeneAverage.Size = New System.Drawing.Size(88, 13)
        Me.LblTableDataOxigeneAverage.TabIndex = 3
        Me.LblTableDataOxigeneAverage.Text = "LabelOxiAverage"
        '
        'PnlTableFiller28
        '
        Me.PnlTableFiller28.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller28.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller28.Name = "PnlTableFiller28"
        Me.PnlTableFiller28.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller28.TabIndex = 3
        '
        'PnlTableOxigene
        '
        Me.PnlTableOxigene.BackColor = System.Drawing.Color.White
        Me.PnlTableOxigene.Controls.Add(Me.LblTableOxigen)
        Me.PnlTableOxigene.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableOxigene.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableOxigene.Name = "PnlTableOxigene"
        Me.PnlTableOxigene.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableOxigene.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableOxigene.TabIndex = 0
        '
        'LblTableOxigen
        '
        Me.LblTableOxigen.AutoSize = True
        Me.LblTableOxigen.Location = New System.Drawing.Point(67, 14)
        Me.LblTableOxigen.Name = "LblTableOxigen"
        Me.LblTableOxigen.Size = New System.Drawing.Size(66, 13)
        Me.LblTableOxigen.TabIndex = 2
        Me.LblTableOxigen.Text = "LabelOxigen"
        '
        'PnlTableRowFiller9
        '
        Me.PnlTableRowFiller9.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFiller9.Location = New System.Drawing.Point(0, 445)
        Me.PnlTableRowFiller9.Name = "PnlTableRowFiller9"
        Me.PnlTableRowFiller9.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFiller9.TabIndex = 18
        '
        'PnlTableRowApnoe
        '
        Me.PnlTableRowApnoe.Controls.Add(Me.PnlTableDataApnoeMax)
        Me.PnlTableRowApnoe.Controls.Add(Me.PnlTableFiller36)
        Me.PnlTableRowApnoe.Controls.Add(Me.PnlTableDataApnoeMin)
        Me.PnlTableRowApnoe.Controls.Add(Me.PnlTableFiller35)
        Me.PnlTableRowApnoe.Controls.Add(Me.PnlTableDataApnoeAverage)
        Me.PnlTableRowApnoe.Controls.Add(Me.PnlTableFiller34)
        Me.PnlTableRowApnoe.Controls.Add(Me.PnlTableApnoe)
        Me.PnlTableRowApnoe.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowApnoe.Location = New System.Drawing.Point(0, 90)
        Me.PnlTableRowApnoe.Name = "PnlTableRowApnoe"
        Me.PnlTableRowApnoe.Size = New System.Drawing.Size(745, 40)
        Me.PnlTableRowApnoe.TabIndex = 22
        '
        'PnlTableDataApnoeMax
        '
        Me.PnlTableDataApnoeMax.BackColor = System.Drawing.Color.White
        Me.PnlTableDataApnoeMax.Controls.Add(Me.LblTableDataTopApnoeMaximum)
        Me.PnlTableDataApnoeMax.Controls.Add(Me.LblTableDataBottomApnoeMaximum)
        Me.PnlTableDataApnoeMax.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTableDataApnoeMax.Location = New System.Drawing.Point(552, 0)
        Me.PnlTableDataApnoeMax.Name = "PnlTableDataApnoeMax"
        Me.PnlTableDataApnoeMax.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataApnoeMax.Size = New System.Drawing.Size(193, 40)
        Me.PnlTableDataApnoeMax.TabIndex = 8
        '
        'LblTableDataTopApnoeMaximum
        '
        Me.LblTableDataTopApnoeMaximum.AutoSize = True
        Me.LblTableDataTopApnoeMaximum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopApnoeMaximum.Name = "LblTableDataTopApnoeMaximum"
        Me.LblTableDataTopApnoeMaximum.Size = New System.Drawing.Size(84, 13)
        Me.LblTableDataTopApnoeMaximum.TabIndex = 6
        Me.LblTableDataTopApnoeMaximum.Text = "LabelApnoeMax"
        '
        'LblTableDataBottomApnoeMaximum
        '
        Me.LblTableDataBottomApnoeMaximum.AutoSize = True
        Me.LblTableDataBottomApnoeMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomApnoeMaximum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomApnoeMaximum.Name = "LblTableDataBottomApnoeMaximum"
        Me.LblTableDataBottomApnoeMaximum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomApnoeMaximum.Size = New System.Drawing.Size(76, 14)
        Me.LblTableDataBottomApnoeMaximum.TabIndex = 5
        Me.LblTableDataBottomApnoeMaximum.Text = "LabelDateApnoe"
        '
        'PnlTableFiller36
        '
        Me.PnlTableFiller36.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller36.Location = New System.Drawing.Point(547, 0)
        Me.PnlTableFiller36.Name = "PnlTableFiller36"
        Me.PnlTableFiller36.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller36.TabIndex = 7
        '
        'PnlTableDataApnoeMin
        '
        Me.PnlTableDataApnoeMin.BackColor = System.Drawing.Color.White
        Me.PnlTableDataApnoeMin.Controls.Add(Me.LblTableDataTopApnoeMinimum)
        Me.PnlTableDataApnoeMin.Controls.Add(Me.LblTableDataBottomApnoeMinimum)
        Me.PnlTableDataApnoeMin.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataApnoeMin.Location = New System.Drawing.Point(368, 0)
        Me.PnlTableDataApnoeMin.Name = "PnlTableDataApnoeMin"
        Me.PnlTableDataApnoeMin.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataApnoeMin.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataApnoeMin.TabIndex = 6
        '
        'LblTableDataTopApnoeMinimum
        '
        Me.LblTableDataTopApnoeMinimum.AutoSize = True
        Me.LblTableDataTopApnoeMinimum.Location = New System.Drawing.Point(67, 6)
        Me.LblTableDataTopApnoeMinimum.Name = "LblTableDataTopApnoeMinimum"
        Me.LblTableDataTopApnoeMinimum.Size = New System.Drawing.Size(81, 13)
        Me.LblTableDataTopApnoeMinimum.TabIndex = 6
        Me.LblTableDataTopApnoeMinimum.Text = "LabelApnoeMin"
        '
        'LblTableDataBottomApnoeMinimum
        '
        Me.LblTableDataBottomApnoeMinimum.AutoSize = True
        Me.LblTableDataBottomApnoeMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTableDataBottomApnoeMinimum.Location = New System.Drawing.Point(71, 20)
        Me.LblTableDataBottomApnoeMinimum.Name = "LblTableDataBottomApnoeMinimum"
        Me.LblTableDataBottomApnoeMinimum.Padding = New System.Windows.Forms.Padding(1)
        Me.LblTableDataBottomApnoeMinimum.Size = New System.Drawing.Size(66, 14)
        Me.LblTableDataBottomApnoeMinimum.TabIndex = 5
        Me.LblTableDataBottomApnoeMinimum.Text = "LblDateApnoe"
        '
        'PnlTableFiller35
        '
        Me.PnlTableFiller35.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller35.Location = New System.Drawing.Point(363, 0)
        Me.PnlTableFiller35.Name = "PnlTableFiller35"
        Me.PnlTableFiller35.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller35.TabIndex = 5
        '
        'PnlTableDataApnoeAverage
        '
        Me.PnlTableDataApnoeAverage.BackColor = System.Drawing.Color.White
        Me.PnlTableDataApnoeAverage.Controls.Add(Me.LblTableDataApnoeAverage)
        Me.PnlTableDataApnoeAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableDataApnoeAverage.Location = New System.Drawing.Point(184, 0)
        Me.PnlTableDataApnoeAverage.Name = "PnlTableDataApnoeAverage"
        Me.PnlTableDataApnoeAverage.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableDataApnoeAverage.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableDataApnoeAverage.TabIndex = 4
        '
        'LblTableDataApnoeAverage
        '
        Me.LblTableDataApnoeAverage.AutoSize = True
        Me.LblTableDataApnoeAverage.Location = New System.Drawing.Point(67, 14)
        Me.LblTableDataApnoeAverage.Name = "LblTableDataApnoeAverage"
        Me.LblTableDataApnoeAverage.Size = New System.Drawing.Size(104, 13)
        Me.LblTableDataApnoeAverage.TabIndex = 3
        Me.LblTableDataApnoeAverage.Text = "LabelApnoeAverage"
        '
        'PnlTableFiller34
        '
        Me.PnlTableFiller34.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableFiller34.Location = New System.Drawing.Point(179, 0)
        Me.PnlTableFiller34.Name = "PnlTableFiller34"
        Me.PnlTableFiller34.Size = New System.Drawing.Size(5, 40)
        Me.PnlTableFiller34.TabIndex = 3
        '
        'PnlTableApnoe
        '
        Me.PnlTableApnoe.BackColor = System.Drawing.Color.White
        Me.PnlTableApnoe.Controls.Add(Me.LblTableApnoe)
        Me.PnlTableApnoe.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTableApnoe.Location = New System.Drawing.Point(0, 0)
        Me.PnlTableApnoe.Name = "PnlTableApnoe"
        Me.PnlTableApnoe.Padding = New System.Windows.Forms.Padding(14)
        Me.PnlTableApnoe.Size = New System.Drawing.Size(179, 40)
        Me.PnlTableApnoe.TabIndex = 0
        '
        'LblTableApnoe
        '
        Me.LblTableApnoe.AutoSize = True
        Me.LblTableApnoe.Location = New System.Drawing.Point(67, 14)
        Me.LblTableApnoe.Name = "LblTableApnoe"
        Me.LblTableApnoe.Size = New System.Drawing.Size(64, 13)
        Me.LblTableApnoe.TabIndex = 2
        Me.LblTableApnoe.Text = "LabelApnoe"
        '
        'PnlTableRowFillerApnoe
        '
        Me.PnlTableRowFillerApnoe.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTableRowFillerApnoe.Location = New System.Drawing.Point(0, 85)
        Me.PnlTableRowFillerApnoe.Name = "PnlTableRowFillerApnoe"
        Me.PnlTableRowFillerApnoe.Size = New System.Drawing.Size(745, 5)
        Me.PnlTableRowFillerApnoe.TabIndex = 21
        '
        'PnlAll
        '
        Me.PnlAll.AutoScroll = True
        Me.PnlAll.Controls.Add(Me.PnlFinalText)
        Me.PnlAll.Controls.Add(Me.PnlBottomTableDistancer)
        Me.PnlAll.Controls.Add(Me.PnlTable)
        Me.PnlAll.Controls.Add(Me.PnlTableDistancer)
        Me.PnlAll.Controls.Add(Me.PnlActualSettings)
        Me.PnlAll.Controls.Add(Me.PnlOverviewOnTop)
        Me.PnlAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlAll.Location = New System.Drawing.Point(20, 20)
        Me.PnlAll.Name = "PnlAll"
        Me.PnlAll.Size = New System.Drawing.Size(745, 992)
        Me.PnlAll.TabIndex = 19
        '
        'FrmStatisticProtocol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(785, 1032)
        Me.Controls.Add(Me.PnlAll)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(801, 1200)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(801, 531)
        Me.Name = "FrmStatisticProtocol"
        Me.Padding = New System.Windows.Forms.Padding(20)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.PnlOverviewOnTop.ResumeLayout(False)
        Me.PnlOverviewOnTopSplitterRight.ResumeLayout(False)
        Me.PnlCntSelectedDaysData.ResumeLayout(False)
        Me.PnlCntSelectedDaysData.PerformLayout()
        Me.PnlTherapeuticUsedDaysData.ResumeLayout(False)
        Me.PnlTherapeuticUsedDaysData.PerformLayout()
        Me.PnlRecordingPeriodData.ResumeLayout(False)
        Me.PnlRecordingPeriodData.PerformLayout()
        Me.PnlOverviewOnTopSplitterLeft.ResumeLayout(False)
        Me.PnlOverviewOnTopSplitterLeft.PerformLayout()
        Me.PnlCntSelectedDaysText.ResumeLayout(False)
        Me.PnlCntSelectedDaysText.PerformLayout()
        Me.PnlTherapeuticUsedDaysText.ResumeLayout(False)
        Me.PnlTherapeuticUsedDaysText.PerformLayout()
        Me.PnlRecordingPeriodText.ResumeLayout(False)
        Me.PnlRecordingPeriodText.PerformLayout()
        Me.PnlActualSettings.ResumeLayout(False)
        Me.PnlActualSettingsRow4.ResumeLayout(False)
        Me.PnlActualSettingsPart8.ResumeLayout(False)
        Me.PnlEFlexValue.ResumeLayout(False)
        Me.PnlEFlexValue.PerformLayout()
        Me.PnlEFlex.ResumeLayout(False)
        Me.PnlEFlex.PerformLayout()
        Me.PnlActualSettingsPart7.ResumeLayout(False)
        Me.PnlIFlexValue.ResumeLayout(False)
        Me.PnlIFlexValue.PerformLayout()
        Me.PnlIFLEX.ResumeLayout(False)
        Me.PnlIFLEX.PerformLayout()
        Me.PnlActualSettingsRow3.ResumeLayout(False)
        Me.PnlActualSettingsPart6.ResumeLayout(False)
        Me.PnlBottomPressureBorderForEventsData.ResumeLayout(False)
        Me.PnlBottomPressureBorderForEventsData.PerformLayout()
        Me.PnlBottomPressureBorderForEvents.ResumeLayout(False)
        Me.PnlBottomPressureBorderForEvents.PerformLayout()
        Me.PnlActualSettingsPart5.ResumeLayout(False)
        Me.PnlPressureRisingData.ResumeLayout(False)
        Me.PnlPressureRisingData.PerformLayout()
        Me.PnlPressureRising.ResumeLayout(False)
        Me.PnlPressureRising.PerformLayout()
        Me.PnlActualSettingsRow2.ResumeLayout(False)
        Me.PnlActualSettingsPart4.ResumeLayout(False)
        Me.PnlTopPressureBorderData.ResumeLayout(False)
        Me.PnlTopPressureBorderData.PerformLayout()
        Me.PnlTopPressureBorderText.ResumeLayout(False)
        Me.PnlTopPressureBorderText.PerformLayout()
        Me.PnlActualSettingsPart3.ResumeLayout(False)
        Me.PnlBottomPressureBorderData.ResumeLayout(False)
        Me.PnlBottomPressureBorderData.PerformLayout()
        Me.PnlBottomPressureBorder.ResumeLayout(False)
        Me.PnlBottomPressureBorder.PerformLayout()
        Me.PnlActualSettingsRow1.ResumeLayout(False)
        Me.PnlActualSettingsPart2.ResumeLayout(False)
        Me.PnlStartPressureData.ResumeLayout(False)
        Me.PnlStartPressureData.PerformLayout()
        Me.PnlStartPressureText.ResumeLayout(False)
        Me.PnlStartPressureText.PerformLayout()
        Me.PnlActualSettingsPart1.ResumeLayout(False)
        Me.PnlModeData.ResumeLayout(False)
        Me.PnlModeData.PerformLayout()
        Me.PnlMode.ResumeLayout(False)
        Me.PnlMode.PerformLayout()
        Me.PnlLabelActSettings.ResumeLayout(False)
        Me.PnlLabelActSettings.PerformLayout()
        Me.PnlTableRow1.ResumeLayout(False)
        Me.PnlTableMaximum.ResumeLayout(False)
        Me.PnlTableMaximum.PerformLayout()
        Me.PnlTableMinimum.ResumeLayout(False)
        Me.PnlTableMinimum.PerformLayout()
        Me.PnlTableAverage.ResumeLayout(False)
        Me.PnlTableAverage.PerformLayout()
        Me.PnlTableRow2.ResumeLayout(False)
        Me.PnlTableDataPressureMaximum.ResumeLayout(False)
        Me.PnlTableDataPressureMaximum.PerformLayout()
        Me.PnlTableDataPressureMinimum.ResumeLayout(False)
        Me.PnlTableDataPressureMinimum.PerformLayout()
        Me.PnlTableDataPressureAverage.ResumeLayout(False)
        Me.PnlTableDataPressureAverage.PerformLayout()
        Me.PnlTablePressure.ResumeLayout(False)
        Me.PnlTablePressure.PerformLayout()
        Me.PnlTableRow3.ResumeLayout(False)
        Me.PnlTableDataCApnoeMaximum.ResumeLayout(False)
        Me.PnlTableDataCApnoeMaximum.PerformLayout()
        Me.PnlTableDataCApnoeMinimum.ResumeLayout(False)
        Me.PnlTableDataCApnoeMinimum.PerformLayout()
        Me.PnlTableDataCApnoeAverage.ResumeLayout(False)
        Me.PnlTableDataCApnoeAverage.PerformLayout()
        Me.PnlTableZentralApnoe.ResumeLayout(False)
        Me.PnlTableZentralApnoe.PerformLayout()
        Me.PnlTableRow4.ResumeLayout(False)
        Me.PnlTableDataObstructMaximum.ResumeLayout(False)
        Me.PnlTableDataObstructMaximum.PerformLayout()
        Me.PnlTableDataObstructMinimum.ResumeLayout(False)
        Me.PnlTableDataObstructMinimum.PerformLayout()
        Me.PnlTableDataObstructApnoeAverage.ResumeLayout(False)
        Me.PnlTableDataObstructApnoeAverage.PerformLayout()
        Me.PnlTableObstructiveApnoe.ResumeLayout(False)
        Me.PnlTableObstructiveApnoe.PerformLayout()
        Me.PnlTableRow5.ResumeLayout(False)
        Me.PnlTableDataMergedApnoeMaximum.ResumeLayout(False)
        Me.PnlTableDataMergedApnoeMaximum.PerformLayout()
        Me.PnlTableDataMergedApnoeMinimum.ResumeLayout(False)
        Me.PnlTableDataMergedApnoeMinimum.PerformLayout()
        Me.PnlTableDataMergedApnoeAverage.ResumeLayout(False)
        Me.PnlTableDataMergedApnoeAverage.PerformLayout()
        Me.PnlTableMergedApnoe.ResumeLayout(False)
        Me.PnlTableMergedApnoe.PerformLayout()
        Me.PnlTableRow6.ResumeLayout(False)
        Me.PnlTableDataHypopnoeMaximum.ResumeLayout(False)
        Me.PnlTableDataHypopnoeMaximum.PerformLayout()
        Me.PnlTableDataHypopnoeMinimum.ResumeLayout(False)
        Me.PnlTableDataHypopnoeMinimum.PerformLayout()
        Me.PnlTableDataHypopnoeAverage.ResumeLayout(False)
        Me.PnlTableDataHypopnoeAverage.PerformLayout()
        Me.PnlTableHypopnoe.ResumeLayout(False)
        Me.PnlTableHypopnoe.PerformLayout()
        Me.PnlTableRow7.ResumeLayout(False)
        Me.PnlTableDataRespirationMaximum.ResumeLayout(False)
        Me.PnlTableDataRespirationMaximum.PerformLayout()
        Me.PnlTableDataRespirationMinimum.ResumeLayout(False)
        Me.PnlTableDataRespirationMinimum.PerformLayout()
        Me.PnlTableDataRespirationAverage.ResumeLayout(False)
        Me.PnlTableDataRespirationAverage.PerformLayout()
        Me.PnlTableRespiration.ResumeLayout(False)
        Me.PnlTableRespiration.PerformLayout()
        Me.PnlTableRow8.ResumeLayout(False)
        Me.PnlTableDataSnoringMaximum.ResumeLayout(False)
        Me.PnlTableDataSnoringMaximum.PerformLayout()
        Me.PnlTableDataSnoringMinimum.ResumeLayout(False)
        Me.PnlTableDataSnoringMinimum.PerformLayout()
        Me.PnlTableDataSnoringAverage.ResumeLayout(False)
        Me.PnlTableDataSnoringAverage.PerformLayout()
        Me.PnlTableSnoringPhase.ResumeLayout(False)
        Me.PnlTableSnoringPhase.PerformLayout()
        Me.PnlTableRow9.ResumeLayout(False)
        Me.PnlTableDataAHIMaximum.ResumeLayout(False)
        Me.PnlTableDataAHIMaximum.PerformLayout()
        Me.PnlTableDataAHIMinimum.ResumeLayout(False)
        Me.PnlTableDataAHIMinimum.PerformLayout()
        Me.PnlTableDataAHIAverage.ResumeLayout(False)
        Me.PnlTableDataAHIAverage.PerformLayout()
        Me.PnlTableAHI.ResumeLayout(False)
        Me.PnlTableAHI.PerformLayout()
        Me.PnlFinalText.ResumeLayout(False)
        Me.PnlFinalText.PerformLayout()
        Me.PnlTable.ResumeLayout(False)
        Me.PnlTableRow11.ResumeLayout(False)
        Me.PnlTableDataPulseMax.ResumeLayout(False)
        Me.PnlTableDataPulseMax.PerformLayout()
        Me.PnlTableDataPulseMin.ResumeLayout(False)
        Me.PnlTableDataPulseMin.PerformLayout()
        Me.PnlTableDataPulseAverage.ResumeLayout(False)
        Me.PnlTableDataPulseAverage.PerformLayout()
        Me.PnlTablePulse.ResumeLayout(False)
        Me.PnlTablePulse.PerformLayout()
        Me.PnlTableRow10.ResumeLayout(False)
        Me.PnlTableDataOxiMax.ResumeLayout(False)
        Me.PnlTableDataOxiMax.PerformLayout()
        Me.PnlTableDataOxiMin.ResumeLayout(False)
        Me.PnlTableDataOxiMin.PerformLayout()
        Me.PnlTableDataOxigeneAverage.ResumeLayout(False)
        Me.PnlTableDataOxigeneAverage.PerformLayout()
        Me.PnlTableOxigene.ResumeLayout(False)
        Me.PnlTableOxigene.PerformLayout()
        Me.PnlTableRowApnoe.ResumeLayout(False)
        Me.PnlTableDataApnoeMax.ResumeLayout(False)
        Me.PnlTableDataApnoeMax.PerformLayout()
        Me.PnlTableDataApnoeMin.ResumeLayout(False)
        Me.PnlTableDataApnoeMin.PerformLayout()
        Me.PnlTableDataApnoeAverage.ResumeLayout(False)
        Me.PnlTableDataApnoeAverage.PerformLayout()
        Me.PnlTableApnoe.ResumeLayout(False)
        Me.PnlTableApnoe.PerformLayout()
        Me.PnlAll.ResumeLayout(False)
        Me.PnlAll.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
