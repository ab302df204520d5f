''' <summary>
''' identifiers of the entries in the parameter change log of the device
''' </summary>
Public Enum APC_Entry_ID As Integer
	''' <summary>
	''' Values are hexadecimal, so &amp;H20 (32) directly follows &amp;H19 (25) and codes 26 to 31
	''' have no entry; the same gap follows &amp;H49.
	''' </summary>
	DateChange = &H1
	TimeChange = &H2
	Mode = &H10
	AutomaticStatus = &H11
	AutomaticDelayTime = &H12
	AutomaticPressThresholdOn = &H13
	AutomaticPressThresholdOff = &H14
	MaskAlertTime = &H15
	MaskAlertPressureDifference = &H16
	SoftStartTime = &H17
	TherapiePressCPAP = &H18
	SoftstartPressCPAP = &H19
	TherapiePressFlex = &H20
	SoftstartPressFlex = &H21
	FlexLevel = &H22
	ThreapiePressMinAPAP = &H30
	ThreapiePressMaxAPAP = &H31
	TherapiePressAPAP = &H32
	SoftstartPressAPAP = &H33
	MaskType = &H34
	PressureSteepness = &H35
	InspPressure = &H40
	ExpPressure = &H41
	ISlope = &H42
	ESlope = &H43
	SoftstartPressBilevel = &H44
	ITrigger = &H45
	ETrigger = &H46
	Trigger = &H47
	RespiFrequenz = &H48
	InspirationTime = &H49
	LatencyTime = &H50
	MinInspiTime = &H51
	MaxInspiTime = &H52
	BackupFrequency = &H53
	TargetVolume = &H54
	AdditionalPressure = &H55
	ParaLowTidalVolumeAlert = &H56
	ParaApnoeAlert = &H57
	ParaMaskWithoutAirOutletAlert = &H58
	IFLEX = &H59
	EFLEX = &H60
	I_MAX_FLEX_ADD_PRESSURE = &H61
	I_FLEX_RESISTANCE = &H62
	I_FLEX_PROFILE = &H63
	E_MAX_FLEX_SUB_PRESSURE = &H64
	E_FLEX_RESISTANCE = &H65
	E_FLEX_PROFILE = &H66
	SHOW_BACK_RESPIRATION = &H67
	DEVICE_NAME_SHOW_TO = &H68
	USAGE_BACTERIUM_FILTER = &H69
	RESISTANCE_OSCILLATION = &H6A
	MENU_ART = &H6B
	Inspiration_Ratio = &H6C
	FilterCounterDeleted = &H70
	OperationTimeDeleted = &H71
	TurbineTimeDeleted = &H72
	TherapieTimeDeleted = &H73
	MaskAlert = &H80
	ACdumpAlert = &H81
	PressOverloadAlert = &H82
	LowTidalVolumeAlert = &H83
	ApnoeAlert = &H84
	MaskWithoutAirOutletAlert = &H85
	AlertAccuEmpty = &H86
	DATfileSaved = &H90
	''' <summary>
	''' Zero is used by no other entry, so ArtificialLog stays distinct from every code above.
	''' </summary>
	ArtificialLog = 0

	''' <summary>
	''' Second names used by APC_Entry (captions and value texts); each stands for the code
	''' of the entry it names.
	''' </summary>
	OperationMode = Mode
	Automatic = AutomaticStatus
	AutoTime = AutomaticDelayTime
	AutoPressure = AutomaticPressThresholdOn
	AutoPressure2 = AutomaticPressThresholdOff
	MaskAlarmTime = MaskAlertTime
	MaskAlarmPressureDiff = MaskAlertPressureDifference
	TherapyPressure = TherapiePressCPAP
	TherapyPressureCPAP = TherapiePressCPAP
	TherapyPressureStep = SoftstartPressCPAP
	FlexPressureCPAP = TherapiePressFlex
	FlexPressureCPAPStep = SoftstartPressFlex
	TherapyPressureStartBiPAP = TherapiePressAPAP
	TherapyPressureMaxBiPAP = ThreapiePressMaxAPAP
	TherapyPressureMinBiPAP = ThreapiePressMinAPAP
	TherapyPressureStepBiPAP = SoftstartPressAPAP
	StepPressBiPAP = PressureSteepness
	TherapyPressureInspirationBiPAP = InspPressure
	TherapyPressureExspirationBiPAP = ExpPressure
	SlopeInspiration = ISlope
	SlopeExspiration = ESlope
	TherapyPressureSoftstartBiPAP = SoftstartPressBilevel
	WakeUp = Trigger
	BreathFrequency = RespiFrequenz
	ExtraInspirationTime = InspirationTime
	DelayTime = LatencyTime
	MinimalInspirationTime = MinInspiTime
	MaximumInspirationTime = MaxInspiTime
	MaximumBackupFrequency = BackupFrequency
	AdditionalPressureTargetVolume = AdditionalPressure
	LowMinuteVolume = ParaLowTidalVolumeAlert
	ApnoeAlarmTime = ParaApnoeAlert
	ApnoeAlarm = ParaMaskWithoutAirOutletAlert
	IMaxFlexPressure = I_MAX_FLEX_ADD_PRESSURE
	IFlexResistance = I_FLEX_RESISTANCE
	IFlexProfile = I_FLEX_PROFILE
	EMaxFlexPressure = E_MAX_FLEX_SUB_PRESSURE
	EFlexResistance = E_FLEX_RESISTANCE
	EFlexProfile = E_FLEX_PROFILE
	ShowBackRespiration = SHOW_BACK_RESPIRATION
	IntroDeviceNameTimeout = DEVICE_NAME_SHOW_TO
	BacteriaFilterUsage = USAGE_BACTERIUM_FILTER
	ResistanceOscillation = RESISTANCE_OSCILLATION
	DisableCompleteMenu = MENU_ART
	InspirationPerCent = Inspiration_Ratio
	FilterTime = FilterCounterDeleted
	StandByTime = OperationTimeDeleted
	BlowerTime = TurbineTimeDeleted
	TherapyTime = TherapieTimeDeleted
	EmptyAccuAlert = MaskAlert
	FanAlert = PressOverloadAlert
	ActualVolumeAlert = LowTidalVolumeAlert

	''' <summary>
	''' Entries with no counterpart above; the codes follow DATfileSaved.
	''' </summary>
	DeviceStart = &H91
	ATMOlineTestSendData = &H92
	DisplayDeviceVersion = &H93

	''' <summary>
	''' Keys of APC_DATreference_Entry.getParaValue: each reads the stored parameter set at the
	''' byte offset of the setting (devicedef.RCIParameterDefinition), so each stands for the
	''' entry of that setting.
	''' </summary>
	PARA_StimulationLevel_I1 = Mode
	PARA_Model = AutomaticStatus
	PARA_DDDRmodeOn = AutomaticDelayTime
	PARA_MTR = AutomaticPressThresholdOn
	PARA_Template_VS2 = AutomaticPressThresholdOff
	PARA_DATugcatOn = MaskAlertTime
	PARA_AutoAdjustZone = MaskAlertPressureDifference
	PARA_StimulationLevel_A2 = SoftStartTime
	PARA_StimulationLevel_A1 = TherapiePressCPAP
	PARA_PulseWidth_A2 = SoftstartPressCPAP
	PARA_StimulationLevel_V1 = TherapiePressFlex
	PARA_StimulationLevel_V2 = SoftstartPressFlex
	PARA_V1A1delay = FlexLevel
	PARA_AVIleng = ThreapiePressMinAPAP
	PARA_PVARPleng = ThreapiePressMaxAPAP
	PARA_ARPleng = TherapiePressAPAP
	PARA_AEIleng = SoftstartPressAPAP
	PARA_Tachy_V1_VT3_Template_AVDiffMax = MaskType
	PARA_PulseWidth_A1 = PressureSteepness
	PARA_Tachy_V1_VT1_Detection_NumEventsForOnset = InspPressure
	PARA_Tachy_V1_VT1_RateCutoff_Min = ExpPressure
	PARA_Tachy_V1_VT2_RateCutoff_Min = ISlope
	PARA_Tachy_V1_VT3_RateCutoff_Min = ESlope
	PARA_Tachy_V1_VF_RateCutoff_Min = SoftstartPressBilevel
	PARA_Tachy_V1_VT1_RateStabilityCutoff = ITrigger
	PARA_Tachy_V1_VF_RateStabilityCutoff = ETrigger
	PARA_Tachy_V1_VT1_OnsetStabilityCutoff = Trigger
	PARA_Tachy_V1_Detection_VTVFsplit = RespiFrequenz
	PARA_Tachy_V1_Detection_VFonset = InspirationTime
	PARA_Tachy_V1_Detection_VSonset = LatencyTime
	PARA_Template_VT3 = MinInspiTime
	PARA_Template_VF = MaxInspiTime
	PARA_Template_VS = BackupFrequency
	PARA_Template_VT1 = TargetVolume
	PARA_Template_VT2 = AdditionalPressure
	PARA_BackupAVIleng = ParaLowTidalVolumeAlert
	PARA_VoltageThreshold = ParaApnoeAlert
	PARA_SearchBack = ParaMaskWithoutAirOutletAlert
	PARA_IFlex = IFLEX
	PARA_EFlex = EFLEX
	PARA_MaxBurst = I_FLEX_RESISTANCE
	PARA_MinBurst = E_FLEX_RESISTANCE
	PARA_MaxTime = DEVICE_NAME_SHOW_TO
	PARA_Increment = USAGE_BACTERIUM_FILTER
	PARA_SilentThreshold = RESISTANCE_OSCILLATION
	PARA_AutomaticEFlexControl = MENU_ART
	PARA_BackupEndOfLife = Inspiration_Ratio
	PARA_LowEnergy_Recharge_PulseWidth = OperationTimeDeleted
	PARA_LowEnergy_Recharge_Rate = TurbineTimeDeleted
	PARA_LowEnergy_Recharge_DegreesC = TherapieTimeDeleted
	PARA_LowEnergy_Recharge_Amplitude = FilterCounterDeleted
