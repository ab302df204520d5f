' Lays out the therapy form's stacked curve diagrams and bar rows, maps between times, values and
' pixel positions, and drives zooming and the horizontal scroll bar. initializeViewDefinition
' picks the view definition that decides which curves and bars are present. LayoutDiagramView then
' splits the panel height among them and clears the cached diagram tops, which
' getUpperDiagramPosition refills on demand. Drawing and mouse hit-testing share the left edge,
' the diagram width, the current time window and the fold states. Scroll and zoom code detaches
' its own event handlers while it sets control values, and attaches them again afterwards.
Namespace gui
Partial Public Class FrmTherapyInformations
    Inherits System.Windows.Forms.Form

#Region "Bar diagram logic"

    ''' <summary>
    ''' Returns a list of lists for the requested bar row. DeviceState bundles eight separate lists
    ''' into one row, and every other kind wraps a single list. A kind with no Case gives an empty
    ''' list. On an exception the error is logged and whatever was collected so far is returned.
    ''' </summary>
    Public Function getBarData(ByVal bar As KindOfBarView) As IList
        Dim barData As New ArrayList()
        Try
            Select Case bar
                Case KindOfBarView.CentralApnoe
                    barData.Add(m_diagramCentralApnoeList)
                Case KindOfBarView.ObstructiveApnoe
                    barData.Add(m_diagramObstructiveApnoeList)
                Case KindOfBarView.MixedApnoe
                    barData.Add(m_diagramMixedApnoeList)
                Case KindOfBarView.Hypopnoe
                    barData.Add(m_diagramHypopnoeList)
                Case KindOfBarView.ObstructiveHypopnoe
                    barData.Add(m_diagramObstructiveHypopnoeList)
                Case KindOfBarView.Resistance
                    barData.Add(m_diagramResistanceList)
                Case KindOfBarView.Snore
                    barData.Add(m_diagramSnoringList)
                Case KindOfBarView.DeviceState
                    barData.Add(m_diagramLeckageList)
                    barData.Add(m_diagramBasePressureRunningList)
                    barData.Add(m_diagramHyperventilationList)
                    barData.Add(m_diagramMouthExpirationList)
                    barData.Add(m_diagramAlignmentList)
                    barData.Add(m_diagramCommonArtefactList)
                    barData.Add(m_diagramSpontaneousBreathingList)
                    barData.Add(m_diagramVentilationList)
                Case KindOfBarView.Mode
                    barData.Add(m_diagramModeList)
                Case KindOfBarView.Apnea
                    barData.Add(m_diagramApneaList)
            End Select
        Catch e As Exception
            log.ErrorFormat("error in method getBarData " + e.ToString, e.StackTrace)
        End Try
        Return barData
    End Function

    ''' <summary>
    ''' Floors min and ceils max, then steps each bound outward until it is a multiple of 500, 50, 5
    ''' or 0.5. A zero bound is left as it is. For example, min 3.2 and max 7.6 give a margin of 3
    ''' to 8.
    ''' </summary>
    Private Function getValueRangeTo(ByVal min As Single, ByVal max As Single) As Common.Margin
        Dim lower As Single = CSng(Math.Floor(min))
        Dim upper As Single = CSng(Math.Ceiling(max))

        If lower <> 0 Then
            Do
                If lower Mod 500 = 0 Or lower Mod 50 = 0 Or lower Mod 5 = 0 Or lower Mod 0.5 = 0 Then Exit Do
                lower -= 1
            Loop
        End If

        If upper <> 0 Then
            Do
                If upper Mod 500 = 0 Or upper Mod 50 = 0 Or upper Mod 5 = 0 Or upper Mod 0.5 = 0 Then Exit Do
                upper += 1
            Loop
        End If

        Return New Common.Margin(lower, upper)
    End Function

