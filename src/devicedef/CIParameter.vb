Imports ObdeRa.devicelog

Namespace devicedef

    ''' <summary>
    ''' The parameter block a CI device answers to 'a' (read all parameters), seen as a realtime
    ''' record: the connection check and the realtime view of CI devices take the device state from
    ''' it.
    ''' </summary>
    ''' <remarks>
    ''' Layout as the device families decode it (MonoLevel.WriteDeviceParameters,
    ''' BiLevel.WriteDeviceParameters): bytes 0 to 15 time counters, byte 16 the state bits (bit 0
    ''' automatic, bit 4 blower, bit 5 soft start, the same bits as the master mode of the main
    ''' parameters), byte 17 the raw (inspiration) pressure, bytes 31 to 36 the device clock, bytes 16
    ''' to 95 the 80 parameters written back with 'A'; a 97th byte is the checksum.
    ''' </remarks>
    Public Class CIParameter
        Inherits CIRealtimeData

        Private Const STATE_INDEX As Integer = 16
        Private Const PRESSURE_INDEX As Integer = 17
        Private Const LAST_PARAMETER_INDEX As Integer = 95
        Private Const CLOCK_FIRST_INDEX As Integer = 31
        Private Const CLOCK_LAST_INDEX As Integer = 36
        Private Const BLOWER_BIT As Byte = 16

        Public Sub New(ByVal rawData As Byte())
            MyBase.New(rawData)
            ' The base constructor decoded the layout of the main parameters ('p'); here the state
            ' and the pressure sit in the parameter part.
            If m_rawData.Length > PRESSURE_INDEX Then
                m_masterMode = m_rawData(STATE_INDEX)
                m_rawDisplayPressure = m_rawData(PRESSURE_INDEX)
            Else
                m_masterMode = 0
                m_rawDisplayPressure = 0
            End If
        End Sub

        ''' <summary>
        ''' True when the parameters in rawData (another 'a' block) differ from these. The time
        ''' counters, the device clock, the blower bit (switching the therapy on or off) and the
        ''' checksum are no parameter change.
        ''' </summary>
        Public Overrides Function IsChanged(ByVal rawData As Byte()) As Boolean
            Dim lastIndex As Integer = Math.Min(LAST_PARAMETER_INDEX, Math.Max(m_rawData.Length, rawData.Length) - 1)
            For i As Integer = STATE_INDEX To lastIndex
                If i >= CLOCK_FIRST_INDEX And i <= CLOCK_LAST_INDEX Then
                    Continue For
                End If
                If i >= m_rawData.Length Or i >= rawData.Length Then
                    Return True
                End If
                Dim mask As Byte = &HFF
                If i = STATE_INDEX Then
                    mask = CByte(&HFF Xor BLOWER_BIT)
                End If
                If (m_rawData(i) And mask) <> (rawData(i) And mask) Then
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

End Namespace
