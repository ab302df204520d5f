' Declares the state of a Windows Forms window that draws therapy-day curve and event diagrams.
' The state includes one list per curve or event kind, display texts, colours, zoom and fold
' settings, and bookkeeping for the EZM view. The class is partial, so these fields are shared
' with the other parts of the same class. Layout constants set line spacing and spacer heights for
' the diagrams. The Friend WithEvents buttons, label, panel and combo box are the form's
' navigation, zoom, folding and event-limit controls.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Math
Imports ObdeRa.devicelog
Imports ObdeRa.events
Imports ObdeRa.gui.controls
Imports ObdeRa.gui.resources
Imports ObdeRa.util
Imports ObdeRa.Diagram
Imports Resources.Strings
Imports ObdeRa.gui.events

Namespace gui
    Partial Public Class FrmTherapyInformations
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The logger is keyed to the declaring type found by reflection at shared initialisation,
        ''' so its name follows this class.
        ''' </summary>
        Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

#Region "Declarations"
        'Time interval ROI (Region Of Intrest)
        Private Shared m_upperDiagramPositions As Single()
        ''' <summary>
        ''' This field and the diagram positions above are Shared, so every open instance of this
        ''' form reads and writes the same region-of-interest values.
        ''' </summary>
        Private Shared m_ROITimeSize As TimeSpan

        ''' <summary>
        ''' Fixed at False at compile time, so changing it needs a rebuild.
        ''' </summary>
        Private Const SHOW_ALL_VALUE_INFORMATIONS As Boolean = False

        Private m_yPosition As Single

        'Zeilenabstand. Gilt für alle Kurvendiagramme und Textelemente
        Private Const LINE_OFFSET As Integer = 8
        Private Const SPACE_WIDTH As Integer = 5
        'Höhe von Abstandshaltern zwischen zwei Controls
        Private Const DIAGRAM_SPACER_HEIGHT As Integer = 5
        'Höhe eines Controls mit Text und davor liegendem Anzeiger eines Kurvendiagramms
        Private Const BAR_VIEW_HEIGHT As Integer = 16

        'EZM-Ansicht: Zeitabstand zwischen zwei Werten, die unterschiedlich aussehen sollen
        Private Const TIME_TOLERANCE_BETWEEN_EZMVALUES_FAST As Integer = 3200 \ 2
        ''' <summary>
        ''' The tolerances use integer division (\), so each is half the written figure: 3200 \ 2 =
        ''' 1600, 4400 \ 2 = 2200 and 10000 \ 2 = 5000. There are three separate levels: fast, slow
        ''' and extra slow.
        ''' </summary>
        Private Const TIME_TOLERANCE_BETWEEN_EZMVALUES_SLOW As Integer = 4400 \ 2
        Private Const TIME_TOLERANCE_BETWEEN_EZMVALUES_EXTRASLOW As Integer = 10000 \ 2

        ''' <summary>
        ''' Layout measures for the diagrams, such as remaining and unfolded curve height, widest
        ''' label, text sizes and line height.
        ''' </summary>
        Private m_remainingCurveHeight As Single
        Private m_unfoldedCurveHeight As Single
        Private m_maxLabelWidth As Single
        Private m_hourTextSize As Size
        Private m_hourLongTextSize As Size
        Private m_lineHeight As Single
        Private m_valueLabelSize As Size
        Private m_definition As ViewLogsDefinition
        Private m_imageBuffer As Bitmap
        Private m_CurrentTherapyDay As ComplianceDay
        Private m_selectedTherapyDaysList As IList          'the choosen ComplianceDays
        ''' <summary>
        ''' Each list holds the data of one curve or event kind. As an untyped IList, nothing
        ''' enforces its element type.
        ''' </summary>
        Private m_diagramPressureList As IList
        Private m_diagramBreathFlowList As IList
        Private m_diagramSystemFlowList As IList
        Private m_diagramRelativeBreathVolumeList As IList
        Private m_diagramOxygenList As IList
        Private m_diagramPulseList As IList
        Private m_diagramFrequencyList As IList
        Private m_diagramTidalVolumeList As IList
        Private m_diagramAlignmentList As IList
        Private m_diagramBasePressureRunningList As IList
        Private m_diagramResistanceList As IList
        Private m_diagramCommonArtefactList As IList
        Private m_diagramSpontaneousBreathingList As IList
        Private m_diagramVentilationList As IList
        Private m_diagramLeckageList As IList
        Private m_diagramSnoringList As IList
        Private m_diagramHyperventilationList As IList
        Private m_diagramMouthExpirationList As IList
        Private m_diagramCentralApnoeList As IList
        Private m_diagramObstructiveApnoeList As IList
        Private m_diagramMixedApnoeList As IList
        Private m_diagramHypopnoeList As IList
        Private m_diagramModeList As IList
        Private m_diagramApneaList As IList
        ''' <summary>
        ''' This one is declared as an ArrayList, unlike the IList fields around it.
        ''' </summary>
        Private m_diagramOxygenDeviceStateList As ArrayList
        Private m_diagramObstructiveHypopnoeList As IList

        Private m_currentSmallTimeStepSize As TimeSpan
        Private m_curveRanges As IList

        ''' <summary>
        ''' The zoom steps for the realtime view are kept apart from the normal zoom steps below.
        ''' </summary>
        Private m_zoomValueRealtime As ZoomTimeEntry()
        Private m_zoomValues As ZoomTimeEntry()
        Private m_centeredTimeCursor As DateTime
        Private m_possibleSmallTimeStepSizes As TimeSpan()

        ''' <summary>
        ''' Holds one fold flag per curve diagram, matched by index.
        ''' </summary>
        Private m_curveDiagramFolded As Boolean()
        ''' <summary>
        ''' Index of the current therapy day, as opposed to the ComplianceDay object held above.
        ''' </summary>
        Private m_currentTherapyDayCursor As Integer

        ''' <summary>
        ''' Captions for the curves, events and controls are kept per instance as strings.
        ''' </summary>
        Private m_textPressure As String
        Private m_textBreathFlow As String
        Private m_textSystemFlow As String
        Private m_textRelativeBreathVolume As String
        Private m_textOxygen As String
        Private m_textPulse As String
        Private m_textFrequency As String
        Private m_textTidalVolume As String
        Private m_textCentralApnoe As String
        Private m_textObstructiveApnoe As String
        Private m_textMixedApnoe As String
        Private m_textHypopnoe As String
        Private m_textObstructiveHypopnoe As String
        Private m_textResistance As String
        Private m_textCommonArtefact As String
        Private m_textSnore As String
        Private m_textDeviceState As String
        Private m_textLeckage As String
        Private m_textBasePressureRunning As String
        Private m_textHyperventilation As String
        Private m_textMouthExpiration As String
        Private m_textSpontaneousBreathing As String
        Private m_textVentilation As String
        Private m_textAlignment As String
        Private m_textMode As String
        Private m_textApnea As String
        Private m_textRunEzm As String
        Private m_textStopEzm As String
        Private m_textTherapyDay As String
        Private m_textZoom As String
        Private m_textOfflineMsg As String
        Private m_textDeviceSerachQuestion As String
        Private m_textShowEventLimitSettings As String
        Private m_textCurEventLimitSettingsZero As String
        Private m_textCurEventLimitSettingsTen As String

        ''' <summary>
        ''' The colours are stored as Integer from VB's RGB function, which puts red in the low
        ''' byte. For example, RGB(0, 140, 130) = 0 + 140*256 + 130*65536 = 8555520. They are Shared
        ''' but not ReadOnly, so a change made anywhere affects every instance.
        ''' </summary>
        Private Shared COLOR_PRESSURE As Integer = RGB(0, 140, 130)
        Private Shared COLOR_BREATH_FLOW As Integer = RGB(40, 160, 55)
        Private Shared COLOR_SYSTEM_FLOW As Integer = RGB(10, 80, 20)
        Private Shared COLOR_RELATIVE_BREATH_VOLUME As Integer = RGB(0, 0, 0)
        Private Shared COLOR_OXYGEN As Integer = RGB(255, 25, 100)
        Private Shared COLOR_PULSE As Integer = RGB(200, 25, 20)
        Private Shared COLOR_APNEA As Integer = RGB(128, 0, 64)
        Private Shared COLOR_CENTRAL_APNOE As Integer = RGB(0, 140, 190)
        Private Shared COLOR_OBSTRUCTIVE_APNOE As Integer = RGB(20, 70, 160)
        Private Shared COLOR_MIXED_APNOE As Integer = RGB(80, 80, 140)
        Private Shared COLOR_HYPOPNOE As Integer = RGB(60, 30, 200)
        Private Shared COLOR_OBSTRUCTIVE_HYPOPNOE As Integer = RGB(80, 80, 200)
        Private Shared COLOR_RESISTANCE As Integer = RGB(20, 0, 165)
        Private Shared COLOR_SNORE As Integer = RGB(190, 25, 255)
        Private Shared COLOR_ALIGNMENT As Integer = RGB(128, 128, 128)
        Private Shared COLOR_LECKAGE As Integer = RGB(96, 96, 96)
        Private Shared COLOR_BASE_PRESSURE_RUNNING As Integer = RGB(64, 64, 64)
        ''' <summary>
        ''' The mode colours are shades of grey, and several of them repeat the same value
        ''' (CPAP/PCV, APAP/BILEVEL_ST, FLEX/BILEVEL_T).
        ''' </summary>
        Private Shared COLOR_MODE_CPAP As Integer = RGB(128, 128, 128)
        Private Shared COLOR_MODE_APAP As Integer = RGB(96, 96, 96)
        Private Shared COLOR_MODE_FLEX As Integer = RGB(64, 64, 64)
        Private Shared COLOR_MODE_BILEVEL_S As Integer = RGB(48, 48, 48)
        Private Shared COLOR_MODE_BILEVEL_ST As Integer = RGB(96, 96, 96)
        Private Shared COLOR_MODE_BILEVEL_T As Integer = RGB(64, 64, 64)
        Private Shared COLOR_MODE_PCV As Integer = RGB(128, 128, 128)
        ''' <summary>
        ''' Eight unit strings, read by position. Their order matches the first eight curve lists
        ''' and texts declared above, from pressure (hPa) to tidal volume (ml).
        ''' </summary>
        Private Shared UNITS_LIST As String() = {"hPa", "ml/s", "ml/s", "%", "%", "bpm", "bpm", "ml"}

        ''' <summary>
        ''' Flag for whether the EZM view is shown.
        ''' </summary>
        Private m_ShowEZMview As Boolean
        ''' <summary>
        ''' Each event kind keeps its own previous-value time, so one kind's timing does not disturb
        ''' another's.
        ''' </summary>
        Private m_PreviouslyModeEZMValue As DateTime
        Private m_PreviouslyResistanceEZMValue As DateTime
        Private m_PreviouslyCommonArtefactEZMValue As DateTime
        Private m_PreviouslySpontaneousBreathingEZMValue As DateTime
        Private m_PreviouslySnoreEZMValue As DateTime
        Private m_PreviouslyAlignmentEZMValue As DateTime
        Private m_PreviouslyPressureIncreasedEZMValue As DateTime
        Private m_PreviouslyLeckageEZMValue As DateTime
        Private m_PreviouslyHyperventilationEZMValue As DateTime
        Private m_PreviouslyMouthExpirationEZMValue As DateTime
        Private m_PreviouslyObstructiveHypopnoeEZMValue As DateTime
        ''' <summary>
        ''' Untyped Hashtables, so keys and values are not type-checked.
        ''' </summary>
        Private m_haveEzmDataOmitted As Hashtable
        Private m_lastOmittedEzmValues As Hashtable

#End Region

#Region "Windows Form Designer generated code "

        ''' <summary>
        ''' WithEvents lets methods attach to these controls' events through Handles clauses.
        ''' </summary>
        Friend WithEvents btnLastTherapy As System.Windows.Forms.Button
        Friend WithEvents btnNextTherapy As System.Windows.Forms.Button
        Friend WithEvents btnZoomIn As System.Windows.Forms.Button
        Friend WithEvents btnZoomOut As System.Windows.Forms.Button
        Friend WithEvents lblDebug As System.Windows.Forms.Label
        Friend WithEvents btnFoldTidalVolume As System.Windows.Forms.Button
        Friend WithEvents btnFoldFrequency As System.Windows.Forms.Button
        Friend WithEvents BtnEventThreshold As System.Windows.Forms.Button
        Friend WithEvents LblEventLimits As System.Windows.Forms.Label
        Friend WithEvents PnlEventLimits As System.Windows.Forms.Panel
        Friend WithEvents comboTherapyDays As System.Windows.Forms.ComboBox

        ''' <summary>
        ''' Designer container for the form's components.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

#End Region

    End Class
End Namespace