#Region "properties"

    ''' <summary>
    ''' The order of this array must match the numeric values of KindOfBarView, because
    ''' prepareMaxLabelWidth indexes it with the enum value.
    ''' </summary>
    Public ReadOnly Property BarLabels() As String()
        Get
            Return New String(9) {Me.m_textCentralApnoe, Me.m_textObstructiveApnoe, Me.m_textMixedApnoe, Me.m_textHypopnoe, Me.m_textObstructiveHypopnoe, Me.m_textResistance, Me.m_textSnore, Me.m_textApnea, Me.m_textDeviceState, Me.m_textMode}
        End Get
    End Property

    ''' <summary>
    ''' The array is indexed by KindOfCurveView value in prepareMaxLabelWidth and getCurveLabel, so
    ''' its order must follow the enum.
    ''' </summary>
    Public ReadOnly Property CurveLabels() As String()
        Get
            Return New String(7) {Me.m_textPressure, Me.m_textBreathFlow, Me.m_textSystemFlow, Me.m_textRelativeBreathVolume, Me.m_textOxygen, Me.m_textPulse, Me.m_textFrequency, Me.m_textTidalVolume}
        End Get
    End Property


    ''' <summary>
    ''' True while the device's regular requester streams real-time data, or while the EZM view flag
    ''' is set. Either case selects the EZM data source and the real-time scroll behaviour.
    ''' </summary>
    Private ReadOnly Property IsRealtimeViewActivated() As Boolean
        Get
            Return devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Or m_ShowEZMview
        End Get
    End Property

    ''' <summary>
    ''' Stores the middle of the visible window: the left edge plus half the ROI size, using integer
    ''' tick division. UpdateScrollBar later re-centers the window on this point; zero ticks counts
    ''' as not set.
    ''' </summary>
    Private Sub determineCenteredTimeCursor()
        m_centeredTimeCursor = Me.getCurrentLeftTimeEdge + New TimeSpan(Me.CurrentROItimeSize.Ticks \ 2)
    End Sub

    Public ReadOnly Property MaxLabelWidth() As Single
        Get
            Return m_maxLabelWidth
        End Get
    End Property

#End Region

#Region "layout logic"

    ''' <summary>
    ''' Chooses the data source in priority order: a real-time view first, then the current device's
    ''' data source ID (PDB or SD device), and Therapy otherwise. It then fetches the definition for
    ''' that device, source and selected mode. Without a current device it returns and the previous
    ''' definition stays in place.
    ''' </summary>
    Private Sub initializeViewDefinition()
        Try
            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                Return
            End If
            With devicelog.DeviceModel.getInstance
                Dim source As LogsDataSource
                If Me.IsRealtimeViewActivated Then
                    source = LogsDataSource.EZM
                ElseIf .CurrentDevice.DataSource.ID = devicedef.DeviceGroup.PDB.ID Then
                    source = LogsDataSource.PDB
                ElseIf .CurrentDevice.DataSource.ID = devicedef.DeviceGroup.SD_Device.ID Then
                    source = LogsDataSource.SD_Device
                Else
                    source = LogsDataSource.Therapy
                End If
                m_definition = ViewLogsDefinitions.getDefinition(.CurrentDevice, source, .CurrentDevice.selectedMode)
            End With

        Catch e As Exception
            log.ErrorFormat("Error in Method setCurrentViewDefinition " + e.ToString, e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Must run after a resize or a fold change and before drawing, because it recomputes the curve
    ''' heights and empties the position cache.
    ''' </summary>
    Private Sub LayoutDiagramView()
        If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
            Return
        End If

        Try

            ' Each bar row takes 21 px, and the line height plus 5 px are reserved as well. For
            ' example, a 600 px panel with 3 bars and a 20 px line height leaves 600 - 63 - 20 - 5
            ' = 512 px for the curves.
            Dim amountBarViews As Integer = m_definition.BarAmount
            m_remainingCurveHeight = Me.pnlTherapyInformations.Height - amountBarViews * 21 - m_lineHeight - 5

            Dim amountFoldedCurveViews As Integer = 0
            Dim amountUnfoldedCurveViews As Integer = 0
            For Each curveView As KindOfCurveView In [Enum].GetValues(GetType(KindOfCurveView))
                If m_definition.HasCurveView(curveView) Then
                    If m_curveDiagramFolded(curveView) Then
                        amountFoldedCurveViews += 1
                    Else
                        amountUnfoldedCurveViews += 1
                    End If
                End If
            Next

            ' Folded curves get the minimal height plus a 5 px gap, and unfolded curves share the
            ' rest, each minus its own 5 px gap. Continuing the example with 2 folded curves at a
            ' minimal height of 30: 512 - 70 = 442, split between 2 unfolded curves gives 221 - 5
            ' = 216 px each.
            m_unfoldedCurveHeight = (m_remainingCurveHeight - amountFoldedCurveViews * (MinimalCurveViewHeight + 5)) / amountUnfoldedCurveViews - 5

            ' The label width feeds getDiagramLeftXPos, so it must be measured before the left
            ' panel width is set below.
            prepareMaxLabelWidth()

            ' Zero marks a cache slot as not computed, so getUpperDiagramPosition recalculates
            ' every top with the new heights.
            For i As Integer = 0 To m_upperDiagramPositions.GetLength(0) - 1
                m_upperDiagramPositions(i) = 0.0F
            Next

            Me.pnlLeftBesideScroll.Width = Me.getDiagramLeftXPos

        Catch ex As Exception
            log.ErrorFormat("error while prepare view logistics, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the widest rendered label among the curves and bars that the definition contains. It
    ''' stays 0 when there is no definition or measuring fails.
    ''' </summary>
    Private Sub prepareMaxLabelWidth()
        m_maxLabelWidth = 0
        Try

            If Not m_definition Is Nothing Then
                Dim size As Size
                Dim labels As String() = Me.CurveLabels
                For Each curveView As KindOfCurveView In [Enum].GetValues(GetType(KindOfCurveView))
                    If m_definition.HasCurveView(curveView) Then
                        size = ViewUtils.getLabelSize(Me.pnlTherapyInformations, labels(curveView))
                        If Me.m_maxLabelWidth < size.Width Then
                            Me.m_maxLabelWidth = size.Width
                        End If
                    End If
                Next
                labels = Me.BarLabels
                For Each barView As KindOfBarView In [Enum].GetValues(GetType(KindOfBarView))
                    If m_definition.HasBarView(barView) Then
                        size = ViewUtils.getLabelSize(Me.pnlTherapyInformations, labels(barView))
                        If Me.m_maxLabelWidth < size.Width Then
                            Me.m_maxLabelWidth = size.Width
                        End If
                    End If
                Next
            End If
        Catch e As Exception
            log.ErrorFormat("Error in method prepareMaxLabelWidth " + e.ToString, e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The ValueChanged handler is detached so that setting Value, Maximum and LargeChange here
    ''' does not act like a user scroll. Every exit path attaches it again. Nothing changes while
    ''' the zoom combo has no selection.
    ''' </summary>
    Private Sub UpdateScrollBar()
        RemoveHandler scrollBar_Therapy.ValueChanged, AddressOf Me.scrollTherapy_ValueChanged

        Dim leftTimeEdge As DateTime = Me.getCurrentLeftTimeEdge

        If comboZoom.SelectedIndex <> -1 Then
            ' A window of one whole day already shows the full day, so the bar is reset to 0 and
            ' hidden.
            If Me.CurrentROItimeSize.Days = 1 Then
                scrollBar_Therapy.Value = 0
                scrollBar_Therapy.Visible = False
                AddHandler scrollBar_Therapy.ValueChanged, AddressOf Me.scrollTherapy_ValueChanged
                Return
            End If

            Me.setCurrentSmallTimeStepSize()

            If IsRealtimeViewActivated Then
                If Me.m_diagramBreathFlowList.Count > 0 Then
                    Dim realtimeTime As DateTime = Me.getLastRealtimeTime
                    Dim dateAfterdateBegin As TimeSpan = realtimeTime - Me.CurrentTherapyDay.Start

                    ' The bar stays hidden until the recorded real-time span since the therapy day
                    ' start exceeds the window.
                    If dateAfterdateBegin <= CurrentROItimeSize Then
                        scrollBar_Therapy.Value = 0
                        scrollBar_Therapy.Visible = False
                    ElseIf System.Windows.Forms.Control.MouseButtons <> Windows.Forms.MouseButtons.Left Then
                        ' Scroll units are small time steps since the day start. For example, 90
                        ' recorded minutes with 1-minute steps and a 30-minute window give Maximum
                        ' 90 and LargeChange 30.
                        scrollBar_Therapy.Maximum = dateAfterdateBegin.TotalMinutes / Me.CurrentSmallTimeStepSize.TotalMinutes
                        scrollBar_Therapy.LargeChange = CurrentROItimeSize.TotalMinutes / Me.CurrentSmallTimeStepSize.TotalMinutes
                        Dim newSrollWindowPos As Integer
                        If devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                            ' During live acquisition the window is placed so that it ends one
                            ' step after the newest sample.
                            newSrollWindowPos = Me.getScrollValueTo(realtimeTime - Me.CurrentROItimeSize + CurrentSmallTimeStepSize)
                            ' A position at or beyond Maximum is not applied, and the bar keeps
                            ' its previous value.
                            If newSrollWindowPos < Me.scrollBar_Therapy.Maximum Then
                                scrollBar_Therapy.Value = newSrollWindowPos
                            End If
                        Else
                            ' The bar re-centers on the stored cursor when one is set, and
                            ' otherwise keeps the current left edge.
                            If m_centeredTimeCursor.Ticks <> 0 Then
                                newSrollWindowPos = Me.getScrollValueTo(m_centeredTimeCursor - New TimeSpan(Me.CurrentROItimeSize.Ticks \ 2))
                            Else
                                newSrollWindowPos = Me.getScrollValueTo(leftTimeEdge)
                            End If

                            If newSrollWindowPos < Me.scrollBar_Therapy.Maximum Then
                                scrollBar_Therapy.Value = newSrollWindowPos
                            End If
                        End If
                        scrollBar_Therapy.Visible = True
                    End If
                Else
                    scrollBar_Therapy.Value = 0
                    scrollBar_Therapy.Visible = False
                End If
            Else
                ' A stored day spans 24 hours of small steps. For example, 15-minute steps give
                ' Maximum 96 - 1 = 95, and a 2-hour window gives LargeChange 2 / 0.25 = 8.
                scrollBar_Therapy.Maximum = 24 / Me.CurrentSmallTimeStepSize.TotalHours - 1
                scrollBar_Therapy.LargeChange = Me.CurrentROItimeSize.TotalHours / Me.CurrentSmallTimeStepSize.TotalHours
                Dim newSrollWindowPos2 As Integer
                scrollBar_Therapy.Visible = True
                If m_centeredTimeCursor.Ticks <> 0 Then
                    newSrollWindowPos2 = Me.getScrollValueTo(m_centeredTimeCursor - New TimeSpan(Me.CurrentROItimeSize.Ticks \ 2))
                Else
                    newSrollWindowPos2 = Me.getScrollValueTo(leftTimeEdge)
                End If

                If newSrollWindowPos2 < Me.scrollBar_Therapy.Maximum Then
                    scrollBar_Therapy.Value = newSrollWindowPos2
                End If
            End If
        End If

        AddHandler scrollBar_Therapy.ValueChanged, AddressOf Me.scrollTherapy_ValueChanged
    End Sub

    ''' <summary>
    ''' Returns the timestamp of the last pressure sample, taken from the first list of the pressure
    ''' curve data. If there is no list, or that list holds fewer than two entries, the function
    ''' ends without a Return and yields the default DateTime.
    ''' </summary>
    Private Function getLastRealtimeTime() As DateTime
        Dim curvePackageList As IList = Me.getCurveData(KindOfCurveView.Pressure)
        If curvePackageList.Count > 0 Then

            Dim pressureList As IList = curvePackageList(0)
            If pressureList.Count > 1 Then

                Dim entry As DataSet = pressureList(pressureList.Count - 1)
                Return entry.TimeStamp
            End If
        End If
    End Function

    ''' <summary>
    ''' Width left for plotting after the label column on the left and a 20 px margin on the right.
    ''' </summary>
    Private Function getDiagramWidth() As Single
        Return Me.pnlTherapyInformations.Width - Me.getDiagramLeftXPos - 20
    End Function

    ''' <summary>
    ''' The left edge of every diagram is the widest label, a 20 px gap, the width of a fold button
    ''' and the width of the value label.
    ''' </summary>
    Private Function getDiagramLeftXPos() As Single
        Return Me.MaxLabelWidth + 20 + Me.btnFoldPressure.Width + Me.m_valueLabelSize.Width
    End Function

    ''' <summary>
    ''' The diagram index puts the curves first, by KindOfCurveView value, and the bars after them,
    ''' offset by the number of curve names. Results are cached in m_upperDiagramPositions until
    ''' LayoutDiagramView clears it. The X value is always the diagram's left edge.
    ''' </summary>
    Private Function getUpperDiagramPosition(ByVal diagramIndex As Integer) As PointF
        Dim yPos As Single
        If m_upperDiagramPositions(diagramIndex) <= 0.0F Then
            yPos = 5.0F

            ' For a curve, the Y value is 5 px plus the height and a 5 px gap of every defined
            ' curve with a lower value. For example, two earlier curves of 100 and 30 px put the
            ' top at 5 + 105 + 35 = 145.
            If [Enum].IsDefined(GetType(KindOfCurveView), diagramIndex) Then

                For Each curve As KindOfCurveView In [Enum].GetValues(GetType(KindOfCurveView))
                    If curve > diagramIndex Then Exit For
                    If m_definition.HasCurveView(curve) And 0 < diagramIndex And curve < diagramIndex Then
                        Dim diaHeight As Single = Me.getCurveHeight(curve)

                        yPos += diaHeight + 5
                    End If
                Next
            Else
                ' For a bar, every defined curve and its gap comes first. Each defined bar with a
                ' lower value than the wanted one then adds a 21 px row.
                For Each curve As KindOfCurveView In [Enum].GetValues(GetType(KindOfCurveView))
                    If m_definition.HasCurveView(curve) Then
                        Dim diaHeight As Single = Me.getCurveHeight(curve)

                        yPos += diaHeight + 5
                    End If
                Next
                Dim amountOfCurveDiagrams As Integer = [Enum].GetNames(GetType(KindOfCurveView)).GetLength(0)
                Dim wantedBarDiagram As Integer = diagramIndex - amountOfCurveDiagrams
                For Each barView As KindOfBarView In [Enum].GetValues(GetType(KindOfBarView))
                    If barView > wantedBarDiagram Then Exit For

                    If m_definition.HasBarView(barView) And 0 < wantedBarDiagram And barView < wantedBarDiagram Then
                        yPos += 21
                    End If
                Next
            End If

            m_upperDiagramPositions(diagramIndex) = yPos
        Else
            yPos = m_upperDiagramPositions(diagramIndex)
        End If

        Return New PointF(Me.getDiagramLeftXPos, yPos)
    End Function

    ''' <summary>
    ''' The array is indexed by the enum value, so the button order must match KindOfCurveView.
    ''' </summary>
    Private Function getFoldingButton(ByVal curve As KindOfCurveView) As Button
        Dim buttonList As Button() = {btnFoldPressure, btnFoldBreathFlow, btnFoldSystemFlow, btnFoldRelativeBreathVolume, btnFoldOxygen, btnFoldPulse, btnFoldFrequency, btnFoldTidalVolume}
        Return buttonList(curve)
    End Function

    ''' <summary>
    ''' Only the pressure label gets a unit. It uses the unit saved in the device's pressure-unit
    ''' parameter when that parameter index is not -1, and falls back to hPa otherwise. On an error
    ''' the label built so far is returned.
    ''' </summary>
    Public Function getCurveLabel(ByVal curve As KindOfCurveView) As String
        Dim label As String = String.Empty
        Try
            label = Me.CurveLabels(curve)

            If curve = KindOfCurveView.Pressure Then
                If Device.DevicePara Is Nothing = False Then
                    If Deklarationen.ParaNames.PressureUnit <> -1 Then
                        label = label & " [" & ViewUtils.getUnitString(Device.DevicePara(Deklarationen.ParaNames.PressureUnit).Saved) & "]"
                    Else
                        label = label + " [hPa]"
                    End If
                Else
                    label = label + " [hPa]"
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method getCurveLabel " + ex.ToString, ex.StackTrace)
        End Try

        Return label
    End Function

    ''' <summary>
    ''' A curve absent from the definition has height 0, so it adds nothing to the positions of the
    ''' diagrams below it.
    ''' </summary>
    Private Function getCurveHeight(ByVal curve As KindOfCurveView) As Single
        If m_definition.HasCurveView(curve) Then
            Return IIf(m_curveDiagramFolded(curve), MinimalCurveViewHeight, m_unfoldedCurveHeight)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Returns False when there is no definition or the curve is not part of it, whatever its
    ''' stored fold flag says.
    ''' </summary>
    Public Function IsCurveFolded(ByVal curve As KindOfCurveView) As Boolean
        If Not m_definition Is Nothing Then
            If m_definition.HasCurveView(curve) Then
                Return m_curveDiagramFolded(curve)
            End If
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Spans the time range horizontally as a 14 px strip that starts 1 px below the bar row's top.
    ''' Times outside the window give X values beyond the diagram edges.
    ''' </summary>
    Private Function getValueRectangleInDiagram(ByVal timeRange As Common.TimeRange, ByVal diagramIndex As Integer) As RectangleF
        Dim xPosStart As Single = Me.getXTimePosition(timeRange.TimeFrom)
        Dim xPosEnd As Single = Me.getXTimePosition(timeRange.TimeUntil)
        Dim yPos As Single = Me.getUpperDiagramPosition(diagramIndex).Y

        Return New RectangleF(xPosStart, yPos + 1, xPosEnd - xPosStart, 14)
    End Function


    ''' <summary>
    ''' Y is measured up from 4 px above the diagram's bottom, so the range minimum sits 4 px above
    ''' the bottom edge. With a 108 px height the top of the range lands 4 px below the top edge.
    ''' </summary>
    Private Function getValuePositionInDiagram(ByVal dataSet As DataSet, ByVal diagramIndex As Integer) As PointF
        Dim xPos As Single = Me.getXTimePosition(dataSet.TimeStamp)
        Dim yPos As Single = CSng(Me.getUpperDiagramPosition(diagramIndex).Y + Me.getCurveHeight(diagramIndex) - 4.0 - Me.getYValueOffset(dataSet.Value, diagramIndex))

        Return New PointF(xPos, yPos)
    End Function


    Private Function getXTimePosition(ByVal time As DateTime) As Single
        Return Me.getDiagramLeftXPos + Me.getXTimeOffset(time.Subtract(Me.getCurrentLeftTimeEdge))
    End Function


    ''' <summary>
    ''' Scales linearly with the window. For example, with a 2-hour window (7200 s) on a 720 px
    ''' diagram, 30 minutes (1800 s) map to 180 px.
    ''' </summary>
    Private Function getXTimeOffset(ByVal span As TimeSpan) As Single
        Return span.TotalSeconds * Me.getDiagramWidth / Me.CurrentROItimeSize.TotalSeconds
    End Function

    ''' <summary>
    ''' The range's Value is used as its span. An odd span is widened by 1 at the top, and a zero
    ''' span yields offset 0 rather than a division by zero. With Min 0, span 20, a 108 px curve and
    ''' val 5, the result is 100 * 5 / 20 = 25 px.
    ''' </summary>
    Private Function getYValueOffset(ByVal val As Single, ByVal curve As KindOfCurveView) As Single
        Dim range As Common.Margin = Me.getValueRange(curve)
        If (range.Value Mod 2) <> 0 Then
            range = New Common.Margin(range.Min, range.Max + 1)
        End If
        If range.Value = 0 Then Return 0

        Dim valOffesetRange As Single = Math.Abs(range.Min - val)

        Dim curveHeight As Single = getCurveHeight(curve)

        Return ((curveHeight - 8) * valOffesetRange / range.Value)
    End Function

    ''' <summary>
    ''' This is the inverse of getXTimePosition. With a 2-hour window, a mouse 180 px into a 720 px
    ''' diagram maps to the left edge plus 1800 s.
    ''' </summary>
    Public Function getTimeUnderMousePos(ByVal mousePoint As System.Drawing.Point) As System.DateTime
        Dim mousePosInRoi As Single = mousePoint.X - Me.getDiagramLeftXPos
        Dim secondsInMousePos As Double = Me.CurrentROItimeSize.TotalSeconds * mousePosInRoi / Me.getDiagramWidth
        Return Me.getCurrentLeftTimeEdge.AddSeconds(secondsInMousePos)
    End Function

    ''' <summary>
    ''' For curves, the list of lists is searched for the first pair of consecutive samples around
    ''' the time, and the later sample is returned. The search stops at the first curve that yields
    ''' a result. For bars, each inner list contributes at most the first bar whose range contains
    ''' the time.
    ''' </summary>
    Public Function getDataToTime(ByVal diagramDataEntries As IList, ByVal timeUnderMouse As DateTime, ByVal isCurveData As Boolean) As IList

        Dim retList As New ArrayList()
        If isCurveData Then

            For Each curve As IList In diagramDataEntries

                Dim i As Integer = 0
                Dim beforeEntry As DataSet
                For Each entry As DataSet In curve
                    If i > 0 Then

                        If beforeEntry.TimeStamp.Ticks <= timeUnderMouse.Ticks And timeUnderMouse.Ticks <= entry.TimeStamp.Ticks Then
                            ' A bracketing pair that starts at an Ending sample or ends at a
                            ' Starting sample spans a gap in the recording, so nothing is reported
                            ' there.
                            If beforeEntry.PointInfo <> FrmTherapyInformations.PointInfo.Ending And entry.PointInfo <> FrmTherapyInformations.PointInfo.Starting Then
                                retList.Add(entry)
                            End If
                            Exit For
                        End If
                    End If
                    beforeEntry = entry
                    i += 1
                Next

                If retList.Count > 0 Then Exit For
            Next
        Else

            ' Bar data is nested three levels deep: the bar row's lists, then the elements of each
            ' list, then the bars in each element.
            For Each curve As IList In diagramDataEntries
                For Each bars As IList In curve
                    Dim foundRange As Boolean = False
                    For Each bar As BarDiagramData In bars

                        With bar.TimeRange
                            If .TimeFrom.Ticks <= timeUnderMouse.Ticks And timeUnderMouse.Ticks <= .TimeUntil.Ticks Then
                                retList.Add(bar)
                                foundRange = True
                                Exit For
                            End If
                        End With
                    Next

                    ' Stops after the first hit inside one list, but the next list in the row is
                    ' still searched. For example, each of the eight DeviceState lists can add one
                    ' bar.
                    If foundRange Then Exit For
                Next

            Next
        End If

        Return retList
    End Function


    ''' <summary>
    ''' Walks the diagrams top to bottom in index order, skips those the definition lacks, and uses
    ''' the first one whose vertical band contains the mouse. Curve bands use the curve height and
    ''' bar bands use 16 px. Data stays unset if no band matches, and Time is always filled.
    ''' </summary>
    Private Function getDataUnderMousePos(ByVal mousePoint As System.Drawing.Point) As PresentableTherapyInformations
        Dim barIndex As Integer = [Enum].GetNames(GetType(KindOfCurveView)).GetLength(0)

        Dim diagramCount As Integer = barIndex + [Enum].GetNames(GetType(KindOfBarView)).GetLength(0)

        Dim pdi As New PresentableTherapyInformations
        pdi.Time = Me.getTimeUnderMousePos(mousePoint)

        For i As Integer = 0 To diagramCount - 1
            If Not m_definition.IsBarOrCurveDefined(i) Then
                Continue For
            End If

            Dim diagramPosition As PointF = Me.getUpperDiagramPosition(i)
            Dim diagramHeight As Single
            If i < barIndex Then
                diagramHeight = Me.getCurveHeight(i)
            Else
                diagramHeight = 16
            End If

            If (diagramPosition.Y <= mousePoint.Y And mousePoint.Y <= diagramPosition.Y + diagramHeight) Then
                If i < barIndex Then
                    If i <> 1 And i <> 2 Then
                        pdi.Data = getDataToTime(Me.getCurveData(i), pdi.Time, True)
                    End If


                    ' In service mode 2, the oxygen device state entry that covers the time is
                    ' appended to the data found for diagrams 4 and 5.
                    If Deklarationen.ServiceMode = 2 Then
                        If 4 = i Or 5 = i Then
                            For Each entry As ObdeRa.devicelog.OxygenStateEntry In Me.m_diagramOxygenDeviceStateList
                                If entry.StartTime.Ticks <= pdi.Time.Ticks And pdi.Time.Ticks <= entry.EndTime.Ticks Then
                                    CType(pdi.Data, ArrayList).Add(entry)
                                    Exit For
                                End If
                            Next

                        End If
                    End If

                Else
                    pdi.Data = getDataToTime(Me.getBarData(i - barIndex), pdi.Time, False)
                End If
                Exit For
            End If
        Next

        Return pdi
    End Function

    ''' <summary>
    ''' Assigning SelectedIndex raises the combo's SelectedIndexChanged event. Zooming out moves to
    ''' the next entry and stops at the last one, and nothing happens without a selection.
    ''' </summary>
    Private Sub zoomOut()
        With comboZoom
            If .SelectedIndex <> -1 Then
                Dim timeValues As ZoomTimeEntry() = CType(comboZoom.DataSource, ZoomTimeEntry())
                If .SelectedIndex < timeValues.GetLength(0) - 1 Then
                    .SelectedIndex = .SelectedIndex + 1
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Moves to the previous zoom entry, stops at the first one, and does nothing without a
    ''' selection.
    ''' </summary>
    Private Sub zoomIn()
        With comboZoom
            If .SelectedIndex <> -1 Then
                If .SelectedIndex > 0 Then
                    .SelectedIndex = .SelectedIndex - 1
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' The zoom handler is detached while the index is set, so this method alone applies the new
    ''' window. It picks the zoom entry equal to the optimal ROI for the current therapy day and
    ''' keeps the current entry if none matches.
    ''' </summary>
    Private Sub zoomToTherapyDaysRange()

        Try
            RemoveHandler comboZoom.SelectedIndexChanged, AddressOf Me.comboZoom_SelectedIndexChanged

            Dim optimalROI As TimeSpan = Me.getOptimalROIforCurTheraDay()
            Dim newIndex As Integer = comboZoom.SelectedIndex
            For i As Integer = 0 To m_zoomValues.GetLength(0) - 1
                If m_zoomValues(i).Value.Equals(optimalROI) Then
                    newIndex = i
                    Exit For
                End If
            Next
            comboZoom.SelectedIndex = newIndex
            m_ROITimeSize = TimeSpan.Zero

            ' Centers the window on the middle of the day's therapies. For example, therapies from
            ' 22:00 to 06:00 give a cursor at 02:00, and UpdateScrollBar positions the bar from
            ' that point.
            Dim timeRange As Common.TimeRange = Me.CurrentTherapyDay.getTherapiesRange(True)
            Me.m_centeredTimeCursor = timeRange.TimeFrom.AddTicks(timeRange.Span.Ticks \ 2)

            Me.UpdateScrollBar()

            AddHandler comboZoom.SelectedIndexChanged, AddressOf Me.comboZoom_SelectedIndexChanged
        Catch ex As Exception
            log.ErrorFormat("error while zoom to therapy range, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try

    End Sub

#End Region

#End Region
End Class
End Namespace
