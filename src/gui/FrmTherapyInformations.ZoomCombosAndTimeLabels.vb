' Manages the time axis and zoom of the therapy diagram panel, and paints its time labels, grid
' lines, empty curve frames and mouse hint. The visible window is fixed by three values: the zoom
' span cached in m_ROITimeSize, the grid step in m_currentSmallTimeStepSize, and the scrollbar
' value. Its left edge is the day start plus the scrollbar value times the step, and it is as wide
' as the zoom span. InititalizeBeforeShowing rebuilds the day list, the day combo and the zoom
' combo, sets zoom and step, then lays out and paints. The paint methods draw into the shared
' m_imageBuffer, which paintMouseHint copies onto the panel before it draws the hint over it.
Imports ObdeRa.devicelog
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports Tools
Imports ObdeRa.language
Imports System.Drawing.Drawing2D
Imports ObdeRa.commands
Imports Microsoft.Win32
Imports ObdeRa.tasks

Namespace gui
Partial Public Class FrmTherapyInformations
    Inherits System.Windows.Forms.Form

    'colors for diagramm

    'time interval from left to right end of diagramms

#Region "viewmodel"
    'size of a hour-text : "00:00"

    'holds the whole view definition like the depending views with their sizes and position informations

#End Region

#Region "GUI_VarLanguage"
#End Region

