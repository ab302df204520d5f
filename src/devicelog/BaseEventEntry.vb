' Reads the common start of a device log event record. The marker byte at startIndex selects a
' time scale, and the value that follows becomes a millisecond offset. Time stays at its default
' until TherapyHeader.AddEvent adds that offset to the header start.
Option Strict On

Imports de.quateno.Util
Imports ObdeRa.devicedef
Imports log4net

Namespace devicelog
Public Class BaseEventEntry
    Implements IEvent

    Private m_milliseconds As Long
    Private m_time As Date
    Private m_eventIndex As Long

   ' description: 0x50 - 0x82 <=> 10ms factor (devide in turn by 2)
   '              0x83 - 0xAF <=> sec factor

    Public Sub New(ByVal arr() As Byte, ByVal startIndex As Integer)

        Dim milliSecondFactor As Integer = 1000

        ' With a decoded value of 10, a marker of &H60 gives 5000 ms and a marker of &H90 gives
        ' 10000 ms. Markers below &H50 also take the 1000 ms branch.
        If arr(startIndex) >= &H50 And arr(startIndex) <= &H82 Then
            milliSecondFactor = 500 '10 ms
            m_milliseconds = ByteTools.decodeByte(arr, startIndex + 1, 2, True) * milliSecondFactor
        Else
            milliSecondFactor = 1000
            m_milliseconds = ByteTools.decodeByte(arr, startIndex + 1, 2, True) * milliSecondFactor
        End If

        ' The record's byte position in the source array, which the subclasses' ToString prints as
        ' the event index.
        m_eventIndex = startIndex
    End Sub

    Public ReadOnly Property Milliseconds() As Long Implements IEvent.Milliseconds
        Get
            Return m_milliseconds
        End Get
    End Property

    Public Property Time() As Date Implements IEvent.Time
        Get
            Return m_time
        End Get
        Set(ByVal value As Date)
            m_time = value
        End Set
    End Property

    Public ReadOnly Property EventIndex() As Long Implements IEvent.EventIndex
        Get
            Return m_eventIndex
        End Get
    End Property

End Class

End Namespace