End Enum

''' <summary>
''' Levels of Deklarationen.ServiceMode (0 user, 1 service, 2 manufacturer) as the times and
''' counters layout and the SD card form name them.
''' </summary>
Public Enum ServiceType
	BasicServcie = 0
	StandardService = 1
	IsService = StandardService
	SVC_HIGH = 2
End Enum

Namespace devicedef
#Region " COMPLIANCE DATA - enums for device description data access "

''' <summary>
''' Determines the type of medical device
''' </summary>
Public Enum DeviceGroupId As Integer
	''' <summary>
	''' Group values step by 4 from CPAP, and -1 marks no group without clashing with CPAP's 0.
	''' </summary>
	NO_DEVICE_GROUP = -1
	CPAP = 0
	AIB = 4
	PDB = 8
	REMOTE = 12
	SD_Device = 16
	SD_INIT = 20
	' name of the main form's status label ("Smart Card Reader")
	SD = SD_Device
End Enum

Public Enum DeviceLanguage As Integer
	German = 0
	English = 1
End Enum

' a part of a file type description
Public Enum CIDeviceType
	Monolevel = 0
	Bilevel = 1
	ST = 2
	Undefined = 3
	' names of the calibration tests (bilevel records with 8 values, monolevel with 3)
	S_Group = Bilevel
	P_Group = Monolevel
