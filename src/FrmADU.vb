''' <summary>
''' ADU test (drift test of the pressure measurement), opened from the times and counters view.
''' Start runs CalibrationAndTests.StartADUTest, which steps the device through its pressure range
''' and reports each measured pressure with the set (demand) pressure. The form draws measured
''' against set pressure and keeps the smallest and largest drift (measured - set). The printer
''' prints the same diagram and drift values through drawDiagram, ADUDriftValues and
''' PressureUnitText.
''' </summary>
Public Class FrmADU
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Smallest and largest drift (measured minus set pressure) of the last test, in the unit of
    ''' PressureUnitText.
    ''' </summary>
    Public Class DriftValues
        Public minDriftValue As Single
        Public maxDriftValue As Single
    End Class

    ''' <summary>
    ''' One reading: the set pressure and the pressure the device measured.
    ''' </summary>
    Private Structure ADUValue
        Public DemandValue As Single
        Public DeterminedValue As Single
    End Structure

    Private m_values As New List(Of ADUValue)
    Private m_driftValues As New DriftValues
    Private m_testRunning As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' fügt der Titelleiste ein Icon hinzu
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon()

        InitControls()
    End Sub

#Region "Properties"

    Public ReadOnly Property ADUDriftValues() As DriftValues
        Get
            Return m_driftValues
        End Get
    End Property

    ''' <summary>
    ''' The pressure unit of the current device, hPa when the device has no unit parameter.
    ''' </summary>
    Public ReadOnly Property PressureUnitText() As String
        Get
            Dim unitText As String = "hPa"
            Try
                If Not prDeviceHandle Is Nothing AndAlso ParaNames.PressureUnit <> -1 Then
                    unitText = gui.ViewUtils.getUnitString(CInt(prDeviceHandle.DevicePara(ParaNames.PressureUnit).Saved))
                End If
            Catch ex As Exception
                log.ErrorFormat("error while reading the pressure unit " & ex.ToString, ex.StackTrace)
            End Try
            Return unitText
        End Get
    End Property

