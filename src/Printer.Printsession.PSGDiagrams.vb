' Paints the PSG page of a print session into one rectangle of the printed page: bar rows and
' curve diagrams stacked above a shared time axis. getDataAndPaintPSG drives the work.
' getAllPSGData fills three hashtables and a panel of row labels, and the width of that panel sets
' the left margin. getTimeAxisData supplies the grid step, the visible time range and the time
' labels. The page is then built from the bottom upward: time labels, then bar rows, then curves
' whose heights depend on their fold state in the therapy view. paintEmptyDiagram and
' paintHorizontalDiagramLinesAndScale draw each frame and grid, and every method logs its
' exceptions instead of rethrowing them.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.gui
Imports ObdeRa.devicedef.DeviceProperties
Imports ObdeRa.devicedef.CommModes
Imports ObdeRa.devicelog.PDbVariables

Partial Public Class Printer
    Partial Public Class Printsession


        ''' <summary>
        ''' Data-only helpers fill the tables and panels first, then the painting runs as one pass.
        ''' A running borderBottom value moves upward as each row is placed, so the rows are stacked
        ''' purely by subtraction from the bottom of paintRegion.
        ''' </summary>
        Public Sub getDataAndPaintPSG(ByVal e As Drawing.Printing.PrintPageEventArgs, ByVal paintRegion As Rectangle)
            ' Bar lists are keyed by KindOfBarView and curve lists by KindOfCurveView.
            ' DiagramLabels holds labels for both enum types in one table, because boxed enum keys
            ' of different types never compare equal.
            Dim allBarData As New Hashtable
            Dim allCurveData As New Hashtable
            Dim DiagramLabels As New Hashtable

            ' A thin gray pen is shared by every inner grid line on the page. It is disposed in
            ' the Finally block.
            Dim curInnerDiagramPen As New Pen(Color.Gray, 0.5F)
            ' Both panels are declared outside the Try as Nothing, so the Finally block disposes
            ' only the panels that were actually created.
            Dim FlowpanelLabels As FlowLayoutPanel = Nothing
            Dim FlowpanelTimeLabels As FlowLayoutPanel = Nothing
            Try
                FlowpanelLabels = New FlowLayoutPanel
                ' The panel returned by the initializer replaces the local reference, so any setup
                ' it applies is kept.
                FlowpanelLabels = initializeFlowLayoutPanel(FlowpanelLabels)


                FlowpanelTimeLabels = New FlowLayoutPanel
                FlowpanelTimeLabels = initializeFlowLayoutPanel(FlowpanelTimeLabels)
                ' Time labels must flow left to right, because the drawing loop below takes them
                ' in order as grid step 0, 1, 2 and so on.
                FlowpanelTimeLabels.FlowDirection = FlowDirection.LeftToRight
                ' After this call, FlowpanelLabels.Width sets the left margin of every diagram on
                ' the page.
                getAllPSGData(allBarData, allCurveData, DiagramLabels, FlowpanelLabels)

                Dim ScaleSteps As TimeSpan
                Dim curROIrange As TimeRange
                ' ScaleSteps and curROIrange come back ByRef, and PixelsPerTimeStep below depends
                ' on both.
                getTimeAxisData(ScaleSteps, curROIrange, FlowpanelTimeLabels)

                '!! paint TimeAxis Labels
                Dim borderLeft As Single = paintRegion.Left + FlowpanelLabels.Width + 20
                ' The plot width removes the label column, a 20-unit axis gap and a 15-unit right
                ' margin. For example, a region 800 wide with a label column 100 wide gives 800 -
                ' 100 - 20 - 15 = 665.
                Dim widthForDiagramPlot As Single = paintRegion.Width - FlowpanelLabels.Width - 20 - 15
                ' This is the distance between two time grid lines, not one
                ' second. For example, 60 s steps over a 600 s range on 665 units give 66.5 per
                ' step. The same value spaces the vertical lines in paintEmptyDiagram, so labels
                ' and grid lines match.
                Dim PixelsPerTimeStep As Single = (ScaleSteps.TotalSeconds * widthForDiagramPlot) / (curROIrange.Span.TotalSeconds)
                ' borderBottom starts at the top of the time labels and moves up as each row is
                ' placed.
                Dim borderBottom As Single = paintRegion.Bottom - FlowpanelTimeLabels.Height
                Dim curLabel As Windows.Forms.Label
                Dim ScaleLinesNumberInOrder As Integer = 0
                For Each curLabel In FlowpanelTimeLabels.Controls
                    ' Label number i is centred on grid line number i. For example, with a step of
                    ' 66.5, label 2 and a label 30 wide, curX = borderLeft + 133 - 15 = borderLeft
                    ' + 118.
                    Dim curX As Single = CSng(borderLeft + PixelsPerTimeStep * ScaleLinesNumberInOrder - curLabel.Width / 2)
                    ' Each time label is drawn with its top at borderBottom, which is the top edge
                    ' of the time-label strip.
                    e.Graphics.DrawString(curLabel.Text, FontMicro, Brushes.Black, curX, borderBottom)
                    ScaleLinesNumberInOrder += 1
                Next


                '!! paint BarData
                Dim BarOrder As New ArrayList
                ' Enum.GetValues returns the members sorted by value. Rows are painted from the
                ' bottom up, so reversing the list makes the bars appear top to bottom in enum
                ' order.
                For Each curkind As KindOfBarView In System.Enum.GetValues(GetType(KindOfBarView))
                    BarOrder.Add(curkind)
                Next
                BarOrder.Reverse()
                ' Each bar row takes 15 + 3 = 18 units of height.
                Dim LabelDistance As Integer = 3
                Dim LabelPlotRectHeight As Integer = 15
                'ONLY BAR VALUES WITH VALUES
                For Each curKindOfBarView As KindOfBarView In BarOrder
                    ' A Hashtable returns Nothing for a missing key, so only bar kinds that
                    ' getAllPSGData stored get a row.
                    If Not allBarData(curKindOfBarView) Is Nothing Then
                        ' The frame of the row starts 18 above the current bottom.
                        Dim curLabelTop As Integer = borderBottom - (LabelPlotRectHeight + LabelDistance)
                        e.Graphics.DrawString(DiagramLabels(curKindOfBarView), FontMicro, Brushes.Black, paintRegion.Left, curLabelTop)
                        ' The Single coordinates are converted to Integer to build the Rectangle,
                        ' so fractional positions are rounded.
                        Dim CurEmptyBarDiagramRegion As New Rectangle(borderLeft, curLabelTop, widthForDiagramPlot, LabelPlotRectHeight)
                        paintEmptyDiagram(e, curInnerDiagramPen, CurEmptyBarDiagramRegion, PixelsPerTimeStep)
                        ' The data strip sits 3 units inside the frame at the top and at the
                        ' bottom. For example, with borderBottom 500 the frame spans 482 to 497
                        ' and the bars span 485 to 494.
                        Dim paintRect As New Rectangle(borderLeft, borderBottom - LabelPlotRectHeight, _
                                                  widthForDiagramPlot, LabelPlotRectHeight - 2 * LabelDistance)
                        paintBarDiagramData(e, paintRect, allBarData(curKindOfBarView), curROIrange, curKindOfBarView)
                        ' The next bar row is stacked directly above this one.
                        borderBottom -= (LabelPlotRectHeight + LabelDistance)
                    End If
                Next

                '!! paint CurveData
                Dim allCurveCurveDiagramRegions As New Hashtable
                ' allCurveData holds only curves whose data was not Nothing, so this count is the
                ' number of curve diagrams that will be painted.
                Dim CurveDiagramCount As Integer = allCurveData.Count
                ' This takes the space left above the bars and removes a 3-unit gap per curve. For
                ' example, with borderBottom 523, a top of 100 and 6 curves: 423 - 18 = 405.
                Dim SumOfAllCurveRegionHeights As Single = borderBottom - paintRegion.Top - CurveDiagramCount * LabelDistance
                ' The region starts 5 below the top of the page region and is 5 shorter, so the
                ' earlier example yields a height of 400. Only its Height is used in the code that
                ' follows.
                Dim maximumOverallDiagramPaintRegion As New Rectangle(borderLeft, paintRegion.Top + 5, widthForDiagramPlot, SumOfAllCurveRegionHeights - 5)
                ' The axis column is the 20-unit gap between the label panel and borderLeft. Scale
                ' numbers are drawn at its Left edge.
                Dim maximumValueRegionForDiagramAxis As New Rectangle( _
                    paintRegion.Left + FlowpanelLabels.Width, paintRegion.Top, 20, borderBottom - paintRegion.Top)
                ' A folded curve keeps only a fixed 30-unit strip.
                Dim LabelDiagramCurveHeight As Single = LabelPlotRectHeight * 2
                Dim NumberOfFoldedCurves As Integer = 0
                ' Fold state is read live from the therapy view. This count and the assignment
                ' loop below must see the same state, or the heights will not add up to the
                ' available space.
                For Each curKindOfCurveView As KindOfCurveView In allCurveData.Keys
                    If m_FormMain.m_therapyInformationsView.IsCurveFolded(curKindOfCurveView) Then NumberOfFoldedCurves += 1
                Next
                ' This is the height shared by the unfolded curves. For example,
                ' 400 with two folded curves leaves 340; four unfolded curves then get 85 each.
                Dim HeightForUnfoldedCurves As Single = maximumOverallDiagramPaintRegion.Height - LabelDiagramCurveHeight * NumberOfFoldedCurves
                Dim NumberOfNonFoldedCurves As Integer = CurveDiagramCount - NumberOfFoldedCurves
                Dim heightPerCurve As Single = HeightForUnfoldedCurves / NumberOfNonFoldedCurves
                '!! calculate AllCurveDiagramHeight
                For Each curKindOfCurveView As KindOfCurveView In allCurveData.Keys
                    If m_FormMain.m_therapyInformationsView.IsCurveFolded(curKindOfCurveView) Then
                        allCurveCurveDiagramRegions.Add(curKindOfCurveView, LabelDiagramCurveHeight)
                    Else
                        allCurveCurveDiagramRegions.Add(curKindOfCurveView, heightPerCurve)
                    End If
                Next

                ' Curves use the same reversed enum order as the bars, so the top-to-bottom order
                ' on the page follows the enum.
                Dim CurveOrder As New ArrayList
                For Each curkind As KindOfCurveView In System.Enum.GetValues(GetType(KindOfCurveView))
                    CurveOrder.Add(curkind)
                Next
                CurveOrder.Reverse()
                For Each curKindOfCurveView As KindOfCurveView In CurveOrder
                    ' Only curve kinds that getAllPSGData stored are painted.
                    If Not allCurveData(curKindOfCurveView) Is Nothing Then
                        ' The row top is its height plus a 3-unit gap above the current bottom.
                        ' For example, a bottom of 500 and a height of 85 give a top of 412.
                        Dim curLabelTop As Single = borderBottom - allCurveCurveDiagramRegions(curKindOfCurveView) - LabelDistance
                        ' Moving borderBottom to this row's top lets the next curve stack above
                        ' it.
                        borderBottom = curLabelTop
                        ' The label is drawn at the vertical middle of the curve row, not at its
                        ' top.
                        e.Graphics.DrawString(DiagramLabels(curKindOfCurveView), FontMicro, Brushes.Black, paintRegion.Left, curLabelTop + allCurveCurveDiagramRegions(curKindOfCurveView) / 2)

                        Dim CurEmptyCurveDiagramRegion As New Rectangle(borderLeft, curLabelTop, _
                                                        widthForDiagramPlot, allCurveCurveDiagramRegions(curKindOfCurveView))
                        paintEmptyDiagram(e, curInnerDiagramPen, CurEmptyCurveDiagramRegion, PixelsPerTimeStep)
                        Dim curValuesToPaint As IList = allCurveData(curKindOfCurveView)
                        ' An empty list still gets its frame and vertical grid, but no horizontal
                        ' lines, scale or data.
                        If curValuesToPaint.Count > 0 Then

                            Dim paintScaleLabels As Boolean

                            ' The two flow curves get horizontal grid lines but no numeric scale
                            ' labels.
                            If curKindOfCurveView = KindOfCurveView.BreathFlow Or _
                                                curKindOfCurveView = KindOfCurveView.SystemFlow Then
                                paintScaleLabels = False
                            Else
                                paintScaleLabels = True
                            End If
                            ' The same value range drives both the scale labels and the vertical
                            ' placement of the curve data, so the two stay consistent.
                            Dim curValueRange As Margin = m_FormMain.m_therapyInformationsView.getValueRange(curKindOfCurveView)
                            ' The margin of 3 passed here matches the inset applied on the next
                            ' two lines, so the horizontal lines span exactly the area the data is
                            ' drawn in.
                            paintHorizontalDiagramLinesAndScale(e, curInnerDiagramPen, CurEmptyCurveDiagramRegion, 3, maximumValueRegionForDiagramAxis, paintScaleLabels, curValueRange)
                            ' The region shrinks by 3 at the top and 3 at the bottom. For example,
                            ' top 412 and height 85 become top 415 and height 79.
                            CurEmptyCurveDiagramRegion.Y += 3
                            CurEmptyCurveDiagramRegion.Height -= 2 * 3
                            paintCurveDiagramData(e, CurEmptyCurveDiagramRegion, curValuesToPaint, curROIrange, curValueRange, curKindOfCurveView)
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Anything already drawn stays on the page, and the rest of the page is skipped.
                log.Error("error while print DataNEvents in Method: getDataAndPaintPSG ", ex)
            Finally
                ' The panels exist only to build and measure labels and are never shown on screen,
                ' so they are disposed here.
                If Not FlowpanelLabels Is Nothing Then FlowpanelLabels.Dispose()
                If Not FlowpanelTimeLabels Is Nothing Then FlowpanelTimeLabels.Dispose()
                curInnerDiagramPen.Dispose()
            End Try
        End Sub


        ''' <summary>
        ''' The caller's hashtables and label panel are filled in place. A lookup that fails leaves
        ''' them with whatever was added before the failure, so the caller must handle partial or
        ''' empty tables.
        ''' </summary>
        Private Sub getAllPSGData(ByVal allBarData As Hashtable, ByVal allCurveData As Hashtable, ByVal DiagramLabels As Hashtable, ByVal FlowpanelLabels As FlowLayoutPanel)
            Try
                ' The device model is read once to pick the data source. Its reference is dropped
                ' after the view definition has been fetched.
                Dim device As DeviceModel = DeviceModel.getInstance

                ' With no current device, nothing is collected and all tables stay empty.
                If device.CurrentDevice Is Nothing Then Exit Sub

                Dim ViewLogsDefinition As ViewLogsDefinition
                'EZM
                Dim curDataSource As LogsDataSource
                ' A running realtime request takes precedence over the device's own data source.
                If device.PortCommunication.RegularRequester.IsRealtimeRunning = True Then
                    curDataSource = LogsDataSource.EZM

                ElseIf device.CurrentDevice.DataSource.ID = DeviceGroupId.PDB Then
                    curDataSource = LogsDataSource.PDB

                ElseIf device.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
                    curDataSource = LogsDataSource.SD_Device

                ElseIf device.CurrentDevice.DataSource.ID = DeviceGroupId.CPAP Then
                    curDataSource = LogsDataSource.Therapy
                Else
                    ' Any other data source adds nothing to the tables.
                    Exit Sub
                End If
                ' The view definition for this device, source and selected mode decides which
                ' curves and bars may be collected.
                ViewLogsDefinition = ViewLogsDefinitions.getDefinition(device.CurrentDevice, curDataSource, device.CurrentDevice.selectedMode)
                device = Nothing
                '!!ALL CurveData; label properties are defined in TherapyInformationsView in the Properties section
                For Each curKindOfCurveView As KindOfCurveView In System.Enum.GetValues(GetType(KindOfCurveView))

                    ' Eight curve kinds have a Case here, and any other kind in the enum is
                    ' skipped even if the definition contains it. Each Case follows the same
                    ' pattern: fetch the list, and if it is not Nothing, store the list, store its
                    ' label and add a matching label to the panel.
                    If ViewLogsDefinition.HasCurveView(curKindOfCurveView) = True Then 'DO NOT ADD ALL PARAMETERS; ONLY THE PDB/CPAP/ SD###
                        Select Case curKindOfCurveView

                            Case KindOfCurveView.BreathFlow
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.BreathFlow)
                                If Not curCurveData Is Nothing Then
                                    ' Each enum value is visited only once, so Hashtable.Add never
                                    ' meets a duplicate key here.
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    ' The panel gets the same text as DiagramLabels, so the label
                                    ' column's width fits the longest row label.
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If

                            Case KindOfCurveView.Oxygen
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.Oxygen)
                                If Not curCurveData Is Nothing Then
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If

                            Case KindOfCurveView.Pressure
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.Pressure)
                                If Not curCurveData Is Nothing Then
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If

                            Case KindOfCurveView.Pulse
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.Pulse)
                                If Not curCurveData Is Nothing Then
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If

                            Case KindOfCurveView.RelativeBreathVolume
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.RelativeBreathVolume)
                                If Not curCurveData Is Nothing Then
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If

                            Case KindOfCurveView.SystemFlow
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.SystemFlow)
                                If Not curCurveData Is Nothing Then
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If

                            Case KindOfCurveView.Frequency
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.Frequency)
                                If Not curCurveData Is Nothing Then
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If

                            Case KindOfCurveView.TidalVolume
                                Dim curCurveData As IList = m_FormMain.m_therapyInformationsView.getCurveData(KindOfCurveView.TidalVolume)
                                If Not curCurveData Is Nothing Then
                                    allCurveData.Add(curKindOfCurveView, curCurveData)
                                    DiagramLabels.Add(curKindOfCurveView, m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.getCurveLabel(curKindOfCurveView), 5))
                                End If
                        End Select
                    End If

                Next

                '!! get all BarData: label properties are defined in TherapyInformationsView in the Properties section
                For Each curKindOfBarView As KindOfBarView In System.Enum.GetValues(GetType(KindOfBarView))

                    ' Ten bar kinds have a Case here. Their labels come from BarLabels rather than
                    ' getCurveLabel, and bar kinds without a Case are skipped.
                    If ViewLogsDefinition.HasBarView(curKindOfBarView) = True Then     ' bar data request
                        Select Case curKindOfBarView

                            Case KindOfBarView.Apnea
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.Apnea)
                                ' A list that is Nothing leaves the kind out of all three
                                ' collections, so no row is painted for it.
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.CentralApnoe
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.CentralApnoe)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.DeviceState
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.DeviceState)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.Hypopnoe
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.Hypopnoe)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.ObstructiveHypopnoe
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.ObstructiveHypopnoe)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.MixedApnoe
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.MixedApnoe)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.Mode
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.Mode)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.ObstructiveApnoe
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.ObstructiveApnoe)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.Resistance
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.Resistance)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If

                            Case KindOfBarView.Snore
                                Dim curBarData As IList = m_FormMain.m_therapyInformationsView.getBarData(KindOfBarView.Snore)
                                If Not curBarData Is Nothing Then
                                    allBarData.Add(curKindOfBarView, curBarData)
                                    DiagramLabels.Add(curKindOfBarView, m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView))
                                    FlowpanelLabels.Controls.Add(createIndicationLabel(m_FormMain.m_therapyInformationsView.BarLabels(curKindOfBarView), 5))
                                End If
                        End Select
                    End If
                Next
            Catch ex As Exception
                ' Curves are collected before bars, so a failure during the bar loop still leaves
                ' every curve in place.
                log.Error("error while trying to get PSGData-Painting from the GUI in Method: getAllPSGData ", ex)
            End Try
        End Sub

        ''' <summary>
        ''' The visible range runs from the view's left time edge for CurrentROItimeSize. One label
        ''' is added per grid step across that range.
        ''' </summary>
        Private Sub getTimeAxisData(ByRef ScaleSteps As TimeSpan, ByRef curROIrange As TimeRange, ByVal FlowpanelTimeLabels As FlowLayoutPanel)
            Try
                Dim curROItimeSize As TimeSpan = m_FormMain.m_therapyInformationsView.CurrentROItimeSize
                ScaleSteps = m_FormMain.m_therapyInformationsView.CurrentSmallTimeStepSize

                Dim curROISTRT As DateTime = m_FormMain.m_therapyInformationsView.getCurrentLeftTimeEdge
                ' The end of the range is the start plus the visible size, measured in ticks.
                Dim curROIEND As DateTime = curROISTRT.AddTicks(curROItimeSize.Ticks)

                'START TILL END
                curROIrange = New TimeRange(curROISTRT, curROIEND)
                ' A step of zero or less would never advance Step_time, so in that case no labels
                ' are made.
                If ScaleSteps.Ticks > 0 Then
                    Dim Step_time As DateTime = curROISTRT
                    ' The end is inclusive: a 600 s range with 60 s steps gives 11 labels, at 0,
                    ' 60, and so on up to 600 s. This matches the two frame edges plus the 9 inner
                    ' grid lines.
                    Do Until Step_time.Ticks > curROIEND.Ticks
                        ' Ranges of one minute or less show seconds in the labels. Longer ranges
                        ' show only hours and minutes.
                        If curROIrange.Span.Ticks <= TimeSpan.TicksPerMinute Then
                            FlowpanelTimeLabels.Controls.Add(createIndicationLabel(Step_time.ToString("HH:mm:ss"), 5))
                        Else
                            FlowpanelTimeLabels.Controls.Add(createIndicationLabel(Step_time.ToString("HH:mm"), 5))
                        End If
                        Step_time = Step_time.AddTicks(ScaleSteps.Ticks)
                    Loop
                End If
            Catch ex As Exception
                ' Labels added before a failure stay in the panel and are still painted.
                log.Error("error while trying to get TimeAxis-Data from the GUI in Method: getTimeAxisData ", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Draws the frame, then vertical lines every StepLinesX, starting one step in from the
        ''' left edge. The loop stops once the next line would fall within half a step of the right
        ''' edge, so no line crowds the frame border. At most 101 lines are drawn. For example, with
        ''' width 665 and step 66.5, lines fall at steps 1 through 9, and step 10 lands on the frame
        ''' itself.
        ''' </summary>
        Private Sub paintEmptyDiagram(ByVal e As PrintPageEventArgs, ByVal curInnerDiagramPen As Pen, ByVal curPaintRegion As Rectangle, ByVal StepLinesX As Single)
            Dim StartPosX As Single = curPaintRegion.Left + StepLinesX
            Try
                e.Graphics.DrawRectangle(Pens.Black, curPaintRegion)
                For i As Integer = 0 To 100
                    e.Graphics.DrawLine(curInnerDiagramPen, StartPosX, curPaintRegion.Top, StartPosX, curPaintRegion.Bottom)
                    StartPosX += StepLinesX
                    If StartPosX > curPaintRegion.Right - StepLinesX / 2 Then Exit For
                Next
            Catch ex As Exception
                log.Error("error while painting an empty BarDiagram in Method: paintEmptyBardiagram ", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Draws horizontal grid lines spread evenly between BottomTopEmtySpace below the top and
        ''' above the bottom. Optionally it also labels them from Max downward in the axis column,
        ''' and it adds a zero line when Min is negative.
        ''' </summary>
        Private Sub paintHorizontalDiagramLinesAndScale(ByVal e As PrintPageEventArgs, ByVal curInnerDiagramPen As Pen, ByVal curDiagramPaintRegion As Rectangle, _
                    ByVal BottomTopEmtySpace As Integer, ByVal curAxisPaintRegion As Rectangle, ByVal paintScalaLabels As Boolean, ByVal curValueRange As Margin)
            Try
                ' Integer division aims for roughly one line per 10 units. For example, a height
                ' of 85 gives 8.
                Dim approximatedNumberOfLines As Integer = curDiagramPaintRegion.Height \ 10
                ' With a range value of zero or less, nothing is drawn, and no division by zero
                ' can occur.
                If curValueRange.Value > 0 Then
                    Dim minimalStepSize As Single = gui.ViewUtils.getNextOrdinaryValueStepSize(curValueRange.Value, approximatedNumberOfLines)
                    ' CInt rounds the tick count to the nearest integer. For example, a value of
                    ' 20 with a step of 5 gives 4 ticks.
                    Dim numberOfTicks As Integer = CInt(curValueRange.Value / minimalStepSize)

                    ' For example, a height of 85 with a margin of 3 and 4 ticks gives 79 / 4 =
                    ' 19.75 units between lines.
                    Dim numberOfPixelsBetweenDiagramLines As Single = CSng((curDiagramPaintRegion.Height - (2 * BottomTopEmtySpace)) / numberOfTicks)

                    ' The loop runs from 0 to numberOfTicks inclusive, so both the top and bottom
                    ' lines are drawn. That is 5 lines for 4 ticks.
                    For i As Integer = 0 To numberOfTicks
                        Dim yPos As Single = curDiagramPaintRegion.Top + i * numberOfPixelsBetweenDiagramLines + BottomTopEmtySpace
                        e.Graphics.DrawLine(curInnerDiagramPen, curDiagramPaintRegion.Left, yPos, curDiagramPaintRegion.Right, yPos)
                        If paintScalaLabels Then
                            ' Labels count down from Max by one step per line. For Max 20 and a
                            ' step of 5, they read 20, 15, 10, 5, 0 from top to bottom.
                            Dim CurDiagramValue As Integer = CInt(curValueRange.Max - i * minimalStepSize)

                            ' The text is drawn 4 units above yPos so it sits roughly centred on
                            ' its line.
                            e.Graphics.DrawString(CurDiagramValue.ToString, FontMicro, Brushes.Black, curAxisPaintRegion.Left, yPos - 4)

                        End If
                    Next
                    ' The zero line is placed at half the region height, regardless of the actual
                    ' Min and Max values.
                    If curValueRange.Min < 0 Then
                        Dim yPos As Single = curDiagramPaintRegion.Top + curDiagramPaintRegion.Height / 2
                        e.Graphics.DrawLine(curInnerDiagramPen, curDiagramPaintRegion.Left, yPos, curDiagramPaintRegion.Right, yPos)
                        e.Graphics.DrawString("0", FontMicro, Brushes.Black, curAxisPaintRegion.Left, yPos - 4)
                    End If
                End If
            Catch ex As Exception
                log.Error("error while painting an empty BarDiagram in Method: paintEmptyBardiagram ", ex)
            End Try
        End Sub

    End Class
End Class
