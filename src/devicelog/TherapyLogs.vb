' Models therapy log data at two levels. TherapyHeader reads a session's start date from the raw
' therapy memory and collects the event entries decoded after it. It gives each entry an absolute
' Time by adding the entry's millisecond offset to that start. EDS_Entry holds one day's summed
' counts and durations and turns them into display strings for usage hours, leakage percentage and
' apnoea–hypopnoea index, using "---" when there is no duration to divide by.
Option Strict On

Imports log4net
Imports System.Text

Namespace devicelog
Public Class TherapyHeader

    Private Shared ReadOnly log As ILog = LogManager.GetLogger( _
            System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_date As Date
    Private m_events As IList
    Private m_headerIndex As Long

    ''' <summary>
    ''' Reads the header at index of the therapy memory: bytes index+1 to index+6 hold second,
    ''' minute, hour, day, month and year (offset from 2000).
    ''' </summary>
    Public Sub New(ByVal rawData() As Byte, ByVal index As Integer)
        ' The byte offsets come from TherapyHeaderIndizesRCI, and the year byte is added to 2000.
        ' Bytes that form no valid date, such as a month of 0, make the Date constructor throw
        ' ArgumentOutOfRangeException.
        m_date = New Date(2000 + rawData(index + TherapyHeaderIndizesRCI.YEAR), rawData(index + TherapyHeaderIndizesRCI.MONTH), _
                          rawData(index + TherapyHeaderIndizesRCI.DAY), rawData(index + TherapyHeaderIndizesRCI.HOUR), _
                          rawData(index + TherapyHeaderIndizesRCI.MINUTE), rawData(index + TherapyHeaderIndizesRCI.SECOND))
        m_events = New ArrayList
        m_headerIndex = index
    End Sub

    Public Sub AddEvent(ByVal entry As IEvent)
        ' Events get their Time only here. A header starting at 22:00:00 and an entry with
        ' Milliseconds 90000 give 22:01:30, while items added directly to the Events list skip
        ' this step.
        entry.Time = m_date.AddMilliseconds(entry.Milliseconds)
        m_events.Add(entry)
    End Sub

    Public ReadOnly Property Begin() As Date
        Get
            Return m_date
        End Get
    End Property

    ''' <summary>
    ''' Returns the internal list itself, not a copy.
    ''' </summary>
    Public ReadOnly Property Events() As IList
        Get
            Return m_events
        End Get
    End Property

    Public ReadOnly Property HeaderIndex() As Integer
        Get
            Return CInt(m_headerIndex)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder

        sb.AppendFormat(">header, index: {0}, start: {1}", HeaderIndex.ToString, _
                        Begin.ToString)
        Dim countAlgorithmusEvents As Integer
        Dim countDataEvents As Integer
        Dim countStateEvents As Integer

        Dim item As Object

        For Each item In Events
            ' Select Case True takes the first matching TypeOf case, and items of any other type
            ' are not counted.
            Select Case True
                Case TypeOf item Is AlgorithmusEventEntry
                    countAlgorithmusEvents += 1
                Case TypeOf item Is StateEventEntry
                    countStateEvents += 1
                Case TypeOf item Is DataEventEntry
                    countDataEvents += 1
                Case Else

            End Select

        Next

        sb.AppendFormat(", AlgorithmusEventEntrys: {0}, StateEventEntrys: {1}, DataEventEntrys: {2}",
                        countAlgorithmusEvents, countStateEvents, countDataEvents)


        Return sb.ToString
    End Function
 
End Class

''' <summary>
''' EDS Entry for one day of usage
''' </summary>
''' <remarks></remarks>
Public Class EDS_Entry


    Private Shared ReadOnly log As ILog = LogManager.GetLogger( _
        System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_date As Date

    Private m_ApnoeHypopnoeCnt As Integer
    Private m_LeakageSum As Integer
    Private m_DurationSum As Integer
    Private m_DurationAverage As Integer

    Public Sub New(ByVal start As Date, ByVal aApnoe_Hypopnoe As Integer, _
                   ByVal aDurationSum As Integer, ByVal aLeakage As Integer, _
                   ByVal aDurationAverage As Integer)
        m_date = start

        m_ApnoeHypopnoeCnt = aApnoe_Hypopnoe
        m_DurationSum = aDurationSum
        m_LeakageSum = aLeakage
        m_DurationAverage = aDurationAverage
    End Sub

    ''' <summary>
    ''' Builds a new entry for today with all sums zero on each access, so its AHI and leakage
    ''' strings show "---" and its usage shows 0.0 h.
    ''' </summary>
    Public Shared ReadOnly Property Empty As EDS_Entry
        Get
            Return New EDS_Entry(Date.Today, 0, 0, 0, 0)
        End Get
    End Property

    Public Enum AverageEnum
        Day
        Week
        Month
        HalfYear
        Year
    End Enum

    Public ReadOnly Property ApnoeHypopnoeCnt As Integer
        Get
            Return m_ApnoeHypopnoeCnt
        End Get
    End Property

    Public ReadOnly Property LeakageSum As Integer
        Get
            Return m_LeakageSum
        End Get
    End Property

    Public ReadOnly Property DurationSum As Integer
        Get
            Return m_DurationSum
        End Get
    End Property

    ''' <summary>
    ''' Apnoe Hypopnoe Index string value for the day, RC = value / duration(min)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ApnoeHypopnoeIndexString As String
        Get
            Try
                If m_DurationSum > 0 Then
                    ' Count times 60 over DurationSum, rounded to one decimal away from zero: 30
                    ' events over 420 gives 1800 / 420 = 4.29, shown as 4.3. Format uses the
                    ' current culture, so the decimal separator can be a comma.
                    Return Format(Math.Round((m_ApnoeHypopnoeCnt * 60) / m_DurationSum, 1,
                                            MidpointRounding.AwayFromZero), "0.0")
                Else
                    Return "---"
                End If
            Catch ex As Exception
                ' If the arithmetic throws, the error is logged and the getter ends without a
                ' Return, so the property yields Nothing; the other two string properties behave
                ' the same way.
                log.ErrorFormat("Error in Prop ApnoeHypopnoeIndexString " & ex.ToString, ex.StackTrace)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Leckage average for the day in percent
    ''' </summary>
    ''' <value></value>
    ''' <returns>Leckage in percent with % sign</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LeckageInPercentString As String
        Get
            Try
                ' Example: a LeakageSum of 2520 over a DurationSum of 420 gives 252000 / 25200 =
                ' 10.0, shown as "10.0 %".
                If m_DurationSum > 0 Then
                    'Leckage value is in liter per 2 min
                    Return Format(Math.Round((m_LeakageSum * 100) / (m_DurationSum * 60), 1,
                                                MidpointRounding.AwayFromZero), "0.0") & " %"
                Else
                    Return "---"
                End If
            Catch ex As Exception
                log.ErrorFormat("Error in Prop LeckageInPercent  " & ex.ToString, ex.StackTrace)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the duration per day in hours
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AverageUsageHoursString As String
        Get
            Try
                ' Uses the stored average, not DurationSum, and needs no zero check because the
                ' divisor is the constant 60: 450 gives "7.5 h".
                Return Format(Math.Round(m_DurationAverage / 60, 1,
                                                MidpointRounding.AwayFromZero), "0.0") & " h"

            Catch ex As Exception
                log.ErrorFormat("Error in Prop DurationHours  " & ex.ToString, ex.StackTrace)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Return the day of the value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StartDate As Date
        Get
            Return m_date
        End Get
    End Property

    Public Overrides Function toString() As String
        Dim sb As New Text.StringBuilder

        ' Combines the three derived strings, so a day with no duration shows "---" for both
        ' leakage and AHI.
        sb.AppendFormat("Day: {0}, Usage: {1}, Leakage: {2}, AHI: {3}", _
                         StartDate.ToShortDateString, Me.AverageUsageHoursString, _
                         Me.LeckageInPercentString, Me.ApnoeHypopnoeIndexString)

        Return sb.ToString
    End Function

End Class

End Namespace
