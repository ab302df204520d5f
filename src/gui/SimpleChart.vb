Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Collections

Namespace gui

''' <summary>
''' This SimpleChart class paint a not completely customizable <see cref="ServiceBookLines" />
''' </summary>
Public Class SimpleChart

#Region "Declarations"
    Private Const ChartTitleFontHeight As Integer = 12
    Private Const AxisTitleFontHeight As Integer = 8
    Private Const lineSpace As Integer = 5
    ''' <summary>
    ''' Length in pixels of a tick mark. Ticks reach ticksLinerWidth \ 2 = 5 pixels to each side of
    ''' the axis line, and the layout margins reuse the value (1.5 times gives 15).
    ''' </summary>
    Private Const ticksLinerWidth As Integer = 10

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Both images are replaced on every paintCharts call. m_image uses Background and ChartColor,
    ''' while m_printingImage repeats the same drawing on white.
    ''' </summary>
    Private m_image As Image
    Private m_printingImage As Image
    Private m_panel As Panel
    Private m_rect As RectangleF
    Private m_title As String
    Private m_xAxis As Axis
    Private m_yAxis As Axis
    Private m_background As Color
    Private m_chartColor As Color
    Private m_lineColor As Color
    Private m_fillColor As Color
    Private m_dataList As IList(Of PointPair)
    Private m_barList As IList(Of RectangleF)
    ''' <summary>
    ''' While False, paintChart returns at once, so paintCharts still builds both bitmaps but they
    ''' hold only the background fills.
    ''' </summary>
    Private m_doLayout As Boolean
    Private m_dockStyle As DockStyle
    Private m_fillCurve As Boolean
    Private m_paintXGridLine As Boolean
    Private m_paintYGridLine As Boolean

#End Region

#Region "Constructor"
    ''' <summary>
    ''' A chart drawn for the given panel: its size follows the panel when docked, and the panel
    ''' shows Image. The chart starts without title, data or bars, with empty axis labels and both
    ''' axes from 0 to 10; any change of an axis repaints it.
    ''' </summary>
    ''' <param name="panel">the panel the chart is shown on</param>
    Public Sub New(ByVal panel As Panel)
        Me.m_panel = panel
        Me.m_title = String.Empty
        Me.m_background = panel.BackColor
        Me.m_xAxis = New Axis(String.Empty, 0, 10)
        Me.m_yAxis = New Axis(String.Empty, 0, 10)
        AddHandler Me.m_xAxis.PropertyChange, AddressOf OnAxisPropertyChange
        AddHandler Me.m_yAxis.PropertyChange, AddressOf OnAxisPropertyChange
        Me.m_dataList = New List(Of PointPair)
        Me.m_doLayout = True
    End Sub
#End Region

#Region "Methods"

#Region "Public Methods"
    ''' <summary>
    ''' resume the layout, the charts will be repainted.
    ''' </summary>
    Public Sub resumeLayout()
        ' The flag has to be set before paintCharts, because paintChart draws nothing while it is
        ' False.
        Me.m_doLayout = True
        Me.paintCharts()
    End Sub

    ''' <summary>
    ''' suspend the layout, the charts will not be repainted.
    ''' </summary>
    Public Sub suspendLayout()
        ' Only clears the flag. Property setters still call paintCharts afterwards, but the chart
        ' content is skipped until resumeLayout.
        Me.m_doLayout = False
    End Sub

    ''' <summary>
    ''' if the input number is positive, it is made negative, so that the sign
    ''' is counted when the size of the chart's area is set.
    ''' </summary>
    ''' <param name="number">the number, which value has to be displayed</param>
    ''' <returns>the negative value of <paramref name="number"/></returns>
    Private Function getMaxSignsOfNumber(ByVal number As Single) As Single
        ' Making the value negative adds a minus sign to the measured text, so the margin is wide
        ' enough for either sign. For example, 25 is measured as "-25.0" rather than "25.0".
        If number > 0 Then
            number = -number
        End If

        Return number
    End Function

    ''' <summary>
    ''' rectangle for the chart include the both axis.
    ''' </summary>
    Public Property ChartRectangle() As RectangleF
        Get
            Return Me.m_rect
        End Get
        Set(ByVal value As RectangleF)
            ' Repaints only when the rectangle really changes.
            If Not (Me.m_rect = value) Then
                Me.m_rect = value
                Me.paintCharts()
            End If
        End Set
    End Property

    ''' <summary>
    ''' the rectangle which shows the space the shows the space the draw the datas 
    ''' (X and Y datas) on the chart.
    ''' </summary>
    Public ReadOnly Property ChartDataRect() As RectangleF
        Get

            Dim textFontChart As Font = Nothing
            Dim titleFontChart As Font = Nothing
            Dim chartFontFamily As FontFamily = Nothing
            Dim resultRect As RectangleF = Nothing
            Dim yMinsize As Single
            Dim yMaxsize As Single
            Dim xMinsize As Single
            Dim xMaxsize As Single
            Dim chartDataHeight As Single
            Dim marginLeft As Single
            Dim marginTop As Single
            Dim chartDataWidth As Single
            Dim graph As Graphics = Nothing

            Try

                Me.getDataRange(xMinsize, yMaxsize, xMaxsize, yMinsize)

                graph = Me.m_panel.CreateGraphics
                chartFontFamily = New FontFamily("Arial")
                textFontChart = New Font(chartFontFamily, AxisTitleFontHeight, FontStyle.Regular)
                titleFontChart = New Font(chartFontFamily, ChartTitleFontHeight, FontStyle.Regular)

                ' Labels are measured as negative numbers with one decimal, so the margins leave
                ' room for a minus sign and a fraction digit.
                Dim xMaxTextSize As SizeF = graph.MeasureString(Me.getMaxSignsOfNumber(yMinsize).ToString("0.0"), textFontChart)
                Dim yMaxTextSize As SizeF = graph.MeasureString(Me.getMaxSignsOfNumber(xMinsize).ToString("0.0"), textFontChart)
                Dim titleXTextSize As SizeF = graph.MeasureString(Me.XAxis.Label, textFontChart)
                Dim titleYTextSize As SizeF = graph.MeasureString(Me.YAxis.Label, textFontChart)
                Dim titleTextSize As SizeF = graph.MeasureString(Me.Title, titleFontChart)

                ' Height left for the data after the title, one row of tick labels, the x axis
                ' title, two AxisTitleFontHeight gaps (16) and lineSpace (5).
                chartDataHeight = Me.RealChartHeight - (titleTextSize.Height + xMaxTextSize.Height + titleXTextSize.Height + AxisTitleFontHeight * 2 + lineSpace)
                ' Width left after two tick lengths (20), the rotated y title's text height, a
                ' label width, lineSpace and half of another label width. The half width leaves
                ' room for a label centred on the right edge.
                chartDataWidth = Me.RealChartWidth - (ticksLinerWidth * 2 + titleYTextSize.Height + xMaxTextSize.Width + lineSpace + (yMaxTextSize.Width / 2))
                ' Example: a rotated y title 13 high and a label 30 wide give 15 + 13 + 30 + 5 =
                ' 63 pixels from the left edge.
                marginLeft = ticksLinerWidth * 1.5 + titleYTextSize.Height + xMaxTextSize.Width + lineSpace
                ' The title is drawn at y = lineSpace, so the data area starts 15 pixels below its
                ' measured height.
                marginTop = ticksLinerWidth * 1.5 + titleTextSize.Height

                resultRect = New Drawing.RectangleF(marginLeft, marginTop, chartDataWidth, chartDataHeight)

            Catch ex As Exception
                'will do nothing and return empty chart area

            Finally
                If Not (textFontChart Is Nothing) Then
                    textFontChart.Dispose()
                End If
                If Not (titleFontChart Is Nothing) Then
                    titleFontChart.Dispose()
                End If
                If Not (chartFontFamily Is Nothing) Then
                    chartFontFamily.Dispose()
                End If
                If Not (graph Is Nothing) Then
                    graph.Dispose()
                End If
            End Try

            ' After any exception resultRect is still Nothing, which for RectangleF is the
            ' rectangle at (0, 0) with zero size.
            Return resultRect
        End Get
    End Property

    ''' <summary>
    ''' hight of the chart area.
    ''' </summary>
    Public ReadOnly Property RealChartHeight() As Single
        Get

            ' Docked Left, Right or Fill, the chart takes the panel's height; otherwise the height
            ' comes from ChartRectangle. Any other DockStyle value returns Nothing, which is 0
            ' here.
            If Me.Dock = DockStyle.None Then
                Return Me.ChartRectangle.Height
            ElseIf Me.Dock = DockStyle.Top Then
                Return Me.ChartRectangle.Height
            ElseIf Me.Dock = DockStyle.Left Then
                Return Me.m_panel.Height
            ElseIf Me.Dock = DockStyle.Right Then
                Return Me.m_panel.Height
            ElseIf Me.Dock = DockStyle.Bottom Then
                Return Me.ChartRectangle.Height
            ElseIf Me.Dock = DockStyle.Fill Then
                Return Me.m_panel.Height
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' width of the chart area.
    ''' </summary>
    Private ReadOnly Property RealChartWidth() As Single
        Get
            ' Mirror of RealChartHeight: Top, Bottom and Fill take the panel's width, while None,
            ' Left and Right take ChartRectangle's width.
            If Me.Dock = DockStyle.None Then
                Return Me.ChartRectangle.Width
            ElseIf Me.Dock = DockStyle.Top Then
                Return Me.m_panel.Width
            ElseIf Me.Dock = DockStyle.Left Then
                Return Me.ChartRectangle.Width
            ElseIf Me.Dock = DockStyle.Right Then
                Return Me.ChartRectangle.Width
            ElseIf Me.Dock = DockStyle.Bottom Then
                Return Me.m_panel.Width
            ElseIf Me.Dock = DockStyle.Fill Then
                Return Me.m_panel.Width
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' use to fill the curve space or not.
    ''' </summary>
    Public Property FillCurve() As Boolean
        Get
            Return Me.m_fillCurve
        End Get
        Set(ByVal value As Boolean)
            ' Does not repaint. The value takes effect on the next paintCharts call, as with
            ' FillColor, PaintXGridLine, PaintYGridLine and Dock.
            Me.m_fillCurve = value
        End Set
    End Property

    ''' <summary>
    ''' Title of the chart.
    ''' </summary>
    Public Property Title() As String
        Get
            Return Me.m_title
        End Get
        Set(ByVal value As String)
            If (Not Me.m_title.Equals(value)) Then
                Me.m_title = value
                Me.paintCharts()
            End If
        End Set
    End Property

    ''' <summary>
    ''' X <see cref="Axis" />.
    ''' </summary>
    Public ReadOnly Property XAxis() As Axis
        Get
            Return Me.m_xAxis
        End Get
    End Property

    ''' <summary>
    ''' Y <see cref="Axis" />
    ''' </summary>
    Public ReadOnly Property YAxis() As Axis
        Get
            Return Me.m_yAxis
        End Get
    End Property

    ''' <summary>
    ''' background color of the widget.
    ''' </summary>
    Public Property Background() As Color
        Get
            Return Me.m_background
        End Get
        Set(ByVal value As Color)
            Me.m_background = value
            Me.paintCharts()
        End Set
    End Property

    ''' <summary>
    ''' background color of the chart 
    ''' </summary>
    Public Property ChartColor() As Color
        Get
            Return Me.m_chartColor
        End Get
        Set(ByVal value As Color)
            Me.m_chartColor = value
            Me.paintCharts()
        End Set
    End Property

    ''' <summary>
    ''' color of the curve line.
    ''' </summary>
    Public Property LineColor() As Color
        Get
            Return Me.m_lineColor
        End Get
        Set(ByVal value As Color)
            Me.m_lineColor = value
            Me.paintCharts()
        End Set
    End Property


    ''' <summary>
    ''' color of the curve area filling color.
    ''' </summary>
    Public Property FillColor() As Color
        Get
            Return Me.m_fillColor
        End Get
        Set(ByVal value As Color)
            Me.m_fillColor = value
        End Set
    End Property

    ''' <summary>
    ''' add a curve to the chart.
    ''' </summary>
    ''' <param name="aPointList">list of points which should be paint</param>
    Public Sub addCurve(ByVal aPointList As IList(Of PointPair))
        ' Assigning through DataList repaints at once, so the list has to be complete before it is
        ' passed in.
        Me.DataList = aPointList
    End Sub

    ''' <summary>
    ''' add a list of Bars to the chart. This bars will be draw a the normal way 
    ''' of a bar chart
    ''' </summary>
    ''' <param name="aBarList">bar list</param>
    Public Sub addBars(ByVal aBarList As IList(Of RectangleF))
        'create list of pointPairs
        Dim barPairPointList As New List(Of PointPair)

        ' Each bar becomes four corners traced up the left side, across the top and down the right
        ' side. X=2, Y=0, W=1, H=5 gives (2,0), (2,5), (3,5), (3,0), and consecutive bars are
        ' joined along their base by the curve. A Nothing list yields an empty curve.
        If Not aBarList Is Nothing Then
            For Each tmp As RectangleF In aBarList
                barPairPointList.Add(New PointPair(tmp.X, tmp.Y))
                barPairPointList.Add(New PointPair(tmp.X, tmp.Y + tmp.Height))
                barPairPointList.Add(New PointPair(tmp.X + tmp.Width, tmp.Y + tmp.Height))
                barPairPointList.Add(New PointPair(tmp.X + tmp.Width, tmp.Y))
            Next
        End If

        ' The rectangles are kept as given for intersectedBarData.
        Me.m_barList = aBarList

        'set value in the list of datas
        addCurve(barPairPointList)
    End Sub

    ''' <summary>
    ''' list of points which shows on the chart
    ''' </summary>
    Public Property DataList() As IList(Of PointPair)
        Get
            Return Me.m_dataList
        End Get
        Set(ByVal value As IList(Of PointPair))
            ' Repaints on every assignment, even when the same list is assigned again.
            Me.m_dataList = value
            Me.paintCharts()
        End Set
    End Property

    ''' <summary>
    ''' image of the chart, use when print a chart.
    ''' </summary>
    Public ReadOnly Property Image() As Image
        Get
            Return Me.m_image
        End Get
    End Property

    ''' <summary>
    ''' image of the chart, use when print a chart.
    ''' </summary>
    Public ReadOnly Property PrintingImage() As Image
        Get
            Return Me.m_printingImage
        End Get
    End Property

    Public Property PaintXGridLine() As Boolean
        Get
            Return Me.m_paintXGridLine
        End Get
        Set(ByVal value As Boolean)
            Me.m_paintXGridLine = value
        End Set
    End Property

    Public Property PaintYGridLine() As Boolean
        Get
            Return Me.m_paintYGridLine
        End Get
        Set(ByVal value As Boolean)
            Me.m_paintYGridLine = value
        End Set
    End Property

    ''' <summary>
    ''' Control how a control is attached to its parent and how it resizes 
    ''' in relation to the parent control.
    ''' </summary>
    Public Property Dock() As DockStyle
        Get
            Return Me.m_dockStyle
        End Get
        Set(ByVal value As DockStyle)
            If Not (Me.m_dockStyle = value) Then

                Me.m_dockStyle = value
            End If
        End Set
    End Property
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' if an axis has changed at all, the chart should be repainted.
    ''' </summary>
    Private Sub OnAxisPropertyChange()
        paintCharts()
    End Sub

    ''' <summary>
    ''' The method add a mapping datas, that the X axis of a chart display the 
    ''' correct hours of the day. The X axis will show from 12 to 12 and not from
    ''' 0 to 1 to 24. This method add a value mapping and return a dictionary 
    ''' contains the paired values.
    ''' </summary>
    ''' <returns>dictionary contains the paired values</returns>
    Public ReadOnly Property MappingDataOnTimeAxis() As Hashtable
        Get
            ' Built anew on each access. Keys are the strings "0" to "24" (25 entries): 0 to 11
            ' map to 12 to 23, and 12 to 24 map to 0 to 12, so both "0" and "24" map to 12. Only
            ' whole x values from 0 to 24 find a key.
            Dim resultHash As New Hashtable

            For i As Integer = 0 To 24
                If i < 12 Then
                    resultHash.Add(i.ToString, i + 12)
                Else
                    resultHash.Add(i.ToString, i - 12)
                End If
            Next

            Return resultHash
        End Get
    End Property

    ''' <summary>
    ''' paint the chart and the point list.
    ''' </summary>
    Private Sub paintCharts()

        Dim graph As Graphics = Nothing
        Dim fillBrush As Brush = Nothing
        Dim paintingRect As RectangleF

        Try
            Dim chartHeight As Single = Me.RealChartHeight
            Dim chartWidth As Single = Me.RealChartWidth

            ' Convert.ToInt32 rounds to the nearest integer, with ties going to even. A size that
            ' rounds to 0 makes the Bitmap constructor throw, which the catch below logs.
            Me.m_image = New Bitmap(Convert.ToInt32(chartWidth), Convert.ToInt32(chartHeight))
            graph = Graphics.FromImage(Me.m_image)

            'clear everything
            graph.Clear(Me.Background)


            ' Computed once and reused for the printing image, so both images share one layout.
            paintingRect = Me.ChartDataRect

            fillBrush = New SolidBrush(Me.ChartColor)

            'fill with a color
            graph.FillRectangle(fillBrush, paintingRect)

            'paint the curve
            Me.paintChart(graph)

            ' The printing image repeats the drawing on white, whatever Background and ChartColor
            ' are.
            Me.m_printingImage = New Bitmap(Convert.ToInt32(chartWidth), Convert.ToInt32(chartHeight))
            graph.Dispose()
            graph = Graphics.FromImage(Me.m_printingImage)

            'clear everything
            graph.Clear(Color.White)

            fillBrush.Dispose()
            fillBrush = New SolidBrush(Color.White)

            'fill with a color
            graph.FillRectangle(fillBrush, paintingRect)

            Me.paintChart(graph)

        Catch ex As Exception
            log.ErrorFormat("error while paint gui/print chart, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not (fillBrush Is Nothing) Then
                fillBrush.Dispose()
            End If
            If Not (graph Is Nothing) Then
                graph.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' paint the chart and the point list.
    ''' </summary>
    ''' <param name="aGraphics">The <see cref="Panel" /> background graphic.</param> 
    Private Sub paintChart(ByVal aGraphics As System.Drawing.Graphics)

        Dim textFontChart As Font = Nothing
        Dim titleFontChart As Font = Nothing
        Dim chartFontFamily As FontFamily = Nothing
        Dim myPen As Pen = Nothing
        Dim solidPen As Pen = Nothing
        Dim distancePen As Pen = Nothing
        Dim dataRect As RectangleF
        Dim position As PointF
        Dim yDataMin As Single
        Dim yDataMax As Single
        Dim xDataMin As Single
        Dim xDataMax As Single
        Dim rangePaintingDataY As Single
        Dim rangePaintingDataX As Single
        Dim rangePaintingYAxis As Single
        Dim textHorizontalStartMargin As Single
        Dim state As GraphicsState
        Dim pointStateCurve As List(Of PointF)
        Dim textSize As SizeF
        Dim startDraw As PointF
        Dim currentDataStepSize As Single
        Dim positionOfMarkedTextOnAxis As PointF
        Dim currentMarkedTextOnAxis As Single
        Dim oldOriginXTextAxis As Single
        Dim oldOriginYTextAxis As Single
        Dim mappedHoursDictionary As Hashtable
        Dim mappedHour As Integer
        Dim fillBrush As Brush = Nothing

        ' Skips all drawing while layout is suspended.
        If Not Me.m_doLayout Then
            Return
        End If

        Try
            'save chartDataRect
            dataRect = Me.ChartDataRect

            chartFontFamily = New FontFamily("Arial")
            titleFontChart = New Font(chartFontFamily, ChartTitleFontHeight, FontStyle.Bold, GraphicsUnit.Pixel)
            textFontChart = New Font(chartFontFamily, AxisTitleFontHeight, FontStyle.Regular)

            ' Argument order is minX, maxX, minY, maxY, as getDataRange declares it.
            Me.getDataRange(xDataMin, xDataMax, yDataMin, yDataMax)

            rangePaintingDataY = yDataMax - yDataMin
            rangePaintingDataX = xDataMax - xDataMin

            ' Pixel height given to one y label. The data area height divided by it gives how many
            ' labels fit, e.g. 180 \ 18 = 10.
            rangePaintingYAxis = 18

            textSize = aGraphics.MeasureString(Me.getMaxSignsOfNumber(xDataMax).ToString("0.0"), textFontChart)

            ' Each x label gets the width of the widest one plus 10 pixels, so a 300 pixel area
            ' with 30 pixel slots fits 10 labels.
            textHorizontalStartMargin = textSize.Width + 10
            'how many numbers of the text would be displayed in height and width of the AxisArea.
            Dim chartAreaHeigthInNumbers As Integer = Convert.ToInt32(dataRect.Height) \ Convert.ToInt32(rangePaintingYAxis)
            Dim chartAreaWidthInNumbers As Integer = Convert.ToInt32(dataRect.Width) \ Convert.ToInt32(textHorizontalStartMargin)

            textSize = aGraphics.MeasureString(Me.Title, titleFontChart)
            Dim textStartPosition As Single = dataRect.X + (dataRect.Width - textSize.Width) / 2
            'draw title of the chart
            aGraphics.DrawString(Me.Title, titleFontChart, Brushes.Black, textStartPosition, lineSpace)

            'draw title of the Y axis
            textSize = aGraphics.MeasureString(Me.YAxis.Label, textFontChart)
            ' Rotated by 270 degrees, the string runs upward from its origin. The origin is
            ' therefore placed at the bottom of the centred span: top + (height - text width) / 2
            ' + text width.
            Dim textStartYPosition As Single = dataRect.Y + ((dataRect.Height - textSize.Width) / 2) + textSize.Width

            ' Save and Restore keep the rotation from reaching the drawing that follows.
            state = aGraphics.Save()
            aGraphics.TranslateTransform(lineSpace, textStartYPosition)
            aGraphics.RotateTransform(270)
            aGraphics.DrawString(Me.YAxis.Label, textFontChart, Brushes.Black, 0, 0)
            aGraphics.ResetTransform()
            aGraphics.Restore(state)

            'draw x axis title
            textSize = aGraphics.MeasureString(Me.XAxis.Label, textFontChart)
            textStartPosition = dataRect.X + (dataRect.Width - textSize.Width) / 2
            ' Places the x title below the tick labels, at the bottom edge plus 10 + 8 + 5 pixels.
            textStartYPosition = dataRect.Y + dataRect.Height + ticksLinerWidth + AxisTitleFontHeight + lineSpace
            aGraphics.DrawString(Me.XAxis.Label, textFontChart, Brushes.Black, textStartPosition, textStartYPosition)

            'create line pen for x and y axis
            myPen = New Pen(Color.Black, 1)

            'draw rectangle arround the chart area
            aGraphics.DrawRectangle(myPen, dataRect.X, dataRect.Y, dataRect.Width, dataRect.Height)

            'draw ticks on the y axis
            Dim dataStepSize As Single

            If Me.m_yAxis.AutoScale Then
                ' Asks for one step fewer than the labels that fit, since n labels bound n - 1
                ' steps.
                dataStepSize = Me.getSmallestStepSize(rangePaintingDataY, chartAreaHeigthInNumbers - 1)
            Else
                dataStepSize = Me.YAxis.StepSize
            End If

            If (Me.m_xAxis.AutoScale) Then
                currentDataStepSize = Me.getSmallestStepSize(rangePaintingDataX, chartAreaWidthInNumbers - 1)
            Else
                currentDataStepSize = Me.XAxis.StepSize
            End If

            'create pen for distance lines
            distancePen = New Pen(Color.Black, 0.5)
            '·· - ·· - ·
            distancePen.DashPattern = New Single() {1.0F, 2.0F, 1.0F, 2.0F}

            'start position of the y axis
            position = dataRect.Location
            ' Only its X is used: the right edge of the data area, where the y grid lines end.
            positionOfMarkedTextOnAxis = Me.getPositionToValue(New PointPair(xDataMax, yDataMin), xDataMin, yDataMin, xDataMax, yDataMax, dataRect)
            currentMarkedTextOnAxis = yDataMax
            oldOriginXTextAxis = xDataMin

            ' Labels run from yDataMax downward by dataStepSize until they pass below yDataMin, so
            ' the loop ends only with a positive step.
            While Not (currentMarkedTextOnAxis < yDataMin)
                textSize = aGraphics.MeasureString(currentMarkedTextOnAxis.ToString, textFontChart)
                ' Right-aligns the label left of the tick. Its right edge sits lineSpace plus half
                ' a tick (5 + 5) left of the axis, and the text is vertically centred on the tick.
                aGraphics.DrawString(currentMarkedTextOnAxis.ToString, textFontChart, Brushes.Black, dataRect.X - textSize.Width - lineSpace - ticksLinerWidth \ 2, position.Y - Convert.ToSingle(textFontChart.Height) / 2)
                aGraphics.DrawLine(myPen, dataRect.X - ticksLinerWidth \ 2, position.Y, dataRect.X + ticksLinerWidth \ 2, position.Y)
                If PaintYGridLine Then
                    aGraphics.DrawLine(distancePen, dataRect.X + ticksLinerWidth \ 2, position.Y, positionOfMarkedTextOnAxis.X, position.Y)
                End If

                currentMarkedTextOnAxis -= dataStepSize

                position = Me.getPositionToValue(New PointPair(oldOriginXTextAxis, currentMarkedTextOnAxis), xDataMin, yDataMin, xDataMax, yDataMax, dataRect)
            End While

            'draw ticks on x axis
            position = New PointF(dataRect.X, dataRect.Y + dataRect.Height)

            ' Only its Y is used: the top edge of the data area, where the x grid lines start.
            startDraw = Me.getPositionToValue(New PointPair(xDataMin, yDataMax), xDataMin, yDataMin, xDataMax, yDataMax, dataRect)
            oldOriginYTextAxis = yDataMin
            oldOriginXTextAxis = xDataMin


            If Me.XAxis.isTimeDiscrete Then

                'get hastable with mapped datas to the times
                mappedHoursDictionary = Me.MappingDataOnTimeAxis

                'increase time 
                While Not (oldOriginXTextAxis > xDataMax)

                    ' Each tick's label is the hour looked up for its x value. An x value without
                    ' a key, fractional or outside 0 to 24, gives Nothing, which CInt turns into
                    ' 0.
                    aGraphics.DrawLine(myPen, position.X, position.Y - ticksLinerWidth \ 2, position.X, position.Y + ticksLinerWidth \ 2)

                    'get the mapped specific hour of the specific data 
                    mappedHour = CInt(mappedHoursDictionary(oldOriginXTextAxis.ToString))
                    textSize = aGraphics.MeasureString(mappedHour.ToString, textFontChart)
                    aGraphics.DrawString(mappedHour.ToString, textFontChart, Brushes.Black, position.X - textSize.Width / 2, position.Y + lineSpace + ticksLinerWidth \ 2)

                    If PaintXGridLine Then
                        aGraphics.DrawLine(distancePen, position.X, startDraw.Y, position.X, position.Y - ticksLinerWidth \ 2)
                    End If

                    'old origin value plus stepsize
                    oldOriginXTextAxis += currentDataStepSize
                    position = Me.getPositionToValue(New PointPair(oldOriginXTextAxis, oldOriginYTextAxis), xDataMin, yDataMin, xDataMax, yDataMax, dataRect)
                End While
            Else

                ' Ticks run from xDataMin to xDataMax by the x step; like the y loop, this ends
                ' only with a positive step.
                While Not (oldOriginXTextAxis > xDataMax)
                    aGraphics.DrawLine(myPen, position.X, position.Y - ticksLinerWidth \ 2, position.X, position.Y + ticksLinerWidth \ 2)
                    textSize = aGraphics.MeasureString(oldOriginXTextAxis.ToString, textFontChart)
                    aGraphics.DrawString(oldOriginXTextAxis.ToString, textFontChart, Brushes.Black, position.X - textSize.Width / 2, position.Y + lineSpace + ticksLinerWidth \ 2)
                    If PaintXGridLine Then
                        aGraphics.DrawLine(distancePen, position.X, startDraw.Y, position.X, position.Y - ticksLinerWidth \ 2)
                    End If

                    'old origin value plus stepsize
                    oldOriginXTextAxis += currentDataStepSize
                    position = Me.getPositionToValue(New PointPair(oldOriginXTextAxis, oldOriginYTextAxis), xDataMin, yDataMin, xDataMax, yDataMax, dataRect)
                End While
            End If

            textSize = aGraphics.MeasureString("0", textFontChart)

            'draw x axis 
            Dim zeroPositionX As PointF = Me.getPositionToValue(New PointPair(xDataMin, 0), xDataMin, yDataMin, xDataMax, yDataMax, dataRect)
            ' The y = 0 line spans the full width. When 0 lies outside the y range, it falls
            ' outside the data area.
            Dim zeroLineEnd As PointF = Me.getPositionToValue(New PointPair(xDataMax, 0), xDataMin, yDataMin, xDataMax, yDataMax, dataRect)
            aGraphics.DrawLine(myPen, zeroPositionX.X, zeroPositionX.Y, zeroLineEnd.X, zeroLineEnd.Y)

            ' Drawn in addition to any tick label already at that height.
            aGraphics.DrawString("0", textFontChart, Brushes.Black, dataRect.X - (textSize.Width + lineSpace + ticksLinerWidth \ 2), zeroPositionX.Y - Convert.ToSingle(textFontChart.Height) / 2)

            pointStateCurve = New List(Of PointF)

            'create and add point to the draw point list
            For Each dataPoint As PointPair In Me.DataList
                pointStateCurve.Add(Me.getPositionToValue(New PointPair(dataPoint.X, dataPoint.Y), xDataMin, yDataMin, xDataMax, yDataMax, dataRect))
            Next

            ' DrawLines needs at least two points, so a single point draws nothing. FillPolygon
            ' closes the shape from the last point back to the first, and the line is then drawn
            ' on top.
            If pointStateCurve.Count > 1 Then

                solidPen = New Pen(Me.LineColor)
                If Me.FillCurve Then
                    fillBrush = New SolidBrush(Me.FillColor)
                    aGraphics.FillPolygon(fillBrush, pointStateCurve.ToArray)
                End If
                aGraphics.DrawLines(solidPen, pointStateCurve.ToArray)
            End If
        Catch ex As Exception

            ' A failure is logged and whatever was already drawn stays in the image.
            log.ErrorFormat("error while paint chart, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        Finally
            If Not (fillBrush Is Nothing) Then
                fillBrush.Dispose()
            End If
            If Not (titleFontChart Is Nothing) Then
                titleFontChart.Dispose()
            End If
            If Not (textFontChart Is Nothing) Then
                textFontChart.Dispose()
            End If
            If Not (chartFontFamily Is Nothing) Then
                chartFontFamily.Dispose()
            End If
            If Not (myPen Is Nothing) Then
                myPen.Dispose()
            End If
            If Not (solidPen Is Nothing) Then
                solidPen.Dispose()
            End If
            If Not (distancePen Is Nothing) Then
                distancePen.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' refresh the panel of the chart.
    ''' </summary>
    Public Sub refreshChart()
        ' Only refreshes the panel; it does not rebuild Image or PrintingImage.
        Me.m_panel.Refresh()
    End Sub

    ''' <summary>
    ''' Determines to min and max value of the data.
    ''' </summary>
    ''' <param name="minX">minimal value of the X data, which will be determined </param>
    ''' <param name="maxX">maximal value of the X data, which will be determined</param>
    ''' <param name="minY">minimal value of the Y data, which will be determined</param>
    ''' <param name="maxY">maximal value of the Y data, which will be determined</param>
    Public Sub getDataRange(ByRef minX As Single, ByRef maxX As Single, ByRef minY As Single, ByRef maxY As Single)
        Dim tmp As Single
        ' Sentinels that the first real value replaces. DataList must not be Nothing, since its
        ' Count is read next.
        minY = Single.MaxValue
        maxY = Single.MinValue
        minX = Single.MaxValue
        maxX = Single.MinValue

        'if datalist is empty the borders of the axis should be used
        If Me.DataList.Count = 0 Then
            ' With no data the axis bounds are used, made symmetric when they span zero: Min -3
            ' and Max 10 become -10 to 10, putting 0 in the middle.
            maxY = Me.YAxis.Max
            maxX = Me.XAxis.Max

            minY = Me.YAxis.Min
            minX = Me.XAxis.Min

            'if minimal and maximal value of the datas are higher and lower as 0
            If (minY < 0) And (maxY > 0) Then

                'the 0 should be positioned in the middle of the chart area. To suit 
                'the maximal value should be the absolute value of the greater value
                maxY = Math.Max(Math.Abs(maxY), Math.Abs(minY))

                'the minimal value should be the minus absolute value
                minY = maxY * -1
            End If

            'if minimal and maximal value of the datas are higher and lower as 0
            If (minX < 0) And (maxX > 0) Then

                'the 0 should be positioned in the middle of the chart area. To suit 
                'the maximal value should be the absolute value of the greater value
                maxX = Math.Max(Math.Abs(maxX), Math.Abs(minX))

                'the minimal value should be the minus absolute value
                minX = maxX * -1
            End If

        Else

            'get minimal and maximal value of the datas
            For Each dataPoint As PointPair In Me.DataList
                tmp = Math.Max(dataPoint.X, maxX)

                If (tmp > maxX) Then
                    maxX = dataPoint.X
                End If

                tmp = Math.Min(dataPoint.X, minX)
                If (tmp < minX) Then
                    minX = dataPoint.X
                End If

                tmp = Math.Max(dataPoint.Y, maxY)
                If (tmp > maxY) Then
                    maxY = dataPoint.Y
                End If

                tmp = Math.Min(dataPoint.Y, minY)
                If (tmp < minY) Then
                    minY = dataPoint.Y
                End If
            Next

            ' Padding by one before rounding keeps the largest value strictly below the top: 49.3
            ' becomes 50.3, then 50.
            maxY = Me.getAxisValue(maxY + 1)
            ' Minimums are padded only when negative; a non-negative minimum is later lowered to
            ' the axis minimum if that is smaller.
            If (minY < 0) Then
                minY = Me.getAxisValue(minY - 1)
            End If
            maxX = Me.getAxisValue(maxX + 1)
            If (minX < 0) Then
                minX = Me.getAxisValue(minX - 1)
            End If

            'if minimal and maximal value of the datas are higher and lower as 0
            If (minY < 0) And (maxY > 0) Then

                'the 0 should be positioned in the middle of the chart area. To suit 
                'the maximal value should be the absolute value of the greater value
                maxY = Math.Max(Math.Abs(maxY), Math.Abs(minY))

                'the minimal value should be the minus absolute value
                minY = maxY * -1
            End If

            'if minimal and maximal value of the datas are higher and lower as 0
            If (minX < 0) And (maxX > 0) Then

                'the 0 should be positioned in the middle of the chart area. To suit 
                'the maximal value should be the absolute value of the greater value
                maxX = Math.Max(Math.Abs(maxX), Math.Abs(minX))

                'the minimal value should be the minus absolute value
                minX = maxX * -1
            End If

            'if the minimal value of the datalist is higher as the minimal value
            'of the x axis, the value of the axis should be used
            If minX > Me.XAxis.Min Then
                ' For x the range therefore always covers XAxis.Min to XAxis.Max, and the data can
                ' only widen it.
                minX = Me.XAxis.Min
            End If

            'if the maximal value of the datalist is lower as the maximal value
            'of the x axis, the value of the axis should be used
            If maxX < Me.XAxis.Max Then
                maxX = Me.XAxis.Max
            End If

            'if the minimal value of the datalist is higher as the minimal value
            'of the y axis, the value of the axis should be used
            If minY > Me.YAxis.Min Then
                minY = Me.YAxis.Min

                'if the chartdata minY is smalller as 0 and maxY is greater as 0
                If (minY < 0) And (maxY > 0) Then
                    maxY = Math.Max(maxY, Math.Abs(minY))
                End If
            End If

            'if the maximal value of the datalist is lower as the maximal value
            'of the y axis, the value of the axis should be used
            If maxY < Me.YAxis.Max Then
                maxY = Me.YAxis.Max

                'if the chartdata minY is smalller as 0 and maxY is greater as 0
                If (maxY > 0) And (minY < 0) Then
                    minY = maxY * -1
                End If
            End If

        End If

        ' Rounds every bound outward as correctBorder does, for both the empty and the filled
        ' list.
        minY = Me.correctBorder(minY, True, Me.YAxis)
        minX = Me.correctBorder(minX, True, Me.XAxis)
        maxY = Me.correctBorder(maxY, False, Me.YAxis)
        maxX = Me.correctBorder(maxX, False, Me.XAxis)

    End Sub

    ''' <summary>
    ''' Determines the smallest step. 
    ''' </summary>
    ''' <param name="range">range of the datas</param>
    ''' <param name="count">start count</param>
    ''' <returns>smallest stepsize</returns>
    Private Function getSmallestStepSize(ByVal range As Single, ByVal count As Integer) As Single
        ' A count of 0 or less falls back to a step of 1.
        Dim lastStepSize As Single = 1
        Dim currentStepSize As Single

        'return standard datastep
        If count <= 0 Then
            Return lastStepSize
        End If

        ' Counts down until range / count is a multiple of 5. Range 100 with count 9 tries 11.1,
        ' 12.5, 14.3 and 16.7, then stops at count 5 with 20. If nothing fits down to 1, count
        ' reaches 0 and Single division gives infinity, leaving a single label.
        While True
            currentStepSize = range / Convert.ToSingle(count)
            If ((currentStepSize Mod 10 = 0) Or (currentStepSize Mod 5 = 0) Or (count = 0)) Then
                Exit While
            End If
            count -= 1
        End While
        Return currentStepSize
    End Function

    ''' <summary>
    ''' Calculate the assigned point from a specific value with a pointpair value.
    ''' </summary>
    ''' <param name="aDataPair">value which is to convert</param>
    ''' <param name="xDataMin">minimal x data value</param>
    ''' <param name="yDataMin">minimal y data value</param>
    ''' <param name="xDataMax">maximum x data value</param>
    ''' <param name="yDataMax">maximum y data value</param>
    ''' <param name="paintingRect">paint <see cref="Rectangle" /> of the chart area</param>
    ''' <returns>calculated value</returns>
    Private Function getPositionToValue( _
       ByVal aDataPair As PointPair, _
       ByVal xDataMin As Single, _
       ByVal yDataMin As Single, _
       ByVal xDataMax As Single, _
       ByVal yDataMax As Single, _
       ByVal paintingRect As RectangleF _
    ) As PointF

        ' Linear map from data to pixels, with y flipped because screen y grows downward. Rect
        ' (50, 20, 200, 100), x 0 to 10 and y 0 to 50 map (5, 25) to (50 + 5*200/10, 100 -
        ' 25*100/50 + 20) = (150, 70). Min and max must differ on each axis, or the Single
        ' division yields infinity or NaN.
        Dim newPosX As Single = ( _
              (paintingRect.X + ((aDataPair.X - xDataMin) * paintingRect.Width) / (xDataMax - xDataMin))
        )

        Dim newPosY As Single = ( _
         (paintingRect.Height - ((aDataPair.Y - yDataMin) * (paintingRect.Height) / (yDataMax - yDataMin)) + paintingRect.Y)
        )

        Dim positionValue As New PointF(newPosX, newPosY)

        Return positionValue
    End Function

    ''' <summary>
    ''' Calculate a specific value from a specific point.
    ''' </summary>
    ''' <param name="aPoint">point which is to convert</param>
    ''' <param name="xDataMin">minimal x data value</param>
    ''' <param name="yDataMin">minimal y data value</param>
    ''' <param name="xDataMax">maximum x data value</param>
    ''' <param name="yDataMax">maximum y data value</param>
    ''' <param name="paintingRect">paint <see cref="Rectangle" /> of the chart area</param>
    ''' <returns>value of a specific point</returns>
    Public Function getValueToPosition( _
       ByVal aPoint As PointF, _
       ByVal xDataMin As Single, _
       ByVal yDataMin As Single, _
       ByVal xDataMax As Single, _
       ByVal yDataMax As Single, _
       ByVal paintingRect As RectangleF _
    ) As PointPair

        ' Inverse of getPositionToValue. RectangleF.Contains excludes the right and bottom edges,
        ' and points outside return (0, 0), the same as a real value at the origin.
        Dim newValue As PointPair = New PointPair(0, 0)

        'position is equal or in painting area
        If paintingRect.Contains(aPoint) Then
            Dim newX As Single = ((xDataMin + (((xDataMax - xDataMin) * (aPoint.X - paintingRect.X)) / paintingRect.Width)))

            Dim newY As Single = ((yDataMax - (((yDataMax - yDataMin) * (aPoint.Y - paintingRect.Y)) / paintingRect.Height)))

            newValue = New PointPair(newX, newY)
        End If

        Return newValue
    End Function

    ''' <summary>
    ''' Round out the next greater five or ten value. 
    ''' </summary>
    ''' <param name="axisValue">value of the axis</param>
    ''' <returns>round out value</returns>
    Private Function getAxisValue(ByVal axisValue As Single) As Single
        ' Math.Round rounds halves to even: 2.5 becomes 2 and 3.5 becomes 4.
        axisValue = Convert.ToSingle(Math.Round(axisValue))

        Dim tmp As Single
        Dim resultValue As Single = axisValue
        Dim i As Integer = ticksLinerWidth

        ' Divides by i from 10 down until the quotient is a multiple of 0.5, then returns quotient
        ' * i. A whole value passes at i = 1 at the latest; 13 stops at i = 2 (6.5 * 2) and comes
        ' back as 13.
        While True
            tmp = axisValue / Convert.ToSingle(i)
            ' If the tmp value is dividable with 5 or 10 the AxisValue should be returned
            If ((tmp Mod 5 = 0) Or (tmp Mod 2 = 0) Or (tmp Mod 1 = 0) Or (tmp Mod 0.5 = 0) Or (i = 0)) Then
                If (i <> 0) Then
                    resultValue = tmp * i
                End If
                Exit While
            End If
            i -= 1
        End While

        Return resultValue
    End Function

    ''' <summary>
    ''' if the sizeChanges, the chart should be resized.
    ''' </summary>
    ''' <param name="sender">object where the event occurs</param>
    ''' <param name="e">EventArgs</param>
    Private Sub OnSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        paintCharts()
    End Sub

    ''' <summary>
    ''' Checks if a data are intersected by a bar of the chart.
    ''' </summary>
    ''' <param name="dataPair">data which should be checked</param>
    ''' <returns>delivers a rectangle with the data of intersected bar otherwise an empty rectangle</returns>
    Public Function intersectedBarData(ByVal dataPair As PointPair) As RectangleF

        ' m_barList must have been set by addBars with a list, since For Each over Nothing throws.
        ' RectangleF is a structure, so barRect is a copy and changing its X leaves m_barList
        ' untouched.
        For Each barRect As RectangleF In Me.m_barList
            'is data in a bar range ?
            If (barRect.Contains(dataPair.X, dataPair.Y)) Then

                'if the x-axis is timediscrete and X is hour, the hour which are smaller or equal than the current needs to be mapped back

                If Me.XAxis.isTimeDiscrete Then
                    'get hash table with the mapped datas
                    Dim mappedHoursDictionary As Hashtable = Me.MappingDataOnTimeAxis
                    Dim hourKey As String
                    Dim mappedData As Single
                    ' Reverses MappingDataOnTimeAxis by finding the key whose mapped value equals
                    ' the bar's X.
                    For Each hourKey In mappedHoursDictionary.Keys
                        mappedData = Convert.ToSingle(mappedHoursDictionary(hourKey))
                        If mappedData.Equals(barRect.X) Then
                            ' Value 12 belongs to both "0" and "24", and Hashtable order is not
                            ' defined. Turning 24 into 0 gives the same answer whichever key is
                            ' met first.
                            If Convert.ToSingle(hourKey) = 24 Then
                                barRect.X = 0
                            Else
                                barRect.X = Convert.ToSingle(hourKey)
                            End If
                            Exit For
                        End If
                    Next
                End If

                Return barRect
            End If
        Next
        ' Nothing here is RectangleF.Empty, with all fields 0.
        Return Nothing
    End Function

    ''' <summary>
    ''' Correct the border of the chart
    ''' </summary>
    ''' <param name="border">left, right, up, down border</param>
    ''' <param name="isMinimum">selection for minimal, maximal</param>
    ''' <param name="aAxis">specific axis of the coordination system of the chart</param>
    ''' <returns>corrected border</returns>
    Private Function correctBorder(ByVal border As Single, ByVal isMinimum As Boolean, ByVal aAxis As Axis) As Single

        ' Minimums round down and maximums round up, so the range only grows.
        If isMinimum Then
            border = System.Math.Floor(border)
        Else
            border = System.Math.Ceiling(border)
        End If

        If aAxis.AutoScale Then
            ' The border moves outward one unit at a time to the next multiple of 5: min 3 becomes
            ' 0, max 17 becomes 20 and min -7 becomes -10.
            While (border Mod 10 <> 0 And border Mod 5 <> 0)
                If (isMinimum) Then
                    border -= 1
                Else
                    border += 1
                End If
            End While
        Else
            ' The border is whole and moves by 1, so the loop ends only at a whole number that
            ' StepSize divides exactly; max 7 with StepSize 3 becomes 9.
            While (border Mod aAxis.StepSize <> 0)
                If (isMinimum) Then
                    border -= 1
                Else
                    border += 1
                End If
            End While
        End If
        Return border
    End Function

#End Region

#End Region

End Class

End Namespace
