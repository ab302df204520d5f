' Plain data holders for device-log statistics. CommonStatistics carries minimum and maximum
' values with their dates, plus an average, a count and a usage time. ValuePair is an immutable
' key/value struct, and ValuePairComparer orders boxed pairs by key through one shared instance.
' StatisticsDuration keeps a duration together with a list of distinct therapy events.
Imports System.Collections
Imports System.Text


Namespace devicelog
	Public Class CommonStatistics

		Private m_average As Double
		Private m_minimum As Double
		Private m_maximum As Double
		Private m_minimumDate As DateTime
		Private m_maximumDate As DateTime
		Private m_count As Integer
		Private m_usageTime As TimeSpan

		Public Property Average() As Double
			Get
				Return m_average
			End Get
			Set(ByVal value As Double)
				m_average = value
			End Set
		End Property

		Public Property Minimum() As Double
			Get
				Return m_minimum
			End Get
			Set(ByVal value As Double)
				m_minimum = value
			End Set
		End Property

		Public Property Maximum() As Double
			Get
				Return m_maximum
			End Get
			Set(ByVal value As Double)
				m_maximum = value
			End Set
		End Property

		Public Property MinimumDate() As DateTime
			Get
				Return m_minimumDate
			End Get
			Set(ByVal value As DateTime)
				m_minimumDate = value
			End Set
		End Property

		Public Property MaximumDate() As DateTime
			Get
				Return m_maximumDate
			End Get
			Set(ByVal value As DateTime)
				m_maximumDate = value
			End Set
		End Property

		''' <summary>
		''' Exposed as Long but stored in an Integer field, so assigning a value outside the Integer
		''' range overflows.
		''' </summary>
		Public Property Count() As Long
			Get
				Return m_count
			End Get
			Set(ByVal value As Long)
				m_count = value
			End Set
		End Property

		Public Property UsageTime() As TimeSpan
			Get
				Return m_usageTime
			End Get
			Set(ByVal value As TimeSpan)
				m_usageTime = value
			End Set
		End Property


		''' <summary>
		''' Dates print as day.month.year. Count and usage time are left out.
		''' </summary>
		Public Overrides Function ToString() As String
			Dim sb As New Text.StringBuilder
			sb.Append("min: ").Append(Minimum).Append(", minDate: ").Append(MinimumDate.ToString("dd.MM.yyyy"))
			sb.Append(", max: ").Append(Maximum).Append(", maxDate: ").Append(MaximumDate.ToString("dd.MM.yyyy"))
			sb.Append(", average: ").Append(Average)
			Return sb.ToString
		End Function

	End Class

	Public Structure ValuePair
		Private m_value As Object
		Private m_key As Object

		Public Sub New(ByVal key As Object, ByVal value As Object)
			m_value = value
			m_key = key
		End Sub

		Public ReadOnly Property Value() As Object
			Get
				Return m_value
			End Get
		End Property

		Public ReadOnly Property Key() As Object
			Get
				Return m_key
			End Get
		End Property

		Public Overrides Function ToString() As String
			Dim sb As New StringBuilder
			sb.Append("key: ").Append(Key).Append(", value: ").Append(Value)
			Return sb.ToString
		End Function

	End Structure

	Public NotInheritable Class ValuePairComparer
		Implements IComparer

		Private Shared m_instance As ValuePairComparer

		Private Sub New()
			' no-op
		End Sub

		''' <summary>
		''' The comparer is created on the first call and then reused.
		''' </summary>
		Public Shared Function instance() As ValuePairComparer
			If m_instance Is Nothing Then
				m_instance = New ValuePairComparer
			End If
			Return m_instance
		End Function

		''' <summary>
		''' Nothing sorts after any pair. Other arguments are unboxed to ValuePair, and their keys
		''' are compared late-bound, so keys must be comparable with each other: keys 3 and 7 return
		''' a negative value, which puts 3 first.
		''' </summary>
		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
			If x Is Nothing And y Is Nothing Then
				Return 0
			End If
			If x Is Nothing Then
				Return 1
			End If
			If y Is Nothing Then
				Return -1
			End If
			Dim vp1 As ValuePair = x
			Dim vp2 As ValuePair = y
			Return vp1.Key.CompareTo(vp2.Key)
		End Function

	End Class

	Friend Class StatisticsDuration
		Private m_event As IList
		Private m_duration As TimeSpan

		Public Sub New(ByVal aEvent As TherapyEventEntry, ByVal aDuration As TimeSpan)
			m_event = New ArrayList
			Me.addTherapyEvent(aEvent)
			m_duration = aDuration
		End Sub

		Public Property Duration() As TimeSpan
			Get
				Return m_duration
			End Get
			Set(ByVal value As TimeSpan)
				m_duration = value
			End Set
		End Property

		''' <summary>
		''' IndexOf compares with Equals, so an event already in the list is not added again.
		''' </summary>
		Public Sub addTherapyEvent(ByVal aEvent As TherapyEventEntry)
			If m_event.IndexOf(aEvent) = -1 Then
				m_event.Add(aEvent)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh array each time, so changing it does not affect the internal list.
		''' </summary>
		Public ReadOnly Property TherapyEvents() As TherapyEventEntry()
			Get
				Dim evts(m_event.Count - 1) As TherapyEventEntry
				m_event.CopyTo(evts, 0)
				Return evts
			End Get
		End Property

	End Class
End Namespace
