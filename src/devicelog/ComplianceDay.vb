Imports System.Collections.Generic
Imports System.Text
Imports ObdeRa.common

Namespace devicelog

	''' <summary>
	''' eine einzeln Therapie
	''' </summary>
    Public Class ComplianceDay
		Implements IEquatable(Of ComplianceDay)

        ''' <summary>
		''' zeitstempel wenn die Therapie begonnen wurde
		''' </summary>
		Private m_date As DateTime

		''' <summary>
		''' Kompalie's liste
		''' </summary>
		Protected m_therapies As IList

		''' <summary>
		''' Konstruktor
		''' </summary>
		''' <param name="startDate">Anfangs Datum des compliance Tages</param>
		Public Sub New(ByVal startDate As DateTime)
			m_date = startDate
			m_therapies = New ArrayList()
		End Sub


		''' <summary>
		''' fügt einen neuen compliance hinzu
		''' </summary>
        Public Sub [add](ByVal comp As Compliance)
            ' An entry that IndexOf already finds (by Compliance equality) is not added again, so
            ' repeated adds leave the list unchanged.
            If Not (m_therapies.IndexOf(comp) <> -1) Then m_therapies.Add(comp)
        End Sub


		''' <summary>
		''' gibt die liste von compliance zurück
		''' </summary>
		''' <returns> list</returns>
		Public Overridable ReadOnly Property Therapies() As IList
			Get
				Return m_therapies
			End Get
		End Property

		''' <summary>
		''' Setzt oder gibt die Start der compliance tag zurück
		''' </summary>
		Public Property Start() As DateTime
			Get
				Return m_date
			End Get
            Set(ByVal value As DateTime)
                m_date = value
            End Set
		End Property

		''' <summary>
		''' gibt die gesamte dauer zurück
		''' </summary>
		''' <returns> gesamte dauer davon der Therapie</returns>
		Public Overridable ReadOnly Property Duration() As TimeSpan
			Get
				' Sums end minus start of every entry; overlapping entries are each counted in
				' full. For example, 22:00–23:30 plus 01:00–03:00 gives 03:30:00.
				Dim totalDuration As TimeSpan = New TimeSpan(0)
				For Each therapy As Compliance In  Me.Therapies
					totalDuration = totalDuration.Add(therapy.EndTime.Subtract(therapy.StartTime))
				Next
				Return totalDuration
			End Get
		End Property

		''' <summary>
		''' gibt die Bereich (anfangs/ende) des komplettierten Therapie-Tages
		''' </summary>
		''' <param name="considerCosWithEzmOnly">wenn true, werden auch EZM bewertete Cos Therapie bewertet, ansonsten nur eigentliche Therapien</param>
		''' <returns>Range Struktur enthält die anfangs/ende Element der gegebener Tag</returns>
		Public Function getTherapiesRange(ByVal considerCosWithEzmOnly As Boolean) As TimeRange
			' A default DateTime (Ticks = 0) marks "not set yet". If no entry qualifies, both ends
			' of the returned range stay at DateTime.MinValue.
			Dim start_ As DateTime
			Dim end_ As DateTime

			If Me.Therapies.Count > 0 Then
				'compliance objekte extrahieren
                For Each comp As Compliance In Me.Therapies
                    'für jede compliance entscheiden ob wir für den start und/oder ende zählen (ezm-only)
                    'und jeweils den storeren wenn es uns in den rahmen zieht
                    Dim takeCount As Boolean = False
                    ' Therapy entries always count. Other compliance entries count only when the
                    ' flag is set and they carry at least one pressure value.
                    If TypeOf comp Is Therapy Then
                        takeCount = True
                    ElseIf considerCosWithEzmOnly Then
                        If comp.PressureList.Count > 0 Then
                            takeCount = True
                        End If
                    End If
                    If takeCount Then
                        ' Keeps the earliest start and the latest end. For example, 22:00–23:30
                        ' and 01:00–03:00 give 22:00–03:00, gap included.
                        If ((start_.Ticks = 0) Or (Date.Compare(start_, comp.StartTime) > 0)) Then
                            start_ = comp.StartTime
                        End If
                        If ((end_.Ticks = 0) Or (Date.Compare(end_, comp.EndTime) < 0)) Then
                            end_ = comp.EndTime
                        End If
                    End If
                Next
			End If
			Return New TimeRange(start_, end_)
		End Function

		''' <summary>
		''' gibt die Dauer und compliance Zeit zurück
		''' </summary>
		''' <returns>Therapie Tag Check-String</returns>
        Public Overloads Overrides Function ToString() As String
			Dim aBuild As New StringBuilder()
			aBuild.AppendFormat(">compliance days, start: {0}, duration: {1}", Me.Start.ToString(), Me.Duration.ToString())
			For Each therapy As Compliance In  Me.Therapies
				aBuild.AppendFormat(" compliance , start: {0}, end: {1}", therapy.StartTime.ToString(), therapy.EndTime.ToString())
			Next
			Return aBuild.ToString()
		End Function


		''' <summary>
		''' Überprüft, ob die Objekte vom Wert gleich sind
		''' </summary>
		''' <returns> ist objekt gleich oder nicht</returns>
		Public Overloads Function Equals(ByVal complianceDays As ComplianceDay) As Boolean Implements IEquatable(Of ComplianceDay).Equals
			' Nothing is never equal to a day.
			If Object.ReferenceEquals(complianceDays, Nothing) Then
				Return False
			End If
			' Equality uses only the start timestamp. Two days with the same start are equal even
			' if their therapy lists differ.
			Return  m_date.Equals(complianceDays.m_date)
		End Function


		''' <summary>
		''' Überprüft, ob die Objekte vom Wert gleich sind
		''' </summary>
		''' <returns> ist Objekt gleich oder nicht</returns>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            If Object.ReferenceEquals(Me, obj) Then Return True
            ' TryCast yields Nothing for other types, so the comparison returns False.
            Return Equals(TryCast(obj, ComplianceDay))
        End Function


		''' <summary>
		''' Gibt den Hash in den internen hash Tabelle wieder verwendet. debugging.
		''' </summary>
		''' <returns>der Hash</returns>
        Public Overloads Overrides Function GetHashCode() As Integer
			' The hash is built from the same field as Equals. Changing Start while the day is a
			' key in a hash-based collection leaves it unreachable there.
			Return m_date.GetHashCode()
		End Function

	End Class
End Namespace
