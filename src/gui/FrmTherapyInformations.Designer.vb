Namespace gui
Partial Class FrmTherapyInformations
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        m_imageBuffer = Nothing
        m_zoomValueRealtime = New ZoomTimeEntry() { _
            New ZoomTimeEntry(New TimeSpan(0, 1, 0)), _
            New ZoomTimeEntry(New TimeSpan(0, 5, 0))}
        m_zoomValues = New ZoomTimeEntry() { _
            New ZoomTimeEntry(New TimeSpan(0, 1, 0)), _
            New ZoomTimeEntry(New TimeSpan(0, 5, 0)), _
            New ZoomTimeEntry(New TimeSpan(0, 10, 0)), _
            New ZoomTimeEntry(New TimeSpan(0, 30, 0)), _
            New ZoomTimeEntry(New TimeSpan(1, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(2, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(4, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(6, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(8, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(10, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(12, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(14, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(16, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(18, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(20, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(22, 0, 0)), _
            New ZoomTimeEntry(New TimeSpan(24, 0, 0))}
        m_possibleSmallTimeStepSizes = New TimeSpan() { _
            New TimeSpan(0, 0, 10), _
            New TimeSpan(0, 1, 0), _
            New TimeSpan(0, 5, 0), _
            New TimeSpan(0, 10, 0), _
            New TimeSpan(0, 15, 0), _
            New TimeSpan(0, 20, 0), _
            New TimeSpan(0, 30, 0), _
            New TimeSpan(1, 0, 0)}
        m_currentTherapyDayCursor = -1

        InitializeComponent()

        Dim barNames As String()
        Dim curveNames As String()
        Dim lastCurveIndex As Integer

        log.DebugFormat("create therapy informations view")
        m_selectedTherapyDaysList = New ArrayList
        m_diagramPressureList = New ArrayList
        m_diagramBreathFlowList = New ArrayList
        m_diagramSystemFlowList = New ArrayList
        m_diagramRelativeBreathVolumeList = New ArrayList
        m_diagramOxygenList = New ArrayList
        m_diagramPulseList = New ArrayList
        m_diagramFrequencyList = New ArrayList
        m_diagramTidalVolumeList = New ArrayList
        m_diagramAlignmentList = New ArrayList
        m_diagramBasePressureRunningList = New ArrayList
        m_diagramResistanceList = New ArrayList
        m_diagramCommonArtefactList = New ArrayList
        m_diagramSpontaneousBreathingList = New ArrayList
        m_diagramVentilationList = New ArrayList
        m_diagramLeckageList = New ArrayList
        m_diagramSnoringList = New ArrayList
        m_diagramHyperventilationList = New ArrayList
        m_diagramMouthExpirationList = New ArrayList
        m_diagramCentralApnoeList = New ArrayList
        m_diagramObstructiveApnoeList = New ArrayList
        m_diagramMixedApnoeList = New ArrayList
        m_diagramHypopnoeList = New ArrayList
        m_diagramModeList = New ArrayList
        m_diagramApneaList = New ArrayList
        m_diagramOxygenDeviceStateList = New ArrayList
        m_diagramObstructiveHypopnoeList = New ArrayList

        m_hourTextSize = ViewUtils.getLabelSize(pnlTherapyInformations, "12:00")
        m_hourLongTextSize = ViewUtils.getLabelSize(pnlTherapyInformations, "12:00:00")
        m_valueLabelSize = ViewUtils.getLabelSize(pnlTherapyInformations, "-1000")
        m_lineHeight = m_hourTextSize.Height

        curveNames = [Enum].GetNames(GetType(KindOfCurveView))
        lastCurveIndex = curveNames.GetLength(0) - 1
        m_curveDiagramFolded = New Boolean(lastCurveIndex) {}
        barNames = [Enum].GetNames(GetType(KindOfBarView))
        m_upperDiagramPositions = New Single(lastCurveIndex + barNames.GetLength(0)) {}

        m_curveRanges = New ArrayList
        setCurveRangesToDefault()

        m_haveEzmDataOmitted = New Hashtable
        m_lastOmittedEzmValues = New Hashtable

        getCurrentResourceStrings()
        registerListener()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlSpacerUpper As System.Windows.Forms.Panel
    Friend WithEvents pnlProt0 As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlProt1 As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerRight As System.Windows.Forms.Panel
    Friend WithEvents pnlProt2 As System.Windows.Forms.Panel
    Friend WithEvents pnlSpacerBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents scrollBar_Therapy As System.Windows.Forms.HScrollBar
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents pnlCtrlLeft As System.Windows.Forms.Panel
    Friend WithEvents btnEzm As System.Windows.Forms.Button
    Friend WithEvents btnFoldPulse As System.Windows.Forms.Button
    Friend WithEvents btnFoldOxygen As System.Windows.Forms.Button
    Friend WithEvents btnFoldRelativeBreathVolume As System.Windows.Forms.Button
    Friend WithEvents btnFoldBreathFlow As System.Windows.Forms.Button
    Friend WithEvents btnFoldSystemFlow As System.Windows.Forms.Button
    Friend WithEvents btnFoldPressure As System.Windows.Forms.Button
    Friend WithEvents pnlProt3 As System.Windows.Forms.Panel
    Friend WithEvents pnlProt4 As System.Windows.Forms.Panel
    Friend WithEvents pnlCtrlRight0 As System.Windows.Forms.Panel
    Friend WithEvents lblZoom As System.Windows.Forms.Label
    Friend WithEvents comboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents pnlCtrlRight1 As System.Windows.Forms.Panel
    Friend WithEvents pnlCtrlRight2 As System.Windows.Forms.Panel
    Friend WithEvents btnPreviousTherapy As System.Windows.Forms.Button
    Friend WithEvents btnFirstTherapy As System.Windows.Forms.Button
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents pnlTherapyInformations As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftBesideScroll As System.Windows.Forms.Panel
End Class
End Namespace
