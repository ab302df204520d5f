' Wraps one realtime data block, decoding a display pressure and a mode bit field from raw bytes,
' or builds a 4-byte block from a demand pressure, soft-start time and mode. The shared
' getVisiblePressure and getRawPressure convert between raw pressure values and pascal using the
' current device's factors, defaulting to 1 and 0 when no device is set. Subclasses reuse the
' protected raw-data fields and override the decoding and flag properties.
Imports System.Text

Imports de.quateno.Util
Imports ObdeRa.devicelog

Namespace devicedef

    Public Class CIRealtimeData
        Private m_timeStamp As System.DateTime
        Protected m_rawData As Byte()
        Protected m_rawDisplayPressure As Integer
        Protected m_masterMode As Integer

        Public Sub New(ByVal rawData As Byte())
            If rawData Is Nothing Then
                Throw New System.ArgumentNullException("rawData")
            End If
            m_rawData = rawData
            m_timeStamp = System.DateTime.Now

            ' Blocks shorter than 4 bytes leave pressure and mode at 0, which reads as standby
            ' with display pressure 0.
            If m_rawData.Length >= 4 Then
                m_rawDisplayPressure = ByteTools.decodeByte(Me.m_rawData, 0, 1, True)
                m_masterMode = ByteTools.decodeByte(Me.m_rawData, 3, 1, True)
            End If
        End Sub

        ' aDemandPressure in Hektopascal, aSoftStartTime in Minuten, aMastermode als Bitarray
        Public Sub New(ByVal aDemandPressureInHectoPascal As Single, ByVal aSoftStartTime As Byte, ByVal aMastermode As Byte)
            ' Byte 0 stays zero and m_rawDisplayPressure is never set here, so
            ' DisplayPressureInPascal reports 0 for a block built this way.
            m_rawData = New Byte(3) {}
            ' Hectopascal times 100 gives pascal; with factors 1 and 0, 12.3 hPa becomes 1230 Pa
            ' and raw byte 12.
            m_rawData(1) = getRawPressure(Math.Round(aDemandPressureInHectoPascal * 100))
            m_rawData(2) = aSoftStartTime
            m_rawData(3) = aMastermode
            m_masterMode = aMastermode
            m_timeStamp = System.DateTime.Now
        End Sub

        Public Overridable ReadOnly Property Time() As System.DateTime
            Get
                Return Me.m_timeStamp
            End Get
        End Property

        Public Overridable ReadOnly Property RawReadingData() As Byte()
            Get
                Return Me.m_rawData
            End Get
        End Property

        Public Overridable ReadOnly Property DisplayPressureInPascal() As Integer
            Get
                Return getVisiblePressure(m_rawDisplayPressure)
            End Get
        End Property

        ''' <summary>
        ''' Inverse of getRawPressure: raw 20 with multiplicator 2 and subtractor 3 gives (20 / 2 -
        ''' 3) * 100 = 700 Pa. Raw values of 0 or below and results of 0 or below both yield 0.
        ''' </summary>
        Public Shared Function getVisiblePressure(ByVal rawPressureValue As Integer) As Integer
            Dim multiplicator As Integer = 1
            Dim subtractor As Integer = 0
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                multiplicator = DeviceModel.getInstance.CurrentDevice.PressureConversionMultiplicator
                subtractor = DeviceModel.getInstance.CurrentDevice.PressureConversionSubtractor
            End If
            If rawPressureValue > 0 Then
                Dim temp As Double = ((rawPressureValue / multiplicator - subtractor) * 100)
                If temp > 0 Then
                    Return temp
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Function

        Public Shared Function getRawPressure(ByVal guiPressure As Integer) As Byte
            Dim multiplicator As Integer = 1
            Dim subtractor As Integer = 0
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                multiplicator = DeviceModel.getInstance.CurrentDevice.PressureConversionMultiplicator
                subtractor = DeviceModel.getInstance.CurrentDevice.PressureConversionSubtractor
            End If
            ' Pascal back to raw: 700 Pa with the same factors gives (7 + 3) * 2 = 20; the result
            ' is converted to Byte, so it must stay within 0 to 255.
            Return (guiPressure / 100 + subtractor) * multiplicator
        End Function

        ''' <summary>
        ''' The base block never reports a change; subclasses override this.
        ''' </summary>
        Public Overridable Function IsChanged(ByVal rawData As Byte()) As Boolean
            Return False
        End Function

        Public Overridable ReadOnly Property IsAutomatic() As Boolean
            Get
                ' Mode flags: bit value 1 means automatic, 32 soft start, and a clear bit 16 means
                ' standby.
                Return (Me.m_masterMode And 1) <> 0
            End Get
        End Property

        Public Overridable ReadOnly Property IsSoftStart() As Boolean
            Get
                Return (Me.m_masterMode And 32) <> 0
            End Get
        End Property

        Public Overridable ReadOnly Property IsStandby() As Boolean
            Get
                Return (Me.m_masterMode And 16) = 0
            End Get
        End Property

        Public Overridable ReadOnly Property IsLeckageIncreased() As Boolean
            Get
                ' True when the device is running but the displayed pressure is below 2 hPa.
                Return Not Me.IsStandby And Me.DisplayPressureInPascal < 2 * 100
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim builder As New System.Text.StringBuilder
            builder.AppendFormat(">> realtime data, time: {0}", Me.Time.ToString)
            builder.AppendFormat(", display pressure: {0}", Me.DisplayPressureInPascal)
            Return builder.ToString
        End Function
    End Class

End Namespace
