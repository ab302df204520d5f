' Models one entry of a device's change and alert log and turns it into display text. An entry is
' built either from values passed in directly or from a 13-byte raw record. That record holds the
' ID, a DOS-style time and date stamp and two values; for time and date changes the two values are
' themselves time/date word pairs. The read-only properties pick the word pairs or the integer
' fields according to the ID. The shared helpers then format them: values are scaled by the
' matching device parameter of the global prDeviceHandle, and names come from PRFrmMain resource
' tables. Parse and format errors are logged through log4net instead of thrown, so callers may get
' default fields or Nothing.
Imports de.quateno.Util
Public Class APC_Entry

    ''' <summary>
    ''' Coarse category of an entry; EventKind maps each ID to exactly one of these, with
    ''' ParameterEntry as the catch-all.
    ''' </summary>
    Public Enum APC_EventKind

        ''' <summary>
        ''' Used for DateChange and TimeChange, the IDs whose values are DOS word pairs.
        ''' </summary>
        TimeChangeEntry
        ''' <summary>
        ''' Used for the seven alert IDs listed in EventKind.
        ''' </summary>
        AlertEntry
        ''' <summary>
        ''' Fallback for every ID that no other group lists, unknown raw IDs included.
        ''' </summary>
        ParameterEntry
        ''' <summary>
        ''' Used for the four counter IDs whose names end in Deleted.
        ''' </summary>
        DeletedEntry
        ''' <summary>
        ''' Used only for DATfileSaved.
        ''' </summary>
        DatReferenceEntry

    End Enum


#Region "private members"

    ''' <summary>
    ''' Decides how the value fields below are filled and read. TimeChange and DateChange use the
    ''' UInt16 time and date words; every other ID uses the two Int32 values.
    ''' </summary>
    Private m_ID As APC_Entry_ID
    ''' <summary>
    ''' From raw bytes this comes from bytes 1-4 and carries DateTimeKind.Utc, with the same
    ''' wall-clock fields as the DOS words; the value constructor stores the Date it is given
    ''' unchanged.
    ''' </summary>
    Private m_TimeStamp As Date
    'raw value number
    Private m_predecessorValue As Int32
    ''' <summary>
    ''' DOS time and date words of the value before the change. Only the raw-data constructor sets
    ''' them, and only for TimeChange and DateChange; otherwise they stay 0.
    ''' </summary>
    Private m_predecessorTimeValue As UInt16
    Private m_predecessorDateValue As UInt16
    'raw value number
    Private m_ActualValue As Int32
    ''' <summary>
    ''' Same layout for the value after the change, read from bytes 9-12 of the raw record.
    ''' </summary>
    Private m_ActualTimeValue As UInt16
    Private m_ActualDateValue As UInt16

    ''' <summary>
    ''' One logger shared by the class, named after the declaring type found through reflection;
    ''' every catch block below writes to it.
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region

