Imports System.Text
Imports de.quateno.Util
Imports ObdeRa.devicelog


Namespace devicecom
    ''' <summary>
    ''' Holds one device debug block scaled to millivolt-based integers; all three values are 0
    ''' until decoded or set.
    ''' </summary>
    Public Class DeviceDebugData


        Private m_turbineValue As Integer
        Private m_resistance As Integer
        Private m_snore As Integer

        Public Sub New(ByVal rawData As Byte(), ByVal startIndex As Integer)
            If rawData Is Nothing Then
                Return
            End If

            ' A null array or one too short for a full 18-byte block from startIndex leaves every
            ' value at 0 without an error.
            If rawData.Length >= startIndex + DEBUG_BLOCK_SIZE Then
                ' ab hier kommt eine UGLY-Lösung um den Fehler, dass der Blower einen 16bit Wert für die Turbinenspannung um 16 verschiebt. Meeh!
                Dim adValueLSB As Single = 0
                Dim resistanceLSB As Single = 0
                Dim snoreLSB As Single = 0
                ' The reference voltage depends on software version: 5000/1024 ≈ 4.883 mV per step
                ' from version 2 on, and 4096/1024 = 4.0 mV before.
                If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2 Then
                    Dim adValueMaximum As Integer = 1024 ' maximum values of an AD-converter with 10 bit
                    Dim resolutionMiliVolt As Integer = 5000 ' resolution of an 5.0Volt starting voltage in miliVolt
                    Dim lsbStep As Single = CSng(resolutionMiliVolt / adValueMaximum)   ' this is the LSB step.
                    ' The turbine value uses six steps per count, e.g. raw 100 at 4.0 mV gives
                    ' 2400.
                    adValueLSB = 6 * lsbStep
                    resistanceLSB = lsbStep
                    snoreLSB = lsbStep
                Else
                    Dim adValueMaximum As Integer = 1024 ' maximum values of an AD-converter with 10 bit
                    Dim resolutionMiliVolt As Integer = 4096 ' resolution of an 4.096Volt starting voltage in miliVolt
                    Dim lsbStep As Single = CSng(resolutionMiliVolt / adValueMaximum)   ' this is the LSB step.
                    adValueLSB = 6 * lsbStep
                    resistanceLSB = lsbStep
                    snoreLSB = lsbStep
                End If
                ' Only the three 2-byte fields at offsets 4, 6 and 8 are read, and CInt rounds
                ' each scaled result.
                m_turbineValue = CInt((ByteTools.decodeByte(rawData, startIndex + 4, 2, False)) * adValueLSB)
                m_resistance = CInt(ByteTools.decodeByte(rawData, startIndex + 6, 2, False) * resistanceLSB)
                m_snore = CInt(ByteTools.decodeByte(rawData, startIndex + 8, 2, False) * snoreLSB)
                ' ende UGLY 
            End If
        End Sub

        Public Sub New()
        End Sub

        Public Const DEBUG_BLOCK_SIZE As Integer = 18

        Public Property TurbineValue() As Integer
            Get
                Return m_turbineValue
            End Get
            Set(ByVal value As Integer)
                m_turbineValue = value
            End Set
        End Property

        Public Property Resistance() As Integer
            Get
                Return m_resistance
            End Get
            Set(ByVal value As Integer)
                m_resistance = value
            End Set
        End Property

        Public Property Snore() As Integer
            Get
                Return m_snore
            End Get
            Set(ByVal value As Integer)
                m_snore = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Dim result As StringBuilder = New StringBuilder()
            result.Append("turbine voltage: ")
            result.Append(TurbineValue)
            result.Append(", resistance: ")
            result.Append(Resistance)
            result.Append(", snore: ")
            result.Append(Snore)
            Return result.ToString()
        End Function
    End Class
End Namespace
