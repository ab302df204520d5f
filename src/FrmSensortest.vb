' A Windows Forms dialog that runs a microphone test and a barometer test on the connected device
' and shows their progress and results. The Start button clears the result labels, then starts the
' microphone test and then the barometer test, keeping the port engaged only while each start
' command is issued. Results arrive later through shared events from CalibrationAndTests. The form
' subscribes to them in its constructor and unsubscribes while closing; a connection-lost event
' closes the form. The microphone state handler updates the labels and the progress bar and sets
' the paint and alarm fields, which the panel painting reads to draw a status picture with a green
' or red frame over its left or right half.
Imports log4net
Imports System.reflection
Imports ObdeRa.common
Imports ObdeRa.gui
Imports ObdeRa.devicecom
Imports ObdeRa.Deklarationen
Imports System.ComponentModel
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom.RCI
Imports ObdeRa.ValueMeasuring
Imports ObdeRa.ValueMeasuring.CalibrationAndTests

Public Class FrmSensortest
    ''' <summary>
    ''' One logger for the class, named after the declaring type.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Graphics over the off-screen bitmap, created at the start of each paint routine and disposed
    ''' at its end; no paint routine keeps it between calls.
    ''' </summary>
    Private _CurGraphics As Drawing.Graphics
    ''' <summary>
    ''' Off-screen image, sized once in the constructor from the panel's size at that moment; every
    ''' picture is composed here first and then copied to the panel in one step.
    ''' </summary>
    Private _BitmapBuffer As Bitmap

    ''' <summary>
    ''' Selects which half of the panel gets the frame; set by the state handler and reasserted by
    ''' each static paint routine.
    ''' </summary>
    Private _CurrentPaintState As PaintStates = PaintStates.LeftPicEnabled
    ''' <summary>
    ''' Selects the frame colour (green when off, red when on); reset to IsOff at the start of every
    ''' microphone state event.
    ''' </summary>
    Private _CurPaintAlarmState As PaintAlarmState = PaintAlarmState.IsOff

    ''' <summary>
    ''' Half the bitmap width, rounded by CInt, which rounds halves to even: a width of 301 gives
    ''' 150.5 and then 150.
    ''' </summary>
    Private _PicHalfWidth As Integer
    ''' <summary>
    ''' When True, the next paint in the right-picture state plays the sliding animation once, and
    ''' the paint handler then clears it; IDLE and the closed-outlet states set it again.
    ''' </summary>
    Private _ShowAnimation As Boolean = True

    ''' <summary>
    ''' Lets OnConnectionLosed post itself back onto the UI thread through BeginInvoke.
    ''' </summary>
    Private Delegate Sub ConnectionLoosingDelegate()

    Private Enum PaintStates
        LeftPicEnabled = 0
        RightPicEnabled = 1
    End Enum

    Private Enum PaintAlarmState
        IsOn = 0
        IsOff = 1
    End Enum

    ''' <summary>
    ''' InitializeComponent must run first because every following line uses the designer controls;
    ''' the bitmap is created last from the panel's laid-out size.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Me.Icon = ViewUtils.GetEmbeddedIcon
        Me.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 47, "Sensor test") 'sensor
        Me.BtnStart.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 1, "Start")
        Me.BtnCancel.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 2, "Close")
        Me.LblProgressStatus.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 27, "Ready")
        TextBoxResults.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 58, "Before running the microphone test, insert the flow resistor into the tube. Only run the test after closing the air outlet first!")
        Me.LblBaroHeadline.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 61, "Barometer:")
        Me.LblPressName.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 12, "Pressure") & ":"
        Me.LblTempName.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 62, "Temperature:")
        LblMICtestResultName.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 64, "Microphone test:")
        LblBaroTestResultName.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 65, "Barometer test:")
        LblResult.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 63, "Result:")
        Call clearTestResults()
        ' Subscribes to shared events, which keep this form referenced and keep calling into it
        ' until DeregisterListener removes the handlers in FormClosing.
        Call RegisterListener()
        _BitmapBuffer = New Bitmap(PnlPictures.Width, PnlPictures.Height)
        _PicHalfWidth = CInt(_BitmapBuffer.Width / 2)
    End Sub

    ''' <summary>
    ''' Attaches the three handlers in order; if reaching the requester throws, the error is logged
    ''' and the two test handlers already added stay attached.
    ''' </summary>
    Private Sub RegisterListener()
        Try
            AddHandler ValueMeasuring.CalibrationAndTests.MICtestValuesDetermined, AddressOf OnMICtestValuesDetermined
            AddHandler ValueMeasuring.CalibrationAndTests.BAROtestValuesDetermined, AddressOf OnBAROtestValuesDetermined
            AddHandler devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.ConnectionLose, AddressOf OnConnectionLosed

        Catch ex As Exception
            log.ErrorFormat("Error in method RegisterListener " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Removes exactly the handlers added in RegisterListener; RemoveHandler must name the same
    ''' methods, or the form stays subscribed.
    ''' </summary>
    Private Sub DeregisterListener()
        Try
            RemoveHandler ValueMeasuring.CalibrationAndTests.MICtestValuesDetermined, AddressOf OnMICtestValuesDetermined
            RemoveHandler ValueMeasuring.CalibrationAndTests.BAROtestValuesDetermined, AddressOf OnBAROtestValuesDetermined
            RemoveHandler devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.ConnectionLose, AddressOf OnConnectionLosed
        Catch ex As Exception
            log.ErrorFormat("Error in method DeregisterListener " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Resets only the four result labels and repaints; the text box and the progress bar keep
    ''' their contents until the next state event.
    ''' </summary>
    Private Sub clearTestResults()
        LblMICTestResultValue.Text = "--"
        LblMICTestResultValue.ForeColor = Color.Black

        LblBaroTestResultValue.Text = "--"
        LblBaroTestResultValue.ForeColor = Color.Black

        LblTempValue.Text = "--"
        LblPressValue.Text = "--"

        Refresh()
    End Sub


    ''' <summary>
    ''' Both starts only issue commands; their results come back later through the handlers
    ''' registered in RegisterListener.
    ''' </summary>
    Private Sub BtnStart_Click(sender As System.Object, e As System.EventArgs) Handles BtnStart.Click
        Call clearTestResults()
        Call startMicTest()
        Call startBaroTest()
    End Sub


    ''' <summary>
    ''' Handles one microphone state in four passes: progress text, progress bar, explanatory text,
    ''' then result label and frame picture.
    ''' </summary>
    Private Sub OnMICtestValuesDetermined(curMICTESTState As MICtestStates)

        Dim curProgressStatus As String = String.Empty
        Dim curTestResultString As String = String.Empty

        Try
            _CurPaintAlarmState = PaintAlarmState.IsOff
            'update the labels
            Select Case (curMICTESTState)
                ' IDLE re-arms the animation, so the next switch to the right picture slides the
                ' frame again.
                Case MICtestStates.IDLE
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 27, "Ready")
                    _ShowAnimation = True
                ' No progress text is chosen here, so the status label is blanked, because
                ' curProgressStatus is still empty.
                Case MICtestStates.SHOW_CLOSEAIROUT_PART1
                    _CurrentPaintState = PaintStates.LeftPicEnabled
                    _ShowAnimation = True
                Case MICtestStates.SHOW_CLOSEAIROUT_PART2
                    'Meldung: Waiting for closed air outlet…
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 48, "Waiting for closed air outlet…")
                    _CurrentPaintState = PaintStates.LeftPicEnabled
                    _ShowAnimation = True
                Case MICtestStates.SHOW_STARTCLOSEDTEST
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 49, "Running microphone test with closed air outlet…")
                    _CurrentPaintState = PaintStates.LeftPicEnabled
                    _ShowAnimation = True
                Case MICtestStates.SHOW_OPENAIROUT_PART1
                    'Meldung: Waiting for flow…
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 30, "Waiting for flow…")
                    ' Switching to the right picture leaves _ShowAnimation unchanged, so the slide
                    ' plays only if an earlier state re-armed it.
                    _CurrentPaintState = PaintStates.RightPicEnabled
                Case MICtestStates.SHOW_OPENAIROUT_PART2
                    'Meldung: Running microphone test with open air outlet...
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 50, "Running microphone test with open air outlet…")
                ' Alarm, info, error and COMMAND_END states all fall here and show "Ready".
                Case Else
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 27, "Ready")
            End Select
            Me.LblProgressStatus.Text = curProgressStatus
            Me.LblProgressStatus.Refresh()

            Select Case curMICTESTState
                Case MICtestStates.SHOW_STARTCLOSEDTEST, MICtestStates.SHOW_CLOSEAIROUT_PART2, MICtestStates.SHOW_OPENAIROUT_PART1, MICtestStates.SHOW_OPENAIROUT_PART2
                    ' The enum's numeric value becomes the bar position. It must lie within
                    ' ProgBarState's Minimum and Maximum; otherwise the setter throws, the Catch
                    ' below logs it, and the remaining updates for this event are skipped.
                    Me.ProgBarState.Value = curMICTESTState
                Case Else
                    Me.ProgBarState.Value = 0
            End Select
            Me.ProgBarState.Refresh()

            Select Case curMICTESTState
                ' Every alarm, info and error state below turns the frame red.
                Case MICtestStates.ALARM_FLOW_CLOSE
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 53, "Flow detected during test phase. Please make sure that the air outlet is closed and run the microphone test again.")
                    _CurPaintAlarmState = PaintAlarmState.IsOn
                Case MICtestStates.ALARM_FLOW_OPEN
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 54, "No flow detected! Please run the microphone test again and make sure that the the air outlet is opened when requested.")
                    _CurPaintAlarmState = PaintAlarmState.IsOn
                Case MICtestStates.ALARM_FLOW_FLUCTUATION
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 55, "During measurement the air outlet was not closed or opened properly.")
                    _CurPaintAlarmState = PaintAlarmState.IsOn
                Case MICtestStates.ALARM_HUMIDIFIER
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 45, "A humidifier has been detected! Please disconnect the humidifier before restarting.")
                    _CurPaintAlarmState = PaintAlarmState.IsOn
                Case MICtestStates.INFO_NO_MICTEST_IN_THERAPY
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 60, "Therapy in progress.") & Environment.NewLine & _
                                          ResourceTools.getResourceString(PRFrmMain.ADULng, 52, "Microphone test currently not possible.")
                    _CurPaintAlarmState = PaintAlarmState.IsOn
                Case MICtestStates.VALUE_ERROR
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 59, "The microphone test failed. Run the test again or check the hardware.")
                    _CurPaintAlarmState = PaintAlarmState.IsOn
                ' These two states leave the text box empty, since curTestResultString is still
                ' String.Empty.
                Case MICtestStates.SHOW_STARTCLOSEDTEST, MICtestStates.SHOW_OPENAIROUT_PART2
                    curTestResultString = curTestResultString
                Case MICtestStates.SHOW_CLOSEAIROUT_PART2
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 57, "Please close the air outlet.")
                Case MICtestStates.SHOW_OPENAIROUT_PART1
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 38, "Now, please open the air outlet.")
                Case MICtestStates.IDLE
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 58, "Before running the microphone test, insert the flow resistor into the tube. Only run the test after closing the air outlet first!")
                Case MICtestStates.COMMAND_END
                    curTestResultString = ResourceTools.getResourceString(PRFrmMain.ADULng, 51, "Microphone test successfully completed.")
                ' Any state not listed above also empties the text box.
                Case Else
                    'do nothing
            End Select

            'show specific information about any test
            TextBoxResults.Text = curTestResultString
            TextBoxResults.Refresh()

            Select Case curMICTESTState
                ' States still in progress show "--"; COMMAND_END shows success. Any other state,
                ' including all alarms, info and error states, counts as a failure and is shown in
                ' red.
                Case MICtestStates.IDLE, MICtestStates.SHOW_CLOSEAIROUT_PART1, MICtestStates.SHOW_CLOSEAIROUT_PART2, MICtestStates.SHOW_STARTCLOSEDTEST, MICtestStates.SHOW_OPENAIROUT_PART1, MICtestStates.SHOW_OPENAIROUT_PART2
                    LblMICTestResultValue.Text = "--"
                    LblMICTestResultValue.ForeColor = Color.Black
                Case MICtestStates.COMMAND_END
                    LblMICTestResultValue.Text = ResourceTools.getResourceString(PRFrmMain.BootLng, 6, "Succeed")
                    LblMICTestResultValue.ForeColor = Color.Green
                Case Else
                    LblMICTestResultValue.Text = ResourceTools.getResourceString(PRFrmMain.BootLng, 7, "Failed")
                    LblMICTestResultValue.ForeColor = Color.Red
            End Select

            PnlResultBackground.Refresh()
            ' Called directly with Nothing arguments, which works because the paint handler and
            ' its routines ignore sender and e and draw through CreateGraphics.
            Call PnlPictures_Paint(Nothing, Nothing)

        Catch ex As Exception
            log.ErrorFormat("rror in Method OnMICtestValuesDetermined " & ex.ToString, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' A Nothing argument is ignored. Only SUCCEEDED and DEFECT change the labels; any other state
    ''' leaves them as they were. The raw values are divided by 100: a temperature of 2356 shows
    ''' "23.6 °C" and a pressure of 101325 shows "1013 hPa".
    ''' </summary>
    Private Sub OnBAROtestValuesDetermined(curBAROTESTSvalue As ValueMeasuring.CalibrationAndTests.BaroTestValues)
        If (Not curBAROTESTSvalue Is Nothing) Then
            Select Case (curBAROTESTSvalue.CurBAROstate)
                Case ValueMeasuring.CalibrationAndTests.BAROstates.SUCCEEDED
                    LblBaroTestResultValue.ForeColor = Color.Green
                    LblBaroTestResultValue.Text = ResourceTools.getResourceString(PRFrmMain.BootLng, 6, "Succeed")
                    LblTempValue.Text = Math.Round(curBAROTESTSvalue.CurBAROtemperature / 100, 1).ToString & " °C"
                    LblPressValue.Text = Math.Round(curBAROTESTSvalue.CurBAROpressure / 100).ToString & " hPa"
                Case ValueMeasuring.CalibrationAndTests.BAROstates.DEFECT
                    LblBaroTestResultValue.Text = ResourceTools.getResourceString(PRFrmMain.BootLng, 7, "Failed")
                    LblBaroTestResultValue.ForeColor = Color.Red
                    LblTempValue.Text = "--"
                    LblPressValue.Text = "--"

            End Select

        End If
    End Sub


    ''' <summary>
    ''' Locks both buttons and shows a wait cursor while the start command runs.
    ''' DATA_CHANGE_NOT_ALLOWED gets a plain message with a hand icon; any other non-OK code shows
    ''' its error number with an exclamation icon.
    ''' </summary>
    Private Sub startMicTest()
        Dim curCaption As String
        Dim retStr1 As String
        Dim retStr2 As String
        Try
            curCaption = ResourceTools.getResourceString(PRFrmMain.ADULng, 64, "Microphone test:")
            Me.BtnStart.Enabled = False
            Me.BtnCancel.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' Paired with disengageCurPort in Finally, so the port is released even when starting
            ' throws.
            devicelog.DeviceModel.getInstance().PortCommunication.engageCurPort()

            Dim retErrCode As ErrorCodes = ValueMeasuring.CalibrationAndTests.StartMICtest()
            If retErrCode = ErrorCodes.DATA_CHANGE_NOT_ALLOWED Then
                retStr1 = ResourceTools.getResourceString(PRFrmMain.IniLng, 86, "This action is currently not possible.")
                MessageBox.Show(retStr1, curCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            ElseIf (retErrCode <> ErrorCodes.OK) Then
                ' The code returned by convertToExternErrorNumber is shown as an integer after the
                ' "Error:" label.
                retStr1 = ResourceTools.getResourceString(PRFrmMain.IniLng, 4, "Error:") & "  " & CInt(convertToExternErrorNumber(retErrCode))
                retStr2 = ResourceTools.getResourceString(PRFrmMain.IniLng, 5, "The data couldn't be transmitted correctly.")
                MessageBox.Show(retStr1 & Environment.NewLine & retStr2, curCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            log.ErrorFormat("error while start microphone test, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        Finally
            devicelog.DeviceModel.getInstance().PortCommunication.disengageCurPort()
            Me.Cursor = Cursors.Default
            Me.BtnStart.Enabled = True
            Me.BtnCancel.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors startMicTest for the barometer. Because message boxes are modal, any message from
    ''' the microphone start is closed before this one begins.
    ''' </summary>
    Private Sub startBaroTest()
        Dim curCaption As String
        Dim retStr1 As String
        Dim retStr2 As String

        Try
            curCaption = ResourceTools.getResourceString(PRFrmMain.ADULng, 65, "Barometer test:")
            Me.BtnStart.Enabled = False
            Me.BtnCancel.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            devicelog.DeviceModel.getInstance().PortCommunication.engageCurPort()

            Dim retErrCode As ErrorCodes = ValueMeasuring.CalibrationAndTests.StartBaroTest()
            If retErrCode = ErrorCodes.DATA_CHANGE_NOT_ALLOWED Then
                retStr1 = ResourceTools.getResourceString(PRFrmMain.IniLng, 86, "This action is currently not possible.")
                MessageBox.Show(retStr1, curCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            ElseIf (retErrCode <> ErrorCodes.OK) Then
                retStr1 = ResourceTools.getResourceString(PRFrmMain.IniLng, 4, "Error:") & "  " & CInt(convertToExternErrorNumber(retErrCode))
                retStr2 = ResourceTools.getResourceString(PRFrmMain.IniLng, 5, "The data couldn't be transmitted correctly.")
                MessageBox.Show(retStr1 & Environment.NewLine & retStr2, curCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            log.ErrorFormat("error while start Barometertest, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        Finally
            devicelog.DeviceModel.getInstance().PortCommunication.disengageCurPort()
            Me.Cursor = Cursors.Default
            Me.BtnStart.Enabled = True
            Me.BtnCancel.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' May be raised off the UI thread: it checks InvokeRequired on a control and, if needed, posts
    ''' itself through BeginInvoke. On the UI thread it hides and closes the form, which runs
    ''' FormClosing and the deregistration.
    ''' </summary>
    Private Sub OnConnectionLosed()
        If (Not Me.BtnStart.InvokeRequired) Then
            Me.Visible = False
            Me.Close()
        Else
            Me.BeginInvoke(New ConnectionLoosingDelegate(AddressOf OnConnectionLosed))
        End If
    End Sub

    ''' <summary>
    ''' In the right-picture state a pending animation plays once and clears the flag, so later
    ''' repaints draw the static right picture instead.
    ''' </summary>
    Private Sub PnlPictures_Paint(sender As Object, e As PaintEventArgs) Handles PnlPictures.Paint
        Select Case _CurrentPaintState
            Case PaintStates.LeftPicEnabled
                Call PaintLeftPicAsEnabled()
            Case PaintStates.RightPicEnabled
                If (_ShowAnimation = True) Then
                    Call paintAnimationToRight()
                    _ShowAnimation = False
                Else
                    Call PaintRightPicAsEnabled()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Draws Status_1 over the whole bitmap and the frame over the left half, from 0 to
    ''' _PicHalfWidth, then copies the result to the panel.
    ''' </summary>
    Private Sub PaintLeftPicAsEnabled()
        Dim gr As Drawing.Graphics
        Try

            ' Without the buffer nothing is drawn and the paint state stays as it was.
            If (_BitmapBuffer IsNot Nothing) Then
                _CurGraphics = Drawing.Graphics.FromImage(_BitmapBuffer)
                _CurGraphics.Clear(Color.White)
                _CurGraphics.DrawImage(My.Resources.Status_1, 0, 0, _BitmapBuffer.Width, _BitmapBuffer.Height)
                Select Case _CurPaintAlarmState
                    Case PaintAlarmState.IsOff
                        _CurGraphics.DrawImage(My.Resources.rahmen_grün, 0, 0, _PicHalfWidth, _BitmapBuffer.Height)
                    Case PaintAlarmState.IsOn
                        _CurGraphics.DrawImage(My.Resources.rahmen_rot, 0, 0, _PicHalfWidth, _BitmapBuffer.Height)
                End Select

                ' Draws straight onto the panel's surface outside the normal paint cycle, copying
                ' the buffer unscaled at the origin.
                gr = PnlPictures.CreateGraphics
                gr.DrawImageUnscaled(_BitmapBuffer, 0, 0)
                gr.Dispose()
                _CurGraphics.Dispose()

                _CurrentPaintState = PaintStates.LeftPicEnabled
            End If

            'Catch exception in case of form minimized
        Catch ex As Exception
            log.ErrorFormat("Error in method PaintLeftPicAsEnabled " & ex.ToString, ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Slides the frame from x = -1 toward the right half, redrawing and copying each step. The
    ''' step is 20 times the square root of the remaining fraction, so it shrinks near the end. With
    ''' a half width of 150, the positions are 0, 20, 39 (20 + 18.62, rounded into the Integer),
    ''' then 56.
    ''' </summary>
    Private Sub paintAnimationToRight()
        Dim curPos As Integer = 0
        Dim gr As Drawing.Graphics

        While (curPos < _PicHalfWidth)
            _CurGraphics = Drawing.Graphics.FromImage(_BitmapBuffer)
            _CurGraphics.Clear(Color.White)
            _CurGraphics.DrawImage(My.Resources.Status_1, 0, 0, _BitmapBuffer.Width, _BitmapBuffer.Height)
            Select Case _CurPaintAlarmState
                Case PaintAlarmState.IsOff
                    ' The frame is drawn 3 pixels wider than half and starts one pixel left of
                    ' curPos, over Status_1 rather than Status_2.
                    _CurGraphics.DrawImage(My.Resources.rahmen_grün, curPos - 1, 0, _PicHalfWidth + 3, _BitmapBuffer.Height)
                Case PaintAlarmState.IsOn
                    _CurGraphics.DrawImage(My.Resources.rahmen_rot, curPos - 1, 0, _PicHalfWidth + 3, _BitmapBuffer.Height)
            End Select

            gr = PnlPictures.CreateGraphics
            gr.DrawImageUnscaled(_BitmapBuffer, 0, 0)
            gr.Dispose()
            _CurGraphics.Dispose()
            curPos = curPos + Math.Sqrt(Math.Pow(20, 2) * (_PicHalfWidth - curPos) / _PicHalfWidth)
        End While

        ' Finishes on the static right picture, which also sets the paint state to
        ' RightPicEnabled.
        Call PaintRightPicAsEnabled()
    End Sub


    ''' <summary>
    ''' Draws Status_2 over the whole bitmap and the frame over the right half, starting one pixel
    ''' left of the midpoint, then copies the result to the panel.
    ''' </summary>
    Private Sub PaintRightPicAsEnabled()
        Dim gr As Drawing.Graphics
        Try

            If (_BitmapBuffer IsNot Nothing) Then
                _CurGraphics = Drawing.Graphics.FromImage(_BitmapBuffer)
                _CurGraphics.Clear(Color.White)
                _CurGraphics.DrawImage(My.Resources.Status_2, 0, 0, _BitmapBuffer.Width, _BitmapBuffer.Height)

                Select Case _CurPaintAlarmState
                    Case PaintAlarmState.IsOff
                        _CurGraphics.DrawImage(My.Resources.rahmen_grün, _PicHalfWidth - 1, 0, _PicHalfWidth, _BitmapBuffer.Height)
                    Case PaintAlarmState.IsOn
                        _CurGraphics.DrawImage(My.Resources.rahmen_rot, _PicHalfWidth - 1, 0, _PicHalfWidth, _BitmapBuffer.Height)
                End Select

                gr = PnlPictures.CreateGraphics
                gr.DrawImageUnscaled(_BitmapBuffer, 0, 0)
                gr.Dispose()
                _CurGraphics.Dispose()
                _CurrentPaintState = PaintStates.RightPicEnabled
            End If

            'Catch exception in case of form minimized
        Catch ex As Exception
            log.ErrorFormat("Error in method PaintRightPicAsEnabled " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which removes the event handlers.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As System.Object, e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unsubscribes before the form goes away, so the shared events no longer reach its disposed
    ''' controls.
    ''' </summary>
    Private Sub FrmSensortest_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call DeregisterListener()
    End Sub

    ''' <summary>
    ''' Moves focus to Start as soon as the results box is entered, so the read-only text never
    ''' holds a caret or selection.
    ''' </summary>
    Private Sub TextBoxResults_Enter(sender As Object, e As System.EventArgs) Handles TextBoxResults.Enter
        TextBoxResults.SelectionLength = 0
        BtnStart.Focus()
    End Sub

    ''' <summary>
    ''' On first display, clears any selection in the results box and gives focus to Start.
    ''' </summary>
    Private Sub FrmSensortest_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        TextBoxResults.SelectionLength = 0
        BtnStart.Focus()
    End Sub

End Class
