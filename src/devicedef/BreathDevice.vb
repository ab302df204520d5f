' Holds the identity and cached runtime state of one connected breathing device and derives its
' model-specific capabilities from its ID, software version, EEPROM saving type and data source.
' The derived values include memory address ranges, pressure range, progress-bar maximum, pressure
' conversion factors and parameter block sizes used for writing. Callers set SoftwareVersion,
' EEPROMsaveType, DataSource, SerialNumber and RCIprotocolVersion after the device is identified;
' until then most version-gated properties return their lowest-version branch or an empty Range(0,
' 0). Some members (updateTime, SystemFlowFactor, ExtendedTherapyUsageRange, ToString) read the
' shared DeviceModel instance's current device or port rather than Me. The device clock is
' captured by updateTime and extrapolated by Time, while Equals, EqualsComplete, Clone and
' ClearDynPropertys support comparing, copying and resetting an instance.
Imports log4net
Imports Tools
Imports ObdeRa.constants
Imports System.Text
Imports System.Reflection

Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog

Namespace devicedef
''' <summary>
''' Only ID, name, protocol flag and DeviceGroup are fixed at construction; everything else is
''' mutable state that callers fill in after connecting. All capability lists below are separate
''' Select Case or Or chains, so adding a model ID means checking each of them individually.
''' </summary>
Public Class BreathDevice
    Implements ICloneable

    ''' <summary>
    ''' The logger is named after BreathDevice because GetCurrentMethod inside the shared
    ''' initializer resolves to this class; one logger serves all instances for updateTime errors,
    ''' state-change messages and equality mismatches.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod.DeclaringType)

    Private m_onlineState As OnlineState
    Private m_id As String, m_name As String
    Private m_isCIProtocoll As Boolean
    Private m_CI_Identity As CIfileID
    Private m_deviceGroup As DeviceGroup
    Private m_deviceSource As DeviceGroup
    ''' <summary>
    ''' Selects which memory regions exist: THS_COS and THS_COS_EDS enable the therapy ranges, while
    ''' COS_EDS and THS_COS_EDS enable the EDS range. The constructor sets THS_COS, and
    ''' ClearDynPropertys leaves it unchanged.
    ''' </summary>
    Private m_EEPROMsavingType As Enum_EEPROMsavingType
    ''' <summary>
    ''' Compared against thresholds such as 1.304, 1.77, 2.13, 2.14 and 3 throughout; it stays 0
    ''' until set, so version-gated properties take their lowest branch.
    ''' </summary>
    Private m_softwareVersion As Single
    ''' <summary>
    ''' Read only when choosing the parameter count for software version 3 and above; the default 0
    ''' selects the smaller count there.
    ''' </summary>
    Private _RCIprotocolVersion As Integer
    Private m_serialNumber As SerialNumber
    Private m_ComInfo As devicecom.CommDeviceInfo

    Private m_ProcessorType As ProcessorType

    Private m_mode As Byte          'zwischgespeicherter aktueller Therapiemode
    Private m_time As Date          'exklusive Sekunden, für Sekunden zunächst Timestamp setzen

    Private m_Parameter As RCIParameterDefinition
    Private m_deviceLogs As devicelog.DeviceLogs
    ''' <summary>
    ''' Changed only through IsBlowerRunning, so that every transition is logged exactly once.
    ''' </summary>
    Private m_blowerRunning As Boolean
    Private m_CalibrationRunning As Boolean = False
    Private m_timeStampOfParameterRead As Date  'Hilfsvariable: für die zu letzt übertragene Zeit

    ''' <summary>
    ''' The flag passed as isOldProtocoll is stored as IsCIProtocoll, which decides the pressure
    ''' conversion factors. SerialNumber, ComInfo and SoftwareVersion are left as Nothing or 0 until
    ''' callers assign them.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal name As String, ByVal isOldProtocoll As Boolean, ByVal aDeviceGroup As DeviceGroup)
        Me.m_id = id
        Me.m_name = name
        Me.m_isCIProtocoll = isOldProtocoll
        Me.m_deviceGroup = aDeviceGroup
        ' These defaults are set through the properties and are the same ones ClearDynPropertys
        ' restores, so a cleared instance matches a freshly constructed one in these fields.
        Me.OnlineState = OnlineState.ONLINE
        Me.DataSource = DeviceGroup.CPAP
        Me.ProcessorType = ProcessorType.unimportant
        Me.m_EEPROMsavingType = Enum_EEPROMsavingType.THS_COS
        Me.m_deviceLogs = New devicelog.DeviceLogs()
        Me._RCIprotocolVersion = 0
    End Sub

    Public ReadOnly Property ID() As String
        Get
            Return Me.m_id
        End Get
    End Property

    Public ReadOnly Property DeviceName() As String
        Get
            Return Me.m_name
        End Get
    End Property

    ''' <summary>
    ''' determine the Devicetype if is a CI Protocoll based or a RCI Protocol based.
    ''' </summary>
    ''' <value>True if the device is CI-Protocoll based else if the device is RCI Type</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsCIProtocoll() As Boolean
        Get
            Return Me.m_isCIProtocoll
        End Get
    End Property

    ''' <summary>
    ''' True only when the ID matches one of the listed S20, ST20, ST25 and ST30 model constants;
    ''' every other ID, including all CI devices, gives False. The list is kept separately from the
    ''' similar lists in the range properties, which do not contain exactly the same IDs.
    ''' </summary>
    Public ReadOnly Property IsRCI_BILEVEL() As Boolean
        Get
            If Me.ID = AcceptedDevices.CARATETIS20.ID _
                    Or (Me.ID = AcceptedDevices.CARATETIST20.ID) _
                    Or Me.ID = AcceptedDevices.CARATETIST30.ID _
                    Or Me.ID = AcceptedDevices.ICARATETIS20.ID _
                    Or Me.ID = AcceptedDevices.ICARATETIST20.ID _
                    Or Me.ID = AcceptedDevices.ICARATETIST30.ID _
                    Or Me.ID = AcceptedDevices.MELODY4ST20.ID _
                    Or Me.ID = AcceptedDevices.MELODY4ST30.ID _
                    Or Me.ID = AcceptedDevices.PRISMA4S20.ID _
                    Or Me.ID = AcceptedDevices.POINTS20.ID _
                    Or Me.ID = AcceptedDevices.POINT2S20.ID _
                    Or Me.ID = AcceptedDevices.POINT2ST20.ID _
                    Or Me.ID = AcceptedDevices.POINT2ST25.ID _
                    Or Me.ID = AcceptedDevices.ATMOVITALST20.ID _
                    Or Me.ID = AcceptedDevices.ATMOVITALST25.ID _
                    Or Me.ID = AcceptedDevices.ATMOVITALS20.ID _
                    Or Me.ID = AcceptedDevices.TREND2S20.ID _
                    Or Me.ID = AcceptedDevices.TREND2ST20.ID _
                    Or Me.ID = AcceptedDevices.TREND2ST30.ID _
                    Or Me.ID = AcceptedDevices.VECTORETIS20.ID _
                    Or Me.ID = AcceptedDevices.VECTORETIST20.ID _
                    Or Me.ID = AcceptedDevices.VECTORETIST30.ID _
                    Or Me.ID = AcceptedDevices.VECTORETS20.ID _
                    Or Me.ID = AcceptedDevices.VECTORETST20.ID _
                    Or Me.ID = AcceptedDevices.VECTORETST30.ID _
                    Or Me.ID = AcceptedDevices.ATMOIVORYS20.ID _
                    Or Me.ID = AcceptedDevices.ATMOIVORYST20.ID _
                    Or Me.ID = AcceptedDevices.ATMOIVORYST30.ID Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get or set the portinformation of a breathEquipment
    ''' </summary>
    ''' <value>Ein ComInfo Objekt mit entsprechenden Property (e.g. hasPort)</value>
    ''' <returns>Ein ComInfo Objekt mit entsprechenden Property (e.g. hasPort)</returns>
    ''' <remarks></remarks>
    Public Property ComInfo() As devicecom.CommDeviceInfo
        Get
            Return m_ComInfo
        End Get
        Set(ByVal value As devicecom.CommDeviceInfo)
            Me.m_ComInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed at construction, unlike DataSource, which callers change and ClearDynPropertys resets
    ''' to CPAP.
    ''' </summary>
    Public ReadOnly Property DeviceGroup() As DeviceGroup
        Get
            Return Me.m_deviceGroup

        End Get
    End Property

    Public Property SerialNumber() As SerialNumber
        Get
            Return Me.m_serialNumber
        End Get
        Set(ByVal value As SerialNumber)
            Me.m_serialNumber = value
        End Set
    End Property

    ''' <summary>
    '''  Get or set the current software version of the connected devices 
    ''' </summary>
    ''' <value></value>
    ''' <returns>Version number as Single</returns>
    ''' <remarks></remarks>
    Public Property SoftwareVersion() As Single
        Get
            Return Me.m_softwareVersion
        End Get
        Set(value As Single)
            Me.m_softwareVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Ablegen welche version des RCI_Protokolls unterstützt wird
    ''' </summary>
    ''' <value>int Wert</value>
    ''' <returns>RCI_Version (int)</returns>
    ''' <remarks></remarks>
    Public Property RCIprotocolVersion() As Integer
        Get
            Return Me._RCIprotocolVersion
        End Get
        Set(value As Integer)
            Me._RCIprotocolVersion = value
        End Set
    End Property


    ''' <summary>
    ''' Property für die verwendeten Devicetype aus der DatenKarte.
    ''' es wird angegeben ob die daten aus der COS Karte stammen oder aus der Compliance Ranges der Therapie Karte stammen
    ''' </summary>
    ''' <value>Für value muss die Devicegroup PDB bzw. COS bzw COS_EDS angegeben werden</value>
    ''' <returns>Property datasource als Devicegroup Datentype</returns>
    ''' <remarks>um der <seealso cref="UsedComplianceRange">UsedComplianceRange</seealso> bestimmen zu können </remarks>
    Public Property DataSource() As DeviceGroup
        Get
            Return Me.m_deviceSource
        End Get
        Set(ByVal value As DeviceGroup)
            Me.m_deviceSource = value
        End Set
    End Property

    ''' <summary>
    ''' Together with SoftwareVersion, this decides whether UsedTherapyRange,
    ''' ExtendedTherapyUsageRange and UsedEDSRange return a real range or Range(0, 0).
    ''' </summary>
    Public Property EEPROMsaveType() As Enum_EEPROMsavingType
        Get
            Return Me.m_EEPROMsavingType
        End Get
        Set(ByVal value As Enum_EEPROMsavingType)
            Me.m_EEPROMsavingType = value
        End Set
    End Property

    ''' <summary>
    ''' 486der 386 prozessor art vom gerät
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProcessorType() As ProcessorType
        Get
            Return Me.m_ProcessorType
        End Get
        Set(ByVal value As ProcessorType)
            Me.m_ProcessorType = value
        End Set
    End Property

    ''' <summary>
    ''' Get or set the online status to manage for a single device control the online status
    '''  </summary>
    ''' <value></value>
    ''' <returns>an eum of the 3 possible states "ONLINE,OFFLINE,NOTVALIDCONNECTION"</returns>
    ''' <remarks>have to replace with another method (inferace,properties/getter and setter)
    ''' in order to get more responsibility (the BreathEquipment class should get the current status by asking the device</remarks>
    Public Property OnlineState() As OnlineState
        Get
            Return Me.m_onlineState
        End Get
        Set(ByVal value As OnlineState)
            Me.m_onlineState = value
        End Set
    End Property


    ''' <summary>
    ''' Property voor manage the Therapy Mode --> holt den Therapymode von device wird gechached, um nicht ständig device zu fragen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property selectedMode() As Byte
        Get
            Return Me.m_mode
        End Get
        Set(ByVal value As Byte)
            Me.m_mode = value

        End Set
    End Property

    ''' <summary>
    ''' device time
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>statt den aktuellen timevom device ==> statt Directory.buffer.TimeSecond
    ''' </remarks>
    Public Sub updateTime()
        'Aktuunng der Wert von ddevice von param in Variable mit Einheitlichenn Value
        Dim maxTime As New Date, hour As Integer, minute As Integer, second As Integer, day As Integer, month As Integer, year As Integer
        Dim devicePara As Device.Parameter
        ' Without a handle, m_time is still overwritten with the default Date but the timestamp
        ' keeps its previous value.
        If Not prDeviceHandle Is Nothing Then
            Try
                ' The stamp is taken before the values are read, so Time counts from the moment of
                ' reading.
                m_timeStampOfParameterRead = DateTime.Now
                ' The protocol check uses the model's current device, not Me. If there is no
                ' current device, no clock parameters are read; a CI device has no seconds.
                If DeviceModel.getInstance.CurrentDevice Is Nothing = False Then
                    ' For CI devices, second stays 0 because no seconds parameter is read.
                    If DeviceModel.getInstance.CurrentDevice.IsCIProtocoll = False Then second = CInt(prDeviceHandle.DevicePara(ParaNames.TimeSecond).Value)
                    devicePara = prDeviceHandle.DevicePara(ParaNames.TimeMinute)
                    minute = CInt(devicePara.Value)
                    devicePara = prDeviceHandle.DevicePara(ParaNames.TimeHour)
                    hour = CInt(devicePara.Value)
                    devicePara = prDeviceHandle.DevicePara(ParaNames.DateDay)
                    day = CInt(devicePara.Value)
                    devicePara = prDeviceHandle.DevicePara(ParaNames.DateMonth)
                    month = CInt(devicePara.Value)
                    devicePara = prDeviceHandle.DevicePara(ParaNames.DateYear)
                    ' The device reports a two-digit year offset; for example, 15 becomes 2015.
                    year = CInt(devicePara.Value + 2000)
                    'sichern der zu letzt aktuellen uhrzeit vom device
                    maxTime = New Date(year, month, day, hour, minute, second)
                End If
            Catch ex As Exception
                ' After logging, execution continues and m_time is set to the default Date while
                ' the timestamp already holds the new reading time.
                log.Error("error during calculating the Devicetime in method updateTime in class Breathdevice", ex)
            End Try
        End If
        ' Assigned on every path, so a failed or skipped read replaces any earlier valid device
        ' time.
        Me.m_time = maxTime
    End Sub

    ''' <summary>
    ''' Adds the seconds elapsed since the last updateTime read to the stored device time. Example:
    ''' a read of 10:15:00 followed by a query 90 seconds later returns 10:16:30. If updateTime was
    ''' never called, both fields are the default Date, so the result is roughly the local current
    ''' time; after a failed read it is a date in year 1.
    ''' </summary>
    Public ReadOnly Property Time() As DateTime
        Get
            Dim nowtime As DateTime = DateTime.Now
            Return Me.m_time.AddSeconds(nowtime.Subtract(Me.m_timeStampOfParameterRead).TotalSeconds)
        End Get
    End Property

    Public ReadOnly Property DeviceLogs() As devicelog.DeviceLogs
        Get
            Return Me.m_deviceLogs
        End Get
    End Property

    ''' <summary>
    ''' the converstion methods converts the pressure values of a CI Parameterdefinition into the Officially the Pressure values Or 0
    ''' If the device uses a different conversion then the default one then this property can read out the right converstion subtractor
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PressureConversionSubtractor() As Integer
        Get
            Dim subtractor As Integer = 0
            If Me.IsCIProtocoll Then
                If Me.ID.Equals(AcceptedDevices.BILEVELST25.ID) Or Me.ID.Equals(AcceptedDevices.BILEVELST33.ID) Then
                    subtractor = 7
                End If
            End If
            Return subtractor
        End Get
    End Property
    ''' <summary>
    ''' the converstion methods converts the pressure values of a CI Parameterdefinition into the Officially the Pressure values Or 0
    ''' If the device uses a different conversion then the default one then this property can read out the right converstion Multiplicator
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PressureConversionMultiplicator() As Integer
        Get
            ' The CI/RCI split comes from the protocol flag given to the constructor, and the two
            ' special models are the same ones PressureConversionSubtractor treats differently.
            If Me.IsCIProtocoll Then
                If Me.ID.Equals(AcceptedDevices.BILEVELST25.ID) Or Me.ID.Equals(AcceptedDevices.BILEVELST33.ID) Then
                    Return 5
                Else
                    Return 10
                End If
            Else
                Return 1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Shared, so it ignores any instance and uses the DeviceModel instance's current device; that
    ''' device must not be Nothing. Example: software version 2.1 on a non-POINT model gives 1,
    ''' while version 1.9, or any version on POINT or POINTS20, gives 4.
    ''' </summary>
    Public Shared ReadOnly Property SystemFlowFactor() As Single
        Get
            Dim currentDevice As BreathDevice = DeviceModel.getInstance.CurrentDevice
            If currentDevice.SoftwareVersion >= Convert.ToSingle(2) And currentDevice.ID <> AcceptedDevices.POINT.ID And currentDevice.ID <> AcceptedDevices.POINTS20.ID Then
                Return 1
            Else
                Return 4
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only AUTOTREND with software version up to 1.501 gives True; for example, 1.5 gives True and
    ''' 1.502 gives False, and every other model gives False.
    ''' </summary>
    Public ReadOnly Property IsDeviceStateInRealtimeDataTwoBytesLong() As Boolean
        Get
            Dim flag As Boolean = False
            If Me.ID.Equals(AcceptedDevices.AUTOTREND.ID) Then
                If Me.SoftwareVersion <= Convert.ToSingle(1.501) Then
                    flag = True
                End If
            End If
            Return flag
        End Get
    End Property

    ''' <summary>
    ''' Range(0, 0) is the "no region" value of UsedTherapyRange, so a Max of 0 means the device
    ''' cannot record therapy data.
    ''' </summary>
    Public ReadOnly Property CanTherapyDataRecording() As Boolean
        Get
            Dim range As Range = Me.UsedTherapyRange
            Return range.Max > 0
        End Get
    End Property

    ''' <summary>
    ''' As with the therapy check, the empty Range(0, 0) returned by UsedComplianceRange makes this
    ''' False.
    ''' </summary>
    Public ReadOnly Property CanComplianceDataRecording() As Boolean
        Get
            Dim range As Range = Me.UsedComplianceRange
            Return range.Max > 0
        End Get
    End Property

    ''' <summary>
    ''' Pressure recording depends on the same therapy memory region, so it gives exactly the
    ''' CanTherapyDataRecording result.
    ''' </summary>
    Public ReadOnly Property CanPressureRecording() As Boolean
        Get
            Return Me.CanTherapyDataRecording
        End Get
    End Property

    ''' <summary>
    ''' The data source and EEPROM conditions use Me, but the model switch uses the DeviceModel
    ''' instance's current device ID. The result is 0 to 122879 (122880 bytes) only for the listed
    ''' S20/ST models read from a PDB source with a THS saving type; otherwise it is Range(0, 0).
    ''' </summary>
    Public ReadOnly Property ExtendedTherapyUsageRange() As Range
        Get
            Dim newRange As Range = New Range(0, 0)
            If Me.DataSource.ID = DeviceGroup.PDB.ID And (Me.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS Or Me.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS) Then
                Select Case DeviceModel.getInstance.CurrentDevice.ID
                    Case AcceptedDevices.VECTORETIS20.ID, AcceptedDevices.VECTORETIST20.ID, AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.VECTORETS20.ID, _
                            AcceptedDevices.VECTORETST20.ID, AcceptedDevices.VECTORETST30.ID, AcceptedDevices.CARATETIS20.ID, AcceptedDevices.CARATETIST20.ID, _
                            AcceptedDevices.CARATETIST30.ID, AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIST20.ID, _
                            AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.TREND2S20.ID, AcceptedDevices.TREND2ST20.ID, AcceptedDevices.TREND2ST30.ID, _
                            AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.MELODY4ST20.ID, AcceptedDevices.MELODY4ST30.ID, _
                            AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, AcceptedDevices.ATMOIVORYST30.ID, _
                            AcceptedDevices.POINT2ST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST20.ID, _
                            AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID
                        newRange = New Common.Range(0, 122879)  ' von 0x00000-0x1DFFF
                End Select
            End If
            Return newRange
        End Get
    End Property

    ''' <summary>
    ''' Returns the therapy memory region for the current ID, software version, saving type and data
    ''' source; Range(0, 0) means the device has no therapy region and makes CanTherapyDataRecording
    ''' False.
    ''' </summary>
    Public ReadOnly Property UsedTherapyRange() As Range
        Get
            Dim newRange As New Range(0, 0)

            Select Case Me.ID
                Case AcceptedDevices.AUTOTREND.ID
                    ' This branch ignores the saving type. Version 1.302 gives the full 0 to
                    ' 131071, while 1.5 or 1.2 gives 0 to 122879, which leaves room for the
                    ' compliance region above it.
                    If Convert.ToSingle(1.3) <= Me.SoftwareVersion And Me.SoftwareVersion <= Convert.ToSingle(1.304) Then
                        newRange = New Range(0, 131071)  '0x00000-0x1FFFF
                    Else
                        newRange = New Common.Range(0, 122879)  ' von 0x00000-0x1DFFF
                    End If
                Case AcceptedDevices.FLEXTREND.ID, AcceptedDevices.TREND_EVENT.ID, AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETIAUTO.ID, _
                                                    AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.CARATETIFLEX.ID, _
                                                    AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.TREND2FLEX.ID, _
                                                    AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.VIVA4AUTO.ID, AcceptedDevices.ICARATETIAUTO.ID, _
                                                    AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYFLEX.ID
                    ' For these models, a saving type without THS leaves the range empty.
                    If Me.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS Or Me.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS Then
                        newRange = New Common.Range(0, 122879)  ' von 0x00000-0x1DFFF
                    End If
                Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, _
                                        AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.POINT2ST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID,
                                        AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID
                    ' The point/vital group additionally needs a data source other than SD_Device;
                    ' an SD source gives Range(0, 0) even when the saving type is THS.
                    If (Me.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS Or Me.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS) And _
                        Me.DataSource.ID <> DeviceGroupId.SD_Device _
                    Then
                        newRange = New Common.Range(0, 122879)  ' von 0x00000-0x1DFFF
                    End If
            End Select

            Return newRange
        End Get
    End Property

    ''' <summary>
    ''' Returns the compliance memory region. For RCI models it begins at 122880, directly after the
    ''' 0 to 122879 therapy region, so therapy and compliance together span 0 to 131071.
    ''' </summary>
    Public ReadOnly Property UsedComplianceRange() As Common.Range
        Get
            Dim newRange As Common.Range = New Common.Range(0, 0)

            Select Case Me.ID
                Case AcceptedDevices.BILEVEL.ID, AcceptedDevices.BILEVELST20.ID, AcceptedDevices.BILEVELST25.ID, AcceptedDevices.BILEVELST33.ID, AcceptedDevices.MONOLEVEL.ID, AcceptedDevices.CALYPSO.ID, _
                                    AcceptedDevices.TRENDLIFE.ID, AcceptedDevices.VIVA.ID, AcceptedDevices.PRISMA.ID, AcceptedDevices.MELODY.ID
                    ' The CI models share a small region of 0 to 1528, which is separate from the
                    ' RCI address layout.
                    newRange = New Common.Range(0, 1528)
                Case AcceptedDevices.AUTOTREND.ID
                    ' This is the complement of the AUTOTREND therapy rule. At version 1.304 the
                    ' therapy region covers 0 to 131071 and compliance is empty, while at 1.4
                    ' therapy is 0 to 122879 and compliance is 122880 to 131071.
                    If Me.SoftwareVersion > Convert.ToSingle(1.304) Then
                        newRange = New Common.Range(122880, 131071) '0x1E000-0x1FFFF
                    End If
                Case AcceptedDevices.POINT.ID, AcceptedDevices.POINTS20.ID
                    ' POINT and POINTS20 keep compliance data at 8192 to 16383, independent of
                    ' version and saving type.
                    newRange = New Common.Range(8192, 16383) '0x02000-0x03FFF
                Case AcceptedDevices.MELODY2.ID, AcceptedDevices.PRISMA2.ID, AcceptedDevices.VIVA2.ID, AcceptedDevices.FLEXTREND.ID, AcceptedDevices.TREND_EVENT.ID, AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETIAUTO.ID, _
                                                    AcceptedDevices.VECTORETIS20.ID, AcceptedDevices.VECTORETIST20.ID, AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETS20.ID, _
                                                    AcceptedDevices.VECTORETST20.ID, AcceptedDevices.VECTORETST30.ID, AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.CARATETIS20.ID, AcceptedDevices.CARATETIST20.ID, _
                                                    AcceptedDevices.CARATETIST30.ID, AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.TREND2S20.ID, AcceptedDevices.TREND2ST20.ID, AcceptedDevices.TREND2ST30.ID, AcceptedDevices.VIVA4AUTO.ID, _
                                                    AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.MELODY4ST20.ID, AcceptedDevices.MELODY4ST30.ID, AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIST20.ID, _
                                                    AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.POINT2ST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST20.ID, _
                                                    AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID, AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.CARACPAP.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.ATMOIVORYAUTO.ID, _
                                                    AcceptedDevices.ATMOIVORYFLEX.ID, AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, AcceptedDevices.ATMOIVORYST30.ID
                    newRange = New Common.Range(122880, 131071)  ''0x1E000-0x1FFFF 
            End Select

            Return newRange
        End Get
    End Property

    ''' <summary>
    ''' The EDS region exists only for the listed RCI models with software version 2.14 or higher
    ''' and a saving type ending in EDS.
    ''' </summary>
    Public ReadOnly Property UsedEDSRange() As Common.Range
        Get
            Dim newRange As Common.Range = New Common.Range(0, 0)
            Select Case Me.ID
                Case AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VECTORETIS20.ID, _
                                                  AcceptedDevices.VECTORETIST20.ID, AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETS20.ID, _
                                                  AcceptedDevices.VECTORETST20.ID, AcceptedDevices.VECTORETST30.ID, AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.CARATETIS20.ID, AcceptedDevices.CARATETIST20.ID, _
                                                  AcceptedDevices.CARATETIST30.ID, AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.TREND2S20.ID, AcceptedDevices.TREND2ST20.ID, AcceptedDevices.TREND2ST30.ID, AcceptedDevices.ICARATETIAUTO.ID, _
                                                  AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIST20.ID, AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.VIVA4FLEX.ID, _
                                                  AcceptedDevices.VIVA4AUTO.ID, AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.MELODY4ST20.ID, AcceptedDevices.MELODY4ST30.ID, _
                                                  AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID, _
                                                  AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.POINT2ST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, _
                                                  AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID, _
                                                  AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, _
                                                  AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYFLEX.ID, AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, AcceptedDevices.ATMOIVORYST30.ID
                    ' Example: version 2.14 with THS_COS_EDS gives 131072 to 133887 (2816 bytes
                    ' starting just past 131071), while version 2.13 or the THS_COS saving type
                    ' gives Range(0, 0).
                    If Me.SoftwareVersion >= Convert.ToSingle(2.14) Then
                        If Me.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS Or Me.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS Then
                            newRange = New Common.Range(131072, 133887)  '0x20000-0x20AFF
                        End If
                    End If
            End Select
            Return newRange
        End Get
    End Property

    ''' <summary>
    ''' finding the searched Pressurerange of the connected device depended by their Devicetype
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PressureRange() As PressureRange
        Get
            Dim newRange As PressureRange
            'Geräte mit Druckumfang: 4-18
            Select Case Me.ID
                Case AcceptedDevices.AUTOTREND.ID, AcceptedDevices.FLEXTREND.ID, AcceptedDevices.PRISMA2.ID, AcceptedDevices.TREND_EVENT.ID, AcceptedDevices.CALYPSO.ID, AcceptedDevices.TRENDLIFE.ID, _
                                    AcceptedDevices.VIVA.ID, AcceptedDevices.PRISMA.ID, AcceptedDevices.VIVA2.ID
                    ' The same values as Case Else; these models are listed explicitly, but an
                    ' unlisted ID ends up with the identical range.
                    newRange = New PressureRange(4, 18, 0.5F)
                    '    Geräte mit Druckumfang: 5-20
                Case AcceptedDevices.MELODY2.ID, AcceptedDevices.BILEVELST20.ID, AcceptedDevices.MELODY.ID
                    newRange = New PressureRange(5, 20, 0.5F)
                Case AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VECTORETIS20.ID, AcceptedDevices.VECTORETIST20.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VECTORETAUTO.ID, _
                                                    AcceptedDevices.VECTORETS20.ID, AcceptedDevices.VECTORETST20.ID, _
                                                    AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.CARATETIS20.ID, AcceptedDevices.CARATETIST20.ID, AcceptedDevices.TREND2AUTO.ID, _
                                                    AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.TREND2S20.ID, AcceptedDevices.TREND2ST20.ID, _
                                                    AcceptedDevices.VIVA4AUTO.ID, AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.MELODY4ST20.ID, _
                                                    AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIST20.ID, _
                                                    AcceptedDevices.POINT.ID, AcceptedDevices.POINTS20.ID, _
                                                    AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.POINT2ST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALS20.ID, AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYFLEX.ID, AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID
                    newRange = New PressureRange(4, 20, 0.5F)
                ' These two ST25 models are the only RCI models with an upper bound of 25.
                Case AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID
                    newRange = New PressureRange(4, 25, 0.5F)
                Case AcceptedDevices.BILEVEL.ID, AcceptedDevices.MONOLEVEL.ID
                    newRange = New PressureRange(3, 18, 0.5F)
                Case AcceptedDevices.BILEVELST25.ID
                    newRange = New PressureRange(3, 25, 1.0F)
                Case AcceptedDevices.BILEVELST33.ID
                    newRange = New PressureRange(3, 33, 1.0F)
                Case AcceptedDevices.VECTORETST30.ID, AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.TREND2ST30.ID, AcceptedDevices.MELODY4ST30.ID, _
                                    AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.CARATETIST30.ID, _
                                    AcceptedDevices.ATMOIVORYST30.ID
                    newRange = New PressureRange(4, 30, 0.5F)
                    'alle anderen geräte {4..18, 0.5}
                Case Else
                    newRange = New PressureRange(4, 18, 0.5F)
            End Select
            Return newRange
        End Get
    End Property

    ''' <summary>
    ''' Gives the maximum progress value for reading device memory, chosen by model and software
    ''' version; any ID not listed gets 2100.
    ''' </summary>
    Public ReadOnly Property MemoryreadingProgressMaxValue() As Integer
        Get
            Dim value As Integer
            Select Case Me.ID
                Case AcceptedDevices.AUTOTREND.ID, AcceptedDevices.FLEXTREND.ID, AcceptedDevices.TREND_EVENT.ID
                    If Me.SoftwareVersion < Convert.ToSingle(1.502) Then
                        value = 2070
                    Else
                        value = 2100
                    End If
                Case AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VECTORETAUTO.ID, _
                                     AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.TREND2FLEX.ID, _
                                     AcceptedDevices.VIVA4AUTO.ID, AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.ATMOIVORYAUTO.ID, _
                                     AcceptedDevices.ATMOIVORYFLEX.ID
                    ' Example: on these models, version 2.14 gives 2150 and version 2.13 gives
                    ' 2100.
                    If Me.SoftwareVersion >= Convert.ToSingle(2.14) Then
                        value = 2150
                    Else
                        value = 2100
                    End If
                Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID
                    value = 2100
                Case AcceptedDevices.VECTORETIS20.ID, AcceptedDevices.VECTORETIST20.ID, AcceptedDevices.VECTORETST20.ID, AcceptedDevices.VECTORETS20.ID, AcceptedDevices.CARATETIS20.ID, AcceptedDevices.CARATETIST20.ID, _
                                    AcceptedDevices.TREND2ST20.ID, AcceptedDevices.TREND2S20.ID, AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.MELODY4ST20.ID, AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIST20.ID, _
                                    AcceptedDevices.VECTORETST30.ID, AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.TREND2ST30.ID, AcceptedDevices.MELODY4ST30.ID, _
                                    AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.CARATETIST30.ID, AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, AcceptedDevices.ATMOIVORYST30.ID, _
                                    AcceptedDevices.POINT2ST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID
                    ' The S20/ST models use much smaller values, 250 from version 2.14 and 200
                    ' before that.
                    If Me.SoftwareVersion >= Convert.ToSingle(2.14) Then
                        value = 250
                    Else
                        value = 200
                    End If
                Case AcceptedDevices.VIVA2.ID, AcceptedDevices.PRISMA2.ID, AcceptedDevices.MELODY2.ID
                    value = 200
                Case AcceptedDevices.POINTS20.ID, AcceptedDevices.POINT.ID
                    value = 300
                ' Per the inline comment, these two models read five 2-byte values, hence 5.
                Case AcceptedDevices.CALYPSO.ID, AcceptedDevices.TRENDLIFE.ID '5 x 2Byte
                    value = 5
                Case AcceptedDevices.VIVA.ID, AcceptedDevices.PRISMA.ID, AcceptedDevices.MELODY.ID, AcceptedDevices.BILEVELST20.ID, AcceptedDevices.BILEVELST25.ID, _
                                    AcceptedDevices.BILEVELST33.ID, AcceptedDevices.BILEVEL.ID, AcceptedDevices.MONOLEVEL.ID
                    value = 20
                Case Else
                    value = 2100
            End Select
            Return value
        End Get
    End Property

    ''' <summary>
    ''' CI Monolevel/Bilevel DeviceType : 
    '''  </summary>
    ''' <value>Requires a valid MediaCard Value. Otherwise returns UNDEFINED value.</value>
    ''' <returns>an Enum value of the 3 possible states "BILEVEL,MONOLEVEL,UNDEFINED"</returns>
    ''' <remarks>either implements a switch system(add new enum value) or returns a fixed value</remarks>
    Public ReadOnly Property CI_DeviceGroup() As CIDeviceType
        Get
            Select Case Me.ID
                Case AcceptedDevices.BILEVEL.ID, AcceptedDevices.BILEVELST20.ID, AcceptedDevices.BILEVELST25.ID, AcceptedDevices.BILEVELST33.ID, AcceptedDevices.MELODY.ID, AcceptedDevices.PRISMA.ID
                    Return CIDeviceType.Bilevel
                Case AcceptedDevices.MONOLEVEL.ID, AcceptedDevices.CALYPSO.ID, AcceptedDevices.TRENDLIFE.ID, AcceptedDevices.VIVA.ID
                    Return CIDeviceType.Monolevel
                Case Else
                    Return CIDeviceType.Undefined
            End Select
        End Get
    End Property

    ''' <summary>
    ''' getting for each parameter block the individual size and give a block array back of the individual size for the different
    ''' devices the firmwareVersion is also necessary
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns>array with the size of each parameter block</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function getParameterBlocksWritingSize(ByVal cmd As devicecom.DeviceCommand) As Byte()
        Dim newBlock() As Byte
        Dim i As Integer
        ' The patient block layout is the same for all devices: indices 0 to 40 give 41 entries,
        ' all 64 except entry 5, which is 44, for a total of 40 × 64 + 44 = 2604.
        If cmd.Equals(RCIcommand.PATIENT_WRITE) Then
            'alle Geräte
            ReDim newBlock(40)
            For i = 0 To 40
                newBlock(i) = 64
            Next
            newBlock(5) = 44
        ElseIf cmd.Equals(RCIcommand.PARAMETER_WRITE_CPAP) Then
            ' Membership in this array or the next one picks the four-entry layout below; arrays
            ' are searched through the IList cast, where IndexOf returns -1 when the ID is absent.
            Dim _CPAP_Uses8191Parameters() As String = _
                            {AcceptedDevices.MELODY2.ID, AcceptedDevices.VIVA2.ID, _
                             AcceptedDevices.PRISMA2.ID}


            Dim _CPAP_Uses11263Parameters() As String = _
                             {AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VECTORETIFLEX.ID, _
                              AcceptedDevices.VECTORETIS20.ID, AcceptedDevices.VECTORETIST20.ID, _
                              AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.CARATETIAUTO.ID, _
                              AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.CARATETIS20.ID, _
                              AcceptedDevices.CARATETIST20.ID, AcceptedDevices.CARATETIST30.ID, _
                              AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETFLEX.ID, _
                              AcceptedDevices.VECTORETS20.ID, AcceptedDevices.VECTORETST20.ID, _
                              AcceptedDevices.VECTORETST30.ID, AcceptedDevices.TREND2AUTO.ID, _
                              AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.TREND2S20.ID, _
                              AcceptedDevices.TREND2ST20.ID, AcceptedDevices.TREND2ST30.ID, _
                              AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.VIVA4AUTO.ID, _
                              AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.PRISMA4S20.ID, _
                              AcceptedDevices.MELODY4ST20.ID, AcceptedDevices.MELODY4ST30.ID, _
                              AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.ICARATETIS20.ID, _
                              AcceptedDevices.ICARATETIST20.ID, AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.POINT.ID, AcceptedDevices.POINTS20.ID, _
                              AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.POINT2ST20.ID, _
                              AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, _
                              AcceptedDevices.ATMOIVORYST30.ID, AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYFLEX.ID, _
                              AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID}

            ' Starts with three entries, of which the first two are the same for every device; the
            ' third entry stays 0 unless one of the branches sets it.
            ReDim newBlock(2)
            newBlock(0) = 61 'allgemeiner header
            newBlock(1) = 52 'allgemeiner header

            If Me.ID.Equals(AcceptedDevices.AUTOTREND.ID) Then
                Dim version As Single = Me.SoftwareVersion
                ' Versions between the bands, such as 1.301 to 1.303, 1.6 to 1.7, or below 1.3,
                ' match no branch and leave the third entry 0; for example, 1.65 gives {61, 52,
                ' 0}.
                If version >= 1.3 And version <= 1.302 Then
                    newBlock(2) = 32
                ElseIf version >= 1.303 And version <= 1.599 Then
                    newBlock(2) = 46
                ElseIf version >= 1.7 Then
                    newBlock(2) = 52
                End If
            ElseIf Me.ID.Equals(AcceptedDevices.FLEXTREND.ID) Then
                newBlock(2) = 52
            ElseIf Me.ID.Equals(AcceptedDevices.TREND_EVENT.ID) Then
                newBlock(2) = 52
            ElseIf CType(_CPAP_Uses8191Parameters, IList).IndexOf(Me.ID) <> -1 Then
                ' Preserve keeps the 61 and 52 already stored while adding a fourth entry.
                ReDim Preserve newBlock(3)
                newBlock(2) = 64    'Parameter
                newBlock(3) = 12    '12 Byte
            ElseIf CType(_CPAP_Uses11263Parameters, IList).IndexOf(Me.ID) <> -1 Then

                ReDim Preserve newBlock(3)
                newBlock(2) = 64    'Parameter
                ' Example trace for a model in the second list: 1.5 gives 12, 2.10 gives 13, 2.135
                ' gives 21, 2.5 gives 23, 3.0 with RCIprotocolVersion 0 gives 29, and 3.0 with
                ' RCIprotocolVersion 1 gives 43.
                If Me.SoftwareVersion < Convert.ToSingle(1.77) Then
                    newBlock(3) = 12 'Parameteranzahl
                ElseIf Me.SoftwareVersion < Convert.ToSingle(2.13) Then
                    newBlock(3) = 13 'Parameteranzahl Punkt ab Softwarestand 2.08, Atmos ab Softwarestand 1.77
                ElseIf Not (Me.ID.Equals(AcceptedDevices.POINT.ID) Or Me.ID.Equals(AcceptedDevices.POINTS20.ID)) Then
                    If Me.SoftwareVersion < Convert.ToSingle(2.14) Then
                        newBlock(3) = 21
                    ElseIf Me.SoftwareVersion < Convert.ToSingle(3) Then
                        newBlock(3) = 23
                    ElseIf Me.RCIprotocolVersion < 1 Then
                        newBlock(3) = 29
                    Else
                        newBlock(3) = 43
                    End If
                Else
                    newBlock(3) = 13
                End If

            End If
        End If
        ' A CPAP write for a model in neither array and not one of the three named models returns
        ' {61, 52, 0}.
        Return newBlock
    End Function

    ''' <summary>
    ''' getting a RCI devicetype the automated calculated size of p-parameter
    ''' method saves and returns the calculated size of RCI p-parameter
    ''' </summary>
    ''' <value>readonly property returns the size of RCi P-parameter</value>
    ''' <returns>returns an integer as a value</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RCIParameterSize() As Integer
        Get
            Dim blocks() As Byte = getParameterBlocksWritingSize(RCIcommand.PARAMETER_WRITE_CPAP)
            Dim value As Integer
            Dim singleBlock As Integer
            For Each singleBlock In blocks
                value = value + singleBlock
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' property get the information whether the blower is running/writing or not writing (idle status)
    '''  </summary>
    ''' <value></value>
    ''' <returns>bool when the blower is "locked"(is writing or is reading data) its return true, otherwise false</returns>
    ''' <remarks></remarks>
    Public Property IsBlowerRunning() As Boolean
        Get
            Return Me.m_blowerRunning
        End Get
        Set(ByVal value As Boolean)
            If Me.m_blowerRunning <> value Then
                Me.m_blowerRunning = value
                log.InfoFormat(">> blower changed status to: {0}", Me.m_blowerRunning)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Eigenschaft, welche den rSF300 Geräteaustauschmodus Zustand setzt oder abfragt.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsCalibrationRunning() As Boolean
        Get
            Return Me.m_CalibrationRunning
        End Get
        Set(ByVal value As Boolean)
            If Me.m_CalibrationRunning <> value Then
                Me.m_CalibrationRunning = value
                log.InfoFormat(">> device changed calibration running status to: {0}", Me.m_CalibrationRunning)
            End If
        End Set
    End Property

    ''' <summary>
    ''' comparing two breathequipment if they are equal but only comparing devicename and softwareversion
    ''' </summary>
    ''' <param name="obj1">
    ''' The <see cref="System.Object">Object</see> to compare with
    ''' the current <see cref="System.Object">Object</see>.
    ''' </param>
    ''' <returns>
    ''' True if the specified <see cref="System.Object">Object</see>
    ''' is equal to the current
    ''' <see cref="System.Object">Object</see>; otherwise, False.
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Function Equals(ByVal obj1 As Object) As Boolean
        If obj1 Is Nothing = False Then
            Try
                Dim anotherDevice As BreathDevice = CType(obj1, BreathDevice)
                ' Example: names differing only in case, both at version 2.14, give True; the same
                ' name at 2.14 and 2.15 gives False and logs the version mismatch.
                If Me.DeviceName.ToUpper().Equals(anotherDevice.DeviceName.ToUpper()) And Me.SoftwareVersion = anotherDevice.SoftwareVersion Then

                    Return True
                Else
                    ' Each differing part is logged separately, so a mismatch in both name and
                    ' version produces two log entries.
                    If Me.SoftwareVersion <> anotherDevice.SoftwareVersion Then
                        log.InfoFormat(">> Old Softwareversion: {0} doesn't equates with the new one: {1}", Me.SoftwareVersion, anotherDevice.SoftwareVersion)
                    End If
                    If Me.DeviceName.ToUpper().Equals(anotherDevice.DeviceName.ToUpper()) = False Then
                        log.InfoFormat(">> Old DeviceName: {0} doesn't equates with the new one: {1}", Me.DeviceName.ToUpper(), anotherDevice.DeviceName.ToUpper)
                    End If
                    Return False
                End If

            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds the serial number check on top of Equals; False from Equals short-circuits everything,
    ''' so a name or version mismatch never reaches the serial comparison.
    ''' </summary>
    Public Function EqualsComplete(ByVal obj1 As Object) As Boolean
        Dim b As Boolean = False
        If Me.Equals(obj1) Then
            ' The cast cannot fail here, because Equals only returns True after the same cast
            ' succeeded.
            Dim anotherDevice As BreathDevice = CType(obj1, BreathDevice)
            If Me.SerialNumber Is Nothing = False Then
                If Me.SerialNumber.Equals(anotherDevice.SerialNumber) Then
                    b = True
                Else
                    log.InfoFormat(">> Old Serialnumber: {0} doesn't equates with the new one: {1}", Me.SerialNumber.ToString, anotherDevice.SerialNumber.ToString)
                End If
            Else
                'If both Nothing then return True
                If anotherDevice.SerialNumber Is Nothing = True Then
                    b = True
                Else
                    log.InfoFormat(">> Old Serialnumber: {0} doesn't equates with the new one: {1}", "Nothing", anotherDevice.SerialNumber.ToString)
                End If
            End If
        End If
        Return b
    End Function

    ''' <summary>
    ''' either Devicename SerialNumber and Version or DeviceName Version and PortNumber can be used as a unique ID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String

        Dim serial As String = String.Empty
        If Me.SerialNumber Is Nothing = False Then
            serial = Me.SerialNumber.ToString
        End If

        Dim port As String = String.Empty
        If DeviceModel.getInstance.PortCommunication Is Nothing = False Then
            If DeviceModel.getInstance.PortCommunication.PortInfo Is Nothing = False Then
                port = DeviceModel.getInstance.PortCommunication.PortInfo.Serial
            End If
        End If

        Dim str As StringBuilder = New StringBuilder()
        str.Append("Name: ")
        str.Append(Me.DeviceName)
        str.Append(", SoftwareVersion: ")
        str.Append(Me.SoftwareVersion)
        str.Append(", SerialNo: ")
        str.Append(serial)
        ' IIf returns Object, which is appended as text; an empty port leaves the port part out
        ' entirely.
        str.Append(IIf(port.Length > 0, ", OnlinePort: " & port, String.Empty))
        Return str.ToString
    End Function

    ''' <summary>
    ''' making a clone of BreathEquipment, www.tangiblesoftwaresolutions.com recommends to not use the Icloneable interface
    ''' (Class designs that need to clone complex objects will not work well with Icloneable)
    ''' </summary>
    ''' <returns>a cloned object of BreathEquipment</returns>
    ''' <remarks>do a memeberwise clone and clone the serial number separately
    ''' all other properties are a value type for that the memeberwisclone is fine
    ''' </remarks>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim mybreath As BreathDevice
        mybreath = New BreathDevice(Me.ID, Me.DeviceName, Me.IsCIProtocoll, Me.DeviceGroup)
        mybreath = CType(MyBase.MemberwiseClone(), BreathDevice)
        If Me.SerialNumber Is Nothing = False Then
            mybreath.SerialNumber = CType(Me.SerialNumber.Clone, SerialNumber)
        Else
            mybreath.SerialNumber = Nothing
        End If
        Return mybreath
    End Function
    ''' <summary>
    ''' Restores the constructor defaults for DataSource, OnlineState and ProcessorType, and clears
    ''' mode, version and serial number. EEPROMsaveType, RCIprotocolVersion, ComInfo, DeviceLogs,
    ''' the stored time and both running flags keep their values. With version 0, version-gated
    ''' properties take their lowest branch; for example, RCIParameterSize for a second-list model
    ''' becomes 61 + 52 + 64 + 12 = 189.
    ''' </summary>
    Public Sub ClearDynPropertys()
        'clearing
        Me.DataSource = DeviceGroup.CPAP
        Me.OnlineState = OnlineState.ONLINE
        Me.ProcessorType = ProcessorType.unimportant
        Me.selectedMode = 0
        Me.SoftwareVersion = 0
        Me.SerialNumber = Nothing
    End Sub


End Class

End Namespace
