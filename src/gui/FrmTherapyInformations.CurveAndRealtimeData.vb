' Turns stored therapy entries and live device samples into chart data for the therapy information
' form: point lists for each kind of curve, time bars for device events, and a value range per
' curve that only ever widens. Stored therapies pass through addTherapyCurveValue, while live
' samples pass through addRealtimeCurveValue and addRealtimeBarValue, one call per sample. Both
' curve paths clip values against getCurveRange and widen m_curveRanges through
' updateCurveDataRange. m_curveRanges is indexed by KindOfCurveView and takes no writes until
' setCurveRangesToDefault has filled it. Between live calls, the last out-of-range or standby
' sample for each curve is kept in m_lastOmittedEzmValues and m_haveEzmDataOmitted.
Imports System.Drawing

Imports ObdeRa.common
Imports ObdeRa.custom_controls
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports FormatLibrary.Format
Imports TherapyData.TherapyDiagrammData
Imports System.Drawing.Drawing2D
Imports ObdeRa.enumerations.logbook
Imports ObdeRa.enumerations
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

Imports ObdeRa.exporter
Imports ObdeRa.exporter.document_elements
Imports ObdeRa.gui.custom_ctrl
Imports ObdeRa.printing
Imports System.Drawing.Printing
Imports log4net

Namespace gui
    Partial Public Class FrmTherapyInformations
        Inherits Form

#Region "Fields"


#End Region

#Region "Public methods"

        ''' <summary>
        ''' Returns the stored range for a curve, padded on both sides when Max and Min are non-zero
        ''' and Value is 0. Returns Margin(0, 0) while m_curveRanges is still empty.
        ''' </summary>
        Public Function getValueRange(ByVal aCurveView As KindOfCurveView) As Margin
            Dim valueRange As Margin = New Margin(0, 0)
            Dim numberOfDigits As Single
            Dim extension As Single
            Dim extensions() As Single
            Try
                If m_curveRanges.Count > 0 Then
                    valueRange = CType(m_curveRanges(aCurveView), Margin)
                    If valueRange.Max <> 0 And valueRange.Min <> 0 And valueRange.Value = 0 Then
                        ' The padding grows tenfold with each integer digit of Max. For example,
                        ' Max 37.4 truncates to 37, which has 2 digits, so 5.0 is subtracted from
                        ' Min and added to Max.
                        extensions = New Single() {0.5F, 5.0F, 50.0F, 500.0F}
                        ' The digit count is the length of the truncated text, so a minus sign
                        ' counts as a digit: -12 gives 3 and picks 50. With five or more
                        ' characters the index falls outside the table, the exception is logged,
                        ' and the range is returned unpadded.
                        numberOfDigits = Convert.ToString(Math.Truncate(valueRange.Max)).Length
                        extension = extensions(CInt(numberOfDigits - 1.0F))
                        valueRange.Min = valueRange.Min - extension
                        valueRange.Max = valueRange.Max + extension
                    End If
                End If
            Catch e As Exception
                log.ErrorFormat("error while get value range, err: {0}, stack: {1}", e.Message, e.StackTrace)
            End Try
            Return valueRange
        End Function

        ''' <summary>
        ''' Picks a diagram list by the curve's numeric enum value, so the array order has to follow
        ''' the order of KindOfCurveView.
        ''' </summary>
        Public Function getCurveData(ByVal curve As KindOfCurveView) As IList
            Dim curveDataLists() As IList = New IList() {m_diagramPressureList, m_diagramBreathFlowList, m_diagramSystemFlowList, _
                                                          m_diagramRelativeBreathVolumeList, m_diagramOxygenList, m_diagramPulseList, _
                                                          m_diagramFrequencyList, m_diagramTidalVolumeList}
            Return curveDataLists(curve)
        End Function

#End Region

