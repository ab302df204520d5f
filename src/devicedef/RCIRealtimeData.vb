' Decodes the extended realtime block into a state bit field, an algorithm bit field, display
' pressure, flows, mask pressure, breath volume, resistances and snore levels, and exposes each
' flag as a boolean property. The constructor first lets the base class decode its short layout,
' then picks one of two layouts from the current device's IsDeviceStateInRealtimeDataTwoBytesLong
' setting and overwrites the display pressure. Standby, soft start, leakage and display pressure
' are overridden to come from this layout, while Time prefers the device's clock. ToString gathers
' everything into one log line.
Imports System.Text

Imports de.quateno.Util
Imports ObdeRa.devicelog

Namespace devicedef

    ''' <summary>
    ''' IsAutomatic is inherited unchanged, so it reads m_masterMode as the base constructor decoded
    ''' it from byte 3 of this block.
    ''' </summary>
    Public Class RCIRealtimeData
        Inherits CIRealtimeData

        ''' <summary>
        ''' m_algorithmus holds the algorithm flags and m_state the device-state flags tested by the
        ''' Is properties; every field stays 0 when the block is too short for the chosen layout.
        ''' </summary>
        Dim m_algorithmus As Integer
        Dim m_state As Integer
        'm_rawDisplayPressure auch RCIRealtimeData
        Dim m_breathFlow As Integer
        Dim m_systemFlow As Integer
        Dim m_maskPressure As Integer
        Dim m_relativeBreathVolume As Integer
        Dim m_resistanceShort As Integer
        Dim m_resistanceLong As Integer
        Dim m_snoreLevelCurrent As Integer
        Dim m_snoreLevel As Integer

        Public Sub New(ByVal rawData As Byte())
            ' The base constructor runs first: it rejects Nothing and, for 4 or more bytes,
            ' decodes byte 0 as display pressure and byte 3 as mode; the layouts below then
            ' replace the display pressure.
            MyBase.New(rawData)

            Dim deviceHasTwoByteDeviceState As Boolean = False
            ' Without a current device the 22-byte layout is used.
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                deviceHasTwoByteDeviceState = DeviceModel.getInstance.CurrentDevice.IsDeviceStateInRealtimeDataTwoBytesLong
            End If

            ' Flag set: algorithm and state are one byte each at offsets 0 and 1, every later
            ' field shifts down by two and the block needs 20 bytes; otherwise each takes two
            ' bytes and the block needs 22. With a single byte each, flags valued 256 and above,
            ' such as IsAlignmentAfterArtefact or IsFlattening, have no bit to come from.
            If deviceHasTwoByteDeviceState Then
                If Me.m_rawData.Length >= 20 Then
                    Me.m_algorithmus = ByteTools.decodeByte(Me.m_rawData, 0, 1, True)
                    Me.m_state = ByteTools.decodeByte(Me.m_rawData, 1, 1, True)
                    Me.m_rawDisplayPressure = ByteTools.decodeByte(Me.m_rawData, 2, 2, True)
                    ' Breath flow is read as a signed 16-bit value through BitConverter in the
                    ' machine's byte order, so it can be negative.
                    Me.m_breathFlow = BitConverter.ToInt16(Me.m_rawData, 4)
                    Me.m_systemFlow = ByteTools.decodeByte(Me.m_rawData, 6, 2, True)
                    Me.m_maskPressure = ByteTools.decodeByte(Me.m_rawData, 8, 2, True)
                    Me.m_relativeBreathVolume = ByteTools.decodeByte(Me.m_rawData, 10, 2, True)
                    ' Relative breath volume is capped at 100 only in this layout; the 22-byte
                    ' layout passes it through.
                    If Me.m_relativeBreathVolume > 100 Then
                        Me.m_relativeBreathVolume = 100
                    End If
                    Me.m_resistanceShort = ByteTools.decodeByte(Me.m_rawData, 12, 2, True)
                    Me.m_resistanceLong = ByteTools.decodeByte(Me.m_rawData, 14, 2, True)
                    Me.m_snoreLevelCurrent = ByteTools.decodeByte(Me.m_rawData, 16, 2, True)
                    Me.m_snoreLevel = ByteTools.decodeByte(Me.m_rawData, 18, 2, True)
                End If
            Else
                If Me.m_rawData.Length >= 22 Then
                    Me.m_algorithmus = ByteTools.decodeByte(Me.m_rawData, 0, 2, True)
                    Me.m_state = ByteTools.decodeByte(Me.m_rawData, 2, 2, True)
                    Me.m_rawDisplayPressure = ByteTools.decodeByte(Me.m_rawData, 4, 2, True)
                    Me.m_breathFlow = BitConverter.ToInt16(Me.m_rawData, 6)
                    Me.m_systemFlow = ByteTools.decodeByte(Me.m_rawData, 8, 2, True)
                    Me.m_maskPressure = ByteTools.decodeByte(Me.m_rawData, 10, 2, True)
                    ' Mask pressure is scaled by 1.0197 when the device parameter at PressureUnit
                    ' has value 2, and the lookup is skipped when that index is -1; e.g. 1000
                    ' becomes 1019.7, rounded by Convert.ToInt32 to 1020.
                    If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                        If Not Deklarationen.ParaNames.PressureUnit = -1 Then
                            If Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureUnit).Value = 2 Then
                                Me.m_maskPressure = Convert.ToInt32(m_maskPressure * 1.0197)
                            End If
                        End If
                    End If
                    Me.m_relativeBreathVolume = ByteTools.decodeByte(Me.m_rawData, 12, 2, True)
                    Me.m_resistanceShort = ByteTools.decodeByte(Me.m_rawData, 14, 2, True)
                    Me.m_resistanceLong = ByteTools.decodeByte(Me.m_rawData, 16, 2, True)
                    Me.m_snoreLevelCurrent = ByteTools.decodeByte(Me.m_rawData, 18, 2, True)
                    Me.m_snoreLevel = ByteTools.decodeByte(Me.m_rawData, 20, 2, True)
                End If
            End If
        End Sub

        Public Overrides ReadOnly Property Time() As System.DateTime
            Get
                ' we use the device time if it is available. 
                ' if not, (e.g. if no device) we use the local time 
                Dim now As DateTime = DateTime.Now
                ' The local time is taken before the device read, so it is what gets returned
                ' whenever that access throws.
                Try
                    now = devicelog.DeviceModel.getInstance.CurrentDevice.Time
                Catch e As Exception
                    ' ignore
                End Try
                Return now
            End Get
        End Property

        Public Overrides Function IsChanged(ByVal rawData As Byte()) As Boolean
            ' The rawData argument is ignored; a change is reported whenever the state word
            ' carries bit 128, so state 130 counts as changed and in standby.
            Return Me.IsParameterChange
        End Function

        Public ReadOnly Property IsInitializing() As Boolean
            Get
                ' State bits are independent: 1 initializing, 2 standby, 4 mask test, 8 soft
                ' start, 16 therapy, 32 checking, 64 alignment, 128 parameter change, so several
                ' can be true at once.
                Return (Me.m_state And 1) <> 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsStandby() As Boolean
            Get
                ' Replaces the base test on mode bit 16 with state bit 2 of this block.
                Return (Me.m_state And 2) <> 0
            End Get
        End Property

        Public ReadOnly Property IsMaskTest() As Boolean
            Get
                Return (Me.m_state And 4) <> 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsSoftStart() As Boolean
            Get
                Return (Me.m_state And 8) <> 0
            End Get
        End Property

        Public ReadOnly Property IsTherapy() As Boolean
            Get
                Return (Me.m_state And 16) <> 0
            End Get
        End Property

        Public ReadOnly Property IsChecking() As Boolean
            Get
                Return (Me.m_state And 32) <> 0
            End Get
        End Property

        Public ReadOnly Property IsAlignment() As Boolean
            Get
                Dim model As devicelog.DeviceModel
                model = devicelog.DeviceModel.getInstance
                If Not model.CurrentDevice Is Nothing Then
                    ' For that accepted device ID at software version 1.305 or lower bit 64 is
                    ' read inverted: state 64 reports no alignment and state 0 reports alignment;
                    ' every other device reads it directly.
                    If (model.CurrentDevice.ID = AcceptedDevices.AUTOTREND.ID) And (model.CurrentDevice.SoftwareVersion <= Convert.ToSingle(1.305)) Then
                        Return ((Me.m_state And 64) = 0)
                    End If
                End If
                model = Nothing
                Return (Me.m_state And 64) <> 0
            End Get
        End Property

        Public ReadOnly Property IsParameterChange() As Boolean
            Get
                Return (Me.m_state And 128) <> 0
            End Get
        End Property

        Public ReadOnly Property IsAlignmentAfterArtefact() As Boolean
            Get
                Return (Me.m_state And 32768) <> 0
            End Get
        End Property

        'Calibration process for pneumatic or BLE sensors (every second day)
        Public ReadOnly Property IsCalibrationRunning() As Boolean
            Get
                Return (Me.m_state And 512) <> 0
            End Get
        End Property

        'Writing access protects from profile loading for multi-drive
        Public ReadOnly Property IsWritingAccessActive() As Boolean
            Get
                Return (Me.m_state And 16384) <> 0
            End Get
        End Property

        ''' <summary>
        ''' These getters return the decoded fields unchanged, or 0 when the block was too short.
        ''' </summary>
        Public ReadOnly Property BreathFlow() As Integer
            Get
                Return Me.m_breathFlow
            End Get
        End Property

        Public ReadOnly Property SystemFlow() As Integer
            Get
                Return Me.m_systemFlow
            End Get
        End Property

        Public ReadOnly Property MaskPressure() As Integer
            Get
                Return Me.m_maskPressure
            End Get
        End Property

        Public ReadOnly Property RelativeBreathVolume() As Integer
            Get
                Return Me.m_relativeBreathVolume
            End Get
        End Property

        Public ReadOnly Property ResistanceShort() As Integer
            Get
                Return Me.m_resistanceShort
            End Get
        End Property

        Public ReadOnly Property ResistanceLong() As Integer
            Get
                Return Me.m_resistanceLong
            End Get
        End Property

        Public ReadOnly Property SnoreLevelCurrent() As Integer
            Get
                Return Me.m_snoreLevelCurrent
            End Get
        End Property

        Public ReadOnly Property SnoreLevel() As Integer
            Get
                Return Me.m_snoreLevel
            End Get
        End Property

        'Algorithmus
        Public ReadOnly Property IsFirstNormValueTaken() As Boolean
            Get
                ' Algorithm flags are single bits of m_algorithmus; in the 20-byte layout only
                ' values up to 128 can be set.
                Return (Me.m_algorithmus And 1) <> 0
            End Get
        End Property

        Public ReadOnly Property IsHypopnoeOn() As Boolean
            Get
                Return (Me.m_algorithmus And 2) <> 0
            End Get
        End Property

        Public ReadOnly Property IsApnoeOn() As Boolean
            Get
                Return (Me.m_algorithmus And 4) <> 0
            End Get
        End Property

        Public ReadOnly Property IsSavingDelayed() As Boolean
            Get
                Return (Me.m_algorithmus And 8) <> 0
            End Get
        End Property

        Public ReadOnly Property IsBreathResistance() As Boolean
            Get
                Return (Me.m_algorithmus And 16) <> 0
            End Get
        End Property

        Public ReadOnly Property IsFlattening() As Boolean
            Get
                Return (Me.m_algorithmus And 2048) <> 0
            End Get
        End Property

        Public ReadOnly Property IsPrevention() As Boolean
            Get
                Return (Me.m_algorithmus And 1024) <> 0
            End Get
        End Property

        Public ReadOnly Property IsCommonArtefact() As Boolean
            Get
                Return (Me.m_algorithmus And 512) <> 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsLeckageIncreased() As Boolean
            Get
                ' Instead of the base rule, which infers leakage from running below 200 Pa display
                ' pressure, this reads algorithm bit 32 from the block.
                Return (Me.m_algorithmus And 32) <> 0
            End Get
        End Property

        Public ReadOnly Property IsSnoreIncreased() As Boolean
            Get
                Return (Me.m_algorithmus And 64) <> 0
            End Get
        End Property

        Public ReadOnly Property IsNormValuesChanged() As Boolean
            Get
                Return (Me.m_algorithmus And 128) <> 0
            End Get
        End Property

        Public ReadOnly Property IsBasePressureOn() As Boolean
            Get
                Return (Me.m_algorithmus And 4096) <> 0
            End Get
        End Property

        Public ReadOnly Property IsPressureIncrementEnd() As Boolean
            Get
                Return (Me.m_algorithmus And 8192) <> 0
            End Get
        End Property

        Public ReadOnly Property IsHyperventilationOn() As Boolean
            Get
                Return (Me.m_algorithmus And 16384) <> 0
            End Get
        End Property

        Public ReadOnly Property IsMouthExpirationOn() As Boolean
            Get
                Return (Me.m_algorithmus And 32768) <> 0
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayPressureInPascal() As Integer
            Get
                ' Returns the decoded value as is, without getVisiblePressure's factor conversion.
                Return Me.m_rawDisplayPressure
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim builder As New System.Text.StringBuilder
            ' Time is read through the overridden property, so this line queries the current
            ' device's clock.
            builder.AppendFormat(">> realtime data, time: {0}", Me.Time.ToString)
            ' Each set flag adds its label, so a block with state 18 logs both standby and
            ' therapy.
            If Me.IsInitializing Then builder.Append(", initializing")
            If Me.IsStandby Then builder.Append(", standby")
            If Me.IsMaskTest Then builder.Append(", masktest")
            If Me.IsSoftStart Then builder.Append(", softstart")
            If Me.IsTherapy Then builder.Append(", therapy")
            If Me.IsChecking Then builder.Append(", check")
            If Me.IsAlignment Then builder.Append(", alignment")
            If Me.IsParameterChange Then builder.Append(", parameter change")
            If Me.IsAlignmentAfterArtefact Then builder.Append(", alignment after artefact")
            If Me.IsFirstNormValueTaken Then builder.Append(", first norm value taken")
            If Me.IsHypopnoeOn Then builder.Append(", hypopnoe on")
            If Me.IsApnoeOn Then builder.Append(", apnoe on")
            If Me.IsSavingDelayed Then builder.Append(", saving delayed")
            If Me.IsBreathResistance Then builder.Append(", breath resistance")
            If Me.IsFlattening Then builder.Append(", flattening")
            If Me.IsLeckageIncreased Then builder.Append(", leckage increased")
            If Me.IsSnoreIncreased Then builder.Append(", snore increased")
            If Me.IsNormValuesChanged Then builder.Append(", norm value changed")
            If Me.IsBasePressureOn Then builder.Append(", base pressure on")
            If Me.IsPressureIncrementEnd Then builder.Append(", pressure increment end")
            If Me.IsHyperventilationOn Then builder.Append(", hyperventilation on")
            If Me.IsMouthExpirationOn Then builder.Append(", mouth expiration on")
            ' The measured values follow in fixed order, even when all are 0 from a short block.
            builder.AppendFormat(", display pressure: {0}", Me.DisplayPressureInPascal)
            builder.AppendFormat(", flow: {0}", Me.BreathFlow)
            builder.AppendFormat(", system flow: {0}", Me.SystemFlow)
            builder.AppendFormat(", mask pressure: {0}", Me.MaskPressure)
            builder.AppendFormat(", relative breath volume: {0}", Me.RelativeBreathVolume)
            builder.AppendFormat(", resistance short: {0}", Me.ResistanceShort)
            builder.AppendFormat(", resistance long: {0}", Me.ResistanceLong)
            builder.AppendFormat(", snore level current: {0}", Me.SnoreLevelCurrent)
            builder.AppendFormat(", snore level: {0}", Me.SnoreLevel)
            Return builder.ToString
        End Function

    End Class

End Namespace