#Region "InitializeDiagramConstantValues"
    ''' <summary>
    ''' Returns the time at the left edge of the visible window: the current day's start plus the
    ''' scrollbar value times the small step. For example, a scrollbar value of 3 with a 10 minute
    ''' step gives day start + 30 minutes. Without a current day it returns 12:00 on the default
    ''' DateTime date. If an exception is caught, the error is logged and the function falls through
    ''' to its default return value.
    ''' </summary>
    Public Function getCurrentLeftTimeEdge() As DateTime
        Dim emptyDate As DateTime
        Try
            Return If(Me.CurrentTherapyDay IsNot Nothing, Me.CurrentTherapyDay.Start.AddTicks(Me.scrollBar_Therapy.Value * Me.CurrentSmallTimeStepSize.Ticks), New DateTime(emptyDate.Year, emptyDate.Month, emptyDate.Day, 12, 0, 0))
        Catch exp As Exception
            log.ErrorFormat("Error in function getCurrentLeftTimeEdge, err: {0}, stack: {1}", exp.Message, exp.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Converts a time cursor into a scrollbar value counted in small steps from the current day's
    ''' start. A cursor outside that day leaves the value at 0. A cursor closer to the day's end
    ''' than one zoom span is pulled back so the window ends exactly at the day's end. For example,
    ''' with a 2 hour zoom and a 10 minute step this gives 22 hours, which is value 132.
    ''' </summary>
    Private Function getScrollValueTo(ByVal timeCursor As DateTime) As Integer
        Dim currentCursorToTime As DateTime
        Dim firstTherapyDayTime As DateTime
        Dim secondTherapyDayTime As DateTime
        firstTherapyDayTime = CurrentTherapyDay.Start
        secondTherapyDayTime = firstTherapyDayTime.AddDays(1)
        currentCursorToTime = firstTherapyDayTime
        ' Both bounds are inclusive, so a cursor exactly at the next day's start still counts as
        ' inside this day.
        If (firstTherapyDayTime <= timeCursor And timeCursor <= secondTherapyDayTime) Then
            If (secondTherapyDayTime.Subtract(timeCursor).Ticks < Me.CurrentROItimeSize.Ticks) Then
                currentCursorToTime = secondTherapyDayTime.Subtract(Me.CurrentROItimeSize)
            ElseIf (timeCursor.Ticks Mod Me.CurrentSmallTimeStepSize.Ticks = 0) Then
                currentCursorToTime = timeCursor
            Else
                ' Floors the cursor to the step grid measured from the day start. With a 10 minute
                ' step and the cursor at start + 25 min, the loop stops at i = 3 (start + 30 min
                ' is past the cursor), so i - 1 = 2 selects start + 20 min.
                Dim i As Integer
                i = 0
                While (firstTherapyDayTime.AddTicks(i * Me.CurrentSmallTimeStepSize.Ticks) <= timeCursor)
                    i += 1
                End While
                currentCursorToTime = firstTherapyDayTime.AddTicks((i - 1) * Me.CurrentSmallTimeStepSize.Ticks)
            End If
        End If
        ' Dividing a Long by a Long with "/" yields a Double, and CInt rounds it to the nearest
        ' integer; for cursors already on the grid the quotient is exact.
        Return CInt(currentCursorToTime.Subtract(firstTherapyDayTime).Ticks / Me.CurrentSmallTimeStepSize.Ticks)
    End Function

    ''' <summary>
    ''' Disposes and drops the off-screen bitmap. After this, paintMouseHint returns early until a
    ''' new buffer is assigned, and the other paint methods fail on Graphics.FromImage, which is
    ''' caught and logged.
    ''' </summary>
    Private Sub clearBufferImage()
        If Me.m_imageBuffer IsNot Nothing Then
            Me.m_imageBuffer.Dispose()
        End If
        Me.m_imageBuffer = Nothing
    End Sub

    ''' <summary>
    ''' Visible time span of the diagram. A zero cached value is reloaded from the zoom combo's
    ''' selected value, so assigning TimeSpan.Zero to m_ROITimeSize makes the next read take the
    ''' combo's current selection.
    ''' </summary>
    Public ReadOnly Property CurrentROItimeSize() As System.TimeSpan
        Get
            If m_ROITimeSize.Ticks = 0 Then
                m_ROITimeSize = Me.comboZoom.SelectedValue
            End If
            Return m_ROITimeSize
        End Get
    End Property

    ''' <summary>
    ''' Grid and label step. It changes only through setCurrentSmallTimeStepSize, so code that
    ''' changes m_ROITimeSize must call that method to keep the two consistent.
    ''' </summary>
    Public ReadOnly Property CurrentSmallTimeStepSize() As System.TimeSpan
        Get
            Return Me.m_currentSmallTimeStepSize
        End Get
    End Property

    ''' <summary>
    ''' Most time steps (grid lines and time labels) shown in the visible time range.
    ''' </summary>
    Private Const MAX_TIME_STEPS_IN_VIEW As Integer = 12

    ''' <summary>
    ''' Sets the step of the time grid and labels for the current zoom (CurrentROItimeSize): the
    ''' smallest of m_possibleSmallTimeStepSizes (in TimeStepSizeSelector order) that divides the
    ''' visible range into at most MAX_TIME_STEPS_IN_VIEW steps, else the largest. For example
    ''' 1 minute gives 10 seconds, 30 minutes 5 minutes, 2 hours 10 minutes and 8 hours 1 hour.
    ''' </summary>
    Private Sub setCurrentSmallTimeStepSize()
        Try
            Dim roiTimeSize As TimeSpan = Me.CurrentROItimeSize
            ' Used when no step size in the loop is large enough for the current span.
            Dim selectedStep As TimeStepSizeSelector = TimeStepSizeSelector.OneHour
            ' Enum.GetValues returns the members in ascending order of their underlying values,
            ' and the loop keeps the first member whose step fits.
            For Each aStep As TimeStepSizeSelector In [Enum].GetValues(GetType(TimeStepSizeSelector))
                Dim stepSize As TimeSpan = m_possibleSmallTimeStepSizes(aStep)
                ' A step fits when the span covers at most 12 such steps. For example, a 2 hour
                ' span (120 min) fits a 10 minute step exactly, because 10 × 12 = 120.
                If roiTimeSize.Ticks <= stepSize.Ticks * MAX_TIME_STEPS_IN_VIEW Then
                    selectedStep = aStep
                    Exit For
                End If
            Next
            ' If the lookup or the loop throws, this assignment is skipped and the previous step
            ' size stays in effect.
            m_currentSmallTimeStepSize = m_possibleSmallTimeStepSizes(selectedStep)
        Catch exp As Exception
            log.ErrorFormat("error while set small time step size, error: {0}, stackTrace: {1}", exp.Message, exp.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Smallest height for a curve view: two text lines plus 16 pixels. For example, a line height
    ''' of 13 gives 42.
    ''' </summary>
    Private ReadOnly Property MinimalCurveViewHeight() As Single
        Get
            Return m_lineHeight * 2 + 16
        End Get
    End Property

    ''' <summary>
    ''' Rebinds the zoom combo to the zoom values allowed in realtime mode, but only when their
    ''' count differs from the current item count. A list of the same length with different entries
    ''' is therefore not rebound.
    ''' </summary>
    Private Sub updateZoomComboForRealtime()
        Dim zoomValues As ZoomTimeEntry() = Me.getRealtimeZoomValues()
        With Me.comboZoom
            If (.Items.Count <> zoomValues.Length) Then
                ' The change handler is detached while the data source and index change, so
                ' rebinding does not run comboZoom_SelectedIndexChanged.
                ' setZoomComboDefaultIndexForRealtime sets the zoom and step directly instead.
                RemoveHandler Me.comboZoom.SelectedIndexChanged, AddressOf comboZoom_SelectedIndexChanged
                .DataSource = zoomValues
                .DisplayMember = "Text"
                .ValueMember = "Value"
                Me.setZoomComboDefaultIndexForRealtime()
                AddHandler Me.comboZoom.SelectedIndexChanged, AddressOf comboZoom_SelectedIndexChanged
            End If
        End With
    End Sub


    ''' <summary>
    ''' Builds the realtime zoom choices. It takes the leading entries of m_zoomValues up to the
    ''' span from the current day's start to the last realtime time. That span is never allowed
    ''' below the largest realtime zoom value. Without a current day, or if an exception occurs
    ''' before the array is rebuilt, it returns m_zoomValueRealtime unchanged.
    ''' </summary>
    Private Function getRealtimeZoomValues() As ZoomTimeEntry()
        Dim validZoomValues As ZoomTimeEntry() = m_zoomValueRealtime
        Try
            If Me.CurrentTherapyDay IsNot Nothing Then
                Dim realtimeDay As DateTime = Me.getLastRealtimeTime()
                Dim diffDayRealtimeToEventDay As TimeSpan = realtimeDay.Subtract(Me.CurrentTherapyDay.Start)
                Dim lastZoomValue As ZoomTimeEntry = m_zoomValueRealtime(m_zoomValueRealtime.Length - 1)
                Dim lastRealtimeZoomValue As TimeSpan = lastZoomValue.Value
                ' Raises a short span to the floor. For example, 20 minutes of realtime data with
                ' a largest realtime zoom of 1 hour is treated as 1 hour.
                If (diffDayRealtimeToEventDay < lastRealtimeZoomValue) Then
                    diffDayRealtimeToEventDay = lastRealtimeZoomValue
                End If
                Dim zoomList As New ArrayList
                ' Stops at the first entry that is too large, so only a leading run of
                ' m_zoomValues is kept. With values 1 min, 30 min, 2 h, 8 h and a 3 hour span, the
                ' result is 1 min, 30 min, 2 h.
                For Each entry As ZoomTimeEntry In m_zoomValues
                    If entry.Value <= diffDayRealtimeToEventDay Then
                        zoomList.Add(entry)
                    Else
                        Exit For
                    End If
                Next
                ' If no entry qualifies, ReDim to -1 yields an empty array.
                ReDim validZoomValues(zoomList.Count - 1)
                zoomList.CopyTo(validZoomValues)
            End If
        Catch exp As Exception
            log.ErrorFormat("error while get realtime zoom values, err: {0}, stack: {1}", exp.Message, exp.StackTrace)
        End Try
        Return validZoomValues
    End Function

    ''' <summary>
    ''' Selects the second zoom entry (index 1) as the realtime default. Because the caller has
    ''' detached the change handler, it stores that entry's span in m_ROITimeSize and recomputes the
    ''' step itself.
    ''' </summary>
    Private Sub setZoomComboDefaultIndexForRealtime()
        If Me.comboZoom.Items.Count > 0 Then
            Dim zoomValues As ZoomTimeEntry() = Me.comboZoom.DataSource
            Me.comboZoom.SelectedIndex = 1
            Dim firstEntry As ZoomTimeEntry = zoomValues(1)
            m_ROITimeSize = firstEntry.Value
            Me.setCurrentSmallTimeStepSize()
        End If
    End Sub

    ''' <summary>
    ''' Binds the full zoom list and selects its last entry, with the change handler detached so no
    ''' event fires. It sets m_ROITimeSize directly but leaves the step size alone; in the no-day
    ''' branch of InititalizeBeforeShowing, setCurrentSmallTimeStepSize is called afterwards.
    ''' </summary>
    Private Sub initZoomComboForTherapy()
        RemoveHandler Me.comboZoom.SelectedIndexChanged, AddressOf comboZoom_SelectedIndexChanged
        With Me.comboZoom
            .DataSource = m_zoomValues
            .DisplayMember = "Text"
            .ValueMember = "Value"
        End With
        Me.comboZoom.SelectedIndex = m_zoomValues.GetLength(0) - 1
        AddHandler Me.comboZoom.SelectedIndexChanged, AddressOf comboZoom_SelectedIndexChanged
        Dim highestZoomValueEntry As ZoomTimeEntry = m_zoomValues(m_zoomValues.GetLength(0) - 1)
        m_ROITimeSize = highestZoomValueEntry.Value
    End Sub

    ''' <summary>
    ''' Fills the day combo with one date string per entry of m_selectedTherapyDaysList, in list
    ''' order, so combo indices match list indices.
    ''' </summary>
    Private Sub initTherapyDayCombo()
        Dim newCombo As ComboBox = Me.comboTherapyDays
        newCombo.Items.Clear()
        For Each day As TherapyDay In Me.m_selectedTherapyDaysList
            newCombo.Items.Add(day.Start.ToString("dd.MM.yyyy"))
        Next
    End Sub

    ''' <summary>
    ''' Loads the resource strings first because layoutView assigns them to labels and buttons. It
    ''' then initializes data, zoom and paint state before the form is shown.
    ''' </summary>
    Public Sub showView()
        log.DebugFormat("select view 'Data and Events'")
        Me.getCurrentResourceStrings()
        Me.layoutView()
        Me.Activate()
        Me.InititalizeBeforeShowing()
        Me.Show()
    End Sub

    Private Sub layoutView()
        Me.lblDay.Text = m_textTherapyDay
        ' Right-aligns the day label 5 pixels left of btnFirstTherapy whenever its text overlaps
        ' the button or leaves a larger gap. For example, a button at X = 200 and a label 60
        ' pixels wide put the label at X = 135.
        If ((Me.lblDay.Location.X + Me.lblDay.Width) > Me.btnFirstTherapy.Location.X) Or (Me.btnFirstTherapy.Location.X - (Me.lblDay.Location.X + Me.lblDay.Width) > 5) Then
            Me.lblDay.Location = New Point(Me.btnFirstTherapy.Location.X - Me.lblDay.Width - 5, Me.lblDay.Location.Y)
        End If
        Me.lblZoom.Text = m_textZoom
        ' The button caption toggles between stop and run depending on whether the realtime
        ' requester is running.
        Me.btnEzm.Text = Convert.ToString(IIf(DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning, m_textStopEzm, m_textRunEzm))
        Me.BtnEventThreshold.Text = Me.m_textShowEventLimitSettings
        ' The event threshold button and its label appear only when two conditions hold. The
        ' device must record therapy data or be an SD source, and it must be online or FileVersion
        ' must be positive; otherwise both are hidden.
        If (DeviceModel.getInstance.CurrentDevice.CanTherapyDataRecording) Or (DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device) Then
            If (DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE) Or (Deklarationen.FileVersion > 0) Then
                Me.BtnEventThreshold.Visible = True
                Me.LblEventLimits.Visible = True
            Else
                Me.BtnEventThreshold.Visible = False
                Me.LblEventLimits.Visible = False
            End If
        Else
            Me.BtnEventThreshold.Visible = False
            Me.LblEventLimits.Visible = False
        End If
        Me.actualizeEventLimitLabel()
    End Sub

    ''' <summary>
    ''' Shows the event limit text for the zero-minute and ten-minute filter modes; every other mode
    ''' clears the label.
    ''' </summary>
    Private Sub actualizeEventLimitLabel()
        Select Case DeviceLogs.EventFilterMode
            Case EnumEventTimeFilter.ZeroMinutes
                Me.LblEventLimits.Text = m_textCurEventLimitSettingsZero
            Case EnumEventTimeFilter.TenMinutes
                Me.LblEventLimits.Text = m_textCurEventLimitSettingsTen
            Case EnumEventTimeFilter.BeginFiveMinutes
                Me.LblEventLimits.Text = ""
            Case Else
                Me.LblEventLimits.Text = ""
        End Select
    End Sub

    Public Sub InititalizeBeforeShowing()
        Dim curTherapyDayIndex As Integer
        Try
            ' In realtime mode the day list and zoom are left as they are, and only a repaint is
            ' done.
            If IsRealtimeViewActivated Then
                Me.paintAllViews()
                Return
            End If
            Me.prepareSelectedTherapieDaysList()
            Me.initTherapyDayCombo()
            ' A cursor of -1 means no day is selected yet, so the last day in the list is chosen.
            ' An already selected day keeps its position only if it is still in the rebuilt list.
            ' With an empty list the cursor becomes Count - 1 = -1.
            If Me.CurTherapyDaysCursor <> -1 Then
                If Me.CurrentTherapyDay IsNot Nothing Then
                    curTherapyDayIndex = Me.m_selectedTherapyDaysList.IndexOf(Me.CurrentTherapyDay)
                    If curTherapyDayIndex <> -1 Then
                        Me.CurTherapyDaysCursor = curTherapyDayIndex
                    Else
                        Me.CurTherapyDaysCursor = Me.m_selectedTherapyDaysList.Count - 1
                    End If
                Else
                    Me.CurTherapyDaysCursor = Me.m_selectedTherapyDaysList.Count - 1
                End If
            Else
                Me.CurTherapyDaysCursor = Me.m_selectedTherapyDaysList.Count - 1
            End If
            ' With a day, the zoom combo starts at its last entry and zoomToTherapyDaysRange
            ' adjusts the window. Without one, the curves are reset and the cached span is cleared
            ' so it is reloaded from the combo before the step is computed.
            If Me.CurrentTherapyDay IsNot Nothing Then
                Me.prepareDiagramDataLists()
                Me.initZoomComboForTherapy()
                Me.zoomToTherapyDaysRange()
            Else
                Me.setCurveRangesToDefault()
                Me.clearDiagramDataLists()
                Me.initZoomComboForTherapy()
                m_ROITimeSize = System.TimeSpan.Zero
                Me.determineCenteredTimeCursor()
                Me.setCurrentSmallTimeStepSize()
            End If
            ' The view definition is built before layout, and layout happens before painting,
            ' because the paint methods read positions and sizes from m_definition.
            Me.initializeViewDefinition()
            Me.LayoutDiagramView()
            Me.paintAllViews()
        Catch exp As Exception
            log.ErrorFormat("Error in eventhandler FrmTherapyInformations_Activated " + exp.ToString, exp.StackTrace)
        End Try
    End Sub

#End Region

#Region "paint"

    ''' <summary>
    ''' Draws the time labels along the bottom of the panel into m_imageBuffer, one label per grid
    ''' line drawn by paintTimeLines. The loop from the left edge to left edge + span is inclusive
    ''' at both ends. For example, a 2 hour span with a 10 minute step gives 13 labels.
    ''' </summary>
    Private Sub paintTimeLabels()
        Dim myBrush As New SolidBrush(Color.Black)
        Dim g As Graphics = Nothing
        Dim labelFont As Font = Nothing
        Try
            g = Graphics.FromImage(Me.m_imageBuffer)

            Dim diagramXPos As Single
            Dim timeYPos As Single
            Dim timeXPos As Single
            Dim xTimeOffset As Single
            Dim labelFontFamily As FontFamily
            diagramXPos = Me.getDiagramLeftXPos()
            timeYPos = Me.pnlTherapyInformations.Height - Me.m_hourTextSize.Height - 5
            xTimeOffset = Me.getXTimeOffset(Me.CurrentSmallTimeStepSize)
            labelFontFamily = New FontFamily("Arial")
            labelFont = New Font(labelFontFamily, 8, FontStyle.Regular)

            Dim textSizeTemp As SizeF
            ' A tick is 100 ns, so 10^7 × 60 ticks is one minute. Steps shorter than a minute are
            ' shown with seconds.
            If Me.CurrentSmallTimeStepSize.Ticks < (10 ^ 7) * 60 Then
                textSizeTemp = g.MeasureString("12:00:00", labelFont)
                timeXPos = textSizeTemp.Width
            Else
                textSizeTemp = g.MeasureString("12:00", labelFont)
                timeXPos = textSizeTemp.Width
            End If

            ' Starting at 8 pt, the font shrinks 1 pt at a time until a sample label is narrower
            ' than the step spacing minus 5 pixels, so neighbouring labels do not touch.
            While timeXPos > xTimeOffset - 5
                labelFont.Dispose()
                labelFont = New Font(labelFontFamily, labelFont.Size - 1, FontStyle.Regular)
                If Me.CurrentSmallTimeStepSize.Ticks < (10 ^ 7) * 60 Then
                    textSizeTemp = g.MeasureString("12:00:00", labelFont)
                    timeXPos = textSizeTemp.Width
                Else
                    textSizeTemp = g.MeasureString("12:00", labelFont)
                    timeXPos = textSizeTemp.Width
                End If
            End While

            Dim startTime As DateTime
            startTime = Me.getCurrentLeftTimeEdge()

            Dim endTime As DateTime
            endTime = startTime.AddTicks(Me.CurrentROItimeSize.Ticks)

            Dim textTime As String

            ' A zero or negative step would never advance startTime, so drawing stops here before
            ' the loop.
            If (Me.CurrentSmallTimeStepSize.Ticks <= 0) Then Exit Sub
            While (startTime.Ticks <= endTime.Ticks) And Not (Me.CurrentSmallTimeStepSize.Ticks = 0)
                If Me.CurrentSmallTimeStepSize.Ticks < (10 ^ 7) * 60 Then
                    textTime = startTime.ToString("HH:mm:ss")
                Else
                    textTime = startTime.ToString("HH:mm")
                End If
                ' Each label is centred on its grid x position using the measured sample width.
                g.DrawString(textTime, labelFont, myBrush, diagramXPos - timeXPos / 2, timeYPos)
                startTime = startTime.AddTicks(Me.CurrentSmallTimeStepSize.Ticks)
                diagramXPos = diagramXPos + xTimeOffset
            End While

        Catch exp As Exception
            log.ErrorFormat("error while paint time labels, error: {0}, stackTrace: {1}", exp.Message, exp.StackTrace)
        Finally
            If g IsNot Nothing Then g.Dispose()
            If myBrush IsNot Nothing Then myBrush.Dispose()
            If labelFont IsNot Nothing Then labelFont.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Draws one vertical grid line per small step across the given diagram area, at the same x
    ''' positions and with the same loop bounds as paintTimeLabels. The Graphics belongs to the
    ''' caller and is not disposed here.
    ''' </summary>
    Private Sub paintTimeLines(ByVal therapyGraphics As Graphics, ByVal diagramSize As System.Drawing.Size, ByVal currentUpperDiagramPosition As PointF)
        Dim myPen As New Pen(System.Drawing.ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_GRID), 1)

        Try
            Dim diagramXPos As Single = Me.getDiagramLeftXPos
            Dim xTimeOffset As Single = Me.getXTimeOffset(Me.CurrentSmallTimeStepSize)

            Dim startTime As DateTime = Me.getCurrentLeftTimeEdge()
            Dim endTime As DateTime = startTime.AddTicks(Me.CurrentROItimeSize.Ticks)
            While (startTime.Ticks <= endTime.Ticks) And Not (Me.CurrentSmallTimeStepSize.Ticks = 0)
                ' The line ends at height - 1 so it stays inside the filled background rectangle.
                therapyGraphics.DrawLine(myPen, diagramXPos, currentUpperDiagramPosition.Y, diagramXPos, currentUpperDiagramPosition.Y + diagramSize.Height - 1)
                startTime = startTime.AddTicks(Me.CurrentSmallTimeStepSize.Ticks)
                diagramXPos = diagramXPos + xTimeOffset
            End While
        Catch exp As Exception
            log.ErrorFormat("error while paint time lines, error: {0}, stackTrace: {1}", exp.Message, exp.StackTrace)
        Finally
            If myPen IsNot Nothing Then myPen.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Draws the frame of one curve view: its caption, background, time grid, and horizontal value
    ''' lines with optional value labels. It also shows or hides the view's folding button and
    ''' centres it on the curve. If m_definition has no view of this kind, only the button is
    ''' hidden.
    ''' </summary>
    Private Sub paintEmptyCurve(ByVal curveViewData As KindOfCurveView, ByVal paintValueLabels As Boolean)
        Dim curveFoldingButton As System.Windows.Forms.Button
        curveFoldingButton = Me.getFoldingButton(curveViewData)
        curveFoldingButton.Visible = Me.m_definition.HasCurveView(curveViewData)
        Dim curveHeight As Single
        Dim diagramUpperPos As System.Drawing.PointF
        Dim pnt As PointF
        Dim diagramCenterYPos As Single
        Dim diagramWidth As Single
        Dim diagramXStartPos As Single
        Dim diagramYOffset As Single

        Dim myPen As New Pen(System.Drawing.Color.White, 1)
        Dim myBrush As New SolidBrush(System.Drawing.Color.Black)
        Dim g As Graphics = Nothing
        diagramUpperPos = Me.getUpperDiagramPosition(curveViewData)
        curveHeight = Me.getCurveHeight(curveViewData)
        diagramCenterYPos = diagramUpperPos.Y + curveHeight / 2
        Try
            g = Graphics.FromImage(Me.m_imageBuffer)
            If Me.m_definition.HasCurveView(curveViewData) Then
                diagramXStartPos = Me.getDiagramLeftXPos()
                diagramWidth = Me.getDiagramWidth()
                'paint curve lable
                g.DrawString(Me.getCurveLabel(curveViewData), Me.pnlTherapyInformations.Font, myBrush, Me.btnFoldPressure.Width + 10, diagramCenterYPos - Me.m_valueLabelSize.Height / 2)

                'paint diagramm background
                myBrush.Color = System.Drawing.ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_BACKGROUND)
                g.FillRectangle(myBrush, diagramXStartPos, diagramUpperPos.Y, diagramWidth, curveHeight)
                Me.paintTimeLines(g, New Size(diagramWidth, curveHeight), diagramUpperPos)

                'get the captions for the view value
                Dim curveData As IList = Me.getCurveData(curveViewData)
                If (curveData.Count > 0) Then
                    Dim valueRange As Margin
                    valueRange = Me.getValueRange(curveViewData)
                    If (valueRange.Value > 0) Then
                        ' When the range's Value is odd, Max is raised by one.
                        If valueRange.Value Mod 2 <> 0 Then
                            valueRange = New Margin(valueRange.Min, valueRange.Max + 1)
                        End If
                        diagramYOffset = diagramUpperPos.Y + 4

                        ' The number of value marks is limited by the label height plus 8 pixels
                        ' of spacing. For example, a 120 pixel curve with 13 pixel labels allows
                        ' 120 \ 21 = 5 marks.
                        Dim maxNumberOfMarks As Integer = CInt(curveHeight \ (m_valueLabelSize.Height + 8))
                        If (maxNumberOfMarks > 1) Then
                            Dim offsetDiagramCells As Single = ViewUtils.getNextOrdinaryValueStepSize(valueRange.Value, maxNumberOfMarks - 1)
                            Dim beginValue As Single
                            ' Marks run from Max downward. The first line sits 4 pixels below the
                            ' top, and each later y comes from getValuePositionInDiagram for a
                            ' placeholder DataSet holding the next value.
                            beginValue = valueRange.Max
                            myBrush.Color = Color.Black
                            While (beginValue >= valueRange.Min)
                                If paintValueLabels Then
                                    g.DrawString(beginValue.ToString, Me.pnlTherapyInformations.Font, myBrush, diagramXStartPos - Me.m_valueLabelSize.Width, diagramYOffset - Me.m_valueLabelSize.Height / 2)
                                End If

                                g.DrawLine(myPen, diagramXStartPos, diagramYOffset, diagramXStartPos + diagramWidth, diagramYOffset)
                                beginValue = beginValue - offsetDiagramCells
                                pnt = Me.getValuePositionInDiagram(New DataSet(beginValue, DateTime.Now, curveViewData, PointInfo.Starting), curveViewData)
                                diagramYOffset = pnt.Y
                            End While
                        End If

                        ' For ranges that go below zero, an extra labelled line marks zero, even
                        ' when paintValueLabels is False.
                        If (valueRange.Min < 0) Then
                            pnt = Me.getValuePositionInDiagram(New DataSet(0, DateTime.Now, curveViewData, PointInfo.Starting), curveViewData)
                            diagramYOffset = pnt.Y

                            g.DrawString("0", Me.pnlTherapyInformations.Font, myBrush, diagramXStartPos - Me.m_valueLabelSize.Width, diagramYOffset - Me.m_valueLabelSize.Height / 2)
                            g.DrawLine(myPen, diagramXStartPos, diagramYOffset, diagramXStartPos + diagramWidth, diagramYOffset)
                        End If

                    End If

                End If
                ' The pressure button's size is used to position every curve's folding button.
                curveFoldingButton.Location = New System.Drawing.Point(5, diagramCenterYPos - Me.btnFoldPressure.Height / 2)

            End If
        Catch exp As Exception
            log.ErrorFormat("error while paint empty diagram, error: {0}, stackTrace: {1}", exp.Message, exp.StackTrace)
        Finally
            If g IsNot Nothing Then
                g.Dispose()
            End If
            If myBrush IsNot Nothing Then
                myBrush.Dispose()
            End If
            If myPen IsNot Nothing Then
                myPen.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws directly on the panel rather than into the buffer. It first copies m_imageBuffer to
    ''' wipe the previous hint, then, inside the diagram, draws a red vertical cursor line and a box
    ''' listing the data under the pointer and its time. Nothing is drawn when there are no therapy
    ''' days.
    ''' </summary>
    Private Sub paintMouseHint()
        Dim myBrush As SolidBrush
        Dim g As Graphics = Nothing
        Dim myPen As Pen
        Dim mousePointerLocation As Point
        If Me.m_selectedTherapyDaysList.Count > 0 Then

            myBrush = New SolidBrush(Color.White)
            myPen = New Pen(System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED))
            mousePointerLocation = Me.pnlTherapyInformations.PointToClient(System.Windows.Forms.Control.MousePosition)
            'font pen and background for the actual point under the cursor
            Try
                If (Me.m_imageBuffer Is Nothing) Then
                    Return
                End If

                g = Me.pnlTherapyInformations.CreateGraphics()

                g.DrawImageUnscaled(Me.m_imageBuffer, 0, 0)
                ' Exit Sub inside the Try still runs the Finally block, so the Graphics, pen and
                ' brush are released.
                If Not Me.mousePointerInDiagramm() Then Exit Sub
                g.DrawLine(myPen, mousePointerLocation.X, 5, mousePointerLocation.X, Me.pnlTherapyInformations.Height)

                Dim mouseHintData As PresentableTherapyInformations = getDataUnderMousePos(mousePointerLocation)
                Dim maxSize As Single = 0
                Dim hintString As String = String.Empty
                Dim infoList As New ArrayList
                Dim textSize As System.Drawing.Size
                If mouseHintData.Data.Count > 0 Then
                    For Each entry As Object In mouseHintData.Data
                        ' An entry of any other type reuses the previous hintString, or an empty
                        ' string if it comes first.
                        If TypeOf entry Is BarDiagramData Then
                            hintString = CType(entry, BarDiagramData).ToString
                        ElseIf TypeOf entry Is BarDiagramModeData Then
                            hintString = CType(entry, BarDiagramModeData).ToString
                        ElseIf TypeOf entry Is DataSet Then
                            hintString = CType(entry, DataSet).ToString
                        ElseIf TypeOf entry Is OxygenStateEntry Then
                            hintString = CType(entry, OxygenStateEntry).ToString
                        End If
                        textSize = ViewUtils.getLabelSize(Me.pnlTherapyInformations, hintString)
                        If (maxSize < textSize.Width) Then
                            maxSize = textSize.Width
                        End If
                        infoList.Add(hintString)
                    Next
                End If
                Dim timeHint As String = CStr(IIf(mouseHintData.Time.Ticks > 0, mouseHintData.Time.ToString("dd.MM.yyyy HH:mm:ss"), String.Empty))
                If timeHint.Length > 0 Then
                    textSize = ViewUtils.getLabelSize(Me.pnlTherapyInformations, timeHint)
                    If (maxSize < textSize.Width) Then
                        maxSize = textSize.Width
                    End If
                    infoList.Add(timeHint)
                End If
                'fillrectangle
                Dim numberOfInformations As Integer = 1 + mouseHintData.Data.Count
                ' The height reserves one row per data entry plus one for the time, using the last
                ' measured text height. For example, two entries with 13 pixel text give 3 × 18 +
                ' 5 = 59 pixels. The box is placed up and to the left of the pointer.
                Dim rectangleSize As New Drawing.Size(CInt(maxSize + 10), (numberOfInformations * (textSize.Height + 5)) + 5)
                g.FillRectangle(myBrush, mousePointerLocation.X - rectangleSize.Width, mousePointerLocation.Y - rectangleSize.Height, rectangleSize.Width, rectangleSize.Height)
                g.DrawRectangle(myPen, mousePointerLocation.X - rectangleSize.Width, mousePointerLocation.Y - rectangleSize.Height, rectangleSize.Width, rectangleSize.Height)
                Dim yAxis As Single
                yAxis = mousePointerLocation.Y - (5 + textSize.Height)
                myBrush.Color = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                ' Lines are drawn upward from just above the pointer, so the first data entry is
                ' lowest and the time string, added last, is at the top.
                For Each info As String In infoList
                    g.DrawString(info, Me.pnlTherapyInformations.Font, myBrush, CInt(mousePointerLocation.X - rectangleSize.Width + 5), CInt(yAxis))
                    yAxis = CInt(yAxis - (5 + textSize.Height))
                Next
            Catch exp As Exception
                log.ErrorFormat("error while paint hint window, error: {0}, stackTrace: {1}", exp.Message, exp.StackTrace)
            Finally
                If g IsNot Nothing Then g.Dispose()
                If myPen IsNot Nothing Then myPen.Dispose()
                If myBrush IsNot Nothing Then myBrush.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns a new 1 pixel pen in the colour of the given curve kind, or black for any other
    ''' kind. Each call creates a new Pen, which the caller has to dispose.
    ''' </summary>
    Public Shared Function getPen(ByVal curveViewData As KindOfCurveView) As System.Drawing.Pen
        Select Case curveViewData
            Case KindOfCurveView.PRESSURE
                Return New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(COLOR_PRESSURE), 1)
            Case KindOfCurveView.BREATHFLOW
                Return New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(COLOR_BREATH_FLOW), 1)
            Case KindOfCurveView.SYSTEMFLOW
                Return New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(COLOR_SYSTEM_FLOW), 1)
            Case KindOfCurveView.RelativeBreathVolume
                Return New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(COLOR_RELATIVE_BREATH_VOLUME), 1)
            Case KindOfCurveView.OXYGEN
                Return New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(COLOR_OXYGEN), 1)
            Case KindOfCurveView.PULSE
                Return New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(COLOR_PULSE), 1)
            Case Else
                Return New System.Drawing.Pen(System.Drawing.Color.Black, 1)

        End Select
    End Function

#End Region

End Class
End Namespace