#End Region

    Private Sub InitControls()
        Try
            Me.Text = common.ResourceTools.getResourceString(PRFrmMain.ADULng, 0, "ADU Test")
            BtnStart.Text = common.ResourceTools.getResourceString(PRFrmMain.ADULng, 1, "Start")
            BtnPrint.Text = common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 5, "Print")
            BtnClose.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
            BtnPrint.Enabled = False
            updateDriftLabel()
        Catch ex As Exception
            log.ErrorFormat("error in Method InitControls " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub updateDriftLabel()
        Dim driftText As String = common.ResourceTools.getResourceString(PRFrmMain.ADULng, 7, "Max Drift:")
        If m_values.Count > 0 Then
            driftText &= " " & m_driftValues.minDriftValue.ToString & "/ " & m_driftValues.maxDriftValue.ToString & " " & PressureUnitText
        End If
        LblDrift.Text = driftText
    End Sub

#Region "Test"

    Private Sub BtnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStart.Click
        Try
            m_values.Clear()
            m_driftValues = New DriftValues
            updateDriftLabel()
            PnlDiagram.Invalidate()

            BtnStart.Enabled = False
            BtnPrint.Enabled = False
            LblState.Text = common.ResourceTools.getResourceString(PRFrmMain.ADULng, 3, "Running")
            m_testRunning = True

            ' The flag is never cleared by the test itself (see CalibrationAndTests).
            ValueMeasuring.CalibrationAndTests.ADUtestIsCancelled = False
            AddHandler ValueMeasuring.CalibrationAndTests.PressureValueDetermined, AddressOf OnPressureValueDetermined
            devicelog.DeviceModel.getInstance.PortCommunication.engageCurPort()
            Try
                ValueMeasuring.CalibrationAndTests.StartADUTest()
            Finally
                devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
                RemoveHandler ValueMeasuring.CalibrationAndTests.PressureValueDetermined, AddressOf OnPressureValueDetermined
            End Try
        Catch ex As Exception
            log.ErrorFormat("error in Method BtnStart_Click " & ex.ToString, ex.StackTrace)
        Finally
            m_testRunning = False
            LblState.Text = String.Empty
            If Not Me.IsDisposed Then
                BtnStart.Enabled = True
                BtnPrint.Enabled = m_values.Count > 0
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the test on this thread for every step: stores the reading and updates the drift
    ''' range and the diagram.
    ''' </summary>
    Private Sub OnPressureValueDetermined(ByVal determinedValue As Single, ByVal demandValue As Single)
        Try
            Dim aValue As ADUValue
            aValue.DemandValue = demandValue
            aValue.DeterminedValue = determinedValue
            m_values.Add(aValue)

            Dim drift As Single = CSng(Math.Round(determinedValue - demandValue, 2))
            If m_values.Count = 1 Then
                m_driftValues.minDriftValue = drift
                m_driftValues.maxDriftValue = drift
            Else
                If drift < m_driftValues.minDriftValue Then m_driftValues.minDriftValue = drift
                If drift > m_driftValues.maxDriftValue Then m_driftValues.maxDriftValue = drift
            End If

            updateDriftLabel()
            PnlDiagram.Invalidate()
            PnlDiagram.Update()
        Catch ex As Exception
            log.ErrorFormat("error in Method OnPressureValueDetermined " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        If m_testRunning Then
            ' The running test stops after its current step and restores the device parameters.
            ValueMeasuring.CalibrationAndTests.ADUtestIsCancelled = True
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmADU_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If m_testRunning Then
            ' The form stays open until the test has put the device back.
            ValueMeasuring.CalibrationAndTests.ADUtestIsCancelled = True
            e.Cancel = True
        End If
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        Try
            ' The print dialog without IniData lists no documents and prints the ADU test page of
            ' this form (FrmPrint.tellPrintWithChecklist), with the dialog's page images.
            Dim aduPrinter As New Printer(PRFrmMain, Me)
            Using printView As New FrmPrint(Nothing, aduPrinter)
                printView.ShowDialog(Me)
            End Using
        Catch ex As Exception
            log.ErrorFormat("error in Method BtnPrint_Click " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Diagram"

    Private Sub PnlDiagram_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlDiagram.Paint
        drawDiagram(e.Graphics, PnlDiagram.ClientRectangle, False)
    End Sub

    Private Sub PnlDiagram_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlDiagram.Resize
        PnlDiagram.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws measured pressure (y) against set pressure (x) into r: the ideal line where both are
    ''' equal in grey, the readings as a line with points. For printing the diagram is drawn in
    ''' black on white.
    ''' </summary>
    Public Sub drawDiagram(ByVal g As Graphics, ByVal r As Rectangle, ByVal forPrinting As Boolean)
        Try
            Dim axisPen As Pen = Pens.Black
            Dim gridPen As New Pen(Color.LightGray)
            Dim valuePen As Pen
            Dim valueBrush As Brush
            Dim textBrush As Brush = Brushes.Black
            Dim textFont As New Font(FontFamily.GenericSansSerif, 7, FontStyle.Regular)

            If forPrinting Then
                valuePen = New Pen(Color.Black, 2)
                valueBrush = Brushes.Black
            Else
                g.FillRectangle(Brushes.White, r)
                valuePen = New Pen(Color.Blue, 2)
                valueBrush = Brushes.Blue
            End If

            ' Value range: the set and measured pressures, at least 0 to 1.
            Dim minValue As Single = 0
            Dim maxValue As Single = 1
            If m_values.Count > 0 Then
                minValue = Single.MaxValue
                maxValue = Single.MinValue
                For Each aValue As ADUValue In m_values
                    minValue = Math.Min(minValue, Math.Min(aValue.DemandValue, aValue.DeterminedValue))
                    maxValue = Math.Max(maxValue, Math.Max(aValue.DemandValue, aValue.DeterminedValue))
                Next
                minValue = CSng(Math.Floor(minValue))
                maxValue = CSng(Math.Ceiling(maxValue))
                If maxValue <= minValue Then maxValue = minValue + 1
            End If

            ' Room for the scale texts left and below.
            Dim textHeight As Integer = CInt(g.MeasureString("0", textFont).Height)
            Dim plot As New Rectangle(r.X + 4 * textHeight, r.Y + textHeight, r.Width - 5 * textHeight, r.Height - 3 * textHeight)
            If plot.Width <= 0 Or plot.Height <= 0 Then Exit Sub

            ' Grid and scale, one line per pressure step.
            Dim valueRange As Single = maxValue - minValue
            Dim scaleStep As Single = CSng(Math.Max(1, Math.Ceiling(valueRange / 10)))
            Dim v As Single = minValue
            Do While v <= maxValue
                Dim x As Single = plot.Left + (v - minValue) / valueRange * plot.Width
                Dim y As Single = plot.Bottom - (v - minValue) / valueRange * plot.Height
                g.DrawLine(gridPen, x, plot.Top, x, plot.Bottom)
                g.DrawLine(gridPen, plot.Left, y, plot.Right, y)
                g.DrawString(v.ToString, textFont, textBrush, x - textHeight / 2, plot.Bottom + 2)
                g.DrawString(v.ToString, textFont, textBrush, r.X, y - textHeight / 2)
                v += scaleStep
            Loop
            g.DrawRectangle(axisPen, plot)

            ' Ideal line: measured = set.
            g.DrawLine(Pens.Gray, plot.Left, plot.Bottom, plot.Right, plot.Top)

            ' Readings.
            Dim lastPoint As PointF = PointF.Empty
            For i As Integer = 0 To m_values.Count - 1
                Dim p As New PointF(plot.Left + (m_values(i).DemandValue - minValue) / valueRange * plot.Width, _
                                    plot.Bottom - (m_values(i).DeterminedValue - minValue) / valueRange * plot.Height)
                If i > 0 Then
                    g.DrawLine(valuePen, lastPoint, p)
                End If
                g.FillEllipse(valueBrush, p.X - 2, p.Y - 2, 4, 4)
                lastPoint = p
            Next

            ' Unit of both axes.
            g.DrawString(PressureUnitText, textFont, textBrush, plot.Right - 4 * textHeight, plot.Bottom + textHeight + 2)

            gridPen.Dispose()
            valuePen.Dispose()
            textFont.Dispose()
        Catch ex As Exception
            log.ErrorFormat("error in Method drawDiagram " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

#End Region

End Class
