' Holds a fixed choice of which curve and bar views a log display shows for one device, data
' source and mode. The constructor copies every flag once, and nothing changes them afterwards.
' CurvesAmount and BarAmount walk the KindOfCurveView and KindOfBarView values and count the ones
' whose flag is set. HasCurveView and HasBarView answer for a single view. IsBarOrCurveDefined
' accepts one combined index in which bar numbers follow the curve numbers, and ToString lists the
' whole choice through the two Has methods.
Imports ObdeRa.devicedef

Namespace gui
    Public NotInheritable Class ViewLogsDefinition
        ''' <summary>
        ''' Device, data source and mode are only stored and handed back through the read-only
        ''' properties; nothing here checks them for Nothing.
        ''' </summary>
        Private m_device As BreathDevice
        Private m_dataSource As LogsDataSource
        Private m_mode As Integer
        ''' <summary>
        ''' One flag per view. Curve flags are read by CurvesAmount and HasCurveView, and bar flags
        ''' by BarAmount and HasBarView. A cleared flag hides that view from both the count and the
        ''' lookup.
        ''' </summary>
        Private m_hasPressure, m_hasBreathFlow, m_hasSystemFlow, m_hasRelativeBreathVolume As Boolean
        Private m_hasOxygen, m_hasPulse, m_hasCentralApnoe, m_hasObstructiveApnoe As Boolean
        Private m_hasMixedApnoe, m_hasHypopnoe As Boolean
        Private m_hasResistance, m_hasSnore, m_hasDeviceState, m_hasMode As Boolean
        Private m_hasFrequencyKurve, m_hasTidalVolumeKurve, m_hasApneaBar, m_hasObstructiveHypopnoe As Boolean

        ''' <summary>
        ''' The arguments follow a fixed positional order with curves and bars mixed, so callers
        ''' must pass them in exactly this sequence; swapping two Booleans compiles without
        ''' complaint and shows the wrong view.
        ''' </summary>
        Public Sub New(ByVal device As BreathDevice, ByVal dataSource As LogsDataSource, ByVal mode As Integer,
                        ByVal hasPressure As Boolean, ByVal hasBreathFlow As Boolean, ByVal hasSystemFlow As Boolean,
                        ByVal hasRelativeBreathVolume As Boolean, ByVal hasOxygen As Boolean, ByVal hasPulse As Boolean,
                        ByVal hasCentralApnoe As Boolean, ByVal hasObstructiveApnoe As Boolean, ByVal hasMixedApnoe As Boolean,
                        ByVal hasHypopnoe As Boolean, ByVal hasResistance As Boolean, ByVal hasSnore As Boolean,
                        ByVal hasDevicestate As Boolean, ByVal hasMode As Boolean, ByVal hasFrequencyKurve As Boolean,
                        ByVal hasTidalVolumeKurve As Boolean, ByVal hasApneaBar As Boolean, ByVal hasObstructiveHypopnoe As Boolean)
            m_device = device
            m_dataSource = dataSource
            m_mode = mode
            m_hasPressure = hasPressure
            m_hasBreathFlow = hasBreathFlow
            m_hasSystemFlow = hasSystemFlow
            m_hasRelativeBreathVolume = hasRelativeBreathVolume
            m_hasOxygen = hasOxygen
            m_hasPulse = hasPulse
            m_hasCentralApnoe = hasCentralApnoe
            m_hasObstructiveApnoe = hasObstructiveApnoe
            m_hasMixedApnoe = hasMixedApnoe
            m_hasHypopnoe = hasHypopnoe
            m_hasResistance = hasResistance
            m_hasSnore = hasSnore
            m_hasDeviceState = hasDevicestate
            m_hasMode = hasMode
            m_hasFrequencyKurve = hasFrequencyKurve
            m_hasTidalVolumeKurve = hasTidalVolumeKurve
            m_hasApneaBar = hasApneaBar
            m_hasObstructiveHypopnoe = hasObstructiveHypopnoe
        End Sub

        Public ReadOnly Property Device() As BreathDevice
            Get
                Return m_device
            End Get
        End Property

        Public ReadOnly Property DataSource() As LogsDataSource
            Get
                Return m_dataSource
            End Get
        End Property

        Public ReadOnly Property Mode() As Integer
            Get
                Return m_mode
            End Get
        End Property

        ''' <summary>
        ''' Counts the curve views that are switched on. It iterates the enum values rather than the
        ''' flags, so an enum member without a Case adds nothing. With pressure, oxygen and pulse
        ''' set and the rest cleared, the result is 3.
        ''' </summary>
        Public ReadOnly Property CurvesAmount() As Integer
            Get
                Dim amount = 0

                For Each curve As KindOfCurveView In System.Enum.GetValues(GetType(KindOfCurveView))
                    Select Case curve
                        Case KindOfCurveView.Pressure
                            If (m_hasPressure) Then
                                amount += 1
                            End If
                        Case KindOfCurveView.BreathFlow
                            If (m_hasBreathFlow) Then
                                amount += 1
                            End If
                        Case KindOfCurveView.SystemFlow
                            If (m_hasSystemFlow) Then
                                amount += 1
                            End If
                        Case KindOfCurveView.RelativeBreathVolume
                            If (m_hasRelativeBreathVolume) Then
                                amount += 1
                            End If
                        Case KindOfCurveView.Oxygen
                            If (m_hasOxygen) Then
                                amount += 1
                            End If
                        Case KindOfCurveView.Pulse
                            If (m_hasPulse) Then
                                amount += 1
                            End If
                        Case KindOfCurveView.Frequency
                            If (m_hasFrequencyKurve) Then
                                amount += 1
                            End If
                        Case KindOfCurveView.TidalVolume
                            If (m_hasTidalVolumeKurve) Then
                                amount += 1
                            End If
                    End Select
                Next
                Return amount
            End Get
        End Property

        ''' <summary>
        ''' Counts the enabled bar views the same way as CurvesAmount. Ten bar kinds have a Case, so
        ''' with every flag set and each member listed once the result is 10. A new KindOfBarView
        ''' member needs a Case here and in HasBarView, or it is never counted.
        ''' </summary>
        Public ReadOnly Property BarAmount() As Integer
            Get
                Dim amount = 0

                For Each bar As KindOfBarView In System.Enum.GetValues(GetType(KindOfBarView))
                    Select Case bar
                        Case KindOfBarView.CentralApnoe
                            If (m_hasCentralApnoe) Then
                                amount += 1
                            End If
                        Case KindOfBarView.ObstructiveApnoe
                            If (m_hasObstructiveApnoe) Then
                                amount += 1
                            End If
                        Case KindOfBarView.MixedApnoe
                            If (m_hasMixedApnoe) Then
                                amount += 1
                            End If
                        Case KindOfBarView.Hypopnoe
                            If (m_hasHypopnoe) Then
                                amount += 1
                            End If
                        Case KindOfBarView.ObstructiveHypopnoe
                            If (m_hasObstructiveHypopnoe) Then
                                amount += 1
                            End If
                        Case KindOfBarView.Resistance
                            If (m_hasResistance) Then
                                amount += 1
                            End If
                        Case KindOfBarView.Snore
                            If (m_hasSnore) Then
                                amount += 1
                            End If
                        Case KindOfBarView.DeviceState
                            If (m_hasDeviceState) Then
                                amount += 1
                            End If
                        Case KindOfBarView.Mode
                            If (m_hasMode) Then
                                amount += 1
                            End If
                        Case KindOfBarView.Apnea
                            If (m_hasApneaBar) Then
                                amount += 1
                            End If
                    End Select
                Next
                Return amount
            End Get
        End Property

        ''' <summary>
        ''' Maps one curve kind to its flag. Any value without a Case returns False, including an
        ''' integer cast to the enum that names no member.
        ''' </summary>
        Public Function HasCurveView(ByVal curveType As KindOfCurveView) As Boolean
            Select Case curveType
                Case KindOfCurveView.Pressure
                    Return m_hasPressure
                Case KindOfCurveView.BreathFlow
                    Return m_hasBreathFlow
                Case KindOfCurveView.SystemFlow
                    Return m_hasSystemFlow
                Case KindOfCurveView.RelativeBreathVolume
                    Return m_hasRelativeBreathVolume
                Case KindOfCurveView.Oxygen
                    Return m_hasOxygen
                Case KindOfCurveView.Pulse
                    Return m_hasPulse
                Case KindOfCurveView.Frequency
                    Return m_hasFrequencyKurve
                Case KindOfCurveView.TidalVolume
                    Return m_hasTidalVolumeKurve
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Bar counterpart of HasCurveView: returns the flag of the given bar kind, or False for a
        ''' value with no Case. An out-of-range combined index from IsBarOrCurveDefined ends up
        ''' here.
        ''' </summary>
        Public Function HasBarView(ByVal barType As KindOfBarView) As Boolean
            Select Case barType
                Case KindOfBarView.CentralApnoe
                    Return m_hasCentralApnoe
                Case KindOfBarView.ObstructiveApnoe
                    Return m_hasObstructiveApnoe
                Case KindOfBarView.MixedApnoe
                    Return m_hasMixedApnoe
                Case KindOfBarView.Hypopnoe
                    Return m_hasHypopnoe
                Case KindOfBarView.ObstructiveHypopnoe
                    Return m_hasObstructiveHypopnoe
                Case KindOfBarView.Resistance
                    Return m_hasResistance
                Case KindOfBarView.Snore
                    Return m_hasSnore
                Case KindOfBarView.Apnea
                    Return m_hasApneaBar
                Case KindOfBarView.DeviceState
                    Return m_hasDeviceState
                Case KindOfBarView.Mode
                    Return m_hasMode
                Case Else
                    Return False
            End Select
        End Function

        Public Function IsBarOrCurveDefined(ByVal barAndDiagramIndex As Integer) As Boolean
            'kurven haben nummern zwischen 0 und 7 und bars haben nummern ab 8
            If ([Enum].IsDefined(GetType(KindOfCurveView), barAndDiagramIndex)) Then
                ' A value defined in KindOfCurveView goes straight to HasCurveView. Any other
                ' value is shifted down by the number of curve names and passed to HasBarView.
                Return HasCurveView(CType(barAndDiagramIndex, KindOfCurveView))
            Else
                ' The offset is the count of curve names, not the highest curve value, so the
                ' mapping holds only while the curve values run from zero without gaps. With eight
                ' names, index 8 becomes bar value 0 and index 9 becomes bar value 1.
                Dim barNumberOffset As Integer = [Enum].GetNames(GetType(KindOfCurveView)).GetLength(0)
                ' A negative index is not defined as a curve, so it yields a negative bar value,
                ' which matches no Case and returns False.
                Return HasBarView(CType((barAndDiagramIndex - barNumberOffset), KindOfBarView))
            End If
        End Function

        ''' <summary>
        ''' Produces a one-line debug description. Device, data source and mode are formatted
        ''' through their own ToString, then every curve and bar flag is read back through
        ''' HasCurveView and HasBarView and appended as a comma-separated pair.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()

            builder.AppendFormat("device: {0} with dataSource: {1} and mode: {2} has following view definition: ",
                                 Me.Device, Me.DataSource, Me.Mode)
            builder.AppendFormat(", has pressure: {0}", HasCurveView(KindOfCurveView.Pressure))
            builder.AppendFormat(", has breath flow: {0}", HasCurveView(KindOfCurveView.BreathFlow))
            builder.AppendFormat(", has system flow: {0}", HasCurveView(KindOfCurveView.SystemFlow))
            builder.AppendFormat(", has relative breath volume: {0}", HasCurveView(KindOfCurveView.RelativeBreathVolume))
            builder.AppendFormat(", has oxygen: {0}", HasCurveView(KindOfCurveView.Oxygen))
            builder.AppendFormat(", has pulse: {0}", HasCurveView(KindOfCurveView.Pulse))
            builder.AppendFormat(", has frequency: {0}", HasCurveView(KindOfCurveView.Frequency))
            builder.AppendFormat(", has tidal volume: {0}", HasCurveView(KindOfCurveView.TidalVolume))
            builder.AppendFormat(", has central apnoe: {0}", HasBarView(KindOfBarView.CentralApnoe))
            builder.AppendFormat(", has obstructive apnoe: {0}", HasBarView(KindOfBarView.ObstructiveApnoe))
            builder.AppendFormat(", has mixed apnoe: {0}", HasBarView(KindOfBarView.MixedApnoe))
            builder.AppendFormat(", has hypopnoe: {0}", HasBarView(KindOfBarView.Hypopnoe))
            builder.AppendFormat(", has resistance: {0}", HasBarView(KindOfBarView.Resistance))
            builder.AppendFormat(", has snore: {0}", HasBarView(KindOfBarView.Snore))
            builder.AppendFormat(", has device state: {0}", HasBarView(KindOfBarView.DeviceState))
            builder.AppendFormat(", has mode: {0}", HasBarView(KindOfBarView.Mode))
            builder.AppendFormat(", has apnea: {0}", HasBarView(KindOfBarView.Apnea))
            builder.AppendFormat(", has obstructive hypopnoe: {0}", HasBarView(KindOfBarView.ObstructiveHypopnoe))

            Return builder.ToString()
        End Function

    End Class
End Namespace
