' Holds a from/until pair and treats it as a half-open interval, so ranges that only touch do not
' overlap. Helpers return the part of this range before or after another range, or the shared
' part. The ordering operators compare one range's end against the other's start, so > and < mean
' "entirely after" and "entirely before". ToString shows the length as a clock time.
Imports System.Text

Namespace common
	Public Class TimeRange

		Public Sub New(ByVal dtFrom As DateTime, ByVal dtUntil As DateTime)

			m_from = dtFrom
			m_until = dtUntil
		End Sub

		Private m_from As DateTime

		Private m_until As DateTime

		Public Property TimeFrom() As DateTime
			Get
				Return m_from
			End Get
			Set(ByVal value As DateTime)
				m_from = value
			End Set
		End Property

		Public Property TimeUntil() As DateTime
			Get
				Return m_until
			End Get
			Set(ByVal value As DateTime)
				m_until = value
			End Set
		End Property

		''' <summary>
		''' Negative when until lies before from, since the constructor and setters do not check the
		''' order.
		''' </summary>
		Public ReadOnly Property Span() As System.TimeSpan
			Get
				Return m_until.Subtract(m_from)
			End Get
		End Property

		Public Function isOverlapping(ByVal aTimeRange As TimeRange) As Boolean
			If aTimeRange IsNot Nothing Then
				' Uses strict comparisons: 8-10 and 10-12 do not overlap, but 8-10 and 9-11 do.
				Return (Me.TimeUntil > aTimeRange.TimeFrom) And (Me.TimeFrom < aTimeRange.TimeUntil)
			Else
				Return False
			End If
		End Function

		Public Function isEnclosing(ByVal aTimeRange As TimeRange) As Boolean
			If Me.isOverlapping(aTimeRange) Then
				' Equal bounds count as enclosed, so 8-12 encloses both 9-11 and 8-12.
				Return (Me.TimeFrom.Ticks <= aTimeRange.TimeFrom.Ticks) And (aTimeRange.TimeUntil.Ticks <= Me.TimeUntil.Ticks)
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Returns Nothing unless the ranges overlap and this range starts earlier. For example,
		''' 8-12 against 10-14 gives 8-10.
		''' </summary>
		Public Function leadingRangeOutOfIntersectionTo(ByVal aTimeRange As TimeRange) As TimeRange
			Dim range As TimeRange = Nothing

			If Me.isOverlapping(aTimeRange) Then
				If Me.TimeFrom < aTimeRange.TimeFrom Then
					' A Nothing DateTime is DateTime.MinValue; both bounds are overwritten right
					' away.
					range = New TimeRange(Nothing, Nothing)
					range.TimeFrom = Me.TimeFrom
					range.TimeUntil = aTimeRange.TimeFrom
				End If
			End If

			Return range
		End Function

		''' <summary>
		''' Mirror of the leading case: 8-12 against 6-10 gives 10-12. Otherwise it returns Nothing.
		''' </summary>
		Public Function trailingRangeOutOfIntersectionTo(ByVal aTimeRange As TimeRange) As TimeRange
			Dim range As TimeRange = Nothing

			If Me.isOverlapping(aTimeRange) Then
				If aTimeRange.TimeUntil < Me.TimeUntil Then
					range = New TimeRange(Nothing, Nothing)
					range.TimeFrom = aTimeRange.TimeUntil
					range.TimeUntil = Me.TimeUntil
				End If
			End If

			Return range
		End Function

		''' <summary>
		''' Without an overlap this returns a range with both bounds at DateTime.MinValue rather
		''' than Nothing. With an overlap it takes the later start and the earlier end, so 8-12 and
		''' 10-14 give 10-12.
		''' </summary>
		Public Function intersectedRange(ByVal aTimeRange As TimeRange) As TimeRange
			Dim range As New TimeRange(Nothing, Nothing)

			If Me.isOverlapping(aTimeRange) Then
				range.TimeFrom = New DateTime(Math.Max(Me.TimeFrom.Ticks, aTimeRange.TimeFrom.Ticks))
				range.TimeUntil = New DateTime(Math.Min(Me.TimeUntil.Ticks, aTimeRange.TimeUntil.Ticks))
			Else
				Return range
			End If

			Return range
		End Function

		''' <summary>
		''' Two Nothing ranges are equal, and one Nothing is never equal to a range. Is is used for
		''' the null checks, so this operator does not call itself.
		''' </summary>
		Public Shared Operator =(ByVal aRange1 As TimeRange, ByVal aRange2 As TimeRange) As Boolean
			If (Not aRange1 Is Nothing) And (Not aRange2 Is Nothing) Then
				Return (aRange1.TimeFrom.Ticks = aRange2.TimeFrom.Ticks) And (aRange1.TimeUntil.Ticks = aRange2.TimeUntil.Ticks)
			Else
				If (aRange1 Is Nothing) And (aRange2 Is Nothing) Then
					Return True
				Else
					Return False
				End If
			End If
		End Operator

		Public Shared Operator <>(ByVal aRange1 As TimeRange, ByVal aRange2 As TimeRange) As Boolean
			Return Not (aRange1 = aRange2)
		End Operator

		''' <summary>
		''' True when aRange1 starts after aRange2 ends, so 12-14 &gt; 8-10. A range is greater than
		''' Nothing, and Nothing is never greater than anything.
		''' </summary>
		Public Shared Operator >(ByVal aRange1 As TimeRange, ByVal aRange2 As TimeRange) As Boolean
			If (Not aRange1 Is Nothing) And (Not aRange2 Is Nothing) Then
				Return (aRange1.TimeFrom.Ticks > aRange2.TimeUntil.Ticks)
			Else
				If (aRange1 Is Nothing) And (aRange2 Is Nothing) Then
					Return False
				Else
					If Not (aRange1 Is Nothing) Then
						Return True
					Else
						Return False
					End If
				End If
			End If
		End Operator

		''' <summary>
		''' True when aRange1 ends before aRange2 starts. Nothing counts as less than any range.
		''' </summary>
		Public Shared Operator <(ByVal aRange1 As TimeRange, ByVal aRange2 As TimeRange) As Boolean
			If (Not aRange1 Is Nothing) And (Not aRange2 Is Nothing) Then
				Return (aRange1.TimeUntil.Ticks < aRange2.TimeFrom.Ticks)
			Else
				If (aRange1 Is Nothing) And (aRange2 Is Nothing) Then
					Return False
				Else
					If (aRange1 Is Nothing) Then
						Return True
					Else
						Return False
					End If
				End If
			End If
		End Operator

		''' <summary>
		''' Like &lt;, but touching ranges qualify: 8-10 &lt;= 10-12. Two Nothing ranges give False,
		''' even though = calls them equal.
		''' </summary>
		Public Shared Operator <=(ByVal aRange1 As TimeRange, ByVal aRange2 As TimeRange) As Boolean
			If (Not aRange1 Is Nothing) And (Not aRange2 Is Nothing) Then
				Return (aRange1.TimeUntil.Ticks <= aRange2.TimeFrom.Ticks)
			Else
				If (aRange1 Is Nothing) And (aRange2 Is Nothing) Then
					Return False
				Else
					If (aRange1 Is Nothing) Then
						Return True
					Else
						Return False
					End If
				End If
			End If
		End Operator

		''' <summary>
		''' Like &gt;, but touching ranges qualify: 10-12 &gt;= 8-10.
		''' </summary>
		Public Shared Operator >=(ByVal aRange1 As TimeRange, ByVal aRange2 As TimeRange) As Boolean
			If (Not aRange1 Is Nothing) And (Not aRange2 Is Nothing) Then
				Return (aRange1.TimeFrom.Ticks >= aRange2.TimeUntil.Ticks)
			Else
				If (aRange1 Is Nothing) And (aRange2 Is Nothing) Then
					Return False
				Else
					If Not (aRange1 Is Nothing) Then
						Return True
					Else
						Return False
					End If
				End If
			End If
		End Operator


		''' <summary>
		''' A span under one day is added to DateTime.MinValue and formatted as HH:mm:ss, so 1 h 30
		''' min gives "01:30:00 h". A day or more always prints "24:00 h".
		''' </summary>
		Public Overrides Function ToString() As String

			Dim sb As New Text.StringBuilder
			Dim seconds As TimeSpan
			seconds = m_until.Subtract(m_from)
			Dim time As String
			If seconds.Days < 1 Then
				Dim d As DateTime
				d = DateTime.MinValue
				d = d.Add(seconds)
				time = d.ToString("HH:mm:ss")

			Else
				time = "24:00"
			End If

			sb.Append(time).Append(" h")

			Return sb.ToString
		End Function

	End Class

End Namespace
