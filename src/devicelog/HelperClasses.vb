Namespace devicelog
''' <summary>
''' enumerates the different data types of a therapy event
''' !! do not change the numbers because they are used to break around
''' !! any changes have to be done in. list ! should be preserved if
''' !! new datatypes arrive
''' </summary>
''' <remarks>
''' Attention: the number of this enumeration is also used as the index in
''' on the MainEventChartView.DrawingSurface
''' </remarks>
Public Enum EventType As Byte
	''' <summary>
	''' Numbering is implicit from 0, so VENTILATION is 28 and NONE is 29. A type inserted before
	''' NONE moves NONE up.
	''' </summary>
	PRESSURE = 0
	MIDDLE_SYSTEM_FLOW
	BREATH_FLOW
	RELATIVE_BREATH_VOLUME
	MODE
	CENTRAL_APNOE
	OBSTRUCTIVE_APNOE
	MIXED_APNOE
	HYPOPNOE
	OBSTRUCTIVE_HYPOPNOE
	RESISTANCE
	SNORE
	ALIGNMENT
	LECKAGE
	HYPERVENTILATION
	MOUTH_EXPIRATION
	APNOE_EVALUATING
	NORM_VALUE_CHANGED
	BASE_PRESSURE_RUNNING
	PRESSURE_INCREMENT
	OXYGEN
	PULS
	OXYGEN_DEVICE_STATE
	COMMON_ARTEFACT
	PREVENTION
	FREQUENCY
	TIDAL_VOLUME
	SPONTANEOUS_BREATHING
	VENTILATION
	NONE
	' second names of Compliance.getEventList for the types above
	FLOW = BREATH_FLOW
	OXYGEN_MODUL_MODE = OXYGEN_DEVICE_STATE
	PRESSUREFREQUENCY = FREQUENCY
	PRESSUREVOLUME = TIDAL_VOLUME
	APNEA = APNOE_EVALUATING
End Enum

  ''' <summary>
  ''' Indices start at 0 here with MASTER_MODE, while TherapyHeaderIndizesRCI starts at 1 with
  ''' SECOND.
  ''' </summary>
  Public Enum TherapyHeaderIndizesCI
		MASTER_MODE
		HOUR
		MINUTES
		DAY
		MONTH
		YEAR
		SET_PRESSURE
		EXP_PRESSURE
End Enum

Public Enum TherapyHeaderIndizesRCI
	SECOND = 1
	MINUTE
	HOUR
	DAY
	MONTH
	YEAR
	SOFTWARE_WARE
End Enum

''' <summary>
''' Codes shared with DataKind have the same values there, so a DataKind converts to the matching
''' TherapyIdentifier by number.
''' </summary>
Public Enum TherapyIdentifier
	HEADER = &H00
	ALGORITHMUS = &H10
	DEVICE_STATE = &H11
	MASK_PRESSURE = &H12
	MIDDLE_SYSTEM_FLOW = &H13
	MODE = &H14
	EZM_ALGORITHMUS = &H50
	EZM_DEVICE_STATE = &H51
	EZM_MASK_PRESSURE_VIEW = &H52
	EZM_BREATH_FLOW_CURRENT = &H53
	EZM_SYSTEM_FLOW = &H54
	EZM_MASK_PRESSURE_ACTUAL = &H55
	EZM_RELATIVE_BREATH_VOLUME = &H56
	EZM_RESISTANCE_SHORT = &H57
	EZM_RESISTANCE_LONG = &H58
	EZM_SNORE_LEVEL_CURRENT = &H59
	EZM_SNORE_LEVEL = &H5A
	EZM_MODE = &H5B
	EZM_FREQUENCY = &H5C
	EZM_TIDAL_VOLUME = &H5F
	TDS_ALGORITHMUS = &H60
	OXYGEN_VALUE_QUALITY = &H80
	OXYGEN_PULS = &H81
	OXYGEN_DEVICE_STATE = &H82
	''' <summary>
	''' FILL and UNFILLED take the two highest byte values, 254 and 255.
	''' </summary>
	FILL = &HFE
	UNFILLED = &HFF
End Enum

''' <summary>
''' a single logged event with its point in time
''' </summary>
Public Interface IEvent
	ReadOnly Property Milliseconds() As Long
	Property Time() As DateTime
	ReadOnly Property EventIndex() As Long
End Interface

''' <summary>
''' a therapy event with its start, end and kind
''' </summary>
Public Interface ITherapyEvent
	Property StartTime() As DateTime
	Property EndTime() As DateTime
	Property Kind() As EventType
End Interface

End Namespace
