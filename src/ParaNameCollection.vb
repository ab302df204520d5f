' Maps each named device parameter to its zero-based position in a parameter list, with one layout
' per device family. Every public Integer field holds an index, not a parameter value. A layout
' method first calls SetDefault, which sets every field to -1 and zeroes the layout counts. It
' then assigns positions from 0 upward and records the highest position in its own count field.
' Only the most recent layout call is in effect, so one field can mean different positions:
' PressureInsp is 61 after ParaNamesAuto, 27 after ParaNamesBiLevel and 63 after ParaNamesPOINT.
Option Strict On
Option Explicit On

Partial Public Class ParaNameCollection

#Region "Members"

	' Standard Settings
	Public StartPress As Integer
	''' <summary>
	''' Like StartPress above, each field holds an index into the active layout, or -1 when that
	''' layout has no such parameter. The group headings only sort the names; a layout may place a
	''' field from any group at any position, as ParaNamesHUL2 puts SoftPressBIPAP at 0.
	''' </summary>
	Public MinPress As Integer
	Public MaxPress As Integer
	Public SoftPressAPAP As Integer
	Public SoftPressCPAP As Integer
	Public PressCPAP As Integer
	Public PressStep As Integer
	Public SoftStartTime As Integer
	Public MaskTestTime As Integer
	Public MaskAlarmState As Integer
	Public MaskAlarmTime As Integer
	Public MaskAlarmPress As Integer
	Public Mode As Integer
	Public Language As Integer
	Public AutoState As Integer
	Public AutoPress As Integer
	Public AutoPress2 As Integer
	Public AutoTime As Integer
	Public PinState As Integer
	Public PinCode As Integer
	Public FilterTime As Integer
	Public AlarmClockState As Integer
	Public AlarmClockHour As Integer
	Public AlarmClockMinute As Integer
	Public AlarmClockSlumber As Integer
	Public HeatingStep As Integer
	Public LCD As Integer
	Public BlowerState As Integer
	Public FilterCycle As Integer
	Public BlowerCycle As Integer
	Public StandByServiceTime As Integer
	Public BlowerServiceTime As Integer
	Public StandByTime As Integer
	Public BlowerTime As Integer
	Public TherapyTime As Integer
	Public SerialNumber As Integer
	Public IntroText As Integer
	Public ExistingLanguage As Integer
	Public MenuType As Integer
	Public MenuTypeChangeBlocked As Integer
	Public SaveMenuPermanent As Integer
	Public SaveMenuTemporary As Integer
	Public FlexLevel As Integer
	Public DisplayIntro As Integer
	Public DisplaySWVersion As Integer
	Public DisplayTherapy As Integer
	Public EEPROMStorage As Integer
	Public DisplayParameter As Integer
	Public StandByCycle As Integer
	Public StandByRealTime As Integer
	Public BlowerRealTime As Integer
	Public PressureInsp As Integer
	Public PressureExsp As Integer
	Public SlopeInsp As Integer
	Public SlopeExsp As Integer
	Public MenuScroll As Integer
	Public DisplayAccuracy As Integer
	Public Trigger As Integer
	Public HeatingDisplay As Integer
	Public SoftStartState As Integer
	' BiLevel
	Public Frequency As Integer
	''' <summary>
	''' Frequency, InspirationPerCent and DelayTime also get indices in ParaNamesAuto and
	''' ParaNamesHUL2. HeatingState, BlockGate, BlockTMode, IsBiLevel and TxtOffset get indices only
	''' in ParaNamesBiLevel and ParaNamesMonoLevel.
	''' </summary>
	Public InspirationPerCent As Integer
	Public DelayTime As Integer
	Public HeatingState As Integer
	Public BlockGate As Integer
	Public BlockTMode As Integer
	Public IsBiLevel As Integer
	Public TxtOffset As Integer
	' Calypso4
	Public DateDay As Integer
	''' <summary>
	''' The date and time fields get indices in every layout except ParaNamesCalypso, at 47 to 53 in
	''' Auto, Flex and POINT, 43 to 49 in the bi- and mono-level layouts and 41 to 47 in HUL2.
	''' </summary>
	Public DateMonth As Integer
	Public DateYear As Integer
	Public TimeHour As Integer
	Public TimeMinute As Integer
	Public TimeSecond As Integer
	Public WeekDay As Integer

	' Additional Settings ( COMD mask )
	Public PressFlex As Integer
	Public SoftPressFlex As Integer
	Public SoftPressBIPAP As Integer
	Public PressureUnit As Integer
	Public RampAtPressureChange As Integer
	Public ITrigger As Integer
	Public ETrigger As Integer
	''' <summary>
	''' RampAtPressureChange and the fields from AlarmClock down to EEPROMSaveType are placed only
	''' by ParaNamesAuto. The rest of this group also appear in the Flex, POINT or HUL2 layouts.
	''' </summary>
	Public AlarmClock As Integer
	Public AutoActive As Integer
	Public MaskType As Integer
	Public AZV As Integer
	Public EDS As Integer
	Public EEPROMSaveType As Integer

	' Additional Settings ( Ventilve mask )
	Public InspirationPerTime As Integer
	''' <summary>
	''' Like InspirationPerTime above, every field from here to the end of the region gets an index
	''' only in ParaNamesAuto, somewhere between 77 and 100. After any other layout call they all
	''' stay -1.
	''' </summary>
	Public SafetyFrequency As Integer
	Public TargetVolume As Integer
	Public AdditionalPressure As Integer
	Public AlarmAirOutlet As Integer
	Public AlarmLowMinuteVolume As Integer
	Public AlarmApnea As Integer

	Public MinimumInspirationTime As Integer
	Public MaximumInspirationTime As Integer


	' I-Flex
	Public IFlex As Integer
	Public EFlex As Integer
	Public SalesVersion As Integer
	Public IMaxFlexPressure As Integer
	Public IFlexResistance As Integer
	Public IFlexProfile As Integer

	' E-Flex
	Public EMaxFlexPressure As Integer
	Public EFlexResistance As Integer
	Public EFlexProfile As Integer

	Public ShowBackRespiration As Integer

	Public IntroDeviceNameTimeout As Integer
	Public BacteriaFilterUsage As Integer
	Public ResistanceOscillation As Integer

#End Region

#Region "Properties"

	''' <summary>
	''' Written only by ParaNamesAuto and cleared by SetDefault, so it reads 0 unless ParaNamesAuto
	''' was the last layout method called.
	''' </summary>
	Private m_parameterCountAuto As Integer
	''' <summary>
	''' Holds the highest index the Auto layout assigns, 100, not the number of positions, which is
	''' 101 since indices start at 0. A loop From 0 To ParameterCountAuto therefore covers the whole
	''' layout.
	''' </summary>
	Public ReadOnly Property ParameterCountAuto() As Integer
		Get
			Return m_parameterCountAuto
		End Get
	End Property

	''' <summary>
	''' Set to 54 by ParaNamesBiLevel. ParaNamesMonoLevel writes the same number into
	''' m_parameterCountMonolevel instead, so each of the two properties is nonzero only after its
	''' own method.
	''' </summary>
	Private m_parameterCountBilevel As Integer
	Public ReadOnly Property ParameterCountBilevel() As Integer
		Get
			Return m_parameterCountBilevel
		End Get
	End Property

	''' <summary>
	''' Set to 15 by ParaNamesCalypso, the last of its 16 positions.
	''' </summary>
	Private m_parameterCountCalypso As Integer
	Public ReadOnly Property ParameterCountCalypso() As Integer
		Get
			Return m_parameterCountCalypso
		End Get
	End Property

	''' <summary>
	''' Set to 59 by ParaNamesflex, the index of SaveMenuTemporary in that layout.
	''' </summary>
	Private m_parameterCountFlex As Integer
	Public ReadOnly Property ParameterCountFlex() As Integer
		Get
			Return m_parameterCountFlex
		End Get
	End Property

	Private m_parameterCountMonolevel As Integer
	Public ReadOnly Property ParameterCountMonolevel() As Integer
		Get
			Return m_parameterCountMonolevel
		End Get
	End Property

	''' <summary>
	''' Set to 67 by ParaNamesPOINT, the index of SlopeExsp, the last of its BiPAP block.
	''' </summary>
	Private m_parameterCountPoint As Integer
	Public ReadOnly Property ParameterCountPoint() As Integer
		Get
			Return m_parameterCountPoint
		End Get
	End Property

	Private m_parameterCountPointS20 As Integer
	Public ReadOnly Property ParameterCountPointS20() As Integer
		Get
			Return m_parameterCountPointS20
		End Get
	End Property

	''' <summary>
	''' Set to 62 by ParaNamesHUL2, the index of PressFlex, the last parameter it places.
	''' </summary>
	Private m_parameterCountHul As Integer
	Public ReadOnly Property ParameterCountHul() As Integer
		Get
			Return m_parameterCountHul
		End Get
	End Property

#End Region

#Region "Methods"

	''' <summary>
	''' Lays out 101 contiguous positions, 0 through 100, the largest layout here. Its first 57
	''' positions, StartPress through AutoPress2, match ParaNamesflex and ParaNamesPOINT exactly.
	''' Later parameters diverge: MenuTypeChangeBlocked sits at 72 here but at 57 in Flex and 58 in
	''' POINT.
	''' </summary>
	Public Sub ParaNamesAuto()
		' SetDefault must run first. It returns every parameter this layout omits to -1 and zeroes
		' the counts of the other layouts, so no index from an earlier layout call survives.
		SetDefault()

		' Standard Settings
		StartPress = 0
		MinPress = 1
		MaxPress = 2
		SoftPressAPAP = 3
		SoftPressCPAP = 4
		PressCPAP = 5
		PressStep = 6
		SoftStartTime = 7
		MaskTestTime = 8
		MaskAlarmState = 9
		MaskAlarmTime = 10
		MaskAlarmPress = 11
		Mode = 12
		Language = 13
		AutoState = 14
		AutoPress = 15
		AutoTime = 16
		PinState = 17
		PinCode = 18
		FilterTime = 19
		AlarmClockState = 20
		AlarmClockHour = 21
		AlarmClockMinute = 22
		AlarmClockSlumber = 23
		HeatingStep = 24
		LCD = 25
		BlowerState = 26
		FilterCycle = 27
		BlowerCycle = 28
		StandByServiceTime = 29
		BlowerServiceTime = 30
		StandByTime = 31
		BlowerTime = 32
		TherapyTime = 33
		SerialNumber = 34
		IntroText = 35
		ExistingLanguage = 36
		MenuType = 37
		FlexLevel = 38
		DisplayIntro = 39
		DisplaySWVersion = 40
		DisplayTherapy = 41
		EEPROMStorage = 42
		DisplayParameter = 43
		StandByCycle = 44
		StandByRealTime = 45
		BlowerRealTime = 46
		' Date/Time
		DateDay = 47
		DateMonth = 48
		DateYear = 49
		TimeHour = 50
		TimeMinute = 51
		TimeSecond = 52
		WeekDay = 53
		' other
		PressFlex = 54
		SoftPressFlex = 55
		' AutoPress2 takes 56 in Auto, Flex and POINT alike, but 48 in HUL2. Code that reads it
		' has to follow whichever layout ran last.
		AutoPress2 = 56

		PressureUnit = 57
		ITrigger = 58
		ETrigger = 59

		Trigger = 60

		PressureInsp = 61 ' Amplitude
		PressureExsp = 62 ' PEEP
		SoftPressBIPAP = 63

		SlopeInsp = 64
		SlopeExsp = 65
		Frequency = 66
		InspirationPerCent = 67
		DelayTime = 68
		RampAtPressureChange = 69

		AlarmClock = 70
		AutoActive = 71

		MenuTypeChangeBlocked = 72
		SaveMenuPermanent = 73
		SaveMenuTemporary = 74

		MaskType = 75
		AZV = 76

		InspirationPerTime = 77
		SafetyFrequency = 78
		TargetVolume = 79
		AdditionalPressure = 80
		AlarmAirOutlet = 81
		AlarmLowMinuteVolume = 82
		AlarmApnea = 83

		MinimumInspirationTime = 84
		MaximumInspirationTime = 85
		EDS = 86
		EEPROMSaveType = 87

		'IFlex
		IFlex = 88
		EFlex = 89

		SalesVersion = 90

		IMaxFlexPressure = 91
		IFlexResistance = 92
		IFlexProfile = 93

		'EFlex
		EMaxFlexPressure = 94
		EFlexResistance = 95
		EFlexProfile = 96

		ShowBackRespiration = 97

		IntroDeviceNameTimeout = 98
		BacteriaFilterUsage = 99
		ResistanceOscillation = 100

		' Records the highest index assigned above, not the number of positions. It is not derived
		' automatically, so appending a parameter at 101 means raising this to 101 as well.
		m_parameterCountAuto = 100
	End Sub

	''' <summary>
	''' Lays out 55 positions, 0 through 54, starting at MaskTestTime. Pressure settings such as
	''' StartPress, MinPress and MaxPress are not part of it and stay -1. The mapping is field for
	''' field the same as ParaNamesMonoLevel, so a change here leaves the mono-level layout as it
	''' was unless made there too.
	''' </summary>
	Public Sub ParaNamesBiLevel()
		SetDefault()

		MaskTestTime = 0
		MaskAlarmState = 1
		MaskAlarmTime = 2
		MaskAlarmPress = 3
		Mode = 4
		Language = 5
		AutoState = 6
		PinCode = 7
		FilterTime = 8
		AlarmClockState = 9
		AlarmClockHour = 10
		AlarmClockMinute = 11
		AlarmClockSlumber = 12
		HeatingStep = 13
		LCD = 14
		BlowerState = 15
		FilterCycle = 16
		BlowerCycle = 17
		StandByTime = 18
		BlowerTime = 19
		TherapyTime = 20
		SerialNumber = 21
		IntroText = 22
		MenuType = 23
		StandByCycle = 24
		StandByRealTime = 25
		BlowerRealTime = 26
		PressureInsp = 27
		PressureExsp = 28
		SlopeInsp = 29
		SlopeExsp = 30
		MenuScroll = 31
		DisplayAccuracy = 32
		Trigger = 33
		HeatingDisplay = 34
		Frequency = 35
		InspirationPerCent = 36
		DelayTime = 37
		HeatingState = 38
		BlockGate = 39
		BlockTMode = 40
		IsBiLevel = 41
		TxtOffset = 42

		' Date/Time
		DateDay = 43
		DateMonth = 44
		DateYear = 45
		TimeHour = 46
		TimeMinute = 47
		TimeSecond = 48
		WeekDay = 49

		SoftStartTime = 50
		SoftStartState = 51

		' other
		MenuTypeChangeBlocked = 52
		SaveMenuPermanent = 53
		SaveMenuTemporary = 54

		m_parameterCountBilevel = 54
	End Sub

	''' <summary>
	''' Assigns exactly the same indices as ParaNamesBiLevel, including IsBiLevel at 41. Only the
	''' count it records differs, going to ParameterCountMonolevel.
	''' </summary>
	Public Sub ParaNamesMonoLevel()
		SetDefault()

		MaskTestTime = 0
		MaskAlarmState = 1
		MaskAlarmTime = 2
		MaskAlarmPress = 3
		Mode = 4
		Language = 5
		AutoState = 6
		PinCode = 7
		FilterTime = 8
		AlarmClockState = 9
		AlarmClockHour = 10
		AlarmClockMinute = 11
		AlarmClockSlumber = 12
		HeatingStep = 13
		LCD = 14
		BlowerState = 15
		FilterCycle = 16
		BlowerCycle = 17
		StandByTime = 18
		BlowerTime = 19
		TherapyTime = 20
		SerialNumber = 21
		IntroText = 22
		MenuType = 23
		StandByCycle = 24
		StandByRealTime = 25
		BlowerRealTime = 26

		PressureInsp = 27
		PressureExsp = 28
		SlopeInsp = 29
		SlopeExsp = 30

		MenuScroll = 31
		DisplayAccuracy = 32
		Trigger = 33
		HeatingDisplay = 34
		Frequency = 35
		InspirationPerCent = 36
		DelayTime = 37
		HeatingState = 38
		BlockGate = 39
		BlockTMode = 40
		IsBiLevel = 41
		TxtOffset = 42

		' Date/Time
		DateDay = 43
		DateMonth = 44
		DateYear = 45
		TimeHour = 46
		TimeMinute = 47
		TimeSecond = 48
		WeekDay = 49

		SoftStartTime = 50
		SoftStartState = 51

		MenuTypeChangeBlocked = 52
		SaveMenuPermanent = 53
		SaveMenuTemporary = 54

		m_parameterCountMonolevel = 54
	End Sub

	''' <summary>
	''' Shortest layout, 16 positions from AutoState at 0 to Mode at 15. It places no date, time,
	''' mask or menu parameters, so all of those read -1 after this call.
	''' </summary>
	Public Sub ParaNamesCalypso()
		SetDefault()

		' 0, 1, .... x
		' same order, same start as in  CollectParametersAll()
		AutoState = 0  ' Code='Reset'
		PinCode = 1  ' Code='Pin'
		FilterTime = 2  ' Code='FCT'
		BlowerState = 3  ' Code='BCS'
		StandByTime = 4  ' Code='SCT'
		BlowerTime = 5  ' Code='BCT'
		TherapyTime = 6   ' Code='TT'
		SerialNumber = 7  ' Code='SN'
		IntroText = 8  ' Code='IS'

		StandByRealTime = 9  ' Code='SRT'
		BlowerRealTime = 10  ' Code='BRT'
		PressureInsp = 11 ' PressurePeek, Code='Pin'
		PressureExsp = 12 ' PressureHold, Code='Pex'
		SoftStartTime = 13
		SoftStartState = 14

		' other
		Mode = 15

		m_parameterCountCalypso = 15
	End Sub

	''' <summary>
	''' Repeats positions 0 through 56 of ParaNamesAuto, then appends the three menu-saving
	''' parameters at 57 to 59. None of the bi-level, trigger or I/E-Flex parameters are included.
	''' </summary>
	Public Sub ParaNamesflex()
		SetDefault()

		' 0, 1, .... x
		' same order, same start as in  CollectParametersAll()
		' Standard Settings
		StartPress = 0
		MinPress = 1
		MaxPress = 2
		SoftPressAPAP = 3
		SoftPressCPAP = 4
		PressCPAP = 5
		PressStep = 6
		SoftStartTime = 7
		MaskTestTime = 8
		MaskAlarmState = 9
		MaskAlarmTime = 10
		MaskAlarmPress = 11
		Mode = 12
		Language = 13
		AutoState = 14
		AutoPress = 15
		AutoTime = 16
		PinState = 17
		PinCode = 18
		FilterTime = 19
		AlarmClockState = 20
		AlarmClockHour = 21
		AlarmClockMinute = 22
		AlarmClockSlumber = 23
		HeatingStep = 24
		LCD = 25
		BlowerState = 26
		FilterCycle = 27
		BlowerCycle = 28
		StandByServiceTime = 29
		BlowerServiceTime = 30
		StandByTime = 31
		BlowerTime = 32
		TherapyTime = 33
		SerialNumber = 34
		IntroText = 35
		ExistingLanguage = 36
		MenuType = 37
		FlexLevel = 38
		DisplayIntro = 39
		DisplaySWVersion = 40
		DisplayTherapy = 41
		EEPROMStorage = 42
		DisplayParameter = 43
		StandByCycle = 44
		StandByRealTime = 45
		BlowerRealTime = 46

		' Date/Time
		DateDay = 47
		DateMonth = 48
		DateYear = 49
		TimeHour = 50
		TimeMinute = 51
		TimeSecond = 52
		WeekDay = 53

		' other
		PressFlex = 54
		SoftPressFlex = 55

		AutoPress2 = 56


		MenuTypeChangeBlocked = 57
		SaveMenuPermanent = 58
		SaveMenuTemporary = 59

		m_parameterCountFlex = 59
	End Sub

	''' <summary>
	''' Extends the Flex layout: positions 0 to 56 are the same as in ParaNamesflex, then
	''' PressureUnit takes 57. That pushes the menu-saving parameters one place later than in Flex,
	''' to 58 through 60, and the BiPAP block follows at 61 through 67.
	''' </summary>
	Public Sub ParaNamesPOINT()
		SetDefault()

		' 0, 1, .... x
		' same order, same start as in  CollectParametersAll()
		' Standard Settings
		StartPress = 0
		MinPress = 1
		MaxPress = 2
		SoftPressAPAP = 3
		SoftPressCPAP = 4
		PressCPAP = 5
		PressStep = 6
		SoftStartTime = 7

		MaskTestTime = 8
		MaskAlarmState = 9
		MaskAlarmTime = 10
		MaskAlarmPress = 11
		Mode = 12
		Language = 13
		AutoState = 14
		AutoPress = 15
		AutoTime = 16
		PinState = 17
		PinCode = 18
		FilterTime = 19

		AlarmClockState = 20
		AlarmClockHour = 21
		AlarmClockMinute = 22
		AlarmClockSlumber = 23

		HeatingStep = 24
		LCD = 25

		BlowerState = 26
		FilterCycle = 27
		BlowerCycle = 28

		StandByServiceTime = 29
		BlowerServiceTime = 30

		StandByTime = 31
		BlowerTime = 32
		TherapyTime = 33
		SerialNumber = 34
		IntroText = 35
		ExistingLanguage = 36
		MenuType = 37
		FlexLevel = 38

		DisplayIntro = 39
		DisplaySWVersion = 40
		DisplayTherapy = 41
		EEPROMStorage = 42

		DisplayParameter = 43

		StandByCycle = 44
		StandByRealTime = 45
		BlowerRealTime = 46

		' Date/Time
		DateDay = 47
		DateMonth = 48
		DateYear = 49
		TimeHour = 50
		TimeMinute = 51
		TimeSecond = 52
		WeekDay = 53

		' other
		PressFlex = 54
		SoftPressFlex = 55

		AutoPress2 = 56

		PressureUnit = 57

		MenuTypeChangeBlocked = 58
		SaveMenuPermanent = 59
		SaveMenuTemporary = 60
		' BiPAP
		ITrigger = 61
		ETrigger = 62
		PressureInsp = 63 ' Amplitude
		PressureExsp = 64 ' PEEP
		SoftPressBIPAP = 65
		SlopeInsp = 66
		SlopeExsp = 67

		m_parameterCountPoint = 67
	End Sub

	''' <summary>
	''' Starts with SoftPressBIPAP at 0 and SoftStartTime at 1 and omits StartPress through
	''' PressStep. As a result MaskTestTime through WeekDay sit six places lower than in
	''' ParaNamesAuto, e.g. MaskTestTime 2 instead of 8 and WeekDay 47 instead of 53. SoftPressCPAP
	''' and PressCPAP, near the front of the Auto layout, come late here at 57 and 58.
	''' </summary>
	Public Sub ParaNamesHUL2()
		SetDefault()

		' 0, 1, .... x
		' same order, same start as in  CollectParametersAll()
		SoftPressBIPAP = 0
		SoftStartTime = 1
		MaskTestTime = 2
		MaskAlarmState = 3
		MaskAlarmTime = 4
		MaskAlarmPress = 5
		Mode = 6
		Language = 7
		AutoState = 8
		AutoPress = 9
		AutoTime = 10
		PinState = 11
		PinCode = 12
		FilterTime = 13
		AlarmClockState = 14
		AlarmClockHour = 15
		AlarmClockMinute = 16
		AlarmClockSlumber = 17
		HeatingStep = 18
		LCD = 19
		BlowerState = 20
		FilterCycle = 21
		BlowerCycle = 22
		StandByServiceTime = 23
		BlowerServiceTime = 24
		StandByTime = 25
		BlowerTime = 26
		TherapyTime = 27
		SerialNumber = 28
		IntroText = 29
		ExistingLanguage = 30
		MenuType = 31
		FlexLevel = 32
		DisplayIntro = 33
		DisplaySWVersion = 34
		DisplayTherapy = 35
		EEPROMStorage = 36
		DisplayParameter = 37
		StandByCycle = 38
		StandByRealTime = 39
		BlowerRealTime = 40

		' Date/Time
		DateDay = 41
		DateMonth = 42
		DateYear = 43
		TimeHour = 44
		TimeMinute = 45
		TimeSecond = 46
		WeekDay = 47

		' other
		AutoPress2 = 48

		'BiPAP
		PressureInsp = 49  ' Amplitude
		PressureExsp = 50 ' PEEP
		SlopeInsp = 51
		SlopeExsp = 52
		Trigger = 53
		Frequency = 54
		InspirationPerCent = 55
		DelayTime = 56

		'ST / CPAP
		SoftPressCPAP = 57
		PressCPAP = 58

		MenuTypeChangeBlocked = 59
		SaveMenuPermanent = 60
		SaveMenuTemporary = 61

		'CPAP
		PressFlex = 62

		m_parameterCountHul = 62
	End Sub

	''' <summary>
	''' Puts the collection in a state with no layout: every public index field becomes -1 and every
	''' count that a ParaNames method writes becomes 0. Each layout method calls it first, and
	''' calling it alone makes every parameter read as absent.
	''' </summary>
	Public Sub SetDefault()
		' -1 cannot collide with a real position, since every layout numbers its parameters from
		' 0.
		StartPress = -1
		MinPress = -1
		MaxPress = -1
		SoftPressAPAP = -1
		SoftPressCPAP = -1
		PressCPAP = -1
		PressStep = -1
		SoftStartTime = -1
		MaskTestTime = -1
		MaskAlarmState = -1
		MaskAlarmTime = -1
		MaskAlarmPress = -1
		Mode = -1
		Language = -1
		AutoState = -1
		AutoPress = -1
		AutoPress2 = -1
		AutoTime = -1
		PinState = -1
		PinCode = -1
		FilterTime = -1
		AlarmClockState = -1
		AlarmClockHour = -1
		AlarmClockMinute = -1
		AlarmClockSlumber = -1
		HeatingStep = -1
		LCD = -1
		BlowerState = -1
		FilterCycle = -1
		BlowerCycle = -1
		StandByServiceTime = -1
		BlowerServiceTime = -1
		StandByTime = -1
		BlowerTime = -1
		TherapyTime = -1
		SerialNumber = -1
		IntroText = -1
		ExistingLanguage = -1
		MenuType = -1
		FlexLevel = -1

		DisplayIntro = -1
		DisplaySWVersion = -1
		DisplayTherapy = -1

		EEPROMStorage = -1
		DisplayParameter = -1
		StandByCycle = -1
		StandByRealTime = -1
		BlowerRealTime = -1

		PressureInsp = -1
		PressureExsp = -1
		SlopeInsp = -1
		SlopeExsp = -1

		MenuScroll = -1
		DisplayAccuracy = -1
		Trigger = -1
		HeatingDisplay = -1
		SoftStartState = -1

		' BiLevel
		Frequency = -1
		InspirationPerCent = -1
		DelayTime = -1
		HeatingState = -1
		BlockGate = -1
		BlockTMode = -1
		IsBiLevel = -1
		TxtOffset = -1

		' Calypso4
		DateDay = -1
		DateMonth = -1
		DateYear = -1
		TimeHour = -1
		TimeMinute = -1
		TimeSecond = -1
		WeekDay = -1

		'Extra Values
		PressFlex = -1
		SoftPressFlex = -1

		SoftPressBIPAP = -1


		PressureUnit = -1
		RampAtPressureChange = -1
		ITrigger = -1
		ETrigger = -1
		AlarmClock = -1
		AutoActive = -1

		MenuTypeChangeBlocked = -1
		SaveMenuPermanent = -1
		SaveMenuTemporary = -1

		MaskType = -1
		AZV = -1

		' additional settings ( delta mask )
		InspirationPerTime = -1
		SafetyFrequency = -1
		TargetVolume = -1
		AdditionalPressure = -1
		AlarmAirOutlet = -1

		AlarmLowMinuteVolume = -1
		AlarmApnea = -1

		MinimumInspirationTime = -1
		MaximumInspirationTime = -1
		EDS = -1
		EEPROMSaveType = -1

		' IFlex
		IFlex = -1
		EFlex = -1
		SalesVersion = -1
		IMaxFlexPressure = -1
		IFlexResistance = -1
		IFlexProfile = -1

		' EFlex
		EMaxFlexPressure = -1
		EFlexResistance = -1
		EFlexProfile = -1

		ShowBackRespiration = -1


		IntroDeviceNameTimeout = -1
		BacteriaFilterUsage = -1
		ResistanceOscillation = -1

		' Zeroing these counts here, rather than only the one being rebuilt, is why after any
		' layout call the other layouts' ParameterCount properties read 0.
		m_parameterCountAuto = 0
		m_parameterCountBilevel = 0
		m_parameterCountCalypso = 0
		m_parameterCountFlex = 0
		m_parameterCountMonolevel = 0
		m_parameterCountPoint = 0
		m_parameterCountHul = 0

	End Sub

#End Region

End Class