End Enum

' file type description
Public Enum CIfileID
	''' <summary>
	''' Values 1 and 12 to 26 have no member, so a file id in that range matches no name here.
	''' </summary>
	NONE = 0
	MONOLEVEL = 2
	BILEVEL = 3
	ST20 = 4
	ST25 = 5
	ST33 = 6
	HULMONOLEVEL = 7
	HULBILEVEL = 8
	HULST = 9
	TREND210FDA = 10
	CALYPSO = 11
	Tlife = 27
	''' <summary>
	''' names of FrmMain.GetCIdeviceFromFileCItype, matched by the device each file type gives
	''' (the humidifier types 7 to 9 name the devices that the base types 2 to 4 give for
	''' their special versions)
	''' </summary>
	Prisma = BILEVEL
	BiLevelCS = ST20
	BiLevelST = ST25
	BiLevelS = ST33
	VIVA = HULMONOLEVEL
	SV400 = HULBILEVEL
	Melody = HULST
	Emerald = Tlife
End Enum

''' <summary>
''' different methods of saving data from inside the device
''' 
''' THS_COS: "Therapy/Compliance/Service"
''' COS: "Compliance/Service" (aka EnduranceTestDevice)
''' THS_COS_EDS: "Therapy/Compliance/Service/Extended_Debug"
''' COS_EDS: "Compliance/Service/Extended_Debug"
''' </summary>
''' <remarks>the enumeration index is used to address internal arrays to speed up lookups. numbers can't be changed</remarks>
Public Enum Enum_EEPROMsavingType As Byte
	THS_COS = 0
	COS = 1
	THS_COS_EDS = 2
	COS_EDS = 3
	' device types of the updater (saved byte 199); appended
	FLEXTREND = 4
	eCPAP = 5
	Intellio = 6
End Enum

Public Enum OnlineState
	ONLINE = 0
	OFFLINE = 1
	' names of the main form's status label (online / offline and archive texts)
	OnlineStateOn = ONLINE
	OnlineStateUndef = OFFLINE
End Enum

Public Enum ProcessorType
	Motorola = 0
	Atmel = 1
	unimportant = 2
End Enum

#End Region

End Namespace

Namespace devicelog
#Region " THERAPY DATA "

	''' <summary>
	''' Each member is one bit of a byte (1 to 128), so one mode value can hold several flags, e.g.
	''' 129 is AUTOMATIC_ON together with HEAT_ON.
	''' </summary>
	Public Enum MasterMode
		AUTOMATIC_ON = 1
		BLOCKER_ON = 2
		DISPLAY_FULL = 4
		ALARM_ON = 8
		TURBINE_STATUS_ON = 16
		SOFTSTART_ACTIVE = 32
		DISPLAY_ACCURATE_PRESSURE = 64
		HEAT_ON = 128
	End Enum

	''' <summary>
	''' Each state is one bit. Bits 8 and 10 to 13 have no name, and ALIGNMENT_AFTER_ARTEFACT is bit
	''' 15 (32768) although it is listed before bit 9.
	''' </summary>
	Public Enum DeviceState
		INITIALIZING = 1 << 0
		STANDBY = 1 << 1
		MASKTEST = 1 << 2
		SOFTSTART = 1 << 3
		THERAPY = 1 << 4
		CHECK = 1 << 5
		ALIGNMENT = 1 << 6
		PARAMETERCHANGE = 1 << 7
		ALIGNMENT_AFTER_ARTEFACT = 1 << 15
		CALIBRATION = 1 << 9
		ACCESS_ACTIVE = 1 << 14
	End Enum

	''' <summary>
	''' All sixteen bits are used, from 1 for TAKEN_FIRST_NORM_VALUE up to 32768 for
	''' MOUTH_EXPIRATION_ON.
	''' </summary>
	Public Enum Algorithmus
		TAKEN_FIRST_NORM_VALUE = 1 << 0
		HYPNOE_ON = 1 << 1
		APNOE_ON = 1 << 2
		SAVING_DELAYED = 1 << 3
		BREATH_RESISTANCE = 1 << 4
		LECKAGE_INCREASED = 1 << 5
		SNORE_INCREASED = 1 << 6
		NORM_VALUES_CHANGED = 1 << 7
		SPONTANEOUS_BREATHING = 1 << 8
		COMMON_ARTEFACT = 1 << 9
		PREVENTION = 1 << 10
		FLATTENING = 1 << 11
		BASE_PRESSURE_ON = 1 << 12
		PRESSURE_INCREMENT_END = 1 << 13
		HYPERVENTILATION_ON = 1 << 14
		MOUTH_EXPIRATION_ON = 1 << 15
	End Enum

	''' <summary>
	''' state flags of the oxygen sensor
	''' </summary>
	Public Enum OxygenState
		SENSOR_DISCONNECTED = 1 << 0
		FINGER_OUT = 1 << 1
		PULSE_WAVE_DETECTED = 1 << 2
		PULSE_SEARCHING = 1 << 3
		PULSE_SEARCHING_TO_LONG = 1 << 4
		PULSATION_TO_LOW = 1 << 5
		LOW_SIGNAL = 1 << 6
		SURROUNDING_LIGHT_TOO_MUCH = 1 << 7
		PURTURBATION_TOO_MUCH = 1 << 8
		MOVEMENT_ARTEFACTS_TOO_MUCH = 1 << 9
		SENSOR_DEFECT = 1 << 10
		VOLTAGE_NOT_IN_TOLERANCE = 1 << 11
		WORKING_TEMPERATURE_NOT_IN_TOLERANCE = 1 << 12
		WRONG_SENSOR = 1 << 13
		DATA_OUT_OF_SCOPE = 1 << 14
	End Enum

	Public Enum MemoryKind
		COMPLIANCE = 0
		THERAPY = 1
		EDS = 2
	End Enum
#End Region

#Region " therapie data types"

	'these are the DataKinds that are saved in the therapyfile. they are column-identifiers
	'of the datatable
	Public Enum DataKind As Byte
		''' <summary>
		''' Values must fit a Byte. Each one equals the TherapyIdentifier code for the same data;
		''' EZM_MIDDLE_SYSTEM_FLOW matches EZM_SYSTEM_FLOW (&amp;H54).
		''' </summary>
		MASK_PRESSURE = &H12
		MIDDLE_SYSTEM_FLOW = &H13
		MODE = &H14
		EZM_BREATH_FLOW_CURRENT = &H53
		EZM_MIDDLE_SYSTEM_FLOW = &H54
		EZM_MASK_PRESSURE_ACTUAL = &H55
		EZM_RELATIVE_BREATH_VOLUME = &H56
		EZM_RESISTANCE_SHORT = &H57
		EZM_RESISTANCE_LONG = &H58
		EZM_SNORE_LEVEL_CURRENT = &H59
		EZM_SNORE_LEVEL = &H5A
		EZM_MODE = &H5B
		EZM_FREQUENCY = &H5C
		EZM_TIDAL_VOLUME = &H5F
		OXYGEN_VALUE_QUALITY = &H80
		OXYGEN_PULS = &H81
		OXYGEN_DEVICE_STATE = &H82
	End Enum
#End Region
End Namespace
