' Draws the therapy diagram for the selected days into an off-screen bitmap and copies it onto the
' panel, and handles the navigation, zoom and real-time buttons that drive that drawing.
' paintAllViews is the single entry point: it clears m_imageBuffer, paints each curve row
' (background, then data), then each bar row, then the time labels, copies the finished bitmap to
' pnlTherapyInformations and finally paints the mouse hint. The visible time window comes from
' getCurrentLeftTimeEdge and CurrentROItimeSize, and every painter maps values into it with the
' shared layout helpers. The day navigation handlers move CurTherapyDaysCursor and then run
' prepareDiagramDataLists, zoomToTherapyDaysRange and paintAllViews in that order. The zoom
' handlers recenter first, then clear m_ROITimeSize before UpdateScrollBar and the repaint.
Imports log4net
Imports System.Drawing.Drawing2D
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom

Namespace gui
Partial Public Class FrmTherapyInformations
    Inherits Form

    ''' <summary>
    ''' Draws one curve kind as polylines clipped to the visible window [rangeFrom, rangeTo]. Each
    ''' inner list of getCurveData is walked in order, and its points are gathered into segments
    ''' (zwDataPoints). A segment is closed when a Starting point arrives, or when the list ends.
    ''' The last point before the window (prevDataSet) becomes a flat entry point on the left
    ''' diagram edge, and the first point after the window becomes a flat exit point on the right
    ''' edge. For example, with the left edge at pixel 50, a width of 600 and a first point after
    ''' the window at y=120, the exit point is (650,120).
    ''' </summary>
    Private Sub paintCurveData(ByVal curveViewData As KindOfCurveView)
        Dim penCurve As Pen = Nothing
        Dim grafic As Graphics = Nothing

        Try

            If m_definition.HasCurveView(curveViewData) Then

                Dim curveData As System.Collections.IList = getCurveData(curveViewData)
                If curveData.Count > 0 Then

                    Dim t As DateTime = DateTime.Now

                    grafic = Graphics.FromImage(m_imageBuffer)
                    Dim rangeFrom As DateTime = getCurrentLeftTimeEdge()
                    Dim rangeTo As DateTime = rangeFrom.AddTicks(CurrentROItimeSize.Ticks)

                    Dim dataPoint As PointF
                    Dim pointList As ArrayList
                    Dim prevDataSet As DataSet
                    Dim curDataSet As DataSet
                    Dim startPoint As PointF
                    Dim zwDataPoints As ArrayList

                    Dim upperDiagramPosition As PointF = getUpperDiagramPosition(curveViewData)

                    pointList = New ArrayList

                    Dim leftPixelPos As Single = getDiagramLeftXPos()
                    Dim pixelSpanTime As Single = getDiagramWidth()

                    For Each dataList As IList In curveData

                        prevDataSet = Nothing
                        ' Segments never span two inner lists, so separate series are never joined
                        ' by a line.
                        zwDataPoints = New ArrayList
                        For Each curDataSet In dataList

                            If curDataSet.TimeStamp.Ticks < rangeFrom.Ticks Then
                                ' Only the most recent point before the window survives; each
                                ' earlier one is overwritten by the next.
                                prevDataSet = curDataSet.Clone
                                Continue For
                            End If

                            If rangeFrom.Ticks <= curDataSet.TimeStamp.Ticks And _
                                                  curDataSet.TimeStamp.Ticks <= rangeTo.Ticks Then

                                ' A Starting point inside the window closes the running segment,
                                ' and the current point then becomes the first point of a new one.
                                ' With an empty segment this branch is not taken, so the left-edge
                                ' entry point can still be added.
                                If curDataSet.PointInfo = PointInfo.Starting And _
                                            zwDataPoints.Count > 0 Then
                                    pointList.Add(zwDataPoints.ToArray(GetType(PointF)))
                                    zwDataPoints = New ArrayList
                                Else
                                    If Not prevDataSet Is Nothing Then
                                        ' No entry line is drawn if the curve had ended before the
                                        ' window. The entry point takes the previous value's Y
                                        ' unchanged, so the line enters horizontally at that
                                        ' level.
                                        If prevDataSet.PointInfo <> PointInfo.Ending Then

                                            startPoint = getValuePositionInDiagram(prevDataSet, curveViewData)
                                            zwDataPoints.Add(New PointF(leftPixelPos, startPoint.Y))
                                        End If
                                        ' Cleared so that the entry point is added at most once
                                        ' per inner list.
                                        prevDataSet = Nothing
                                    End If
                                End If
                                dataPoint = getValuePositionInDiagram(curDataSet, curveViewData)
                                zwDataPoints.Add(dataPoint)

                                Continue For
                            End If

                            ' The first point past the window ends the walk of this list. A
                            ' Starting point here adds nothing, because it belongs to a segment
                            ' that begins after the window.
                            If rangeTo.Ticks < curDataSet.TimeStamp.Ticks Then

                                If curDataSet.PointInfo <> PointInfo.Starting Then
                                    ' prevDataSet is still set only if no point fell inside the
                                    ' window, so the line then runs straight across from left edge
                                    ' to right edge.
                                    If Not prevDataSet Is Nothing Then
                                        zwDataPoints.Add( _
                                            New PointF(leftPixelPos, _
                                                       getValuePositionInDiagram(prevDataSet, curveViewData).Y))
                                    End If
                                    If zwDataPoints.Count > 0 Then
                                        dataPoint = getValuePositionInDiagram(curDataSet, curveViewData)
                                        zwDataPoints.Add( _
                                            New PointF(leftPixelPos + pixelSpanTime, dataPoint.Y))
                                    End If
                                End If


                                Exit For
                            End If
                        Next

                        ' Flushes the last open segment of this inner list, including one that ran
                        ' off the right edge.
                        If zwDataPoints.Count > 0 Then
                            pointList.Add(zwDataPoints.ToArray(GetType(PointF)))
                        End If
                    Next

                    penCurve = getPen(curveViewData)
                    For Each pointArr As PointF() In pointList
                        ' Segments with one point are skipped, since a single point cannot form a
                        ' line.
                        If pointArr.GetLength(0) > 1 Then
                            grafic.DrawLines(penCurve, pointArr)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("error while paint diagram data, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            ' Both GDI objects are released even when drawing failed and the error was only
            ' logged.
            If Not grafic Is Nothing Then grafic.Dispose()
            If Not penCurve Is Nothing Then penCurve.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Paints the label and the 16-pixel background band of one bar row. The row index follows all
    ''' curve rows: the count of KindOfCurveView names plus the bar's enum value. For example, 5
    ''' curve kinds and a bar value of 2 give row 7.
    ''' </summary>
    Private Sub paintEmptyBar(ByVal barViewData As KindOfBarView)

        Dim textBrush As New SolidBrush(Color.Black)
        Dim grafic As Graphics = Nothing

        Try
            Dim curveCount As Integer = System.Enum.GetNames(GetType(KindOfCurveView)).GetLength(0)
            Dim barPosition As Integer = curveCount + CInt(barViewData)

            Dim upperDiagramPosition As PointF = getUpperDiagramPosition(barPosition)

            ' topY is the vertical middle of the 16-pixel band, and the label is drawn half a line
            ' height above it so the text is centred on the band.
            Dim topY As Single = upperDiagramPosition.Y + 8
            Dim leftX As Single = getDiagramLeftXPos()
            Dim diagramWidth As Single = getDiagramWidth()

            If m_definition.HasBarView(barViewData) Then
                grafic = Graphics.FromImage(m_imageBuffer)

                '' print label
                grafic.DrawString(BarLabels(CInt(barViewData)), _
                                                      pnlTherapyInformations.Font, _
                                                      textBrush, _
                                                      btnFoldPressure.Width + 10, _
                                                      topY - m_lineHeight / 2)

                '' set background color
                textBrush.Color = ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_BACKGROUND)
                grafic.FillRectangle(textBrush, leftX, upperDiagramPosition.Y, diagramWidth, 16)
                paintTimeLines(grafic, New Size(CInt(diagramWidth), 16), upperDiagramPosition)

            End If

        Catch ex As Exception
            log.ErrorFormat("error while paint empty bar, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not grafic Is Nothing Then grafic.Dispose()
            If Not textBrush Is Nothing Then textBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new brush in the colour from getColor, and the caller must dispose it
    ''' (paintBarData does so through rectList).
    ''' </summary>
    Public Shared Function getBrush(ByVal aBarViewData As KindOfBarView) As Brush
        Return New SolidBrush(getColor(aBarViewData))
    End Function

    ''' <summary>
    ''' Maps a bar kind to its fill colour. All alignment variants share one colour, and any kind
    ''' not listed, such as DeviceState or Mode, falls back to black.
    ''' </summary>
    Public Shared Function getColor(ByVal aBarViewData As KindOfBarView) As Color
        Select Case aBarViewData
            Case KindOfBarView.Apnea
                Return ColorTranslator.FromOle(COLOR_APNEA)
            Case KindOfBarView.CentralApnoe
                Return ColorTranslator.FromOle(COLOR_CENTRAL_APNOE)
            Case KindOfBarView.MixedApnoe
                Return ColorTranslator.FromOle(COLOR_MIXED_APNOE)
            Case KindOfBarView.ObstructiveApnoe
                Return ColorTranslator.FromOle(COLOR_OBSTRUCTIVE_APNOE)
            Case KindOfBarView.Hypopnoe
                Return ColorTranslator.FromOle(COLOR_HYPOPNOE)
            Case KindOfBarView.ObstructiveHypopnoe
                Return ColorTranslator.FromOle(COLOR_OBSTRUCTIVE_HYPOPNOE)
            Case KindOfBarView.Resistance
                Return ColorTranslator.FromOle(COLOR_RESISTANCE)
            Case KindOfBarView.Snore
                Return ColorTranslator.FromOle(COLOR_SNORE)
            Case KindOfBarView.Alignment, KindOfBarView.AlignmentRunningIn, _
                KindOfBarView.AlignmentReserve, KindOfBarView.AlignmentRandomA_40, _
                KindOfBarView.AlignmentRandomA_41, KindOfBarView.AlignmentDS, _
                KindOfBarView.AlignmentDSRunningIn
                Return ColorTranslator.FromOle(COLOR_ALIGNMENT)
            Case Else
                Return Color.Black
        End Select
    End Function

    ''' <summary>
    ''' Brush for one DeviceState segment, chosen by its refinement. The mask and error states use
    ''' black hatch patterns over the row's background colour so they stand apart from the solid
    ''' states. Each call creates a new brush that the caller owns.
    ''' </summary>
    Public Shared Function getDeviceStateBrush(ByVal barDefinition As BarViewDataRefinement) As Brush
        Select Case barDefinition
            Case BarViewDataRefinement.AlignmentStandard
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_ALIGNMENT))
            Case BarViewDataRefinement.TherapyRunning
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_BASE_PRESSURE_RUNNING))
            Case BarViewDataRefinement.Leckage
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_LECKAGE))
            Case BarViewDataRefinement.Mask_In
                Return New HatchBrush(Drawing2D.HatchStyle.WideUpwardDiagonal, Color.Black, _
                                        ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_BACKGROUND))
            Case BarViewDataRefinement.Mask_Out
                Return New HatchBrush(Drawing2D.HatchStyle.WideDownwardDiagonal, Color.Black, _
                                        ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_BACKGROUND))
            Case BarViewDataRefinement.Schlauchdiagnose
                Return New HatchBrush(Drawing2D.HatchStyle.DiagonalCross, Color.Black, _
                                        ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_BACKGROUND))
            Case BarViewDataRefinement.SDCardError
                Return New HatchBrush(Drawing2D.HatchStyle.LargeConfetti, Color.Black, _
                                       ColorTranslator.FromOle(FrmTherapyCalendar.COLOR_NIGHTLINES_BACKGROUND))
            Case Else
                Return New SolidBrush(Color.Black)
        End Select
    End Function

    ''' <summary>
    ''' Compares by DeviceMode.Value, not by reference. Any unlisted mode falls back to the CPAP
    ''' colour, and each call returns a new brush.
    ''' </summary>
    Public Shared Function getModeBrush(ByVal mode As ObdeRa.devicedef.DeviceMode) As Brush
        Select Case mode.Value
            Case ObdeRa.devicedef.DeviceMode.CPAP.Value
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_CPAP))
            Case ObdeRa.devicedef.DeviceMode.APAP.Value
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_APAP))
            Case ObdeRa.devicedef.DeviceMode.Flex.Value
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_FLEX))
            Case ObdeRa.devicedef.DeviceMode.BiLevel_S.Value
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_BILEVEL_S))
            Case ObdeRa.devicedef.DeviceMode.BiLevel_ST.Value
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_BILEVEL_ST))
            Case ObdeRa.devicedef.DeviceMode.BiLevel_T.Value
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_BILEVEL_T))
            Case ObdeRa.devicedef.DeviceMode.PCV.Value
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_PCV))
            Case Else
                Return New SolidBrush(ColorTranslator.FromOle(COLOR_MODE_CPAP))
        End Select
    End Function

    ''' <summary>
    ''' Draws one bar kind as filled rectangles in its row. The nesting of getBarData is walked
    ''' three levels deep, and each BarDiagramData time range is intersected with the visible
    ''' window. Only parts with a positive length become rectangles. All rectangles are collected
    ''' first and filled afterwards, and their brushes are disposed in Finally whether or not
    ''' painting succeeded.
    ''' </summary>
    Private Sub paintBarData(ByVal aKindOfBarView As KindOfBarView)

        Dim rectList As New ArrayList
        Dim grafic As Graphics = Nothing
        Dim barData As System.Collections.IList
        Try

            If m_definition.HasBarView(aKindOfBarView) Then

                barData = getBarData(aKindOfBarView)
                If barData.Count > 0 Then

                    Dim t As DateTime = DateTime.Now

                    grafic = Graphics.FromImage(m_imageBuffer)
                    Dim rangeFrom As DateTime = getCurrentLeftTimeEdge()
                    Dim rangeTo As DateTime = rangeFrom.AddTicks(CurrentROItimeSize.Ticks)

                    Dim currentTimeRange As New TimeRange(rangeFrom, rangeTo)

                    Dim curveCount As Integer = System.Enum.GetNames(GetType(KindOfCurveView)).GetLength(0)
                    Dim barPosition As Integer = curveCount + CInt(aKindOfBarView)


                    Dim upperDiagramPosition As PointF = getUpperDiagramPosition(barPosition)
                    Dim barSize As New Size(CInt(getDiagramWidth()), 16)

                    For Each dataList As IList In barData

                        For Each subDataList As IList In dataList

                            For Each startSet As BarDiagramData In subDataList

                                ' Clipping to the window means a bar that starts before the left
                                ' edge is drawn from the edge, not from its true start.
                                Dim range As TimeRange = startSet.TimeRange.intersectedRange(currentTimeRange)

                                If range.Span.TotalSeconds > 0 Then

                                    Dim rect As RectangleF = getValueRectangleInDiagram(range, barPosition)

                                    addExtendedBarRect(rectList, rect, aKindOfBarView, startSet)

                                Else
                                    ' An entry that starts after the window ends only the
                                    ' innermost loop, so the rest of that sub list is not checked
                                    ' while the other sub lists still are. Entries that ended
                                    ' before the window simply fall through.
                                    If rangeTo.Ticks < startSet.TimeRange.TimeFrom.Ticks Then
                                        Exit For
                                    End If
                                End If

                            Next
                        Next
                    Next


                    If rectList.Count > 0 Then
                        Dim rectArray As RectangleExtended() = _
                            rectList.ToArray(GetType(RectangleExtended))
                        For Each rect As RectangleExtended In rectArray
                            grafic.FillRectangle(rect.Brush, rect.Rect)
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("error while paint diagram data, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not grafic Is Nothing Then grafic.Dispose()
            For Each element As RectangleExtended In rectList
                element.Brush.Dispose()
                element.Pen.Dispose()
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Picks the brush for one rectangle. Plain event bars are coloured by their kind, DeviceState
    ''' bars by the entry's DataKind, and Mode bars by the device mode. For Mode, barData is
    ''' converted to BarDiagramModeData, and a failing conversion throws into paintBarData's
    ''' handler.
    ''' </summary>
    Private Sub addExtendedBarRect(ByVal rectList As ArrayList, _
                                   ByVal rect As RectangleF, _
                                   ByVal barViewKind As KindOfBarView, _
                                   ByVal barData As BarDiagramData)
        If barViewKind <> KindOfBarView.DeviceState And barViewKind <> KindOfBarView.Mode Then
            rectList.Add(New RectangleExtended(rect, getBrush(barViewKind)))
        Else
            Select Case barViewKind
                Case KindOfBarView.DeviceState
                    rectList.Add(New RectangleExtended(rect, getDeviceStateBrush(barData.DataKind)))
                Case KindOfBarView.Mode
                    Dim modeData As BarDiagramModeData = barData
                    rectList.Add(New RectangleExtended(rect, getModeBrush(modeData.Mode)))
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the whole diagram. The bitmap is created at the panel's current size only when none
    ''' exists, so a size change needs the buffer cleared first, as layoutFoldedCurveView does.
    ''' </summary>
    Private Sub paintAllViews()

        ' create background image if not yet existed
        If m_imageBuffer Is Nothing Then
            m_imageBuffer = New Bitmap(pnlTherapyInformations.Width, pnlTherapyInformations.Height)
        End If

        Dim g As Graphics = Nothing
        Try
            ' clear background image
            g = Graphics.FromImage(m_imageBuffer)
            ' Clearing wipes the previous frame, because every painter below draws onto the buffer
            ' without erasing.
            g.Clear(pnlTherapyInformations.BackColor)
        Catch ex As Exception
            log.ErrorFormat("error while clear background image, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not g Is Nothing Then g.Dispose()
        End Try

        Dim paintEmptyLine As Boolean
        For Each curveView As KindOfCurveView In System.Enum.GetValues(GetType(KindOfCurveView))
            '' paint empty lines + curves
            If True Then
                ' The two flow curves are passed paintEmptyLine = False, and every other curve
                ' kind is passed True.
                If curveView = KindOfCurveView.BreathFlow Or _
                    curveView = KindOfCurveView.SystemFlow Then ' this line was moved to flow
                    paintEmptyLine = False
                Else
                    paintEmptyLine = True
                End If
            Else
                paintEmptyLine = True
            End If

            ' Each row's background is painted before its data, so the curves lie on top of the
            ' grid.
            paintEmptyCurve(curveView, paintEmptyLine)

            paintCurveData(curveView)
        Next

        '' paint bars
        For Each kindOfBarView As KindOfBarView In System.Enum.GetValues(GetType(KindOfBarView))
            paintEmptyBar(kindOfBarView)
            paintBarData(kindOfBarView)
        Next

        ' The time labels are drawn after all rows and before the copy, so they are part of the
        ' buffered image.
        paintTimeLabels()

        Dim paintGrafic As Graphics = Nothing
        Try
            paintGrafic = pnlTherapyInformations.CreateGraphics
            ' One unscaled copy of the finished bitmap to the panel, so the rows are not drawn
            ' onto the screen one by one.
            paintGrafic.DrawImageUnscaled(m_imageBuffer, 0, 0)
        Catch ex As Exception
            log.ErrorFormat("error while paint therapy informations view, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not paintGrafic Is Nothing Then paintGrafic.Dispose()
        End Try

        ' Called after the copy, so the hint is drawn over the freshly shown image.
        paintMouseHint()
    End Sub

    ''' <summary>
    ''' Toggles folding of one curve row and rebuilds the layout. m_curveDiagramFolded must be
    ''' flipped before the button image and LayoutDiagramView read it. Image 1 marks a folded row
    ''' and image 0 an unfolded one. If clearBufferImage leaves m_imageBuffer as Nothing,
    ''' paintAllViews recreates it at the panel size.
    ''' </summary>
    Private Sub layoutFoldedCurveView(ByVal curveView As KindOfCurveView)

        ' toggle folding flags
        m_curveDiagramFolded(curveView) = Not m_curveDiagramFolded(curveView)

        Dim foldingButton As Button = getFoldingButton(curveView)
        foldingButton.Image = CType(IIf(m_curveDiagramFolded(curveView), imgList.Images(1), imgList.Images(0)), Image)

        '' Rearange diagramm area
        clearBufferImage()
        LayoutDiagramView()
        '' paint the background and the curve data
        paintAllViews()

    End Sub

    ''' <summary>
    ''' True when the mouse lies in the drawable plot area. Horizontally that is from the diagram's
    ''' left edge through its last pixel (left 50 and width 600 give 50 to 649). Vertically it
    ''' excludes a 5-pixel margin at the top and bottom of the panel.
    ''' </summary>
    Private Function mousePointerInDiagramm() As Boolean
        Dim pos As Point = pnlTherapyInformations.PointToClient(MousePosition)
        Dim leftEdge As Integer = getDiagramLeftXPos()
        Dim rightEdge As Integer = leftEdge + getDiagramWidth() - 1

        If pos.X < leftEdge Or pos.X > rightEdge Then
            Return False
        End If
        If pos.Y < 5 Or pos.Y > pnlTherapyInformations.Height - 5 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Subscribes only when the form has an MDI parent, so a standalone form gets no language
    ''' updates.
    ''' </summary>
    Public Sub registerLanguageChangeListener()
        Dim mainForm As FrmMain = MdiParent
        If Not mainForm Is Nothing Then
            AddHandler mainForm.LanguageChanged, AddressOf OnLanguageChanged
        End If
    End Sub

    Private Sub FrmTherapyInformations_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the buffered bitmap when the form is disposed.
        If Not m_imageBuffer Is Nothing Then clearBufferImage()
    End Sub

    Private Sub btnFirstTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirstTherapy.Click
        ' Each navigation handler does nothing while no therapy days are selected. The data lists
        ' must be prepared before zoomToTherapyDaysRange and the repaint use them.
        If m_selectedTherapyDaysList.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            log.InfoFormat(">> first_therapy_button clicked")
            CurTherapyDaysCursor = 0
            prepareDiagramDataLists()
            zoomToTherapyDaysRange()
            paintAllViews()
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub btnPreviousTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviousTherapy.Click
        If m_selectedTherapyDaysList.Count > 0 Then
            ' At the first day the click is ignored; the cursor is never moved below 0.
            If CurTherapyDaysCursor > 0 Then
                Me.Cursor = Cursors.WaitCursor
                log.InfoFormat(">> previous_therapy_button clicked")
                CurTherapyDaysCursor -= 1
                prepareDiagramDataLists()
                zoomToTherapyDaysRange()
                paintAllViews()
                Me.Cursor = Cursors.Arrow
            End If
        End If
    End Sub

    Private Sub btnNextTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextTherapy.Click
        If m_selectedTherapyDaysList.Count > 0 Then
            ' At the last day the click is ignored, which keeps the cursor below the list count.
            If CurTherapyDaysCursor < m_selectedTherapyDaysList.Count - 1 Then
                Me.Cursor = Cursors.WaitCursor
                log.InfoFormat(">> next_therapy_button clicked")
                CurTherapyDaysCursor += 1
                prepareDiagramDataLists()
                zoomToTherapyDaysRange()
                paintAllViews()
                Me.Cursor = Cursors.Arrow
            End If
        End If
    End Sub

    Private Sub btnLastTherapy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLastTherapy.Click
        If m_selectedTherapyDaysList.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            log.InfoFormat(">> last_therapy_button clicked")
            ' Jumps to the last index, which is Count - 1.
            CurTherapyDaysCursor = m_selectedTherapyDaysList.Count - 1
            prepareDiagramDataLists()
            zoomToTherapyDaysRange()
            paintAllViews()
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' Follows the combo's index directly, with the same prepare, zoom and paint sequence as the
    ''' navigation buttons.
    ''' </summary>
    Private Sub comboTherapyDays_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboTherapyDays.SelectedValueChanged
        log.InfoFormat("combo_selected_therapy changed")
        Me.Cursor = Cursors.WaitCursor
        CurTherapyDaysCursor = comboTherapyDays.SelectedIndex
        prepareDiagramDataLists()
        zoomToTherapyDaysRange()
        paintAllViews()
        Me.Cursor = Cursors.Arrow

    End Sub

    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        zoomOut()
    End Sub

    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        zoomIn()
    End Sub


    ''' <summary>
    ''' Only the keypad plus and minus keys zoom; all other keys are ignored.
    ''' </summary>
    Private Sub FrmTherapyInformations_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Add Then
            zoomIn()
        ElseIf e.KeyCode = Keys.Subtract Then
            zoomOut()
        End If
    End Sub


    ''' <summary>
    ''' Starts or stops real-time monitoring. A start happens only when a current device exists,
    ''' belongs to the CPAP group and is online. The start replaces the selection with the single
    ''' therapy day of the device's clock, resets ranges and data, rebuilds the combo, view
    ''' definition and layout, and then starts the EZM request. If monitoring is already running,
    ''' the click stops it instead.
    ''' </summary>
    Private Sub btnEzm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEzm.Click
        Try
            log.InfoFormat(">> click btnEzm to start/stop real time monitoring")
            If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                    ' With no current device the click does nothing. Otherwise an offline or
                    ' non-CPAP device leads to the search prompt below.
                    If DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroup.CPAP.ID And DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
                        m_selectedTherapyDaysList.Clear()
                        setCurveRangesToDefault()
                        clearDiagramDataLists()
                        m_ShowEZMview = True
                        Dim tmpTime As DateTime = DeviceModel.getInstance().CurrentDevice.Time
                        m_selectedTherapyDaysList.Add(New devicelog.TherapyDay(devicelog.TherapyDay.getTherapyDaysDateOf(tmpTime, False)))
                        initTherapyDayCombo()
                        ' With one day in the list this sets the cursor to 0.
                        CurTherapyDaysCursor = m_selectedTherapyDaysList.Count - 1
                        initializeViewDefinition()
                        LayoutDiagramView()
                        DeviceModel.getInstance().PortCommunication.RegularRequester.start(RegularyDataRequester.RequestType.EZM, True)
                    Else

                        Dim applicationname As String = common.CommonTools.getApplicationName
                        ' A Yes answer runs the main form's device-search menu handler, but only
                        ' when this form is an MDI child.
                        If MsgBox(m_textOfflineMsg & vbCrLf & m_textDeviceSerachQuestion, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, applicationname) = MsgBoxResult.Yes Then
                            If Not Me.MdiParent Is Nothing Then
                                Dim mainForm As FrmMain = Me.MdiParent
                                mainForm.MnuASearch_Click(sender, e)
                            End If
                        End If
                    End If

                End If
            Else
                DeviceModel.getInstance().PortCommunication.RegularRequester.stopTimer(True)
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Eventhandler btnEzm_Click " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The time cursor is recentered before m_ROITimeSize is cleared, then the scroll bar and the
    ''' image are refreshed for the new zoom step.
    ''' </summary>
    Private Sub comboZoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboZoom.SelectedIndexChanged
        determineCenteredTimeCursor()
        m_ROITimeSize = TimeSpan.Zero
        UpdateScrollBar()
        paintAllViews()
    End Sub

    ''' <summary>
    ''' Zooms around the point that was double-clicked: the left button zooms in and the right
    ''' button zooms out. The clicked time is read before zooming, because the mapping from pixels
    ''' to time changes afterwards. The click is ignored outside the plot area.
    ''' </summary>
    Private Sub pnlTherapyInformations_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTherapyInformations.MouseDoubleClick
        Try
            If mousePointerInDiagramm() Then
                Dim mousePoint As Point = pnlTherapyInformations.PointToClient(MousePosition)
                Dim newMiddleTime As DateTime = getTimeUnderMousePos(mousePoint)
                '' remove event handler
                RemoveHandler comboZoom.SelectedIndexChanged, AddressOf comboZoom_SelectedIndexChanged
                '' make zoom in or zoom out
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    zoomIn()
                End If
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    zoomOut()
                End If
                '' add event handler
                AddHandler comboZoom.SelectedIndexChanged, AddressOf comboZoom_SelectedIndexChanged
                '' check if scroll value is in bounds
                Dim scrollValue As Integer = getScrollValueTo(newMiddleTime - New System.TimeSpan(CurrentROItimeSize.Ticks \ 2))
                If scrollBar_Therapy.Minimum <= scrollValue And scrollValue <= scrollBar_Therapy.Maximum Then
                    m_centeredTimeCursor = newMiddleTime
                Else
                    '' center oldTimeCurser
                    determineCenteredTimeCursor()
                End If
                m_ROITimeSize = TimeSpan.Zero
                UpdateScrollBar()
                paintAllViews()
            End If
        Catch ex As Exception
            log.ErrorFormat("error while zoom with double click, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Every scroll change repaints the full diagram, because the left time edge follows the scroll
    ''' position.
    ''' </summary>
    Private Sub scrollTherapy_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollBar_Therapy.ValueChanged
        paintAllViews()
    End Sub
End Class
End Namespace
