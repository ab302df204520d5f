' Describes a fixed table of device parameters, each recorded as a name, a start index, a byte
' length, a .NET type, a byte-order flag and a unit string, and lets each one carry a current
' value. The shared definitions are laid out back to back: each one starts where the previous one
' ends, so together they cover indices 0 through 219 with no gaps or overlaps. Each shared field
' is a single instance for the whole process, so a Value written through one reference is seen by
' every other reader of that field. Shared helpers sit alongside the table: a serial-number format
' check, and factories that build Range objects with fixed bounds for flow, volume, oxygen, pulse,
' frequency and tidal volume.
Option Strict On
Option Explicit On
Imports ObdeRa.common

Namespace devicedef
''' <summary>
''' Apart from Value, every instance is fixed once constructed, because only Value has a setter. The
''' shared definitions are Public Shared fields rather than ReadOnly ones, so any caller can replace
''' one of them with another instance.
''' </summary>
Public Class RCIParameterDefinition

  ''' <summary>
  ''' These are compile-time Integer constants, so they can appear in other constant expressions and
  ''' in Select Case labels. Multiplying the bounds by the conversion value gives 4 * 100 = 400 and
  ''' 18 * 100 = 1800.
  ''' </summary>
  Public Const PRESSURE_CONVERSION_VALUE As Integer = 100
  Public Const PRESSURE_MINIMUM As Integer = 4
  Public Const PRESSURE_MAXIMUM As Integer = 18

  ''' <summary>
  ''' BreathFlowRange uses both flow bounds, while SystemFlowRange uses only the maximum. Changing
  ''' FLOW_MAXIMUM therefore moves the upper end of both ranges at once.
  ''' </summary>
  Public Const FLOW_MAXIMUM As Integer = 2000
  Public Const FLOW_MINIMUM As Integer = -2000
  
  Private m_name As String
  ''' <summary>
  ''' This is the only field that changes after construction. It is typed Object, and nothing checks
  ''' it against m_type or m_length, so the caller must store a value that fits the declared type.
  ''' </summary>
  Private m_value As Object
  ''' <summary>
  ''' Every shared definition below passes True here, so the whole table is declared little-endian.
  ''' </summary>
  Private m_littleEndian As Boolean
  Private m_type As Type
  ''' <summary>
  ''' m_dataIndex is where the parameter starts and m_length is how many bytes it spans. In the
  ''' table, the next definition's index always equals index + length.
  ''' </summary>
  Private m_dataIndex, m_length As Integer
  Private m_unit As String

  ''' <summary>
  ''' Byte-sized entries start here, one index each from 0 to 24. The name string is stored exactly
  ''' as given and need not match the field identifier. For example, ShowTherapyTimeOut is stored as
  ''' "showTherapyTimeTimeOut", so anything keyed by Name has to use the stored string.
  ''' </summary>
  Public Shared Null As RCIParameterDefinition = New RCIParameterDefinition("null", 0, 1, GetType(System.Byte), True, "")
  Public Shared Seconds As RCIParameterDefinition = New RCIParameterDefinition("seconds", 1, 1, GetType(System.Byte), True, "s")
  Public Shared Minutes As RCIParameterDefinition = New RCIParameterDefinition("minutes", 2, 1, GetType(System.Byte), True, "min")
  Public Shared Hour As RCIParameterDefinition = New RCIParameterDefinition("hour", 3, 1, GetType(System.Byte), True, "h")
  Public Shared Weekday As RCIParameterDefinition = New RCIParameterDefinition("weekDay", 4, 1, GetType(System.Byte), True, "")
  Public Shared Day As RCIParameterDefinition = New RCIParameterDefinition("day", 5, 1, GetType(System.Byte), True, "")
  Public Shared Month As RCIParameterDefinition = New RCIParameterDefinition("month", 6, 1, GetType(System.Byte), True, "")
  Public Shared Year As RCIParameterDefinition = New RCIParameterDefinition("year", 7, 1, GetType(System.Byte), True, "")
  Public Shared CurrentLanguage As RCIParameterDefinition = New RCIParameterDefinition("currentLanguage", 8, 1, GetType(System.Byte), True, "")
  Public Shared Mode As RCIParameterDefinition = New RCIParameterDefinition("mode", 9, 1, GetType(System.Byte), True, "")
  Public Shared AutomaticActive As RCIParameterDefinition = New RCIParameterDefinition("automaticActive", 10, 1, GetType(System.Byte), True, "")
  Public Shared MaskTestTime As RCIParameterDefinition = New RCIParameterDefinition("maskTestTime", 11, 1, GetType(System.Byte), True, "s")
  Public Shared SoftStartTime As RCIParameterDefinition = New RCIParameterDefinition("softStartTime", 12, 1, GetType(System.Byte), True, "min")
  Public Shared HeatLevel As RCIParameterDefinition = New RCIParameterDefinition("heatLevel", 13, 1, GetType(System.Byte), True, "")
  Public Shared DeviceBrightness As RCIParameterDefinition = New RCIParameterDefinition("deviceBrightness", 14, 1, GetType(System.Byte), True, "%")
  Public Shared DeviceTurbineOn As RCIParameterDefinition = New RCIParameterDefinition("deviceTurbineOn", 15, 1, GetType(System.Byte), True, "")
  Public Shared ShowIntroTimeOut As RCIParameterDefinition = New RCIParameterDefinition("showIntroTimeOut", 16, 1, GetType(System.Byte), True, "s")
  Public Shared ShowSoftwareVersionTimeOut As RCIParameterDefinition = New RCIParameterDefinition("showSoftwareVersionTimeOut", 17, 1, GetType(System.Byte), True, "s")
  Public Shared ShowTherapyTimeOut As RCIParameterDefinition = New RCIParameterDefinition("showTherapyTimeTimeOut", 18, 1, GetType(System.Byte), True, "s")
  Public Shared EEPROMSaveTimeOut As RCIParameterDefinition = New RCIParameterDefinition("eepromSaveTimeOut", 19, 1, GetType(System.Byte), True, "min")
  Public Shared ParamViewModeTimeOut As RCIParameterDefinition = New RCIParameterDefinition("paramViewModeTimeOut", 20, 1, GetType(System.Byte), True, "s")
  Public Shared AutomaticDuration As RCIParameterDefinition = New RCIParameterDefinition("automaticDuration", 21, 1, GetType(System.Byte), True, "s")
  Public Shared MaskAlarmTime As RCIParameterDefinition = New RCIParameterDefinition("maskAlarmTime", 22, 1, GetType(System.Byte), True, "s")
  Public Shared SlumberTime As RCIParameterDefinition = New RCIParameterDefinition("slumberTime", 23, 1, GetType(System.Byte), True, "min")
  Public Shared PressureIncrease As RCIParameterDefinition = New RCIParameterDefinition("pressureIncrease", 24, 1, GetType(System.Byte), True, "Pa/s")
  ''' <summary>
  ''' From here the entries switch to 2-byte UInt16 values. The start indices step by 2, for example
  ''' 25 to 27 and 27 to 29, up to 43. Index 45 is where the first 4-byte entry begins.
  ''' </summary>
  Public Shared PressureSetPointCpap As RCIParameterDefinition = New RCIParameterDefinition("pressureSetPointCpap", 25, 2, GetType(System.UInt16), True, "Pa")
  Public Shared SoftStartPressureCpap As RCIParameterDefinition = New RCIParameterDefinition("softStartPressureCpap", 27, 2, GetType(System.UInt16), True, "Pa")
  Public Shared PressureMinimumAuto As RCIParameterDefinition = New RCIParameterDefinition("pressureMinimumAuto", 29, 2, GetType(System.UInt16), True, "Pa")
  Public Shared PressureMaximumAuto As RCIParameterDefinition = New RCIParameterDefinition("pressureMaximumAuto", 31, 2, GetType(System.UInt16), True, "Pa")
  Public Shared PressureStartAuto As RCIParameterDefinition = New RCIParameterDefinition("pressureStartAuto", 33, 2, GetType(System.UInt16), True, "Pa")
  Public Shared SoftStartPressureAuto As RCIParameterDefinition = New RCIParameterDefinition("softStartPressureAuto", 35, 2, GetType(System.UInt16), True, "Pa")
  Public Shared PinCodeActive As RCIParameterDefinition = New RCIParameterDefinition("pinCodeActive", 37, 2, GetType(System.UInt16), True, "")
  Public Shared ClockHours As RCIParameterDefinition = New RCIParameterDefinition("clockHours", 39, 2, GetType(System.UInt16), True, "h")
  Public Shared AutomaticPressure As RCIParameterDefinition = New RCIParameterDefinition("automaticPressure", 41, 2, GetType(System.UInt16), True, "Pa")
  Public Shared PressureDifference As RCIParameterDefinition = New RCIParameterDefinition("pressureDifference", 43, 2, GetType(System.UInt16), True, "Pa")
  ''' <summary>
  ''' These are 4-byte Int32 entries at indices 45, 49 and so on up to 77, each four past the
  ''' previous one. The next free index after the last one is 81.
  ''' </summary>
  Public Shared WorkingTime As RCIParameterDefinition = New RCIParameterDefinition("workingTime", 45, 4, GetType(System.Int32), True, "min")
  Public Shared TurbineTime As RCIParameterDefinition = New RCIParameterDefinition("turbineTime", 49, 4, GetType(System.Int32), True, "min")
  Public Shared TherapyTime As RCIParameterDefinition = New RCIParameterDefinition("therapyTime", 53, 4, GetType(System.Int32), True, "min")
  Public Shared FilterTime As RCIParameterDefinition = New RCIParameterDefinition("filterTime", 57, 4, GetType(System.Int32), True, "min")
  Public Shared WorkingCycle As RCIParameterDefinition = New RCIParameterDefinition("workingCycle", 61, 4, GetType(System.Int32), True, "min")
  Public Shared TurbineServiceCycle As RCIParameterDefinition = New RCIParameterDefinition("turbineServiceCycle", 65, 4, GetType(System.Int32), True, "min")
  Public Shared FilterCycle As RCIParameterDefinition = New RCIParameterDefinition("filterCycle", 69, 4, GetType(System.Int32), True, "min")
  Public Shared WorkingFixedTime As RCIParameterDefinition = New RCIParameterDefinition("workingFixedTime", 73, 4, GetType(System.Int32), True, "min")
  Public Shared TurbineFixedTime As RCIParameterDefinition = New RCIParameterDefinition("turbineFixedTime", 77, 4, GetType(System.Int32), True, "min")
  ''' <summary>
  ''' Both text entries reserve 32 bytes, so IntroText spans indices 81 to 112 and SerialNumber
  ''' spans 113 to 144. The declared length is the only size limit recorded here; nothing in this
  ''' class checks a string Value against it.
  ''' </summary>
  Public Shared IntroText As RCIParameterDefinition = New RCIParameterDefinition("introText", 81, 32, GetType(System.String), True, "")
  Public Shared SerialNumber As RCIParameterDefinition = New RCIParameterDefinition("serialNumber", 113, 32, GetType(System.String), True, "")
  Public Shared WorkingServiceTime As RCIParameterDefinition = New RCIParameterDefinition("workingServiceTime", 145, 4, GetType(System.Int32), True, "min")
  Public Shared TurbineServiceTime As RCIParameterDefinition = New RCIParameterDefinition("turbineServiceTime", 149, 4, GetType(System.Int32), True, "min")
  Public Shared AvailableDeviceLanguage As RCIParameterDefinition = New RCIParameterDefinition("availableDeviceLanguage", 153, 4, GetType(System.Int32), True, "")
  ''' <summary>
  ''' The table returns to 1-byte and 2-byte entries. For example, MenuActive (157, length 1) is
  ''' followed by FlexStep at 158, and PressureBaseFlex (159, length 2) is followed by
  ''' SoftStartPressureFlex at 161.
  ''' </summary>
  Public Shared MenuActive As RCIParameterDefinition = New RCIParameterDefinition("menuActive", 157, 1, GetType(System.Byte), True, "")
  Public Shared FlexStep As RCIParameterDefinition = New RCIParameterDefinition("flexStep", 158, 1, GetType(System.Byte), True, "")
  Public Shared PressureBaseFlex As RCIParameterDefinition = New RCIParameterDefinition("pressureBaseFlex", 159, 2, GetType(System.UInt16), True, "Pa")
  Public Shared SoftStartPressureFlex As RCIParameterDefinition = New RCIParameterDefinition("softStartPressureFlex", 161, 2, GetType(System.UInt16), True, "Pa")
  Public Shared TurbinePressure As RCIParameterDefinition = New RCIParameterDefinition("turbinePressure", 163, 2, GetType(System.UInt16), True, "Pa")
  Public Shared Ipap As RCIParameterDefinition = New RCIParameterDefinition("ipap", 165, 2, GetType(System.UInt16), True, "Pa")
  Public Shared Epap As RCIParameterDefinition = New RCIParameterDefinition("epap", 167, 2, GetType(System.UInt16), True, "Pa")
  Public Shared SoftStartPressureBipap As RCIParameterDefinition = New RCIParameterDefinition("softStartPressureBipap", 169, 2, GetType(System.UInt16), True, "Pa")
  Public Shared InspirationSlope As RCIParameterDefinition = New RCIParameterDefinition("inspirationSlope", 171, 2, GetType(System.UInt16), True, "ms")
  Public Shared ExpirationSlope As RCIParameterDefinition = New RCIParameterDefinition("expirationSlope", 173, 2, GetType(System.UInt16), True, "ms")
  Public Shared TriggerStepBipap As RCIParameterDefinition = New RCIParameterDefinition("triggerStepBipap", 175, 1, GetType(System.Byte), True, "")
  Public Shared Frequency As RCIParameterDefinition = New RCIParameterDefinition("frequency", 176, 1, GetType(System.Byte), True, "")
  Public Shared InspirationPart As RCIParameterDefinition = New RCIParameterDefinition("inspirationPart", 177, 1, GetType(System.Byte), True, "")
  Public Shared Apnoe As RCIParameterDefinition = New RCIParameterDefinition("apnoe", 178, 1, GetType(System.Byte), True, "")
  Public Shared InspirationMinimumTime As RCIParameterDefinition = New RCIParameterDefinition("inspirationMinimumTime", 179, 2, GetType(System.UInt16), True, "ms")
  Public Shared InspirationMaximumTime As RCIParameterDefinition = New RCIParameterDefinition("inspirationMaximumTime", 181, 2, GetType(System.UInt16), True, "ms")
  ''' <summary>
  ''' Indices 183 to 199 hold seventeen consecutive single-byte entries, one per index. Inserting a
  ''' field here would shift every later index unless it takes an unused one.
  ''' </summary>
  Public Shared ComProtocoll As RCIParameterDefinition = New RCIParameterDefinition("comProtocoll", 183, 1, GetType(System.Byte), True, "")
  Public Shared InspirationTrigger As RCIParameterDefinition = New RCIParameterDefinition("inspirationTrigger", 184, 1, GetType(System.Byte), True, "")
  Public Shared ExpirationTrigger As RCIParameterDefinition = New RCIParameterDefinition("expirationTrigger", 185, 1, GetType(System.Byte), True, "")
  Public Shared PressureUnit As RCIParameterDefinition = New RCIParameterDefinition("pressureUnit", 186, 1, GetType(System.Byte), True, "")
  Public Shared TriggerOn As RCIParameterDefinition = New RCIParameterDefinition("triggerOn", 187, 1, GetType(System.Byte), True, "")
  Public Shared PressureChangeOver As RCIParameterDefinition = New RCIParameterDefinition("pressureChangeOver", 188, 1, GetType(System.Byte), True, "")
  Public Shared MaskType As RCIParameterDefinition = New RCIParameterDefinition("maskType", 189, 1, GetType(System.Byte), True, "")
  Public Shared BreathStatus As RCIParameterDefinition = New RCIParameterDefinition("breathStatus", 190, 1, GetType(System.Byte), True, "")
  Public Shared InspirationTime As RCIParameterDefinition = New RCIParameterDefinition("inspirationTime", 191, 1, GetType(System.Byte), True, "")
  Public Shared SafetyFrequency As RCIParameterDefinition = New RCIParameterDefinition("safetyFrequency", 192, 1, GetType(System.Byte), True, "")
  Public Shared TargetVolume As RCIParameterDefinition = New RCIParameterDefinition("targetVolume", 193, 1, GetType(System.Byte), True, "")
  Public Shared AdditionalPressure As RCIParameterDefinition = New RCIParameterDefinition("additionalPressure", 194, 1, GetType(System.Byte), True, "")
  Public Shared LowLeckAlarm As RCIParameterDefinition = New RCIParameterDefinition("lowLeckAlarm", 195, 1, GetType(System.Byte), True, "")
  Public Shared LowAMVAlarm As RCIParameterDefinition = New RCIParameterDefinition("lowAMVAlarm", 196, 1, GetType(System.Byte), True, "")
  Public Shared ApnoeAlarm As RCIParameterDefinition = New RCIParameterDefinition("apnoeAlarm", 197, 1, GetType(System.Byte), True, "")
  Public Shared DisplayEfficiencyData As RCIParameterDefinition = New RCIParameterDefinition("displayEfficiencyData", 198, 1, GetType(System.Byte), True, "")
  Public Shared EEPROMsavingType As RCIParameterDefinition = New RCIParameterDefinition("EEPROMsavingType", 199, 1, GetType(System.Byte), True, "")

  Public Shared InspiFLEXlevel As RCIParameterDefinition = New RCIParameterDefinition("inspiFLEXlevel", 200, 1, GetType(System.Byte), True, "")
  Public Shared ExpiFLEXlevel As RCIParameterDefinition = New RCIParameterDefinition("expiFLEXlevel", 201, 1, GetType(System.Byte), True, "")
  ''' <summary>
  ''' SalesVersionNumber occupies indices 202 to 205, so IMaxFlexPressure starts at 206. The entries
  ''' here mix 1-, 2- and 4-byte sizes while staying contiguous.
  ''' </summary>
  Public Shared SalesVersionNumber As RCIParameterDefinition = New RCIParameterDefinition("salesVersionNumber", 202, 4, GetType(System.Int32), True, "")
  Public Shared IMaxFlexPressure As RCIParameterDefinition = New RCIParameterDefinition("iMaxFlexPressure", 206, 2, GetType(System.UInt16), True, "Pa")
  Public Shared IFlexResistance As RCIParameterDefinition = New RCIParameterDefinition("iFlexResistance", 208, 2, GetType(System.UInt16), True, "")
  Public Shared IFlexProfile As RCIParameterDefinition = New RCIParameterDefinition("iFlexProfile", 210, 1, GetType(System.Byte), True, "%")
  Public Shared EMaxFlexPressure As RCIParameterDefinition = New RCIParameterDefinition("eMaxFlexPressure", 211, 2, GetType(System.UInt16), True, "Pa")
  Public Shared EFlexResistance As RCIParameterDefinition = New RCIParameterDefinition("eFlexResistance", 213, 2, GetType(System.UInt16), True, "")
  Public Shared EFlexProfile As RCIParameterDefinition = New RCIParameterDefinition("eFlexProfile", 215, 1, GetType(System.Byte), True, "%")
  Public Shared ShowBackRespiration As RCIParameterDefinition = New RCIParameterDefinition("showBackRespiration", 216, 1, GetType(System.Byte), True, "")
  Public Shared IntroDeviceNameTimeout As RCIParameterDefinition = New RCIParameterDefinition("introDeviceNameTimeout", 217, 1, GetType(System.Byte), True, "")

  ''' <summary>
  ''' These are the last two entries, at 218 and 219. A new parameter appended after them would
  ''' start at index 220.
  ''' </summary>
  Public Shared BacteriaFilterUsage As RCIParameterDefinition = New RCIParameterDefinition("bacteriaFilterUsage", 218, 1, GetType(System.Byte), True, "")
  Public Shared ResistanceOscillation As RCIParameterDefinition = New RCIParameterDefinition("resistanceOscillation", 219, 1, GetType(System.Byte), True, "")


  ''' <summary>
  ''' Every argument is stored as given, with no checks. A length that disagrees with the type's
  ''' size, a negative index or a Nothing type is accepted here. A Nothing type only fails later,
  ''' for example in ToString.
  ''' </summary>
  Public Sub New( _
    ByVal _name As String, _
    ByVal _dataIndex As Integer, _
    ByVal _length As Integer, _
    ByVal _type As Type, _
    ByVal _littleEndian As Boolean, _
    ByVal _unit As String)

    m_name = _name
    m_dataIndex = _dataIndex
    m_length = _length
    m_type = _type
    m_littleEndian = _littleEndian
    m_unit = _unit
  End Sub

  ''' <summary>
  ''' Reads and writes go straight to m_value. On a shared definition this value is global, so two
  ''' callers using the same field overwrite each other's value.
  ''' </summary>
  Public Property Value() As Object
    Get
      Return m_value
    End Get
    Set(ByVal value As Object)
      m_value = value
    End Set
  End Property

  Public ReadOnly Property Name() As String
    Get
      Return m_name
    End Get
  End Property

  Public ReadOnly Property LittleEndian() As Boolean
    Get
      Return m_littleEndian
    End Get
  End Property

  Public ReadOnly Property Type() As Type
    Get
      Return m_type
    End Get
  End Property

  Public ReadOnly Property DataIndex() As Integer
    Get
      Return m_dataIndex
    End Get
  End Property

  Public ReadOnly Property Length() As Integer
    Get
      Return m_length
    End Get
  End Property

  Public ReadOnly Property Unit() As String
    Get
      Return m_unit
    End Get
  End Property

  ''' <summary>
  ''' Unit, Value and LittleEndian are left out of the result. For Seconds the output is "Name:
  ''' seconds, DataIndex: 1, Length: 1, Type: System.Byte", since Type.ToString gives the full type
  ''' name. If Type is Nothing this throws a NullReferenceException.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim sBuilder As New System.Text.StringBuilder
    sBuilder.Append("Name: ")
    sBuilder.Append(Name)
    sBuilder.Append(", DataIndex: ")
    sBuilder.Append(DataIndex)
    sBuilder.Append(", Length: ")
    sBuilder.Append(Length)
    sBuilder.Append(", Type: ")
    sBuilder.Append(Type.ToString)
    Return sBuilder.ToString
  End Function


  ''' <summary>
  ''' Checks if the string corresponds to a serial number:
  ''' letter, 2 digits, letter, 4 digits
  ''' or
  ''' 3 letters, 7 digits.
  ''' </summary>
  ''' <param name="textOfSerial">The string to check</param>
  ''' <returns>true if serial is valid else false</returns>
  ''' <remarks>removes blancs from serial number</remarks>
  Public Shared Function isSerialNumberValid(ByRef textOfSerial As String) As Boolean
    ' Because the parameter is ByRef, the caller's variable gets the space-stripped text even when
    ' the check returns False. Only the ordinary space character is removed; tabs and other
    ' whitespace stay and will make both patterns fail. Passing Nothing throws here.
    textOfSerial = textOfSerial.Replace(" ", "")
    ' With IgnoreCase, lowercase letters are accepted, so "a12 b3456" becomes "a12b3456" and
    ' matches the first pattern, and "ABC1234567" matches the second. In .NET, \d also matches
    ' non-ASCII decimal digits, and $ also matches just before one trailing newline. Singleline
    ' has no effect, since neither pattern uses a dot.
    If Not (System.Text.RegularExpressions.Regex.IsMatch(textOfSerial,
                                                         "^[A-Z]\d\d[A-Z]\d{4}$",
                                                         Text.RegularExpressions.RegexOptions.IgnoreCase Or
                                                         Text.RegularExpressions.RegexOptions.Singleline) _
    Or System.Text.RegularExpressions.Regex.IsMatch(textOfSerial,
                             "^[A-Z]{3}\d{7}$",
                             Text.RegularExpressions.RegexOptions.IgnoreCase Or
                             Text.RegularExpressions.RegexOptions.Singleline)) Then
      ' Reached only when neither pattern matches the stripped text.
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' A new Range is built on each call, here from -2000 to 2000. Callers never share or mutate a
  ''' common instance.
  ''' </summary>
  Public Shared Function BreathFlowRange() As Range
    Return New Range(FLOW_MINIMUM, FLOW_MAXIMUM)
  End Function

  ''' <summary>
  ''' The lower bound is fixed at 0 instead of FLOW_MINIMUM, so this range excludes the negative
  ''' half of BreathFlowRange: 0 to 2000.
  ''' </summary>
  Public Shared Function SystemFlowRange() As Range
    Return New Range(0, FLOW_MAXIMUM)
  End Function

  ''' <summary>
  ''' Runs from 0 to 100 percent.
  ''' </summary>
  Public Shared Function RelativeBreathVolumeRange() As Range
    ' A fresh Range from 0 to 100 is built on each call.
    Return New Range(0, 100)
  End Function

  ''' <summary>
  ''' Runs from 70 to 100 percent.
  ''' </summary>
  Public Shared Function OxygenRange() As Range
    ' A fresh Range from 70 to 100 is built on each call.
    Return New Range(70, 100)
  End Function

  ''' <summary>
  ''' A fresh Range from 30 to 120 is built on each call.
  ''' </summary>
  Public Shared Function PulseRange() As Range
    Return New Range(30, 120)
  End Function

  ''' <summary>
  ''' This range is built from literals, not from the Frequency parameter definition above, so the
  ''' two are independent. It runs from 0 to 180.
  ''' </summary>
  Public Shared Function FrequencyRange() As Range
    Return New Range(0, 180)
  End Function

  ''' <summary>
  ''' A fresh Range from 0 to 5000 is built on each call.
  ''' </summary>
  Public Shared Function TidalVolumeRange() As Range
    Return New Range(0, 5000)
  End Function

  ''' <summary>
  ''' This nested class adds no fields or members, so an instance would behave exactly like its base
  ''' class.
  ''' </summary>
  Private Class PressureParameter
    Inherits RCIParameterDefinition

    ''' <summary>
    ''' The only constructor is Private, so only code inside PressureParameter itself can create
    ''' one. It passes all six arguments to the base constructor unchanged.
    ''' </summary>
    Private Sub New(name As String, dataIndex As Integer, length As Integer, type As Type, littleEndian As Boolean, unit As String)
      MyBase.New(name, dataIndex, length, type, littleEndian, unit)
    End Sub

  End Class

End Class
End Namespace