#Region "constructors"
    ''' <summary>
    ''' Builds an entry from values that are already decoded. The time and date words are not set
    ''' here. For a TimeChange or DateChange ID, ValueActual and ValuePredecessor therefore return 0
    ''' and the string properties format zero words instead of the values passed in.
    ''' </summary>
    Public Sub New(ByVal EntryID As APC_Entry_ID, ByVal aTimeStamp As Date, ByVal aPredesessorValue As Int32, ByVal aNewValue As Int32)

        m_ID = EntryID
        m_TimeStamp = aTimeStamp
        m_predecessorValue = aPredesessorValue
        m_ActualValue = aNewValue

    End Sub

    ''' <summary>
    ''' gets a APC_Entry instance from raw data array. depending on the ID, this can be contain two time values (predecessor and current) or 
    ''' two parameter values.
    ''' </summary>
    ''' <param name="APC_rawData"></param>
    Public Sub New(ByVal APC_rawData As Byte())
        ' Any exception here is logged and not rethrown, including the NullReferenceException for
        ' a Nothing array. The entry keeps the fields assigned so far and defaults for the rest.
        Try

            ' Only a record of exactly 13 bytes is parsed: ID at 0, time word at 1-2, date word at
            ' 3-4, then two four-byte slots at 5-8 and 9-12. Any other length yields an entry with
            ' every field at its default.
            If APC_rawData.Length = 13 Then

                ' The byte is cast without a check against the enum, so unknown IDs are kept as
                ' plain numbers. isIDvalid can test them, and the display helpers send them to
                ' their Case Else branches.
                m_ID = CType(APC_rawData(0), APC_Entry_ID)

                ' BitConverter reads each two-byte word in the machine's byte order. The time word
                ' comes before the date word in the record, but DosDateTimeToFileTime takes the
                ' date first, hence the swapped arguments below.
                Dim aTimeValue As UInt16 = BitConverter.ToUInt16(APC_rawData, 1)
                Dim aDateValue As UInt16 = BitConverter.ToUInt16(APC_rawData, 3)
                Dim lngDate As Long
                ' If the words hold an impossible time or date, lngDate stays 0 and the stamp
                ' becomes the start of the file-time epoch; no exception is raised.
                DosDateTimeToFileTime(aDateValue, aTimeValue, lngDate)
                m_TimeStamp = Date.FromFileTimeUtc(lngDate)
                ' TimeChange and DateChange carry two time/date word pairs in the value slots;
                ' every other ID carries two four-byte integers.
                Select Case m_ID
                    Case APC_Entry_ID.TimeChange, APC_Entry_ID.DateChange
                        ' Predecessor pair: time word at 5-6, date word at 7-8. The actual pair
                        ' follows at 9-12 in the same order.
                        m_predecessorTimeValue = BitConverter.ToUInt16(APC_rawData, 5)
                        m_predecessorDateValue = BitConverter.ToUInt16(APC_rawData, 7)
                        m_ActualTimeValue = BitConverter.ToUInt16(APC_rawData, 9)
                        m_ActualDateValue = BitConverter.ToUInt16(APC_rawData, 11)

                    Case Else
                        ' These slots are decoded by ByteTools.decodeByte with its last flag set
                        ' rather than by BitConverter, so their byte order is whatever that helper
                        ' applies.
                        m_predecessorValue = ByteTools.decodeByte(APC_rawData, 5, 4, True)
                        m_ActualValue = ByteTools.decodeByte(APC_rawData, 9, 4, True)

                End Select

            End If

        Catch ex As Exception
            log.ErrorFormat("Error during instancyating APC_Entry with raw_Data " + ex.ToString(), ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "interface implementations"

    Public ReadOnly Property CurAPC_ID() As APC_Entry_ID

        Get
            Return m_ID

        End Get

    End Property

    ''' <summary>
    ''' Stamp of the entry itself, separate from the before and after values of a time or date
    ''' change.
    ''' </summary>
    Public ReadOnly Property CurTimeStamp() As Date

        Get
            Return m_TimeStamp

        End Get

    End Property

    ''' <summary>
    ''' Looks the name up in the resource files on every read, with no caching; see
    ''' getTranslatedAPCName for the IDs that give Nothing or an empty string.
    ''' </summary>
    Public ReadOnly Property CurNameStr() As String
        Get
            Return APC_Entry.getTranslatedAPCName(m_ID)

        End Get

    End Property

    ''' <summary>
    ''' Time and date changes go through getConvertedDateTimeStr with the stored words; all other
    ''' IDs go through getConvertedValueStr with the integer. Either helper may return Nothing.
    ''' </summary>
    Public ReadOnly Property ValueActualStr() As String

        Get
            ' Same ID split as in the raw-data constructor, so the word pairs are read exactly
            ' when they were filled.
            Select Case m_ID

                Case APC_Entry_ID.TimeChange, APC_Entry_ID.DateChange
                    Return getConvertedDateTimeStr(m_ID, m_ActualTimeValue, m_ActualDateValue)

                Case Else
                    Return getConvertedValueStr(m_ID, m_ActualValue)
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Mirror of ValueActualStr, applied to the value before the change.
    ''' </summary>
    Public ReadOnly Property ValuePredecessorStr() As String

        Get
            Select Case m_ID

                Case APC_Entry_ID.TimeChange, APC_Entry_ID.DateChange
                    Return getConvertedDateTimeStr(m_ID, m_predecessorTimeValue, m_predecessorDateValue)

                Case Else
                    Return getConvertedValueStr(m_ID, m_predecessorValue)

            End Select

        End Get
    End Property

    ''' <summary>
    ''' Raw value without any scaling: the UInt16 time word for TimeChange, the date word for
    ''' DateChange (both widened to Integer), and the decoded Int32 for every other ID.
    ''' </summary>
    Public ReadOnly Property ValueActual() As Integer
        Get
            Select Case m_ID

                Case APC_Entry_ID.TimeChange
                    ' Returned as the raw DOS word, e.g. 31690 for 15:30:20, not as seconds or as
                    ' a Date.
                    Return m_ActualTimeValue

                Case APC_Entry_ID.DateChange
                    Return m_ActualDateValue

                Case Else
                    Return m_ActualValue

            End Select

        End Get

    End Property
    'ValuePredecessor
    Public ReadOnly Property ValuePredecessor() As Integer
        Get
            ' Same selection as ValueActual, applied to the predecessor fields.
            Select Case m_ID

                Case APC_Entry_ID.TimeChange
                    Return m_predecessorTimeValue

                Case APC_Entry_ID.DateChange
                    Return m_predecessorDateValue

                Case Else
                    Return m_predecessorValue

            End Select

        End Get
    End Property

#End Region

#Region "public methods"
    ''' <summary>
    ''' One-line description for logs, built from the display properties. It therefore needs the
    ''' same device parameters and resources as those properties.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim sb As New System.Text.StringBuilder()

        ' The ID is printed twice: as two lowercase hex digits of its numeric value and as the
        ' enum name. For example, an ID with value 26 gives ID: 0x1a followed by its name in
        ' quotes.
        sb.AppendFormat("ID: {0}  ""{1}"", ", "0x" + String.Format("{0:x2}", Convert.ToByte(m_ID)), m_ID.ToString())
        ' The stamp is printed in the current culture's default date-time format.
        sb.AppendFormat("TimeStamp: {0}, ", CurTimeStamp.ToString)
        sb.AppendFormat("Name: {0}, ", CurNameStr.ToString())
        sb.AppendFormat("Value: {0}, ", ValueActualStr.ToString)
        sb.AppendFormat("Predessessor: {0}", ValuePredecessorStr.ToString)

        Return sb.ToString()
    End Function

#End Region

#Region "Static (shared) interface"

    ''' <summary>
    ''' The FAT date comes first and the FAT time second (date: years since 1980 in bits 9-15,
    ''' month 5-8, day 0-4; time: hour 11-15, minute 5-10, seconds / 2 in 0-4), as the Win32 call
    ''' of this name takes them; it is computed here, as Mono has no kernel32 to call. A nonzero
    ''' return means success. The callers ignore the return value and rely on the output staying
    ''' 0 on failure.
    ''' </summary>
    Private Shared Function DosDateTimeToFileTime(ByVal wFatDate As UInt16, ByVal wFatTime As UInt16, ByRef lpFileTime As Int64) As Int32
        ' Only ArgumentOutOfRangeException from the Date constructor becomes a 0 return.
        ' lpFileTime is assigned only after construction succeeds, so a failure leaves the
        ' caller's value untouched.
        Try
            ' Example: time word 31690 splits into hour 31690>>11 = 15, minute (31690>>5) And 63 =
            ' 30, and 31690 And 31 = 10, doubled to 20 seconds, giving 15:30:20. Month 0 or 13-15,
            ' a day of 0 or past the month's end, hour 24-31, minute 60-63 or a seconds field of
            ' 30-31 make the constructor throw. The unspecified-kind Date becomes file time
            ' without any time-zone shift.
            lpFileTime = New Date(1980 + (wFatDate >> 9), (wFatDate >> 5) And 15, wFatDate And 31, wFatTime >> 11, (wFatTime >> 5) And 63, (wFatTime And 31) * 2).ToFileTimeUtc()
            Return 1
        Catch ex As ArgumentOutOfRangeException
            Return 0
        End Try
    End Function

#Region "static helper methods"

    ''' <summary>
    ''' Formats a DOS time/date word pair for a TimeChange or DateChange entry. Both words are
    ''' decoded together, and the ID then picks which half is shown. For any other ID no branch
    ''' assigns strRet, and Nothing is returned.
    ''' </summary>
    Public Shared Function getConvertedDateTimeStr(ByVal aAPC_ID As APC_Entry_ID, ByVal aTimeValue As UInt16, ByVal aDateValue As UInt16) As String
        Dim strRet As String

        Try
            Dim lngDate As Long
            ' If the words cannot be decoded, lngDate remains 0 and the text shows the file-time
            ' epoch rather than an error.
            DosDateTimeToFileTime(aDateValue, aTimeValue, lngDate)
            Select Case aAPC_ID

                Case APC_Entry_ID.DateChange
                    Dim dt As Date = Date.FromFileTimeUtc(lngDate)
                    ' Day, month and four-digit year with literal dots, so the result does not
                    ' depend on the current culture.
                    strRet = dt.Date().ToString("dd.MM.yyyy")

                Case APC_Entry_ID.TimeChange
                    Dim dt As Date = Date.FromFileTimeUtc(lngDate)
                    ' TimeSpan.ToString gives hh:mm:ss, e.g. 15:30:20 for the time word 31690
                    ' traced in DosDateTimeToFileTime.
                    strRet = dt.TimeOfDay.ToString

            End Select

        Catch ex As Exception
            log.ErrorFormat("Error in method getConvertedDateTimeStr " + ex.ToString(), ex.StackTrace)
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' delivers a string representation of an APC-entry value. This value determines the actual state of a parameter or 
    ''' a deleted time counter.
    ''' </summary>
    ''' <param name="aAPC_ID"></param>
    ''' <param name="aValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getConvertedValueStr(ByVal aAPC_ID As APC_Entry_ID, ByVal aValue As Integer) As String
        ' strRet is assigned only inside the branches. An ID whose branch does not set it, or an
        ' exception anywhere, makes the method return Nothing.
        Dim strRet As String

        ' The device's pressure unit text, appended by every pressure branch. Time and other
        ' settings append their own parameter's Unit instead.
        Dim strUnit As String
        Dim strFlex As String
        Dim blnFlex As Boolean
        Dim strFactorAuto, strFactorAuto2, strFactorAP, strFactorAP2, strFactorMin, strFactorSoft, strFactorPress, strFactorDifference As String
        Try
            ' The unit is read from the saved PressureUnit parameter before the Select. Every ID,
            ' even one that shows no pressure, therefore depends on prDeviceHandle being
            ' available, and if this read throws the result is Nothing.
            strUnit = gui.ViewUtils.getUnitString(CInt(prDeviceHandle.DevicePara(ParaNames.PressureUnit).Saved()))

            Select Case aAPC_ID
                Case APC_Entry_ID.OperationMode
                    ' devicedef.DeviceMode.getMode resolves the raw mode number and supplies the
                    ' display text.
                    strRet = devicedef.DeviceMode.getMode(aValue).DisplayValue

                Case APC_Entry_ID.Automatic
                    strFlex = String.Empty
                    ' Bit 7 marks a setting that cannot be adjusted: it is stripped and a suffix
                    ' is appended. Example: 129 becomes 1 and shows the Start/Stop text with the
                    ' suffix. Values still outside 0-2 after stripping assign nothing.
                    If (aValue > 127) Then
                        aValue = aValue - 128
                        strFlex = "    (" + common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 54, "not adjustable") + ")"

                    End If
                    If (aValue = 0) Then
                        ' The suffix, empty unless bit 7 was set, is appended to whichever of the
                        ' three texts is chosen.
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 60, "OFF") + strFlex
                    ElseIf (aValue = 1) Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 61, "Start/Stop") + strFlex
                    ElseIf (aValue = 2) Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 62, "Start") + strFlex
                    End If
                Case APC_Entry_ID.AutoTime
                    ' Scaled values divide the raw integer by the parameter's Convert() factor.
                    ' VB's / yields a Double, which Convert.ToString prints unrounded in the
                    ' current culture; e.g. 15 with a factor of 10 shows 1.5.
                    strFactorAuto = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.AutoTime).convert()) + " "
                    strRet = strFactorAuto + prDeviceHandle.devicePara(ParaNames.AutoTime).unit

                Case APC_Entry_ID.AutoPressure
                    Dim strArray(4) As String
                    ' One raw value gives two thresholds, half of it and all of it. For example,
                    ' 40 with a factor of 10 gives 2 / 4 followed by the pressure unit.
                    strArray(0) = Convert.ToString((aValue * 0.5) / prDeviceHandle.devicePara(ParaNames.AutoPress).convert())
                    strArray(1) = " / "
                    ' CStr and Convert.ToString both print the Double in the current culture, so
                    ' the two halves look alike.
                    strArray(2) = CStr(aValue / prDeviceHandle.devicePara(ParaNames.AutoPress).convert())
                    strArray(3) = " "
                    strArray(4) = strUnit
                    strRet = String.Concat(strArray)

                Case APC_Entry_ID.AutoPressure2
                    strFactorAuto2 = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.AutoPress2).convert())
                    strRet = strFactorAuto2 + " " + strUnit

                Case APC_Entry_ID.MaskAlarmTime
                    ' Time-like settings append the unit of their own parameter, not the pressure
                    ' unit fetched above.
                    strFactorMin = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.MaskAlarmTime).convert()) + " "
                    strRet = strFactorMin + prDeviceHandle.devicePara(ParaNames.MaskAlarmTime).unit

                Case APC_Entry_ID.MaskAlarmPressureDiff
                    ' Zero means this alarm is off. Any other value is shown as a plus-or-minus
                    ' range in the pressure unit.
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                    Else
                        strFactorDifference = "+/- " + Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.MaskAlarmPress).convert())
                        strRet = strFactorDifference + " " + strUnit

                    End If

                Case APC_Entry_ID.SoftstartTime
                    strFactorSoft = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.SoftStartTime).convert()) + " "
                    strRet = strFactorSoft + prDeviceHandle.devicePara(ParaNames.SoftStartTime).unit

                Case APC_Entry_ID.TherapyPressure
                    ' Format with 0.0 rounds to one decimal and always shows it, unlike the
                    ' Convert.ToString branches. For example, 105 with a factor of 10 gives 10.5,
                    ' and 100 gives 10.0.
                    strRet = Format(aValue / (prDeviceHandle.DevicePara(ParaNames.PressCPAP).Convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.TherapyPressureStep
                    ' Step values use unrounded Convert.ToString: 7 with a factor of 2 prints 3.5,
                    ' while a quotient that does not terminate prints many digits.
                    strFactorPress = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.SoftPressCPAP).convert())
                    strRet = strFactorPress + " " + strUnit

                Case APC_Entry_ID.FlexPressureCPAP

                    strRet = Format((aValue / prDeviceHandle.DevicePara(ParaNames.PressFlex).Convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.FlexPressureCPAPStep

                    strFactorPress = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.SoftPressFlex).convert())
                    strRet = strFactorPress + " " + strUnit

                Case APC_Entry_ID.FlexLevel

                    ' FlexLevel takes its unit from its own parameter, not from the pressure unit.
                    strFactorPress = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.FlexLevel).Convert()) + " "
                    strRet = strFactorPress + prDeviceHandle.DevicePara(ParaNames.FlexLevel).Unit()

                Case APC_Entry_ID.TherapyPressureStartBiPAP

                    strRet = Format((aValue / prDeviceHandle.DevicePara(ParaNames.StartPress).Convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.TherapyPressureMaxBiPAP

                    strRet = Format((aValue / prDeviceHandle.devicePara(ParaNames.MaxPress).convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.TherapyPressureMinBiPAP

                    strRet = Format((aValue / prDeviceHandle.devicePara(ParaNames.MinPress).convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.TherapyPressureStepBiPAP

                    strFactorPress = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.SoftPressAPAP).convert())
                    strRet = strFactorPress + " " + strUnit

                Case APC_Entry_ID.MaskType
                    ' Only 0 selects the nose text; every nonzero value shows the nose/mouth text.
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 65, "Nose")
                    Else
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 66, "Nose/Mouth")
                    End If
                Case APC_Entry_ID.StepPressBiPAP
                    strFactorPress = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.PressStep).Convert()) + " "
                    strRet = strFactorPress + prDeviceHandle.DevicePara(ParaNames.PressStep).Unit()

                Case APC_Entry_ID.TherapyPressureInspirationBiPAP
                    strRet = Format((aValue / prDeviceHandle.DevicePara(ParaNames.PressureInsp).Convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.TherapyPressureExspirationBiPAP

                    strRet = Format((aValue / prDeviceHandle.DevicePara(ParaNames.PressureExsp).Convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.SlopeInspiration
                    Dim strFactorInsp As String = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.SlopeInsp).convert()) + " "
                    strRet = strFactorInsp + prDeviceHandle.devicePara(ParaNames.SlopeInsp).unit

                Case APC_Entry_ID.SlopeExspiration
                    Dim strFactorExsp As String = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.SlopeExsp).convert()) + " "
                    strRet = strFactorExsp + prDeviceHandle.devicePara(ParaNames.SlopeExsp).unit

                Case APC_Entry_ID.TherapyPressureSoftstartBiPAP

                    ' Unlike the other BiPAP pressures, this one does not go through Format, so it
                    ' is printed unrounded.
                    strRet = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.SoftPressBIPAP).convert()) + " " + strUnit

                Case APC_Entry_ID.ITrigger
                    Dim strFactorI As String = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.ITrigger).convert()) + " "
                    strRet = strFactorI + prDeviceHandle.devicePara(ParaNames.ITrigger).unit

                Case APC_Entry_ID.ETrigger
                    Dim strFactorE As String = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.ETrigger).convert()) + " "
                    strRet = strFactorE + prDeviceHandle.devicePara(ParaNames.ETrigger).unit

                Case APC_Entry_ID.WakeUp
                    ' Switch-like settings map 0 to Off and any nonzero value to On; the value
                    ' itself is not scaled.
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")
                    Else
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")
                    End If

                Case APC_Entry_ID.BreathFrequency
                    Dim strFactorFreq As String = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.Frequency).convert()) + " "
                    strRet = strFactorFreq + prDeviceHandle.devicePara(ParaNames.Frequency).unit

                Case APC_Entry_ID.ExtraInspirationTime
                    Dim strFactorInspTime As String = Format((aValue / prDeviceHandle.devicePara(ParaNames.InspirationPerTime).convert()), "0.0") + " "
                    strRet = strFactorInspTime + prDeviceHandle.devicePara(ParaNames.InspirationPerTime).unit

                Case APC_Entry_ID.DelayTime
                    Dim strFactorDelay As String = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.DelayTime).convert()) + " "
                    strRet = strFactorDelay + prDeviceHandle.devicePara(ParaNames.DelayTime).unit

                Case APC_Entry_ID.MinimalInspirationTime
                    ' Zero turns the limit off. Only nonzero values are scaled and shown with one
                    ' decimal.
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                    Else
                        Dim strFactorMinInspTime As String = Format((aValue / prDeviceHandle.devicePara(ParaNames.MinimumInspirationTime).Convert()), "0.0") + " "
                        strRet = strFactorMinInspTime + prDeviceHandle.devicePara(ParaNames.MinimumInspirationTime).Unit

                    End If
                Case APC_Entry_ID.MaximumInspirationTime
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                    Else
                        Dim strFactorMaxInspTime As String = Format((aValue / prDeviceHandle.devicePara(ParaNames.MaximumInspirationTime).Convert()), "0.0") + " "
                        strRet = strFactorMaxInspTime + prDeviceHandle.devicePara(ParaNames.MaximumInspirationTime).Unit

                    End If

                Case APC_Entry_ID.MaximumBackupFrequency
                    ' A nonzero value is shown only as On, without its number.
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                    Else
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")

                    End If
                Case APC_Entry_ID.TargetVolume
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                    Else
                        ' The raw value is scaled as an offset from 100. For example, 2 with a
                        ' factor of 10 gives 100 + 100 * 0.2 = 120, followed by the parameter's
                        ' unit.
                        Dim strFactorVolume As String = Convert.ToString(100 + 100 * (aValue / prDeviceHandle.devicePara(ParaNames.TargetVolume).Convert())) + " "
                        strRet = (strFactorVolume + prDeviceHandle.devicePara(ParaNames.TargetVolume).Unit)
                    End If

                Case APC_Entry_ID.AdditionalPressureTargetVolume

                    ' Shown with one decimal even when zero; this ID has no Off text.
                    strRet = Format((aValue / prDeviceHandle.devicePara(ParaNames.AdditionalPressure).Convert()), "0.0") + " " + strUnit

                Case APC_Entry_ID.LowMinuteVolume
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")
                    Else
                        Dim baseInTenths As Integer = 15 'in tenth
                        Dim stepInTenths As Integer = 5 '0.5 Minuten
                        ' A zero aValue shows "Off". Any other logged aValue is shown with the
                        ' AlarmLowMinuteVolume scaling: (15 + 5 *
                        ' ((aValue * VStep + Min) / Convert)) / 10. Example: if the inner
                        ' quotient is 3, this gives (15 + 15) / 10 = 3.
                        Dim strFactorMinuteVolume As String = Convert.ToString(((baseInTenths) + (stepInTenths * ((((aValue * prDeviceHandle.devicePara(ParaNames.AlarmLowMinuteVolume).VStep) + prDeviceHandle.devicePara(ParaNames.AlarmLowMinuteVolume).Min) / prDeviceHandle.devicePara(ParaNames.AlarmLowMinuteVolume).Convert())))) / 10) + " "
                        strRet = strFactorMinuteVolume + prDeviceHandle.devicePara(ParaNames.AlarmLowMinuteVolume).Unit

                    End If
                Case APC_Entry_ID.ApnoeAlarmTime
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                    Else
                        Dim MinMinutes As Integer = 4
                        ' As above, the logged aValue is scaled with the AlarmApnea parameter,
                        ' with a base of 4 added. Example: an inner quotient of 2
                        ' shows 6 followed by the unit.
                        Dim strFactorApnoea As String = Convert.ToString(MinMinutes + (((aValue * prDeviceHandle.devicePara(ParaNames.AlarmApnea).VStep) + prDeviceHandle.devicePara(ParaNames.AlarmApnea).Min) / prDeviceHandle.devicePara(ParaNames.AlarmApnea).Convert())) + " "
                        strRet = strFactorApnoea + prDeviceHandle.devicePara(ParaNames.AlarmApnea).Unit

                    End If
                Case APC_Entry_ID.ApnoeAlarm

                    ' 0 gives Off and any other value On, with no scaling.
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")
                    Else

                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")
                    End If

                Case APC_Entry_ID.FilterTime
                    ' The counters use ###0.0, which keeps at least one integer digit and exactly
                    ' one decimal, with no grouping. For example, 12345 with a factor of 10 gives
                    ' 1234.5, and 5 gives 0.5.
                    Dim strFactorFilter As String = Format((aValue / prDeviceHandle.devicePara(ParaNames.FilterTime).convert()), "###0.0") + " "
                    strRet = strFactorFilter + prDeviceHandle.devicePara(ParaNames.FilterTime).unit

                Case APC_Entry_ID.StandByTime
                    Dim strFactorStandby As String = Format((aValue / prDeviceHandle.devicePara(ParaNames.StandByTime).convert()), "###0.0") + " "
                    strRet = strFactorStandby + prDeviceHandle.devicePara(ParaNames.StandByTime).unit

                Case APC_Entry_ID.BlowerTime
                    Dim strFactorBlower As String = Format((aValue / prDeviceHandle.devicePara(ParaNames.BlowerTime).convert()), "###0.0") + " "
                    strRet = strFactorBlower + prDeviceHandle.devicePara(ParaNames.BlowerTime).unit

                Case APC_Entry_ID.TherapyTime
                    Dim strFactorTherapy As String = Format((aValue / prDeviceHandle.devicePara(ParaNames.TherapyTime).convert()), "###0.0") + " "
                    strRet = strFactorTherapy + prDeviceHandle.devicePara(ParaNames.TherapyTime).unit

                Case APC_Entry_ID.ACdumpAlert, APC_Entry_ID.ApnoeAlert, APC_Entry_ID.MaskAlert, APC_Entry_ID.PressOverloadAlert, APC_Entry_ID.LowTidalVolumeAlert, APC_Entry_ID.MaskWithoutAirOutletAlert, APC_Entry_ID.AlertAccuEmpty
                    ' Same set of alert IDs that EventKind treats as alerts; 0 shows inactive and
                    ' any other value active.
                    If aValue = 0 Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 88, "inactive")

                    Else
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 87, "active")

                    End If

                Case APC_Entry_ID.IFlex
                    ' When ParaNames holds -1 for this parameter, the branch returns an empty
                    ' string without indexing DevicePara. The flex, display and filter branches
                    ' that follow repeat this guard for their own entries.
                    If ParaNames.IFlex = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorI As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.IFlex).Convert()) + " "
                        strRet = strFactorI + prDeviceHandle.DevicePara(ParaNames.IFlex).Unit()

                    End If

                Case APC_Entry_ID.EFlex
                    If ParaNames.EFlex = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorE As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.EFlex).Convert()) + " "
                        strRet = strFactorE + prDeviceHandle.DevicePara(ParaNames.EFlex).Unit()

                    End If

                Case APC_Entry_ID.IMaxFlexPressure
                    If ParaNames.IMaxFlexPressure = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorImaxFlex As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.IMaxFlexPressure).Convert()) + " "
                        strRet = strFactorImaxFlex + prDeviceHandle.DevicePara(ParaNames.IMaxFlexPressure).Unit()

                    End If

                Case APC_Entry_ID.IFlexResistance
                    If ParaNames.IFlexResistance = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorIflexRes As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.IFlexResistance).Convert()) + " "
                        strRet = strFactorIflexRes + prDeviceHandle.DevicePara(ParaNames.IFlexResistance).Unit()

                    End If

                Case APC_Entry_ID.IFlexProfile
                    If ParaNames.IFlexProfile = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorIflexProfile As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.IFlexProfile).Convert()) + " "
                        strRet = strFactorIflexProfile + prDeviceHandle.DevicePara(ParaNames.IFlexProfile).Unit()

                    End If

                Case APC_Entry_ID.EMaxFlexPressure
                    If ParaNames.EMaxFlexPressure = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorEmaxFlex As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.EMaxFlexPressure).Convert()) + " "
                        strRet = strFactorEmaxFlex + prDeviceHandle.DevicePara(ParaNames.EMaxFlexPressure).Unit()

                    End If

                Case APC_Entry_ID.EFlexResistance
                    If ParaNames.EFlexResistance = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorEflexRes As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Convert()) + " "
                        strRet = strFactorEflexRes + prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Unit()

                    End If
                Case APC_Entry_ID.EFlexProfile
                    If ParaNames.EFlexProfile = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorEflexProfile As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.EFlexProfile).Convert()) + " "
                        strRet = strFactorEflexProfile + prDeviceHandle.DevicePara(ParaNames.EFlexProfile).Unit()

                    End If

                Case APC_Entry_ID.ShowBackRespiration
                    If ParaNames.ShowBackRespiration = -1 Then
                        strRet = String.Empty
                    Else
                        ' With the parameter present, this setting shows only On or Off and is not
                        ' scaled.
                        If aValue = 0 Then
                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                        Else
                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")

                        End If
                    End If

                Case APC_Entry_ID.IntroDeviceNameTimeout
                    If ParaNames.IntroDeviceNameTimeout = -1 Then
                        strRet = String.Empty
                    Else
                        Dim strFactorDispTime As String = Convert.ToString(aValue / prDeviceHandle.DevicePara(ParaNames.IntroDeviceNameTimeout).Convert()) + " "
                        strRet = strFactorDispTime + prDeviceHandle.DevicePara(ParaNames.IntroDeviceNameTimeout).Unit()

                    End If
                Case APC_Entry_ID.BacteriaFilterUsage

                    ' Guarded like the flex entries; with the parameter present only On or Off is
                    ' shown.
                    If ParaNames.BacteriaFilterUsage = -1 Then
                        strRet = String.Empty
                    Else

                        If aValue = 0 Then
                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")
                        Else
                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")

                        End If
                    End If

                Case APC_Entry_ID.ResistanceOscillation

                    ' Uses the active/inactive texts of the alerts rather than On/Off.
                    If ParaNames.ResistanceOscillation = -1 Then
                        strRet = String.Empty
                    Else
                        If aValue = 0 Then
                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 88, "inactive")
                        Else
                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 87, "active")

                        End If
                    End If

                Case APC_Entry_ID.DisableCompleteMenu
                    ' Only bit 7 is tested and lower bits are ignored, e.g. 0x81 shows On and 0x01
                    ' shows Off. Masking first keeps the argument to Convert.ToByte at 0 or 128.
                    blnFlex = System.Convert.ToByte(aValue And 128) > 0
                    If blnFlex = True Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")
                    Else
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")

                    End If
                Case APC_Entry_ID.InspirationPerCent
                    ' Printed unrounded through Convert.ToString, with the parameter's own unit.
                    Dim strFactorInspPerCent As String = Convert.ToString(aValue / prDeviceHandle.devicePara(ParaNames.InspirationPerCent).convert()) + " "
                    strRet = strFactorInspPerCent + prDeviceHandle.devicePara(ParaNames.InspirationPerCent).unit

                Case APC_Entry_ID.DeviceStart
                    ' Only the numeric value of ReadMachineSetupFinalizedOK gets a text. Any other
                    ' value leaves strRet unassigned, so Nothing is returned.
                    If aValue = System.Convert.ToInt32(APC_Difference.ProcessViewStrings.ReadMachineSetupFinalizedOK) Then
                        strRet = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 114, "Parameter changes without details")
                    End If

                ' VB Case blocks do not fall through, so this empty branch returns Nothing rather
                ' than the String.Empty of Case Else.
                Case APC_Entry_ID.DisplayDeviceVersion
                Case Else
                    ' Every ID not listed above, unknown raw IDs included, shows an empty string.
                    strRet = String.Empty

            End Select

        Catch ex As Exception
            log.ErrorFormat("Error in method getConvertedValueStr " + ex.ToString(), ex.StackTrace)
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Translate the internal APC ID into the naming used in the GUI. the resulting strings are obtained from the current ressourcefiles.
    ''' </summary>
    ''' <param name="aAPC_ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getTranslatedAPCName(ByVal aAPC_ID As APC_Entry_ID) As String

        ' As in the value helper, strRet is only set by the branches. IDs with empty branches, or
        ' an exception, give Nothing.
        Dim strRet As String

        Try

            ' Each ID maps to a resource string from one of the PRFrmMain language tables, with
            ' the English text as fallback. Some names join two resource strings with a space.
            Select Case aAPC_ID

                Case APC_Entry_ID.DateChange
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.NightLng, 2, "Date")

                Case APC_Entry_ID.TimeChange
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 49, "Time")

                Case APC_Entry_ID.OperationMode
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 9, "Mode")

                Case APC_Entry_ID.Automatic
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 11, "Automatic")

                Case APC_Entry_ID.AutoTime
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 13, "Automatic Delay")

                Case APC_Entry_ID.AutoPressure
                    ' AutoPressure and AutoPressure2 share one label and differ only in the
                    ' appended On or Off word.
                    Dim strOn As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 18, "On")
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 12, "Automatic Pressure Threshold") + " " + strOn

                Case APC_Entry_ID.AutoPressure2
                    Dim strOff As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 19, "Off")
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 12, "Automatic Pressure Threshold") + " " + strOff

                Case APC_Entry_ID.MaskAlarmTime
                    Dim strMaskAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 26, "Mask Alarm")
                    strRet = strMaskAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 28, "Alarm Delay")

                Case APC_Entry_ID.MaskAlarmPressureDiff
                    Dim strMaskAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 26, "Mask Alarm")
                    strRet = strMaskAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 29, "Pressure Difference")

                Case APC_Entry_ID.SoftstartTime
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 23, "Softstart Time")

                ' TherapyPressure and TherapyPressureCPAP share one label; FlexPressureCPAP below
                ' resolves to the same resource.
                Case APC_Entry_ID.TherapyPressure, APC_Entry_ID.TherapyPressureCPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 7, "Therapy Pressure")

                Case APC_Entry_ID.TherapyPressureStep
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 24, "Softstart Start Pressure")

                Case APC_Entry_ID.FlexPressureCPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 7, "Therapy Pressure")

                Case APC_Entry_ID.FlexPressureCPAPStep
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 24, "Softstart Start Pressure")

                Case APC_Entry_ID.FlexLevel
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 53, "FLEX Level")

                Case APC_Entry_ID.TherapyPressureStartBiPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 1, "Start Pressure")

                Case APC_Entry_ID.TherapyPressureMaxBiPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 3, " Max. Pressure")

                Case APC_Entry_ID.TherapyPressureMinBiPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 2, "Min. Pressure")

                Case APC_Entry_ID.TherapyPressureStepBiPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 24, "Softstart Start Pressure")

                Case APC_Entry_ID.MaskType
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 64, "Mask Type")

                Case APC_Entry_ID.StepPressBiPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 4, "Pressure Steepness")

                Case APC_Entry_ID.TherapyPressureInspirationBiPAP

                    ' The label depends on the model currently loaded in devicelog.DeviceModel:
                    ' the listed accepted devices get the short resource strings, and every other
                    ' model gets the longer inspiration text. If reading the current device
                    ' throws, the error is logged and Nothing is returned.
                    Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID

                        Case devicedef.AcceptedDevices.POINT2ST20.ID, _
                            devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                            devicedef.AcceptedDevices.POINT2ST25.ID, _
                            devicedef.AcceptedDevices.ATMOVITALST25.ID, _
                            devicedef.AcceptedDevices.POINT2S20.ID, _
                            devicedef.AcceptedDevices.ATMOVITALS20.ID

                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 99, "IPAP")

                        Case Else

                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 41, "Inspiration Pressure")

                    End Select
                Case APC_Entry_ID.TherapyPressureExspirationBiPAP
                    ' Same device grouping as the inspiration branch, using the expiration
                    ' resource strings.
                    Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID

                        Case devicedef.AcceptedDevices.POINT2ST20.ID, _
                            devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                            devicedef.AcceptedDevices.POINT2ST25.ID, _
                            devicedef.AcceptedDevices.ATMOVITALST25.ID, _
                            devicedef.AcceptedDevices.POINT2S20.ID, _
                            devicedef.AcceptedDevices.ATMOVITALS20.ID

                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 100, "EPAP")

                        Case Else

                            strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 42, "Expiration Pressure")

                    End Select

                Case APC_Entry_ID.SlopeInspiration
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 43, "I-Slope")

                Case APC_Entry_ID.SlopeExspiration
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 44, "E-Slope")

                Case APC_Entry_ID.TherapyPressureSoftstartBiPAP
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 24, "Softstart Start Pressure")

                Case APC_Entry_ID.ITrigger
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 57, "I-Trigger")

                Case APC_Entry_ID.ETrigger
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 58, "E-Trigger")

                Case APC_Entry_ID.WakeUp
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 49, "Trigger")

                Case APC_Entry_ID.BreathFrequency

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 46, "Frequency")

                Case APC_Entry_ID.ExtraInspirationTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 47, "Inspiration")

                Case APC_Entry_ID.DelayTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 48, "Delay Time")

                Case APC_Entry_ID.MinimalInspirationTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 70, "Minimum Inspiration Time")

                Case APC_Entry_ID.MaximumInspirationTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 71, "Maximum Inspiration Time")

                Case APC_Entry_ID.MaximumBackupFrequency

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 72, "backup-frequency")

                Case APC_Entry_ID.TargetVolume

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 68, "Target Volume")

                Case APC_Entry_ID.AdditionalPressureTargetVolume

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 69, "Additional Pressure")

                Case APC_Entry_ID.LowMinuteVolume

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 75, "Alarm Low Minute Volume")

                Case APC_Entry_ID.ApnoeAlarmTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 76, "Alarm Apnea")

                Case APC_Entry_ID.ApnoeAlarm

                    Dim strAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 77, "Alarm")
                    ' ApnoeAlarm and MaskWithoutAirOutletAlert build the same combined label.
                    strRet = strAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 74, "Air Outlet")

                Case APC_Entry_ID.FilterTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 3, "Filter Age")

                Case APC_Entry_ID.StandByTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 4, "Standby Time")

                Case APC_Entry_ID.BlowerTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 5, "Blower Running Time")

                Case APC_Entry_ID.TherapyTime

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 6, "Therapy Time")

                Case APC_Entry_ID.EmptyAccuAlert

                    Dim strAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 77, "Alarm")
                    strRet = strAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 86, "Mask")

                Case APC_Entry_ID.ACdumpAlert

                    Dim strAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 77, "Alarm")
                    strRet = strAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 84, "Power Failure")

                Case APC_Entry_ID.FanAlert

                    Dim strAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 77, "Alarm")
                    strRet = strAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 85, "High pressure")

                Case APC_Entry_ID.ActualVolumeAlert

                    ' ActualVolumeAlert shares its label with LowMinuteVolume, and ApnoeAlert
                    ' shares its label with ApnoeAlarmTime.
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 75, "Alarm Low Minute Volume")

                Case APC_Entry_ID.ApnoeAlert

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 76, "Alarm Apnea")

                Case APC_Entry_ID.MaskWithoutAirOutletAlert

                    Dim strAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 77, "Alarm")
                    strRet = strAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 74, "Air Outlet")

                Case APC_Entry_ID.AlertAccuEmpty

                    Dim strAlarm As String = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 77, "Alarm")
                    strRet = strAlarm + " " + common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 98, "Battery low")

                Case APC_Entry_ID.IFlex

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 89, "I-FLEX")

                Case APC_Entry_ID.EFlex

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 90, "E-FLEX")

                ' VB Select Case never falls through, so this empty block does not take the next
                ' block's text. IMaxFlexPressure, IFlexProfile, EMaxFlexPressure, EFlexProfile,
                ' ShowBackRespiration, ATMOlineTestSendData and DisplayDeviceVersion return
                ' Nothing.
                Case APC_Entry_ID.IMaxFlexPressure

                Case APC_Entry_ID.IFlexResistance

                    ' IFlexResistance reuses the I-FLEX label of IFlex; EFlexResistance below
                    ' reuses E-FLEX.
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 89, "I-FLEX")

                Case APC_Entry_ID.IFlexProfile

                Case APC_Entry_ID.EMaxFlexPressure

                Case APC_Entry_ID.EFlexResistance

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 90, "E-FLEX")

                Case APC_Entry_ID.EFlexProfile

                Case APC_Entry_ID.ShowBackRespiration

                Case APC_Entry_ID.IntroDeviceNameTimeout

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 58, "Display time device name")

                Case APC_Entry_ID.BacteriaFilterUsage

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 63, "Usage bacteria filter")

                Case APC_Entry_ID.ResistanceOscillation

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 62, "Resistance oszillation")

                Case APC_Entry_ID.DisableCompleteMenu

                    strRet = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 52, "Disable Complete Menu")

                Case APC_Entry_ID.InspirationPerCent

                    ' InspirationPerCent shares its label with ExtraInspirationTime.
                    strRet = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 47, "Inspiration")

                Case APC_Entry_ID.ATMOlineTestSendData

                Case APC_Entry_ID.DisplayDeviceVersion

                Case Else

                    ' Unlisted and unknown IDs get an empty name instead of Nothing.
                    strRet = String.Empty

            End Select

        Catch ex As Exception
            log.ErrorFormat("error in method getTranslatedAPCName " + ex.ToString(), ex.StackTrace)
        End Try

        Return strRet

    End Function

    ''' <summary>
    ''' Tells whether an integer equals any member of APC_Entry_ID. The constructor casts the raw ID
    ''' byte without this check, so callers can use it to test an entry's ID.
    ''' </summary>
    Public Shared Function isIDvalid(ByVal aID As Int32) As Boolean

        Dim blnRet As Boolean
        Try
            ' A linear scan over all enum values, fetched anew on every call. The first equal
            ' value returns True, so duplicate enum values make no difference.
            For Each APC_ID As APC_Entry_ID In [Enum].GetValues(GetType(APC_Entry_ID))
                If (aID = APC_ID) Then
                    Return True
                End If
            Next

            blnRet = False

        Catch ex As Exception
            log.ErrorFormat("Error in method isIDvalid " + ex.ToString(), ex.StackTrace())
        End Try

        ' Reached only when no member matched or the enumeration threw; blnRet is False in both
        ' cases.
        Return blnRet
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Maps the ID to one APC_EventKind. IDs not in the explicit lists, unknown ones included,
    ''' become ParameterEntry.
    ''' </summary>
    Public ReadOnly Property EventKind() As APC_EventKind
        Get
            Dim evtRetVal As APC_EventKind
            Try
                Select Case CurAPC_ID

                    ' The same seven alert IDs that getConvertedValueStr shows as active or
                    ' inactive. Other alert-named IDs, such as FanAlert, EmptyAccuAlert and
                    ' ActualVolumeAlert, are not listed here and so count as ParameterEntry.
                    Case APC_Entry_ID.ACdumpAlert, APC_Entry_ID.ApnoeAlert, APC_Entry_ID.MaskAlert, APC_Entry_ID.PressOverloadAlert, APC_Entry_ID.LowTidalVolumeAlert, APC_Entry_ID.MaskWithoutAirOutletAlert, APC_Entry_ID.AlertAccuEmpty

                        evtRetVal = APC_EventKind.AlertEntry

                    ' The four counter IDs whose names end in Deleted. Neither display helper has
                    ' a branch for them, so their value and name texts are empty.
                    Case APC_Entry_ID.FilterCounterDeleted, APC_Entry_ID.OperationTimeDeleted, APC_Entry_ID.TurbineTimeDeleted, APC_Entry_ID.TherapieTimeDeleted

                        evtRetVal = APC_EventKind.DeletedEntry

                    ' Time and date changes, whose values are DOS word pairs rather than integers.
                    Case APC_Entry_ID.DateChange, APC_Entry_ID.TimeChange

                        evtRetVal = APC_EventKind.TimeChangeEntry

                    ' DATfileSaved gets its own kind. Neither helper lists it, so its name and
                    ' value texts are empty.
                    Case APC_Entry_ID.DATfileSaved

                        evtRetVal = APC_EventKind.DatReferenceEntry

                    Case Else

                        evtRetVal = APC_EventKind.ParameterEntry

                End Select

            Catch ex As Exception
                log.ErrorFormat("Error in method convertAPC_IDtoAPCguiID " + ex.ToString(), ex.StackTrace)
            End Try

            Return evtRetVal
        End Get
    End Property

End Class
