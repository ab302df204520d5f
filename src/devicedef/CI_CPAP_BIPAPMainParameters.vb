Namespace devicedef

    ''' <summary>
    ''' The main parameters of a CI device (CPAP, BiPAP): read with 'p' (0x70), written with 'P'
    ''' (0x50, WriteData(80, RawSendingData)).
    ''' </summary>
    ''' <remarks>
    ''' The read block is the display pressure followed by the block that is sent: demand
    ''' (inspiration) pressure, soft start time and master mode (bit 0 automatic, bit 4 blower, bit 5
    ''' soft start), 4 bytes on a monolevel device (P_Group); a bilevel device (S_Group) reads 9
    ''' bytes, the 3 followed by the expiration pressure and 4 more settings. Pressures are raw
    ''' device values (CIRealtimeData.getRawPressure/getVisiblePressure).
    ''' </remarks>
    Public Class CI_CPAP_BIPAPMainParameters
        Inherits CIRealtimeData

        ''' <summary>
        ''' the main parameters as read from the device (without the checksum)
        ''' </summary>
        Public Sub New(ByVal rawData As Byte())
            MyBase.New(rawData)
        End Sub

        ''' <summary>
        ''' main parameters of a monolevel device
        ''' </summary>
        ''' <param name="aDemandPressureInHectoPascal">pressure in hPa</param>
        ''' <param name="aSoftStartTime">soft start time in minutes</param>
        ''' <param name="aMastermode">master mode bits</param>
        Public Sub New(ByVal aDemandPressureInHectoPascal As Single, ByVal aSoftStartTime As Byte, ByVal aMastermode As Byte)
            MyBase.New(aDemandPressureInHectoPascal, aSoftStartTime, aMastermode)
        End Sub

        ''' <summary>
        ''' main parameters of a bilevel device: the monolevel ones, the expiration pressure and
        ''' the following 4 setting bytes as the device holds them
        ''' </summary>
        Public Sub New(ByVal aInspirationPressureInHectoPascal As Single, ByVal aSoftStartTime As Byte, ByVal aMastermode As Byte, _
                       ByVal aExpirationPressureInHectoPascal As Single, ByVal aSetting5 As Byte, ByVal aSetting6 As Byte, ByVal aSetting7 As Byte, ByVal aSetting8 As Byte)
            MyBase.New(aInspirationPressureInHectoPascal, aSoftStartTime, aMastermode)
            ReDim Preserve m_rawData(8)
            m_rawData(4) = getRawPressure(Math.Round(aExpirationPressureInHectoPascal * 100))
            m_rawData(5) = aSetting5
            m_rawData(6) = aSetting6
            m_rawData(7) = aSetting7
            m_rawData(8) = aSetting8
        End Sub

        ''' <summary>
        ''' the block to write with 'P': the read block without its first byte (the display
        ''' pressure, which the device measures)
        ''' </summary>
        Public ReadOnly Property RawSendingData() As Byte()
            Get
                Dim sendingData(m_rawData.Length - 2) As Byte
                Array.Copy(m_rawData, 1, sendingData, 0, sendingData.Length)
                Return sendingData
            End Get
        End Property

        Public ReadOnly Property DisplayPressureInHectoPascal() As Single
            Get
                Return Me.DisplayPressureInPascal / 100.0F
            End Get
        End Property

    End Class

End Namespace
