' Holds the program's shared state as module-level globals: patient field codes, display and
' device flags, references to the open forms and the device object, raw byte buffers,
' two-dimensional therapy series and screen colours. Main sets the program name and wait time at
' startup. GetDeviceBigType turns the runtime class name of prDeviceHandle into a numeric device
' family code. WriteHelpFiles rebuilds the info menu of PRFrmMain. Both of these need their global
' object assigned before they are called, and both swallow errors unless Debugvar is set.
Option Strict Off
Option Explicit On

Imports ObdeRa.common
Imports log4net

Module Deklarationen

    ''' <summary>
    ''' The logger is named after the module's own type, taken through reflection on the current
    ''' method.
    ''' </summary>
    Private ReadOnly log As ILog = _
      LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

    ''' <summary>
    ''' Consecutive codes from 0 to 15, one per patient field.
    ''' </summary>
    Public Enum PatientNames
        ID = 0
        LastName = 1
        FirstName = 2
        Street = 3
        City = 4
        Zip = 5
        Sex = 6
        Birthday = 7
        Weight = 8
        Height = 9
        BPsys = 10
        BPdias = 11
        Phone = 12
        Insurance = 13
        Physician = 14
        Comment = 15
    End Enum
    Public Enum Company
        QUATENO = 0
        FENVOVAN = 1
    End Enum
    ''' <summary>
    ''' Expected upper index of a parameter reply (Device.Bound).
    ''' </summary>
    Public Enum EnumBounds
        Bound95 = 95
    End Enum

    ''' <summary>
    ''' Gates the debug message boxes in GetDeviceBigType and WriteHelpFiles; while it is False
    ''' their caught exceptions vanish without any notice.
    ''' </summary>
    Public Debugvar As Boolean = False
    Public CheckScrollBar As Boolean
    Public TherapyData As Boolean = False

    Public ProgName As String
    Public WaitTime As Integer
    Public WaitTimeBetween As Integer = 0
    Public ServiceMode As Integer
    Public UnitWeight As Integer
    Public UnitHeight As Integer
    Public Online As Boolean
    Public RealTimeTransfer As Boolean
    Public LastReadSequenz As Integer
    Public FileOpened As Boolean
    Public ServiceAuto As Boolean
    Public CurrentDirectory As String
    Public FontHead As Font
    Public FontNormal As Font
    Public FontNormalBold As Font
    Public FontIntro As Font
    Public LanguageChangable As Boolean

    Public FrmParaSize As Size
    Public FrmParaLocation As Point

    Public PRFrmMain As FrmMain

    Public prFrmInfo As FrmInfo
    Public prFrmPrint As FrmPrint
    Public prFrmService As FrmService
    ''' <summary>
    ''' Declared without a type, so under Option Strict Off it is an Object and calls on it are
    ''' late-bound; GetDeviceBigType classifies it by its runtime class.
    ''' </summary>
    Public prDeviceHandle
    Public prFrmPatient As FrmPatient
    Public prFrmSettings As FrmSettings
    Public prFrmParameterPopup As FrmParameterPopup
    Public prFrmTimesCounters As FrmTimesCounters
    Public prFrmEndcheck As FrmEndcheck
    Public prfrmUpdate As FrmUpdate
    Public ParaNames As ParaNameCollection
    Public prFrmSDreader As FrmSDcard

    Public Date_start As Date
    Public Date_stopp As Date


    ' File data record
    '-----------------------------------------------
    Public Bef(4) As Long

    ' Global Screen color 
    '-----------------------------------------------
    Public COLOR_BACKGROUND As Integer
    Public COLOR_RED As Integer
    Public COLOR_DIAGRAMM As Integer
    Public COLOR_PANEL As Integer
    Public COLOR_DEVICEUSAGE As Integer
    Public COLOR_NIGHTLINES_BG As Integer
    Public COLOR_GREEN As Integer
    Public COLOR_YELLOW As Integer
    Public COLOR_NIGHTLINES As Integer
    Public COLOR_FONT As Integer
    Public COLOR_DARK_RED As Integer
    Public COLOR_COMPANY As Integer
    Public COLOR_PRESSURE As Integer
    Public COLOR_LINE_GREY As Integer
    Public COLOR_ADJUSTMENT As Integer
    Public COLOR_MODUS As Integer
    Public COLOR_LEAKAGE As Integer
    Public COLOR_TMODUS As Integer
    Public COLOR_FLOW As Integer
    Public COLOR_ZAPN As Integer
    Public COLOR_OAPN As Integer
    Public COLOR_GAPN As Integer
    Public COLOR_HAPN As Integer
    Public COLOR_RES As Integer
    Public COLOR_SNORING As Integer
    Public COLOR_BALKEN As Integer
    Public Fonts As Font


    ' Global Vars
    '-----------------------------------------------
    Public GraHandleTherapy As Graphics
    ''' <summary>
    ''' VB bounds are inclusive upper indexes, so this array has 20 elements, indexed 0 to 19.
    ''' </summary>
    Public ColorField(19) As Integer
    Public FileVersion As Integer
    Public CurrentFileName As String
    ''' <summary>
    ''' Arrays declared without bounds here and below stay Nothing until they are sized or assigned,
    ''' so readers must check for Nothing first.
    ''' </summary>
    Public Memory() As Byte
    ''' <summary>
    ''' Holds 9 bytes, indexes 0 to 8.
    ''' </summary>
    Public FileID(8) As Byte
    Public DeviceID() As Byte
    Public DeviceParameterData() As Byte
    Public MainDeviceData() As Byte
    Public PatientData() As Byte
    Public CurrentValues() As Byte
    Public CurrentValuesShort() As Byte
    ''' <summary>
    ''' Two-dimensional series arrays; like the byte buffers, each is Nothing until it is sized.
    ''' </summary>
    Public Mode(,) As Integer
    Public Flow(,) As Integer
    Public Pressure(,) As Integer
    Public FileZApn(,) As Integer
    Public FileOApn(,) As Integer
    Public FileGApn(,) As Integer
    Public FileHApn(,) As Integer
    Public FileRes(,) As Integer
    Public FileApn(,) As Integer
    Public FileSchnarchen(,) As Integer
    Public ZApn(,) As Integer
    Public OApn(,) As Integer
    Public GApn(,) As Integer
    Public HApn(,) As Integer
    Public RES(,) As Integer
    Public Snoring(,) As Integer
    Public Leakage(,) As Integer
    Public MouthExsp(,) As Integer
    Public MouthExspAll(,) As Integer
    Public HyperVent(,) As Integer
    Public HyperVentAll(,) As Integer
    Public Adjustment(,) As Integer
    Public BasePressure(,) As Integer
    Public EventLimit As Integer

    ' Global datafields
    '----------------------------------------------
    Public ParaSend() As Byte
    ''' <summary>
    ''' A single shared brush created when the module loads; any caller that changes its colour
    ''' changes it for every later user.
    ''' </summary>
    Public Brush As New SolidBrush(Color.Black)

    Public ViewPatient As Integer
    Public ViewSettings As Integer
    Public ViewTherapy As Integer
    Public ViewDataEvents As Integer
    Public ViewStatistics As Integer
    Public ViewTimesCounters As Integer
    Private m_transfer As Boolean


    ''' <summary>
    ''' Startup entry that fixes the program name and resets the wait time to 0 before anything
    ''' reads them.
    ''' </summary>
    Sub Main()
        ProgName = "TRENDset"
        WaitTime = 0
    End Sub

    ''' <summary>
    ''' Inside a VB Catch block the Err object holds the caught exception, so its number and
    ''' description appear alongside the function and module names. The caller's text goes in
    ''' FunktName. Declared without a return type, so it returns Nothing as Object.
    ''' </summary>
    Public Function ErrorMessage(ByVal FunktName As String, ByVal ModulName As String)
        MsgBox("Error: " & Err.Number & "  " & Err.Description & vbNewLine & FunktName & " (" & ModulName & ")", MsgBoxStyle.OkOnly, "Debug")
    End Function

    ''' <summary>
    ''' Maps the class of prDeviceHandle to a family code by testing wildcard patterns in order; the
    ''' first match wins. Several families share a code (12 and 13 each cover many prefixes).
    ''' Because Option Compare is not set, Like compares case-sensitively.
    ''' </summary>
    Public Function GetDeviceBigType() As Integer
        Dim [GetType] As System.Type

        Try
            ' Set before any lookup, so the no-match case and an exception (for example
            ' prDeviceHandle being Nothing) both end with 255 as the function's value.
            GetDeviceBigType = 255
            [GetType] = prDeviceHandle.GetType
            ' A value type skips every pattern and keeps 255.
            If [GetType].IsClass Then
                If [GetType].Name Like "AutoTREND*" Then
                    GetDeviceBigType = 0
                ElseIf [GetType].Name Like "TREND210FDA*" Then
                    GetDeviceBigType = 9
                ElseIf [GetType].Name Like "Viva2*" Then
                    GetDeviceBigType = 11
                ElseIf [GetType].Name Like "Trend2ST30*" Or [GetType].Name Like "VETST30*" Or [GetType].Name Like "VETHST30*" Or [GetType].Name Like "CaratST30*" Or [GetType].Name Like "ICaratST30*" Or [GetType].Name Like "Melody4ST30*" Then
                    GetDeviceBigType = 15
                ElseIf [GetType].Name Like "Point2AutoCPAP*" Or [GetType].Name Like "Point2CPAP*" Or [GetType].Name Like "CARACPAP*" Or [GetType].Name Like "CARAAutoCPAP*" Then
                    GetDeviceBigType = 12
                ElseIf [GetType].Name Like "PointS20*" Then
                    GetDeviceBigType = 14
                ElseIf [GetType].Name Like "Point2ST20*" Then
                    GetDeviceBigType = 13
                ElseIf [GetType].Name Like "PointCPAP*" Then
                    GetDeviceBigType = 5
                ElseIf [GetType].Name Like "PRISMA2*" Then
                    GetDeviceBigType = 6
                ElseIf [GetType].Name Like "MELODY2*" Then
                    GetDeviceBigType = 7
                ElseIf [GetType].Name Like "VETAuto*" Or [GetType].Name Like "VETFLEX*" Or [GetType].Name Like "Viva4Flex*" Or [GetType].Name Like "Viva4Auto*" Then
                    GetDeviceBigType = 12
                ElseIf [GetType].Name Like "Viva*" Or [GetType].Name Like "Calypso*" Or [GetType].Name Like "TRENDlife*" Or [GetType].Name Like "MonoLevel*" Or [GetType].BaseType.Name Like "MonoLevel*" Then
                    GetDeviceBigType = 1
                ElseIf [GetType].Name Like "FlexTREND*" Then
                    GetDeviceBigType = 3
                ElseIf [GetType].Name Like "TRENDevent*" Then
                    GetDeviceBigType = 4
                ElseIf [GetType].Name Like "VETHAuto*" Or [GetType].Name Like "VETHFLEX*" Then
                    GetDeviceBigType = 12
                ElseIf [GetType].Name Like "CaratAuto*" Or [GetType].Name Like "ICaratAuto*" Or [GetType].Name Like "CaratFlex*" Then
                    GetDeviceBigType = 12
                ElseIf [GetType].Name Like "Trend2Auto*" Or [GetType].Name Like "Trend2Flex*" Then
                    GetDeviceBigType = 12
                ElseIf [GetType].Name Like "VETS*" Then
                    GetDeviceBigType = 13
                ElseIf [GetType].Name Like "VETHS*" Then
                    GetDeviceBigType = 13
                ElseIf [GetType].Name Like "CaratS*" Or [GetType].Name Like "ICaratS*" Then
                    GetDeviceBigType = 13
                ElseIf [GetType].Name Like "Trend2S*" Or [GetType].Name Like "Prisma4S20*" Or [GetType].Name Like "Melody4ST20*" Then
                    GetDeviceBigType = 13
                ElseIf [GetType].Name Like "BiLevel*" Or [GetType].Name Like "Prisma*" Or [GetType].BaseType.Name Like "BiLevel*" Then
                    GetDeviceBigType = 2
                ElseIf [GetType].Name Like "Offline" Then
                    GetDeviceBigType = 10
                End If
            End If
            Return GetDeviceBigType
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("GetDeviceBigType, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the info menu so it holds exactly the about item followed by the help item.
    ''' Clearing it first keeps repeated calls from adding duplicates. The help text comes from
    ''' resource 35 of the current language menu, with "Help" as the fallback, plus a fixed suffix.
    ''' Requires PRFrmMain to be assigned, or the Catch is reached.
    ''' </summary>
    Public Function WriteHelpFiles()
        Try
            ' The help item stays hidden while the menu is rebuilt and relabelled, and shows again
            ' only once that has succeeded; if anything in between throws, it stays hidden.
            PRFrmMain.MnuHelp.Visible = False
            PRFrmMain.MnuInfo.MenuItems.Clear()
            PRFrmMain.MnuInfo.MenuItems.Add(PRFrmMain.MnuAbout)
            PRFrmMain.MnuInfo.MenuItems.Add(PRFrmMain.MnuHelp)

            PRFrmMain.MnuHelp.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 35, "Help") & " TRENDset"
            PRFrmMain.MnuHelp.Visible = True
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("WriteHelpFiles, " & ex.ToString, "Deklarationen.vb")
            End If
        End Try
    End Function
End Module
