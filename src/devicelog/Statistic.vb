Namespace devicelog

#Region "Statistik Enumerations"
	Public Enum AmountType
		AllMinutes
		MinutesPerHour
	End Enum

	''' <summary>
	''' Numbering is implicit from 0 and the blank line has no effect, so CommonArtefact is 11.
	''' Inserting a member shifts every later value.
	''' </summary>
	Public Enum CommonStatisticType
		Pressure
		Apnoe
		CentralApnoe
		ObstructiveApnoe
		MixedApnoe
		Hypopnoe
		BreathResistance
		Snore
		Hyperventilation
		AdjustmentPhase
		Leakage

		CommonArtefact
		MouthExpiration
		CPAPBasePressure
		Oxigene
		Pulse
		ObstructiveHypopnoe
	End Enum

#End Region

End Namespace

Namespace gui

#Region "Bar-View-Structs/Enumerations"
	''' <summary>
	''' subset of seen events that may draw as bars. for visual selection
	''' </summary>
	Public Enum KindOfBarView
		''' <summary>
		''' Only CentralApnoe to Snore (0 to 6) share values with BarViewDataRefinement. From 7 on
		''' they differ: Apnea is 7 here but 14 there.
		''' </summary>
		CentralApnoe
		ObstructiveApnoe
		MixedApnoe
		Hypopnoe
		ObstructiveHypopnoe
		Resistance
		Snore
		Apnea
		DeviceState
		Mode
		Hyperventilation
		AdjustmentPhase
		Leakage
		CommonArtefact
		MouthExpiration
		CPAPBasePressure
		SpontaneousBreathing
		' alignment kinds of the therapy information view (one colour); appended
		Alignment
		AlignmentRunningIn
		AlignmentReserve
		AlignmentRandomA_40
		AlignmentRandomA_41
		AlignmentDS
		AlignmentDSRunningIn
	End Enum

	''' <summary>
	''' subset of point(curve) kinds to select
	''' </summary>
	Public Enum KindOfCurveView
		Pressure
		BreathFlow
		SystemFlow
		RelativeBreathVolume
		Oxygen
		Pulse
		Frequency
		TidalVolume
	End Enum
#End Region

End Namespace

Namespace gui
#Region "Therapie File Data"

#Region "Filter Enums"
	''' <summary>
	''' this enumerates the different levels of events. Focussed on algoreleationtype
	''' </summary>
	''' <remarks>the enumeration index is used to address internal arrays to speed up lookups. numbers can't be changed</remarks>
	Public Enum BarViewDataRefinement
		CentralApnoe
		ObstructiveApnoe
		MixedApnoe
		Hypopnoe
		ObstructiveHypopnoe
		Resistance
		Snore
		Leckage
		BasePressureOn
		Hyperventilation
		MouthExpiration
		Alignment
		CommonArtefact
		Mode
		Apnea
		SpontaneousBreathing
		Ventilation
		' second names of the therapy information view for the members above
		BasePressure = BasePressureOn
		TherapyRunning = BasePressureOn
		Snoring = Snore
		Leakage = Leckage
		Ressistance = Resistance
		AlignmentStandard = Alignment
		ObstructEventThreshold = ObstructiveApnoe
		' device state kinds drawn with hatch patterns; appended
		Mask_In = 17
		Mask_Out = 18
		Schlauchdiagnose = 19
		SDCardError = 20
	End Enum
#End Region

#End Region
End Namespace

Namespace devicelog

#Region "Filtering"
	''' <summary>
	''' The values are not seconds; TenSeconds is 2.
	''' </summary>
	Public Enum EnumEventTimeFilter
		None = 0
		FiveSeconds = 1
		TenSeconds = 2
		' names of the therapy information view (label "Current 0 sec" / "Current 10 sec")
		ZeroMinutes = None
		BeginFiveMinutes = FiveSeconds
		TenMinutes = TenSeconds
	End Enum

	Public Enum EnumTherapyTimeFilter
		NORMAL = 0
		INTERN = 1
	End Enum
#End Region

End Namespace

Namespace gui

#Region "Log Data"
	Public Enum LogsDataSource
		Therapy
		EZM
		PDB
		SD_Device
	End Enum


#End Region


End Namespace

Namespace devicecom


#Region " Communication classes "
	''' <summary>
	''' Only OK is set explicitly and the rest count on from it, so PORT_ALREADY_OPEN is 1 and
	''' UNDEFINED is 6.
	''' </summary>
	Public Enum RS232ErrorCode
		OK = 0
		PORT_ALREADY_OPEN
		PORT_WRONG_PARAMETER
		PORT_UNAUTHORIZED_ACCESS
		WRONG_PORT_NAME
		IO_ERROR
		UNDEFINED
	End Enum
#End Region

#Region " enums for communication "
	Public Enum PurgeType
		[Send]
		[Receive]
		[All]
		' names of the FTDI and RS232 interfaces
		TX = [Send]
		RX = [Receive]
		transmit = [Send]
		transmit_receive = [All]
	End Enum

	Public Enum LatencyTimer
		fast = 1
		slow = 16
	End Enum

	''' <summary>
	''' The latency that Open takes, as the tests name it.
	''' </summary>
	Public Enum CommUnit
		P1 = LatencyTimer.fast
	End Enum

	''' <summary>
	''' Each value equals its number of data bits.
	''' </summary>
	Public Enum CommBits As Byte
		BITS_7 = 7
		BITS_8 = 8
	End Enum

	Public Enum DeviceProtocoll
		CI = 0
		RCI = &HFF
	End Enum
#End Region

End Namespace

#Region "Progress Bar Max Value Seting Structure/Enums"
	Public Delegate Sub ProgressBarMaxValueSettingDelegate(ByVal PortIndexList As IList)
#End Region

#Region "Progress DialogView Setting/Raising Structures/Enums"
	''' <summary>
	''' The #Region lines do not affect numbering, so Patient is 0 and offline is 7.
	''' </summary>
	Public Enum MainViews
#Region " From Therapy "
		Patient
#Region " From Therapy Start "
		ParameterSettings
		TherapyCalendar
		TherapyInformations
#End Region
		AlertParameterChanges
		TherapyStatistics
#End Region
		TimesAndCounters
#Region " __Archiv__ "
		offline
#End Region
		' second names of the main form (selectMainView, showMainView), matched by their captions
		PatientView = Patient
		SettingsView = ParameterSettings
		CalendarView = TherapyStatistics
		InformationView = TherapyInformations
		TherapyInformation = TherapyInformations
		CleaningView = AlertParameterChanges
		APC = AlertParameterChanges
		StatisticView = TherapyCalendar
		TherapyStatistic = TherapyStatistics
		DiagnosticsView = TimesAndCounters
		NoDeviceView = offline
	End Enum

#End Region