#Region "Private methods"

        ''' <summary>
        ''' Converts one therapy's entries for a curve into a list of DataSet points and appends it
        ''' to thDayList as one new element. Values outside the curve's range break the line into
        ''' segments that start or end at the range bound. The curve's stored value range is widened
        ''' afterwards.
        ''' </summary>
        Private Sub addTherapyCurveValue(ByVal thDayList As IList, ByVal aTherapy As Compliance, ByVal aCurveView As KindOfCurveView)
            Dim therapyValuesList As IList = getTherapyListOfCurve(aTherapy, aCurveView)
            ' Set to True after any out-of-range value, and also at the start. lastGapData keeps
            ' that out-of-range value so the next in-range value knows which bound to rise from.
            ' While lastGapData is still 0, the branch taken depends on where 0 lies relative to
            ' the range.
            Dim isFirstValueAfterGap As Boolean = True
            Dim lastGapData As Single
            Dim compareData As Single
            ' Starts at the extremes so that the first in-range value replaces dataMax.
            Dim dataMax As Single = [Single].MinValue
            Dim dataMin As Single = [Single].MaxValue
            Dim curveRange As Range = getCurveRange(aCurveView)

            If therapyValuesList.Count > 0 Then
                Dim trimmedList As New ArrayList()
                For Each therapyEvent As TherapyEventEntry In therapyValuesList
                    If aCurveView = KindOfCurveView.Pressure Then
                        ' Pressure entries are divided by 100, the same scaling used for live
                        ' pressure samples.
                        compareData = CType(therapyEvent, TherapyDataEntry).Data / 100
                    ElseIf aCurveView = KindOfCurveView.Oxygen Then
                        compareData = CType(therapyEvent, OxygenDataEntry).Value
                    Else
                        compareData = CType(therapyEvent, TherapyDataEntry).Data
                    End If

                    If isValueInRange(aCurveView, compareData) Then
                        ' Flow curves always report their full range maximum instead of the
                        ' largest value seen.
                        If aCurveView = KindOfCurveView.BreathFlow Or aCurveView = KindOfCurveView.SystemFlow Then
                            dataMax = curveRange.Max
                        ElseIf Math.Max(compareData, dataMax) > dataMax Then
                            dataMax = compareData
                        End If
                        ' The minimum reported to updateCurveDataRange is always the range
                        ' minimum, whatever values occur.
                        dataMin = curveRange.Min
                        If isFirstValueAfterGap Then
                            ' The gap came from below the range. If the previous segment is still
                            ' above Min, a point at Min with that segment's last timestamp closes
                            ' it. A new segment then starts at Min at this entry's start time and
                            ' rises to the value.
                            If lastGapData < curveRange.Min Then
                                If trimmedList.Count > 0 Then
                                    Dim startPoint As DataSet = CType(trimmedList(trimmedList.Count - 1), DataSet)
                                    If curveRange.Min < startPoint.Value Then
                                        startPoint.PointInfo = PointInfo.Middle
                                        trimmedList.Add(New DataSet(Convert.ToSingle(curveRange.Min), startPoint.TimeStamp, aCurveView, PointInfo.Ending))
                                    End If
                                End If
                                trimmedList.Add(New DataSet(Convert.ToSingle(curveRange.Min), therapyEvent.StartTime, aCurveView, PointInfo.Starting))
                                trimmedList.Add(New DataSet(compareData, therapyEvent.StartTime, aCurveView, PointInfo.Middle))
                            ElseIf lastGapData > curveRange.Max Then
                                If trimmedList.Count > 0 Then
                                    dataMax = curveRange.Max
                                    Dim startPoint As DataSet = CType(trimmedList(trimmedList.Count - 1), DataSet)
                                    If startPoint.Value < curveRange.Max Then
                                        startPoint.PointInfo = PointInfo.Middle
                                        trimmedList.Add(New DataSet(Convert.ToSingle(curveRange.Max), startPoint.TimeStamp, aCurveView, PointInfo.Ending))
                                    End If
                                End If
                                trimmedList.Add(New DataSet(Convert.ToSingle(curveRange.Max), therapyEvent.StartTime, aCurveView, PointInfo.Starting))
                                trimmedList.Add(New DataSet(compareData, therapyEvent.StartTime, aCurveView, PointInfo.Middle))
                            ElseIf lastGapData = curveRange.Min Or lastGapData = curveRange.Max Then
                                trimmedList.Add(New DataSet(compareData, therapyEvent.StartTime, aCurveView, PointInfo.Starting))
                            End If
                            ' Each in-range entry ends with a point at its EndTime, so the value
                            ' is drawn flat across the entry's duration.
                            trimmedList.Add(New DataSet(compareData, therapyEvent.EndTime, aCurveView, PointInfo.Ending))
                            isFirstValueAfterGap = False
                            lastGapData = 0
                        Else
                            ' Continuing a segment: the previous Ending point is demoted to
                            ' Middle, so only the newest point of the list carries Ending. The
                            ' start and end points of this entry then form a step.
                            Dim startPoint As DataSet = CType(trimmedList(trimmedList.Count - 1), DataSet)
                            startPoint.PointInfo = PointInfo.Middle
                            trimmedList.Add(New DataSet(compareData, therapyEvent.StartTime, aCurveView, PointInfo.Middle))
                            trimmedList.Add(New DataSet(compareData, therapyEvent.EndTime, aCurveView, PointInfo.Ending))
                        End If
                    Else
                        ' Out-of-range values add no point. They only remember the value and force
                        ' the next in-range value to open a new segment.
                        isFirstValueAfterGap = True
                        lastGapData = compareData
                    End If
                Next

                ' If the list ended in a gap below the range, the last segment is closed downward
                ' at Min. A trailing gap above Max adds no closing point here.
                If lastGapData < curveRange.Min Then
                    If trimmedList.Count > 0 Then
                        Dim endPoint As DataSet = CType(trimmedList(trimmedList.Count - 1), DataSet)
                        If endPoint.Value > curveRange.Min Then
                            endPoint.PointInfo = PointInfo.Middle
                            trimmedList.Add(New DataSet(Convert.ToSingle(curveRange.Min), endPoint.TimeStamp, aCurveView, PointInfo.Ending))
                        End If
                    End If
                End If

                thDayList.Add(trimmedList)

                ' The range is widened only when the therapy had at least one entry, even if none
                ' of its values were in range.
                updateCurveDataRange(aCurveView, dataMax, dataMin)
            End If
        End Sub

        ''' <summary>
        ''' Returns the valid value range for a curve. Pressure uses the current device's pressure
        ''' range widened by 1 on each side, or (0, 0) when no device is selected. Any enum value
        ''' not listed returns Nothing.
        ''' </summary>
        Private Function getCurveRange(ByVal aCurveView As KindOfCurveView) As Range
            Select Case aCurveView
                Case KindOfCurveView.BreathFlow
                    Return RCIParameterDefinition.BreathFlowRange
                Case KindOfCurveView.Oxygen
                    Return RCIParameterDefinition.OxygenRange
                Case KindOfCurveView.Pressure
                    If DeviceModel.getInstance.CurrentDevice Is Nothing Then
                        Return New Range(0, 0)
                    Else
                        Dim maxRange As Integer = DeviceModel.getInstance.CurrentDevice.PressureRange.Max + 1
                        Dim minRange As Integer = DeviceModel.getInstance.CurrentDevice.PressureRange.Min - 1
                        Return New Range(minRange, maxRange)
                    End If
                Case KindOfCurveView.Pulse
                    Return RCIParameterDefinition.PulseRange
                Case KindOfCurveView.RelativeBreathVolume
                    Return RCIParameterDefinition.RelativeBreathVolumeRange
                Case KindOfCurveView.SystemFlow
                    Return RCIParameterDefinition.SystemFlowRange
                Case KindOfCurveView.Frequency
                    Return RCIParameterDefinition.FrequencyRange
                Case KindOfCurveView.TidalVolume
                    Return RCIParameterDefinition.TidalVolumeRange
            End Select
        End Function

        ''' <summary>
        ''' Both bounds count as in range: a value equal to Min or Max passes.
        ''' </summary>
        Private Function isValueInRange(ByVal aCurveView As KindOfCurveView, ByVal aData As Single) As Boolean
            Dim curveRange As Range = getCurveRange(aCurveView)
            Return curveRange.Min <= aData And aData <= curveRange.Max
        End Function

        ''' <summary>
        ''' Widens the stored range of a curve and never narrows it. The range is read again between
        ''' the two steps because the first write may have replaced it. For example, a stored [10,
        ''' 20] with max 25 and min 5 first becomes [10, 25], then [5, 25]. The values compared are
        ''' the ones returned by getValueRange, so any padding it applies is included.
        ''' </summary>
        Private Sub updateCurveDataRange(ByVal aCurveView As KindOfCurveView, ByVal maxMargin As Single, ByVal minMargin As Single)
            Dim curveMargin As Margin = getValueRange(aCurveView)
            If curveMargin.Max < maxMargin Then
                setCurveDataRange(aCurveView, getValueRangeTo(curveMargin.Min, maxMargin))
            End If
            curveMargin = getValueRange(aCurveView)
            If curveMargin.Min > minMargin Then
                setCurveDataRange(aCurveView, getValueRangeTo(minMargin, curveMargin.Max))
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds m_selectedTherapyDaysList from the current device's selected therapies. The
        ''' list stays empty when no device is selected.
        ''' </summary>
        Private Sub prepareSelectedTherapieDaysList()
            Try
                m_selectedTherapyDaysList.Clear()
                Dim model As DeviceModel = DeviceModel.getInstance()
                If Not model.CurrentDevice Is Nothing Then
                    For Each compDay As TherapyDay In model.CurrentDevice.DeviceLogs.SelectedTherapies
                        m_selectedTherapyDaysList.Add(compDay)
                    Next
                End If
                model = Nothing
            Catch e As Exception
                log.ErrorFormat("Error in method prepareSelectedTherapieDaysList " & e.ToString, e.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the zoom span for the current therapy day: the first entry of m_zoomValues, in
        ''' array order, whose Value is at least the span of all therapies that day. If no entry is
        ''' large enough, the last entry is used. For example, with entries of 1, 2, 4 and 8 hours
        ''' and a 3-hour span, the result is 4 hours.
        ''' </summary>
        Private Function getOptimalROIforCurTheraDay() As TimeSpan
            Dim therapiesRange As TimeRange = CurrentTherapyDay.getTherapiesRange(True)
            Dim span As TimeSpan = therapiesRange.Span

            Dim indexZoom As Integer
            Dim zoomValue As ZoomTimeEntry

            'set to max zoomSpan
            Dim resultSpan As ZoomTimeEntry = m_zoomValues(m_zoomValues.GetLength(0) - 1)
            Dim resultRange As TimeSpan = resultSpan.Value
            For indexZoom = 0 To m_zoomValues.GetLength(0) - 1
                zoomValue = m_zoomValues(indexZoom)
                If zoomValue.Value >= span Then
                    resultRange = zoomValue.Value
                    Exit For
                End If
            Next
            Return resultRange
        End Function

        ''' <summary>
        ''' Maps a bar kind to the matching event list of the therapy. Any other value gets a new
        ''' empty list, so callers never receive Nothing.
        ''' </summary>
        Private Function getTherapyListOfBar(ByVal aTherapy As Compliance, ByVal aBarView As BarViewDataRefinement) As IList
            Dim result As IList

            Select Case aBarView
                Case BarViewDataRefinement.Alignment
                    result = aTherapy.AlignmentList
                Case BarViewDataRefinement.BasePressure
                    result = aTherapy.BasePressureRunningList
                Case BarViewDataRefinement.CentralApnoe
                    result = aTherapy.CentralApnoeList
                Case BarViewDataRefinement.Hyperventilation
                    result = aTherapy.HyperventilationList
                Case BarViewDataRefinement.Hypopnoe
                    result = aTherapy.HypopnoeList
                Case BarViewDataRefinement.ObstructiveHypopnoe
                    result = aTherapy.ObstructiveHypopnoeList
                Case BarViewDataRefinement.Leckage
                    result = aTherapy.LeckageList
                Case BarViewDataRefinement.MixedApnoe
                    result = aTherapy.MixedApnoeList
                Case BarViewDataRefinement.Mode
                    result = aTherapy.ModeList
                Case BarViewDataRefinement.MouthExpiration
                    result = aTherapy.MouthExpirationList
                Case BarViewDataRefinement.ObstructiveApnoe
                    result = aTherapy.ObstructiveApnoeList
                Case BarViewDataRefinement.Resistance
                    result = aTherapy.ResistanceList
                Case BarViewDataRefinement.CommonArtefact
                    result = aTherapy.CommonArtefactList
                Case BarViewDataRefinement.SpontaneousBreathing
                    result = aTherapy.SpontaneousBreathingList
                Case BarViewDataRefinement.Ventilation
                    result = aTherapy.VentilationList
                Case BarViewDataRefinement.Snoring
                    result = aTherapy.SnoringList
                Case BarViewDataRefinement.Apnea
                    result = aTherapy.ApneaList
                Case Else
                    result = New ArrayList()
            End Select

            Return result
        End Function

        ''' <summary>
        ''' Maps a curve kind to the matching value list of the therapy. Returns an empty list when
        ''' no device is selected or the curve kind is not listed.
        ''' </summary>
        Private Function getTherapyListOfCurve(ByVal aTherapy As Compliance, ByVal aCurveView As KindOfCurveView) As IList
            Dim model As DeviceModel = DeviceModel.getInstance
            If model.CurrentDevice IsNot Nothing Then
                Select Case aCurveView
                    Case KindOfCurveView.BreathFlow
                        Return aTherapy.BreathFlowList
                    Case KindOfCurveView.Oxygen
                        Return aTherapy.OxygenValueList
                    Case KindOfCurveView.Pressure
                        Return aTherapy.PressureList
                    Case KindOfCurveView.Pulse
                        Return aTherapy.PulsList
                    Case KindOfCurveView.RelativeBreathVolume
                        Return aTherapy.RelativeBreathVolumeList
                    Case KindOfCurveView.SystemFlow
                        Return aTherapy.MiddleSystemFlowList
                    Case KindOfCurveView.Frequency
                        Return aTherapy.FrequencyList
                    Case KindOfCurveView.TidalVolume
                        Return aTherapy.TidalVolumeList
                End Select
            End If
            Return New ArrayList
        End Function

        ''' <summary>
        ''' Appends points for one live sample to the first inner list of realtimeValueList,
        ''' creating that list on first use. Out-of-range and standby samples are not drawn; they
        ''' are remembered per curve so the next drawn sample can rise from the bound. A time gap
        ''' longer than TimeLimitForEZMvalues starts a new segment.
        ''' </summary>
        Private Sub addRealtimeCurveValue(ByVal realtimeValueList As IList, ByVal newRealtimeEntry As Object, ByVal aCurveView As KindOfCurveView)
            Dim compareData As Single
            Dim curveValuesList As IList
            Dim lastDataSet As DataSet
            Dim isRealTimeValueDifferentToLast As Boolean
            Dim currentRealTimeValueTime As DateTime
            Dim dataMaxMargin As Single
            Dim dataMinMargin As Single

            Try
                If realtimeValueList.Count = 0 Then
                    realtimeValueList.Add(New ArrayList)
                End If
                curveValuesList = realtimeValueList(0)
                ' A null sample still creates the inner list, so the caller's list is never left
                ' empty.
                If newRealtimeEntry Is Nothing Then
                    Return
                End If

                compareData = 0
                ' Only pressure, the two flows and relative breath volume are read from
                ' RCIRealtimeData, and every other curve kind keeps 0. A CIParameter always
                ' supplies its pressure, whichever curve is asked for.
                If TypeOf newRealtimeEntry Is RCIRealtimeData Then
                    Select Case aCurveView
                        Case KindOfCurveView.Pressure
                            compareData = CType(newRealtimeEntry, RCIRealtimeData).DisplayPressureInPascal / 100
                        Case KindOfCurveView.BreathFlow
                            compareData = CType(newRealtimeEntry, RCIRealtimeData).BreathFlow
                        Case KindOfCurveView.SystemFlow
                            compareData = CType(newRealtimeEntry, RCIRealtimeData).SystemFlow
                        Case KindOfCurveView.RelativeBreathVolume
                            'model is mode FPAP
                            If (DeviceModel.getInstance().CurrentDevice.selectedMode = DeviceMode.FPAP.Value) Then
                                Return
                            End If
                            compareData = CType(newRealtimeEntry, RCIRealtimeData).RelativeBreathVolume
                        Case Else
                            'nothing to do
                    End Select
                ElseIf TypeOf newRealtimeEntry Is CIParameter Then
                    compareData = CType(newRealtimeEntry, CIParameter).DisplayPressureInPascal / 100
                End If

                ' Implicit conversion to CIRealtimeData for the timestamp and standby flag. An
                ' entry of another type throws here and is only logged.
                Dim realtimeValue As CIRealtimeData = newRealtimeEntry
                Dim curveRange As Range = getCurveRange(aCurveView)

                lastDataSet = Nothing
                If curveValuesList.Count > 0 Then
                    lastDataSet = curveValuesList(curveValuesList.Count - 1)
                End If

                isRealTimeValueDifferentToLast = False
                ' After an omitted sample, the gap is measured from that sample's time rather than
                ' from the last drawn point. A gap larger than TimeLimitForEZMvalues milliseconds
                ' marks the new sample as the start of a new segment.
                If WasLastEzmValueOmitted(aCurveView) Then
                    currentRealTimeValueTime = getLastOmittedEzmValue(aCurveView).TimeStamp
                    Dim span As TimeSpan = realtimeValue.Time.Subtract(currentRealTimeValueTime)
                    Dim lastPointDistance As Double = span.TotalMilliseconds
                    If lastPointDistance > TimeLimitForEZMvalues Then
                        isRealTimeValueDifferentToLast = True
                    End If
                ElseIf (Not lastDataSet Is Nothing) Then
                    Dim span As TimeSpan = realtimeValue.Time.Subtract(lastDataSet.TimeStamp)
                    Dim lastPointDistance As Double = span.TotalMilliseconds
                    If lastPointDistance > TimeLimitForEZMvalues Then
                        isRealTimeValueDifferentToLast = True
                    End If
                End If

                Dim curveMargin As Margin = getValueRange(aCurveView)
                ' Flows report their full range maximum. Other curves report the sample only when
                ' it exceeds the current maximum; otherwise dataMaxMargin stays 0, which the
                ' widening check ignores unless the stored maximum is below 0.
                If aCurveView = KindOfCurveView.BreathFlow Or aCurveView = KindOfCurveView.SystemFlow Then
                    dataMaxMargin = curveRange.Max
                ElseIf compareData > curveMargin.Max Then
                    dataMaxMargin = compareData
                End If
                ' The maximum passed on is clamped to the range maximum, so an out-of-range spike
                ' never stretches the chart range.
                If compareData > curveRange.Max Then
                    dataMaxMargin = curveRange.Max
                End If
                dataMinMargin = curveRange.Min
                updateCurveDataRange(aCurveView, dataMaxMargin, dataMinMargin)

                If isValueInRange(aCurveView, compareData) Then
                    ' A standby sample is handled like an omitted one: it is remembered and not
                    ' drawn.
                    If realtimeValue.IsStandby Then
                        setLastValueAsOmitted(aCurveView, True)
                        setLastOmittedEzmValue(New DataSet(compareData, realtimeValue.Time, aCurveView, PointInfo.Middle))
                        Return
                    End If

                    If WasLastEzmValueOmitted(aCurveView) Then
                        Dim lastEzmOmittedValue As Single = getLastOmittedEzmValue(aCurveView).Value

                        ' Returning from below the range within the time limit draws a vertical
                        ' rise from Min to the value at the sample's time. After a longer gap the
                        ' value simply starts a new segment.
                        If lastEzmOmittedValue < curveRange.Min And Not isRealTimeValueDifferentToLast Then
                            curveValuesList.Add(New DataSet(Convert.ToSingle(curveRange.Min), realtimeValue.Time, aCurveView, PointInfo.Starting))
                            curveValuesList.Add(New DataSet(compareData, realtimeValue.Time, aCurveView, PointInfo.Ending))
                        ElseIf lastEzmOmittedValue > curveRange.Max And Not isRealTimeValueDifferentToLast Then
                            curveValuesList.Add(New DataSet(Convert.ToSingle(curveRange.Max), realtimeValue.Time, aCurveView, PointInfo.Starting))
                            curveValuesList.Add(New DataSet(compareData, realtimeValue.Time, aCurveView, PointInfo.Ending))
                        Else
                            curveValuesList.Add(New DataSet(compareData, realtimeValue.Time, aCurveView, PointInfo.Starting))
                        End If
                        setLastValueAsOmitted(aCurveView, False)
                    Else
                        ' Continuing a segment: the old Ending is demoted to Middle. If the value
                        ' changed, a point holding the old value at the new time makes a
                        ' flat-then-vertical step. For example, last point 12 and new value 14 add
                        ' (12, t) and then (14, t).
                        If (lastDataSet IsNot Nothing) And Not isRealTimeValueDifferentToLast Then
                            If lastDataSet.PointInfo = PointInfo.Ending Then
                                lastDataSet.PointInfo = PointInfo.Middle
                            End If

                            If compareData <> lastDataSet.Value Then
                                curveValuesList.Add(New DataSet(lastDataSet.Value, realtimeValue.Time, aCurveView, PointInfo.Middle))
                            End If
                        End If

                        If Not isRealTimeValueDifferentToLast Then
                            ' The very first point of the list is marked Starting; later
                            ' continuing points are marked Ending.
                            curveValuesList.Add(New DataSet(compareData, realtimeValue.Time, aCurveView, CType(IIf(curveValuesList.Count = 0, PointInfo.Starting, PointInfo.Ending), PointInfo)))
                        Else
                            curveValuesList.Add(New DataSet(compareData, realtimeValue.Time, aCurveView, PointInfo.Starting))
                        End If
                    End If
                Else
                    ' Leaving the range from a drawn segment within the time limit closes that
                    ' segment with a point on the crossed bound, at the last point's timestamp.
                    ' Nothing is added when the previous sample was already omitted.
                    If (lastDataSet IsNot Nothing) And (Not WasLastEzmValueOmitted(aCurveView)) And Not isRealTimeValueDifferentToLast Then
                        If lastDataSet.PointInfo = PointInfo.Ending Then
                            lastDataSet.PointInfo = PointInfo.Middle
                        End If

                        If compareData < curveRange.Min Then
                            curveValuesList.Add(New DataSet(Convert.ToSingle(curveRange.Min), lastDataSet.TimeStamp, aCurveView, PointInfo.Ending))
                        ElseIf curveRange.Max < compareData Then
                            curveValuesList.Add(New DataSet(Convert.ToSingle(curveRange.Max), lastDataSet.TimeStamp, aCurveView, PointInfo.Ending))
                        End If
                    End If
                    setLastValueAsOmitted(aCurveView, True)
                    setLastOmittedEzmValue(New DataSet(compareData, realtimeValue.Time, aCurveView, PointInfo.Middle))
                End If
            Catch e As Exception
                log.ErrorFormat("error while prepare visual realtime values list, err: {0}, stack: {1}", e.Message, e.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Per-curve memory of the last sample that was not drawn, read only after
        ''' WasLastEzmValueOmitted returns True for that curve.
        ''' </summary>
        Private Function getLastOmittedEzmValue(ByVal aCurveView As KindOfCurveView) As DataSet
            Return CType(m_lastOmittedEzmValues(aCurveView), DataSet)
        End Function

        Private Sub setLastOmittedEzmValue(ByVal ezmValue As DataSet)
            ' Stored under the DataSet's own DataType, which addRealtimeCurveValue always sets to
            ' the curve being processed.
            m_lastOmittedEzmValues.Item(ezmValue.DataType) = ezmValue
        End Sub

        Private Function WasLastEzmValueOmitted(ByVal aCurveView As KindOfCurveView) As Boolean
            Return CType(m_haveEzmDataOmitted(aCurveView), Boolean)
        End Function

        Private Sub setLastValueAsOmitted(ByVal aCurveView As KindOfCurveView, ByVal omitted As Boolean)
            m_haveEzmDataOmitted.Item(aCurveView) = omitted
        End Sub

        ''' <summary>
        ''' Builds event bars from live samples, one bar kind per call. It returns the current
        ''' sample's time, which the caller passes back as PreviousRealtimeEntryTime on the next
        ''' call. It returns DateTime.MinValue for a null sample, and also after a logged exception,
        ''' because that is the default Date value.
        ''' </summary>
        Private Function addRealtimeBarValue(ByVal realtimeValueList As IList, ByVal currentRealtimeEntry As Object, _
                                             ByVal realTimeDataType As BarViewDataRefinement, ByVal PreviousRealtimeEntryTime As DateTime) As DateTime
            Try
                If currentRealtimeEntry Is Nothing Then
                    Return DateTime.MinValue
                End If
                Dim existingBarDiagramData As BarDiagramData = Nothing
                If realtimeValueList.Count = 0 Then
                    realtimeValueList.Add(New ArrayList)
                End If
                Dim dataOfCurve As IList = realtimeValueList(0)
                If dataOfCurve.Count > 0 Then
                    existingBarDiagramData = dataOfCurve(dataOfCurve.Count - 1)
                End If

                Dim isFault As Boolean = False
                Dim sumTime As Boolean = False
                Dim missingCurveValue As Boolean = False
                ' A gap longer than TimeLimitForEZMvalues between two samples means samples are
                ' missing. No bar is created or extended for this sample, but its time is still
                ' returned.
                Dim elapsedTimeBetweenTwoRealtimevalues As Double = CType(currentRealtimeEntry, CIRealtimeData).Time.Subtract(PreviousRealtimeEntryTime).TotalMilliseconds
                If elapsedTimeBetweenTwoRealtimevalues > TimeLimitForEZMvalues Then
                    missingCurveValue = True
                End If
                If Not existingBarDiagramData Is Nothing Then
                    ' The last bar can be continued only if it was created or extended at the
                    ' previous sample's time. A sample without the event leaves TimeUntil behind,
                    ' so the next event sample opens a new bar.
                    If DateTime.Compare(existingBarDiagramData.TimeRange.TimeUntil, PreviousRealtimeEntryTime) = 0 Then
                        sumTime = True
                    End If
                End If
                ' this section is critical as it builds the bars with adjacent TimeUntil = TimeFrom

                If Not (missingCurveValue) And DeviceModel.getInstance.CurrentDevice.IsBlowerRunning Then
                    ' Bars change only while the current device's blower is running.
                    Select Case realTimeDataType
                        Case BarViewDataRefinement.Mode
                            ' Mode is always treated as active. A new mode bar starts when there
                            ' is nothing to continue or when the selected mode differs from the
                            ' last bar's mode; otherwise the last bar is extended below.
                            isFault = True
                            Dim stateChanged As Boolean = False
                            If sumTime Then
                                ' Relies on every bar in a Mode list being a BarDiagramModeData.
                                Dim currentMode As Byte = CType(existingBarDiagramData, BarDiagramModeData).Mode.Value
                                stateChanged = currentMode <> DeviceModel.getInstance.CurrentDevice.selectedMode
                            End If
                            ' not sumTime | state changed
                            If (Not sumTime Or stateChanged) Then
                                dataOfCurve.Add(New BarDiagramModeData(DeviceModel.getInstance.CurrentDevice.selectedMode, New TimeRange(CType(currentRealtimeEntry, CIRealtimeData).Time, CType(currentRealtimeEntry, CIRealtimeData).Time), realTimeDataType, Me))
                            End If

                        Case Else
                            ' Each bar kind maps to one flag of RCIRealtimeData. Resistance is
                            ' active when either breath resistance or prevention is flagged. A
                            ' CIParameter can only produce Leckage bars.
                            If TypeOf (currentRealtimeEntry) Is RCIRealtimeData Then
                                Select Case realTimeDataType
                                    Case BarViewDataRefinement.Resistance
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsBreathResistance Then
                                            isFault = True
                                        End If
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsPrevention Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.CommonArtefact
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsCommonArtefact Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.Snoring
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsSnoreIncreased Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.Alignment
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsAlignment Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.BasePressure
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsBasePressureOn Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.Leckage
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsLeckageIncreased Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.Hyperventilation
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsHyperventilationOn Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.ObstructiveHypopnoe
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsFlattening Then
                                            isFault = True
                                        End If

                                    Case BarViewDataRefinement.MouthExpiration
                                        If CType(currentRealtimeEntry, RCIRealtimeData).IsMouthExpirationOn Then
                                            isFault = True
                                        End If
                                End Select
                            ElseIf TypeOf (currentRealtimeEntry) Is CIParameter Then
                                Select Case realTimeDataType
                                    Case BarViewDataRefinement.Leckage
                                        If CType(currentRealtimeEntry, CIParameter).IsLeckageIncreased Then
                                            isFault = True
                                        End If

                                End Select
                            End If

                            If Not sumTime And isFault Then
                                ' A new bar starts with zero length at the sample's time and grows
                                ' through later extensions.
                                dataOfCurve.Add(New BarDiagramData(New TimeRange(CType(currentRealtimeEntry, CIRealtimeData).Time, CType(currentRealtimeEntry, CIRealtimeData).Time), realTimeDataType, Me))
                            End If
                    End Select

                    ' On a mode change the old bar is also extended to this sample's time, so it
                    ' ends exactly where the new bar begins.
                    If sumTime And isFault And (Not existingBarDiagramData Is Nothing) Then
                        existingBarDiagramData.TimeRange.TimeUntil = CType(currentRealtimeEntry, CIRealtimeData).Time
                    End If
                End If

                Return CType(currentRealtimeEntry, CIRealtimeData).Time
            Catch UNavEx As Exception
                log.ErrorFormat("error in Method addRealtimeBarValue " & UNavEx.ToString, UNavEx.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Fills m_curveRanges with one extreme-valued margin for each KindOfCurveView name. The
        ''' list index therefore equals the enum's position, which getValueRange and
        ''' setCurveDataRange rely on.
        ''' </summary>
        Private Sub setCurveRangesToDefault()
            Try
                m_curveRanges.Clear()
                Dim curveViews() As String = System.Enum.GetNames(GetType(KindOfCurveView))
                For index As Integer = 0 To curveViews.GetLength(0) - 1
                    m_curveRanges.Add(New Margin(Single.MaxValue, Single.MinValue))
                Next
            Catch e As Exception
                log.ErrorFormat("Error in Method setCurveRangesToDefault " & e.ToString(), e.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Writes are silently skipped until setCurveRangesToDefault has filled the list.
        ''' </summary>
        Private Sub setCurveDataRange(ByVal aCurveView As KindOfCurveView, ByVal aMargin As Margin)
            Try
                If m_curveRanges.Count > 0 Then
                    m_curveRanges(aCurveView) = aMargin
                End If
            Catch e As Exception
                log.ErrorFormat("error in method setCurveDataRange " & e.ToString, e.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the unit text for a curve from UNITS_LIST. For pressure, the unit saved in the
        ''' device parameters replaces it when those parameters exist and the PressureUnit index is
        ''' not -1. On an exception, the value assigned before the failure is returned.
        ''' </summary>
        Private Shared Function getCurveUnit(ByVal curve As KindOfCurveView) As String
            Try
                Dim actualUnit As Integer

                getCurveUnit = UNITS_LIST(curve)

                If curve = KindOfCurveView.Pressure Then
                    If Device.DevicePara IsNot Nothing Then
                        If ParaNames.PressureUnit <> -1 Then
                            actualUnit = CInt(Device.DevicePara(ParaNames.PressureUnit).Saved)
                            getCurveUnit = ViewUtils.getUnitString(actualUnit)
                        End If
                    End If
                End If

            Catch ex As Exception
                log.ErrorFormat("Error in method getCurveUnit " & ex.ToString, ex.StackTrace)
            End Try
        End Function

#End Region

    End Class
End Namespace
