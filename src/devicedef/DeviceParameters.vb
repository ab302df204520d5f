' Keeps a fixed, ordered table of device parameter definitions and uses it to rewrite a target
' settings byte array against a source array. In the result, each parameter slice holds the source
' value where the two arrays differ and a per-type "not available" marker where they match. The
' shared constructor fills the table once, and Parameters hands out copies of it.
' prepareChangedDevicePara walks a copy in table order and calls updateParameterArray for each
' definition, which reads and writes the bytes at that definition's DataIndex and Length.
' getPinCode and getPinState read separate bit fields of the PinCodeActive value from a raw array.
Imports System.Reflection
Imports de.quateno.Util
Imports log4net

Namespace devicedef
''' <summary>
''' Every member is Shared, so the class holds no per-instance state and all callers share the one
''' parameter table.
''' </summary>
Public Class DeviceParameters

    ' Fields
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodInfo.GetCurrentMethod.DeclaringType)
    ''' <summary>
    ''' Order matters: prepareChangedDevicePara stops at the first definition that does not fit
    ''' inside the source array, so every definition listed after it is skipped even if it would
    ''' fit.
    ''' </summary>
    Private Shared m_parameters As IList = New ArrayList

    ' Methods
    Shared Sub New()
        initParameter()
    End Sub

    ''' <summary>
    ''' Only called from the shared constructor; calling it again would append every definition a
    ''' second time and make prepareChangedDevicePara process each one twice.
    ''' </summary>
    Private Shared Sub initParameter()
        m_parameters.Add(RCIParameterDefinition.Null)
        m_parameters.Add(RCIParameterDefinition.Seconds)
        m_parameters.Add(RCIParameterDefinition.Minutes)
        m_parameters.Add(RCIParameterDefinition.Hour)
        m_parameters.Add(RCIParameterDefinition.Weekday)
        m_parameters.Add(RCIParameterDefinition.Day)
        m_parameters.Add(RCIParameterDefinition.Month)
        m_parameters.Add(RCIParameterDefinition.Year)
        m_parameters.Add(RCIParameterDefinition.CurrentLanguage)
        m_parameters.Add(RCIParameterDefinition.Mode)
        m_parameters.Add(RCIParameterDefinition.AutomaticActive)
        m_parameters.Add(RCIParameterDefinition.MaskTestTime)
        m_parameters.Add(RCIParameterDefinition.SoftStartTime)
        m_parameters.Add(RCIParameterDefinition.HeatLevel)
        m_parameters.Add(RCIParameterDefinition.DeviceBrightness)
        m_parameters.Add(RCIParameterDefinition.DeviceTurbineOn)
        m_parameters.Add(RCIParameterDefinition.ShowIntroTimeOut)
        m_parameters.Add(RCIParameterDefinition.ShowSoftwareVersionTimeOut)
        m_parameters.Add(RCIParameterDefinition.ShowTherapyTimeOut)
        m_parameters.Add(RCIParameterDefinition.EEPROMSaveTimeOut)
        m_parameters.Add(RCIParameterDefinition.ParamViewModeTimeOut)
        m_parameters.Add(RCIParameterDefinition.AutomaticDuration)
        m_parameters.Add(RCIParameterDefinition.MaskAlarmTime)
        m_parameters.Add(RCIParameterDefinition.SlumberTime)
        m_parameters.Add(RCIParameterDefinition.PressureIncrease)
        m_parameters.Add(RCIParameterDefinition.PressureSetPointCpap)
        m_parameters.Add(RCIParameterDefinition.SoftStartPressureCpap)
        m_parameters.Add(RCIParameterDefinition.PressureMinimumAuto)
        m_parameters.Add(RCIParameterDefinition.PressureMaximumAuto)
        m_parameters.Add(RCIParameterDefinition.PressureStartAuto)
        m_parameters.Add(RCIParameterDefinition.SoftStartPressureAuto)
        m_parameters.Add(RCIParameterDefinition.PinCodeActive)
        m_parameters.Add(RCIParameterDefinition.ClockHours)
        m_parameters.Add(RCIParameterDefinition.AutomaticPressure)
        m_parameters.Add(RCIParameterDefinition.PressureDifference)
        m_parameters.Add(RCIParameterDefinition.WorkingTime)
        m_parameters.Add(RCIParameterDefinition.TurbineTime)
        m_parameters.Add(RCIParameterDefinition.TherapyTime)
        m_parameters.Add(RCIParameterDefinition.FilterTime)
        m_parameters.Add(RCIParameterDefinition.WorkingCycle)
        m_parameters.Add(RCIParameterDefinition.TurbineServiceCycle)
        m_parameters.Add(RCIParameterDefinition.FilterCycle)
        m_parameters.Add(RCIParameterDefinition.WorkingFixedTime)
        m_parameters.Add(RCIParameterDefinition.TurbineFixedTime)
        m_parameters.Add(RCIParameterDefinition.IntroText)
        m_parameters.Add(RCIParameterDefinition.SerialNumber)
        m_parameters.Add(RCIParameterDefinition.WorkingServiceTime)
        m_parameters.Add(RCIParameterDefinition.TurbineServiceTime)
        m_parameters.Add(RCIParameterDefinition.AvailableDeviceLanguage)
        m_parameters.Add(RCIParameterDefinition.MenuActive)
        m_parameters.Add(RCIParameterDefinition.FlexStep)
        m_parameters.Add(RCIParameterDefinition.PressureBaseFlex)
        m_parameters.Add(RCIParameterDefinition.SoftStartPressureFlex)
        m_parameters.Add(RCIParameterDefinition.TurbinePressure)
        m_parameters.Add(RCIParameterDefinition.Ipap)
        m_parameters.Add(RCIParameterDefinition.Epap)
        m_parameters.Add(RCIParameterDefinition.SoftStartPressureBipap)
        m_parameters.Add(RCIParameterDefinition.InspirationSlope)
        m_parameters.Add(RCIParameterDefinition.ExpirationSlope)
        m_parameters.Add(RCIParameterDefinition.TriggerStepBipap)
        m_parameters.Add(RCIParameterDefinition.Frequency)
        m_parameters.Add(RCIParameterDefinition.InspirationPart)
        m_parameters.Add(RCIParameterDefinition.Apnoe)
        m_parameters.Add(RCIParameterDefinition.InspirationMinimumTime)
        m_parameters.Add(RCIParameterDefinition.InspirationMaximumTime)
        m_parameters.Add(RCIParameterDefinition.ComProtocoll)
        m_parameters.Add(RCIParameterDefinition.InspirationTrigger)
        m_parameters.Add(RCIParameterDefinition.ExpirationTrigger)
        m_parameters.Add(RCIParameterDefinition.PressureUnit)
        m_parameters.Add(RCIParameterDefinition.TriggerOn)
        m_parameters.Add(RCIParameterDefinition.PressureChangeOver)
        m_parameters.Add(RCIParameterDefinition.MaskType)
        m_parameters.Add(RCIParameterDefinition.BreathStatus)
        m_parameters.Add(RCIParameterDefinition.InspirationTime)
        m_parameters.Add(RCIParameterDefinition.SafetyFrequency)
        m_parameters.Add(RCIParameterDefinition.TargetVolume)
        m_parameters.Add(RCIParameterDefinition.AdditionalPressure)
        m_parameters.Add(RCIParameterDefinition.LowLeckAlarm)
        m_parameters.Add(RCIParameterDefinition.LowAMVAlarm)
        m_parameters.Add(RCIParameterDefinition.ApnoeAlarm)
        m_parameters.Add(RCIParameterDefinition.DisplayEfficiencyData)
        m_parameters.Add(RCIParameterDefinition.EEPROMsavingType)
        m_parameters.Add(RCIParameterDefinition.InspiFLEXlevel)
        m_parameters.Add(RCIParameterDefinition.ExpiFLEXlevel)
        m_parameters.Add(RCIParameterDefinition.SalesVersionNumber)
        m_parameters.Add(RCIParameterDefinition.IMaxFlexPressure)
        m_parameters.Add(RCIParameterDefinition.IFlexResistance)
        m_parameters.Add(RCIParameterDefinition.IFlexProfile)
        m_parameters.Add(RCIParameterDefinition.EMaxFlexPressure)
        m_parameters.Add(RCIParameterDefinition.EFlexResistance)
        m_parameters.Add(RCIParameterDefinition.EFlexProfile)
        m_parameters.Add(RCIParameterDefinition.ShowBackRespiration)
        m_parameters.Add(RCIParameterDefinition.IntroDeviceNameTimeout)
        m_parameters.Add(RCIParameterDefinition.BacteriaFilterUsage)
        m_parameters.Add(RCIParameterDefinition.ResistanceOscillation)
    End Sub

    ''' <summary>
    ''' Returns a new array on every call, so callers can reorder or overwrite it without touching
    ''' m_parameters.
    ''' </summary>
    Public Shared ReadOnly Property Parameters() As RCIParameterDefinition()
        Get
            ' VB sizes arrays by upper bound, so Count - 1 gives exactly Count slots; an empty
            ' list yields a zero-length array.
            Dim result(m_parameters.Count - 1) As RCIParameterDefinition
            m_parameters.CopyTo(result, 0)
            Return result
        End Get
    End Property

    ''' <summary>
    ''' For one definition, sets the target slice to the source value when allowChange is True and
    ''' the two slices differ. In every other case it writes the marker for the type: FF for Byte
    ''' and String bytes, FFFF for UInt16, 7FFFFFFF for Int32. Types other than these four are left
    ''' untouched. Exceptions are logged and swallowed, so one failing parameter does not stop the
    ''' caller's loop.
    ''' </summary>
    Private Shared Sub updateParameterArray(ByVal parameterDefinition As RCIParameterDefinition, ByVal savedParameterSettings As Byte(), ByRef newParameterSettings As Byte(), ByVal allowChange As Boolean)
        Try
            ' The slice runs from DataIndex to DataIndex + Length - 1. For example, DataIndex 10
            ' with Length 2 needs a source upper bound of at least 11.
            If (parameterDefinition.DataIndex + parameterDefinition.Length - 1) <= UBound(savedParameterSettings) Then
                If parameterDefinition.Type.Equals(GetType(Byte)) Then
                    If allowChange Then
                        ' Only the single byte at DataIndex is written in this branch, whatever
                        ' Length says. CByte raises an error if the decoded value exceeds 255, and
                        ' the Catch at the end logs it.
                        Dim parameterOnDevice As Byte = CByte(ByteTools.decodeByte(savedParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, parameterDefinition.LittleEndian))
                        Dim parameterOnMemory As Byte = CByte(ByteTools.decodeByte(newParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, parameterDefinition.LittleEndian))
                        If parameterOnDevice <> parameterOnMemory Then
                            newParameterSettings(parameterDefinition.DataIndex) = parameterOnDevice
                        Else
                            newParameterSettings(parameterDefinition.DataIndex) = &HFF
                        End If
                    Else
                        newParameterSettings(parameterDefinition.DataIndex) = &HFF
                    End If
                ElseIf parameterDefinition.Type.Equals(GetType(System.UInt16)) Then
                    ' The marker bytes are built first and the same buffer is reused for the
                    ' source value when the values differ. The Else branches therefore write the
                    ' FFFF marker and never the memory value.
                    Dim notAvail As Byte() = ByteTools.getBytes(&HFFFF, parameterDefinition.Length)
                    If allowChange Then
                        Dim intOnDevice As Integer = ByteTools.decodeByte(savedParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, parameterDefinition.LittleEndian)
                        Dim intOnMemory As Integer = ByteTools.decodeByte(newParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, parameterDefinition.LittleEndian)
                        ' Values are compared after decoding with the definition's LittleEndian
                        ' flag, so byte-order differences alone do not count as a change.
                        If intOnDevice <> intOnMemory Then
                            notAvail = ByteTools.getBytes(intOnDevice, parameterDefinition.Length)
                            For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                                newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                            Next
                        Else
                            For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                                newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                            Next
                        End If
                    Else
                        For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                            newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                        Next
                    End If
                ElseIf parameterDefinition.Type.Equals(GetType(System.Int32)) Then
                    ' Same scheme as the UInt16 branch, with 7FFFFFFF as the marker spread over
                    ' Length bytes.
                    Dim notAvail As Byte() = ByteTools.getBytes(&H7FFFFFFF, parameterDefinition.Length)
                    If allowChange Then
                        Dim intOnDevice As Integer = ByteTools.decodeByte(savedParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, parameterDefinition.LittleEndian)
                        Dim intOnMemory As Integer = ByteTools.decodeByte(newParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, parameterDefinition.LittleEndian)
                        If intOnDevice <> intOnMemory Then
                            notAvail = ByteTools.getBytes(intOnDevice, parameterDefinition.Length)
                            For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                                newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                            Next
                        Else
                            For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                                newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                            Next
                        End If
                    Else
                        For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                            newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                        Next
                    End If
                ElseIf parameterDefinition.Type.Equals(GetType(System.String)) Then
                    If allowChange Then
                        Dim textOnDevice As String
                        Dim textOnMemory As String
                        ' The definition at DataIndex &H51 is read with getIntrotext, which stops
                        ' at the first 0 or 255 byte. All other strings go through
                        ' ByteTools.getString.
                        If parameterDefinition.DataIndex = &H51 Then
                            textOnDevice = getIntrotext(savedParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length)
                            textOnMemory = getIntrotext(newParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length)
                        Else
                            textOnDevice = ByteTools.getString(savedParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, False)
                            textOnMemory = ByteTools.getString(newParameterSettings, parameterDefinition.DataIndex, parameterDefinition.Length, False)
                        End If
                        ' If either read returned Nothing, for example because getIntrotext
                        ' failed, the target slice is left exactly as it was.
                        If (textOnDevice IsNot Nothing And textOnMemory IsNot Nothing) Then
                            ' Padding both strings to Length makes shorter texts comparable and
                            ' lets the loop below index every position from 0 to Length - 1.
                            textOnDevice = textOnDevice.PadRight(parameterDefinition.Length)
                            textOnMemory = textOnMemory.PadRight(parameterDefinition.Length)
                            If Not textOnDevice.Equals(textOnMemory) Then
                                For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                                    ' Each character is written back as one byte, so the target
                                    ' slice receives the padded source text, with spaces filling
                                    ' any gap.
                                    newParameterSettings(parameterDefinition.DataIndex + loopIndex) = Convert.ToByte(textOnDevice(loopIndex))
                                Next
                            Else
                                For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                                    newParameterSettings(parameterDefinition.DataIndex + loopIndex) = &HFF
                                Next
                            End If
                        End If
                    Else
                        For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                            newParameterSettings(parameterDefinition.DataIndex + loopIndex) = &HFF
                        Next
                    End If
                End If
            Else
                ' Out-of-range branch: the marker is written without comparing anything. The
                ' target array must still be large enough, or the write fails and the error is
                ' logged.
                If parameterDefinition.Type.Equals(GetType(Byte)) Then
                    newParameterSettings(parameterDefinition.DataIndex) = &HFF
                ElseIf parameterDefinition.Type.Equals(GetType(System.UInt16)) Then
                    Dim notAvail As Byte() = ByteTools.getBytes(&HFFFF, parameterDefinition.Length)
                    For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                        newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                    Next
                ElseIf parameterDefinition.Type.Equals(GetType(Int32)) Then
                    Dim notAvail As Byte() = ByteTools.getBytes(&H7FFFFFFF, parameterDefinition.Length)
                    For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                        newParameterSettings(parameterDefinition.DataIndex + loopIndex) = notAvail(loopIndex)
                    Next
                ElseIf parameterDefinition.Type.Equals(GetType(System.String)) Then
                    For loopIndex As Integer = 0 To parameterDefinition.Length - 1
                        newParameterSettings(parameterDefinition.DataIndex + loopIndex) = &HFF
                    Next
                End If
            End If
        Catch ex As Exception
            log.Error("error while update parameter array", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns count bytes from beginIndex into characters one to one and returns the prefix up to
    ''' and including the first 0 or 255 byte. Bad arguments or a short buffer are logged, and the
    ''' function then returns Nothing.
    ''' </summary>
    Private Shared Function getIntrotext(ByVal buffer As Byte(), ByVal beginIndex As Integer, ByVal count As Integer) As String
        Dim result As String = String.Empty
        Try
            Dim converter As Char()
            ' Nonsensical ranges are turned into exceptions so they take the same logging path as
            ' a short buffer.
            If count <= 0 Or beginIndex < 0 Then Throw New ArgumentException
            If buffer.Length < (beginIndex + count) Then Throw New IndexOutOfRangeException
            ReDim converter(count - 1)
            For loopIndex As Integer = 0 To count - 1
                converter(loopIndex) = Convert.ToChar(buffer(beginIndex + loopIndex))
            Next
            ' The string grows one character per pass, and the pass that reaches the terminator
            ' exits. For bytes 41 42 00 43 with count 4, the passes give "A", "AB" and "AB"
            ' followed by the 0 character, so the terminator stays in the result and the 43 is
            ' never read.
            For loopIndex As Integer = 1 To converter.Length
                result = New String(converter, 0, loopIndex)
                If (Convert.ToByte(converter(loopIndex - 1)) = 0 Or Convert.ToByte(converter(loopIndex - 1)) = 255) Then
                    Exit For
                End If
            Next
            Return result
        Catch ex As Exception
            ' There is no Return after the Catch, so a failure makes the function return Nothing,
            ' and updateParameterArray then leaves that text slice unchanged.
            log.ErrorFormat("error in method getString " & ex.ToString, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' With initialize True, every fitting parameter slice in the target is set to its marker. With
    ''' initialize False, only non-clock parameters may carry source values. Clock parameters are
    ''' always reset to their markers.
    ''' </summary>
    Public Shared Sub prepareChangedDevicePara(ByVal sourceDevicePara() As Byte, ByRef targetMemDevicePara() As Byte, ByVal initialize As Boolean)
        ' This line runs outside the Try, so a Nothing source array raises an error in the caller
        ' instead of being logged.
        Dim lastSourceIndex As Integer = sourceDevicePara.Length - 1
        Dim clocks As String() = {"seconds", "minutes", "hour", "weekDay", "day", "month", "year"}
        Try
            ' Parameters returns a copy, so the loop is unaffected even if another caller changes
            ' its own copy.
            For Each parameterDefinition As RCIParameterDefinition In Parameters
                If (parameterDefinition.DataIndex + parameterDefinition.Length - 1) <= lastSourceIndex Then
                    If Not initialize Then
                        ' Array.IndexOf uses ordinary string equality here, so Name must match
                        ' these lower-case spellings exactly to be treated as a clock value.
                        If Array.IndexOf(clocks, parameterDefinition.Name) <> -1 Then ' if clock parameter than read only!
                            updateParameterArray(parameterDefinition, sourceDevicePara, targetMemDevicePara, False)
                        Else
                            updateParameterArray(parameterDefinition, sourceDevicePara, targetMemDevicePara, True)
                        End If
                    Else
                        updateParameterArray(parameterDefinition, sourceDevicePara, targetMemDevicePara, False)
                    End If
                Else
                    ' Leaves the loop at the first definition that would read past the source
                    ' array; later definitions keep whatever bytes the target already had.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' This Catch only sees errors raised outside updateParameterArray, which catches its
            ' own errors.
            log.Error("error while update parameter array in: prepareChangedDevicePara", ex)
        End Try
    End Sub

    ''' <summary>
    ''' liefert den vierstelligen Pin zurück
    ''' </summary>
    Public Shared Function getPinCode(ByVal rawData As Byte()) As Integer
        ' Zero is returned when rawData is Nothing or decoding fails.
        Dim pinCode As Integer = 0
        Try
            If Not rawData Is Nothing Then
                With RCIParameterDefinition.PinCodeActive
                    ' Wert aus den Bit 0-13 auslesen (vierstellig)
                    pinCode = ByteTools.decodeByte(rawData, .DataIndex, .Length, .LittleEndian) And &H3FFF
                End With
            End If
        Catch ex As Exception
            ' Decoding errors, such as a rawData array too short for PinCodeActive, are logged
            ' here and the default of 0 is returned.
            log.ErrorFormat("error while get parameter value, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
        Return pinCode
    End Function

    ''' <summary>
    ''' prueft den Pinzustand, und liefert 1 für abgeschaltet, 0 für angeschaltet
    ''' </summary>
    Public Shared Function getPinState(ByVal rawData As Byte()) As Integer
        ' Zero is also the result for Nothing input or a decoding error, which is the same value a
        ' set bit 14 produces.
        Dim pinCode As Integer = 0
        Try
            If Not rawData Is Nothing Then
                With RCIParameterDefinition.PinCodeActive
                    ' Isolates bit 14 of the decoded value. For example, 44D2 gives 4000, and 04D2
                    ' gives 0.
                    pinCode = ByteTools.decodeByte(rawData, .DataIndex, .Length, .LittleEndian) And &H4000
                    ' A clear bit 14 maps to 1 and a set bit maps to 0. Continuing the example,
                    ' 44D2 yields 0 and 04D2 yields 1.
                    pinCode = CInt(IIf(pinCode = 0, 1, 0))
                End With
            End If
        Catch ex As Exception
            log.ErrorFormat("error while get parameter value, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
        ' The pin digits in bits 0 to 13 do not affect this result, only bit 14.
        Return pinCode
    End Function
End Class
End Namespace
