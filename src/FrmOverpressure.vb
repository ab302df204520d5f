' Runs an excess-pressure calibration on the connected device from a dialog and shows its progress
' as it happens. The start button opens the current port, asks CalibrationAndTests to start the
' calibration, reports two specific error codes in a message box, and then releases the port.
' Progress then arrives through the OPCalibrationValuesDetermined event as a state plus a result.
' The handler maps these onto the status label, the progress bar, the result text and two paint
' fields (which picture to show and whether its frame is an alarm frame), and then redraws the
' picture panel. Listeners are added in the constructor and removed when the form closes, and a
' lost connection closes the form on the UI thread.
Imports System.ComponentModel
Imports log4net
Imports System.Reflection
Imports ObdeRa.common
Imports ObdeRa.gui
Imports System.Windows.Forms
Imports Deklarationen
Imports Deklarationen.PRFrmMain
Imports ObdeRa.devicelog
Imports ObdeRa.ValueMeasuring
Imports ObdeRa.devicecom
''' <summary>
''' The calibration event handler and the paint routines share state through _CurrentPaintState,
''' _CurPaintAlarmState and _ShowAnimation, so a change to how one sets them changes what the other
''' draws.
''' </summary>
Public Class FrmOverpressure

    '*******************************************************************************************
    '*  Logging 
    Private Shared ReadOnly log As ILog = _
     LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Lets OnConnectionLosed call itself again through BeginInvoke when the event is raised off
    ''' the UI thread.
    ''' </summary>
    Private Delegate Sub ConnectionLoosingDelegate()

    '*******************************************************************************************
    '*  Member Variables
    Private _CurGraphics As Graphics
    ''' <summary>
    ''' Off-screen image sized to PnlPictures once, in the constructor; it is not resized if the
    ''' panel's size changes later.
    ''' </summary>
    Private _BitmapBuffer As Bitmap
    ''' <summary>
    ''' Set by the event handler to request a picture, and set again by each static paint routine
    ''' after it has drawn.
    ''' </summary>
    Private _CurrentPaintState As PaintStates = PaintStates.LeftPicEnabled     ' save which picture to show
    ''' <summary>
    ''' Chooses the red (alarm) or green frame; the event handler resets it to IsOff at the start of
    ''' every event.
    ''' </summary>
    Private _CurPaintAlarmState As PaintAlarmState = PaintAlarmState.IsOff    ' Alarm_State
    ''' <summary>
    ''' Width of one of the two pictures in the buffer, used as the frame width and as the distance
    ''' the animated frame travels.
    ''' </summary>
    Private _PicHalfWidth As Integer
    ''' <summary>
    ''' One-shot flag: the slide animation plays only on the first right-picture paint after
    ''' Ready/Saved (without time-out), Start or WaitingForNoFlow sets it again.
    ''' </summary>
    Private _ShowAnimation As Boolean = True

    Private Enum PaintStates
        LeftPicEnabled
        RightPicEnabled
    End Enum

    Private Enum PaintAlarmState
        IsOn
        IsOff
    End Enum

    '*******************************************************************************************
    '*  Constructor
    Sub New()
        InitializeComponent()
        Me.Icon = ViewUtils.GetEmbeddedIcon
        BtnStart.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 1, "Start")
        BtnCancel.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 2, "Close")
        ' Registered here, before Load, so events can arrive as soon as the form exists;
        ' FormClosing removes them again.
        RegisterListener()
        ' Created after InitializeComponent so that PnlPictures already has its designed size.
        _BitmapBuffer = New Bitmap(Me.PnlPictures.Width, Me.PnlPictures.Height)
        ' Convert.ToInt32 rounds the Double half to even; for example, width 401 gives 200.5,
        ' which becomes 200, and width 403 gives 201.5, which becomes 202.
        _PicHalfWidth = Convert.ToInt32(_BitmapBuffer.Width / 2)
    End Sub

    '***********************************************************************************************************
    '       Register and DeRegister Listeners
    Private Sub RegisterListener()
        ' Both handlers share one Try, so if the second AddHandler throws, the first stays
        ' registered and the error is only logged.
        Try
            AddHandler ValueMeasuring.CalibrationAndTests.OPCalibrationValuesDetermined, AddressOf Me.OnOPCalibrationValuesDetermined
            AddHandler DeviceModel.getInstance.PortCommunication.RegularRequester.ConnectionLose, AddressOf Me.OnConnectionLosed
        Catch ex As Exception
            log.ErrorFormat("Error in method RegisterListener " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub
    Private Sub DeregisterListener()
        ' RemoveHandler with a new AddressOf still matches the registered delegate, because
        ' delegates compare equal by target object and method.
        Try
            RemoveHandler ValueMeasuring.CalibrationAndTests.OPCalibrationValuesDetermined, AddressOf Me.OnOPCalibrationValuesDetermined
            RemoveHandler DeviceModel.getInstance.PortCommunication.RegularRequester.ConnectionLose, AddressOf Me.OnConnectionLosed
        Catch ex As Exception
            log.ErrorFormat("Error in method DeregisterListener " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    '*************************************************************************************************
    '    
    '               Load, Start and Cancel Calibration
    '
    Private Sub FrmOverpressure_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 26, "Excess pressure calibration")
            LblProgressStatus.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 27, "Ready")
            ' Same text as the one shown later for Ready/Saved with a successful result, so the
            ' idle screen looks the same before and after a run.
            TextBoxResults.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 36, "Before starting the calibration, insert the flow resistor into the patient-sided tube connection. Now, close the flow resistor before starting the calibration.")
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler FrmOverpressure_Load " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    Private Sub BtnStart_Click(sender As System.Object, e As System.EventArgs) Handles BtnStart.Click
        ' start calibration
        startCalibration()
    End Sub


    ''' <summary>
    ''' Updates every control directly and calls Refresh after each one, so the new text and bar
    ''' appear before the handler returns.
    ''' </summary>
    Private Sub OnOPCalibrationValuesDetermined(ByVal curState As ValueMeasuring.CalibrationAndTests.OPCalibrationStates, ByVal curResult As ValueMeasuring.CalibrationAndTests.OPCalibrationResults)
        Dim curProgressStatus As String = String.Empty
        Dim curFlowStatus As String = String.Empty
        Try
            ' Cleared first so an alarm frame from an earlier event does not persist; any failing
            ' state or result below turns it on again.
            Me._CurPaintAlarmState = PaintAlarmState.IsOff
            Select Case curState
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Ready, ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Saved
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 27, "Ready")
                    ' On No_Flow_TimeOut the picture and animation flag keep their previous
                    ' values, so the panel stays on whichever picture was last shown.
                    If curResult <> ValueMeasuring.CalibrationAndTests.OPCalibrationResults.No_Flow_TimeOut Then
                        Me._CurrentPaintState = PaintStates.LeftPicEnabled
                        Me._ShowAnimation = True
                    Else
                        ' do nothing here => _CurrentPaintState is not changed – no paint activities
                    End If

                Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Start
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 28, "Calibration starts…")
                    Me._CurrentPaintState = PaintStates.LeftPicEnabled
                    Me._ShowAnimation = True

                Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.WaitingForNoFlow
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 29, "Calibration without flow in progress…")
                    Me._CurrentPaintState = PaintStates.LeftPicEnabled
                    Me._ShowAnimation = True

                Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.WaitingForFlowToStart
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 30, "Waiting for flow…")
                    ' Switches to the right picture without touching _ShowAnimation, so the slide
                    ' only plays if an earlier state armed it.
                    Me._CurrentPaintState = PaintStates.RightPicEnabled

                ' FlowCalibration and Closing change only the status text, leaving the picture as
                ' it was.
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.FlowCalibration
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 31, "Calibration with flow in progress…")

                Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Closing
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 32, "Completing calibration…")

                ' Catches Not_Available and any state not listed above, and marks the frame as an
                ' alarm.
                Case Else
                    curProgressStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 43, "Calibration is temporarily not possible!")
                    Me._CurPaintAlarmState = PaintAlarmState.IsOn
            End Select
            LblProgressStatus.Text = curProgressStatus
            LblProgressStatus.Refresh()

            ' Idle states reset the bar to 0; every other state writes its numeric enum value as
            ' the bar position.
            Select Case curState
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Ready, ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Saved, ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Not_Available
                    Me.ProgBarState.Value = 0
                Case Else
                    ' If the state's numeric value lies outside the bar's Minimum..Maximum,
                    ' setting Value throws ArgumentOutOfRangeException; the Catch below then skips
                    ' the result text and the repaint.
                    Me.ProgBarState.Value = CInt(curState)
            End Select
            Me.ProgBarState.Refresh()

            ' A result with no Case here (for example No_Flow_TimeOut) leaves curFlowStatus empty,
            ' so the result box is cleared.
            Select Case curResult
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.cancelled
                    curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 42, "Calibration aborted!")
                    Me._CurPaintAlarmState = PaintAlarmState.IsOn
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.Flow_detected
                    curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 39, "A flow has been detected! Please ensure that the resistor is closed before restarting the calibration.")
                    Me._CurPaintAlarmState = PaintAlarmState.IsOn
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.No_Flow_detected
                    curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 40, "No flow has been detected! Please ensure that the resistor is open before restarting the calibration.")
                    Me._CurPaintAlarmState = PaintAlarmState.IsOn
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.completed_successfully
                    ' A successful result is only worded by state; Not_Available still raises the
                    ' alarm even though the result reports success.
                    Select Case curState
                        Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Start, ValueMeasuring.CalibrationAndTests.OPCalibrationStates.WaitingForNoFlow, ValueMeasuring.CalibrationAndTests.OPCalibrationStates.FlowCalibration, ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Closing
                            curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 37, "Calibration in progress…")
                        Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.WaitingForFlowToStart
                            curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 38, "Now, please open the flow resistor.")
                        Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Ready, ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Saved
                            curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 36, "Before starting the calibration, insert the flow resistor into the patient-sided tube connection. Now, close the flow resistor before starting the calibration.")
                        Case ValueMeasuring.CalibrationAndTests.OPCalibrationStates.Not_Available
                            curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 44, "Please deactivate excess pressure alarm.")
                            Me._CurPaintAlarmState = PaintAlarmState.IsOn
                    End Select
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.Bacteriafilter
                    curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 46, "Bacteria filter set to 'YES'! Please change bacteria filter setting before restarting the calibration… ")
                    Me._CurPaintAlarmState = PaintAlarmState.IsOn
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.Battery_operation_detected
                    curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 35, "Battery operation has been detected! Please establish mains supply before restarting the calibration.")
                    Me._CurPaintAlarmState = PaintAlarmState.IsOn
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.Humidifier_detected
                    curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 45, "A humidifier has been detected! Please disconnect the humidifier before restarting the calibration.")
                    Me._CurPaintAlarmState = PaintAlarmState.IsOn
                Case ValueMeasuring.CalibrationAndTests.OPCalibrationResults.saved_successfully
                    curFlowStatus = ResourceTools.getResourceString(PRFrmMain.ADULng, 33, "Calibration successfully completed.")
            End Select
            TextBoxResults.Text = curFlowStatus
            TextBoxResults.Refresh()
            ' Calls the Paint handler directly with Nothing; it ignores both arguments and draws
            ' through CreateGraphics, so no PaintEventArgs is needed.
            PnlPictures_Paint(Nothing, Nothing)

        Catch ex As Exception
            log.ErrorFormat("rror in Method OnOPCalibrationValuesDetermined " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The outer Finally always releases the port, restores the cursor and re-enables both buttons,
    ''' including after the inner Catch returns early.
    ''' </summary>
    Private Sub startCalibration()
        Try
            Dim FrmCaptionString As String
            Dim result As devicecom.RCI.ErrorCodes
            Dim str1, str2 As String

            Try
                FrmCaptionString = ResourceTools.getResourceString(PRFrmMain.ADULng, 22, "Calibration")
                ' Both buttons stay disabled while the start call blocks, so the calibration
                ' cannot be started twice or the form closed mid-call.
                Me.BtnStart.Enabled = False
                Me.BtnCancel.Enabled = False
                Me.Cursor = Cursors.WaitCursor

                ' PortCommunication.*** start
                DeviceModel.getInstance.PortCommunication.engageCurPort()

                ' Only DATA_CHANGE_NOT_ALLOWED and APP_TRANSFER_ERROR produce a message; every
                ' other code, success included, is silent, and progress comes only through the
                ' event.
                result = ValueMeasuring.CalibrationAndTests.StartOverPressureCalibration()

                If result = devicecom.RCI.ErrorCodes.DATA_CHANGE_NOT_ALLOWED Then
                    str1 = ResourceTools.getResourceString(PRFrmMain.IniLng, 86, "This action is currently not possible.")
                    MessageBox.Show(str1, FrmCaptionString, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf result = devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR Then
                    ' Shows the code converted by convertToExternErrorNumber as a number, not the
                    ' internal enum value.
                    str1 = ResourceTools.getResourceString(PRFrmMain.IniLng, 4, "Error:") + "  " + CInt(devicecom.RCI.convertToExternErrorNumber(result)).ToString
                    str2 = ResourceTools.getResourceString(PRFrmMain.IniLng, 5, "The data couldn't be transmitted correctly.")
                    MessageBox.Show(str1 + System.Environment.NewLine + str2, FrmCaptionString, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                log.ErrorFormat("error while start Calibration, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
                ' Leaves after logging; the outer Finally still runs.
                Return
            End Try
        Finally
            DeviceModel.getInstance.PortCommunication.disengageCurPort()
            Me.Cursor = Cursors.Default
            Me.BtnStart.Enabled = True
            Me.BtnCancel.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Called from a non-UI thread, it posts itself through BeginInvoke, and that second call takes
    ''' the first branch; Close then raises FormClosing, which removes both listeners.
    ''' </summary>
    Private Sub OnConnectionLosed()
        If Not Me.BtnStart.InvokeRequired Then
            Me.Visible = False
            Me.Close()
        Else
            Me.BeginInvoke(New ConnectionLoosingDelegate(AddressOf OnConnectionLosed))
        End If
    End Sub


    '******************************************************************************************************
    '         Paint Routines
    '
    Private Sub PnlPictures_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PnlPictures.Paint
        ' Clearing _ShowAnimation after one run means later repaints, including ones Windows
        ' requests, draw the static right picture instead of replaying the slide.
        Select Case Me._CurrentPaintState
            Case PaintStates.LeftPicEnabled
                PaintLeftPicAsEnabled()
            Case PaintStates.RightPicEnabled
                If Me._ShowAnimation Then
                    ' The animation loops synchronously on the calling thread, so the form handles
                    ' no other input until the frame reaches the right half.
                    paintAnimationToRight()
                    Me._ShowAnimation = False
                Else
                    PaintRightPicAsEnabled()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds the whole image in _BitmapBuffer and copies it to the panel in one DrawImageUnscaled
    ''' call, so the panel never shows a half-drawn frame.
    ''' </summary>
    Private Sub PaintLeftPicAsEnabled()
        Try
            ' Check if BitmapBuffer is set
            If _BitmapBuffer IsNot Nothing Then
                ' Create CurGraphics for the BitmapBuffer
                _CurGraphics = System.Drawing.Graphics.FromImage(_BitmapBuffer)
                ' Clear CurGraphics
                _CurGraphics.Clear(Color.White)

                ' Status_1 is stretched across the full buffer; the frame drawn next covers only
                ' the left half, from x = 0 to _PicHalfWidth.
                _CurGraphics.DrawImage(My.Resources.Status_1, 0, 0, _BitmapBuffer.Width, _BitmapBuffer.Height)
                Select Case Me._CurPaintAlarmState
                    Case PaintAlarmState.IsOn
                        ' draw frame
                        _CurGraphics.DrawImage(My.Resources.rahmen_rot, 0, 0, _PicHalfWidth, _BitmapBuffer.Height)
                    Case Else
                        _CurGraphics.DrawImage(My.Resources.rahmen_grün, 0, 0, _PicHalfWidth, _BitmapBuffer.Height)
                End Select

                ' Create PaintOnGraphics for PnlPictures
                Dim PaintOnGraphics As Graphics = Me.PnlPictures.CreateGraphics()
                ' Draw image from Bitmap onto Graphics
                PaintOnGraphics.DrawImageUnscaled(_BitmapBuffer, 0, 0)
                PaintOnGraphics.Dispose()
                _CurGraphics.Dispose()
                '
                Me._CurrentPaintState = PaintStates.LeftPicEnabled
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method PaintLeftPicAsEnabled " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    Private Sub paintAnimationToRight()
        Dim animPosition As Integer = 0

        Dim statusImage As Bitmap = My.Resources.Status_1
        Dim redFrame As Bitmap = My.Resources.rahmen_rot
        Dim greenFrame As Bitmap = My.Resources.rahmen_grün
        ' Each pass advances by 20·sqrt((half − pos)/half), so the frame starts fast and slows
        ' toward the right. With half = 200: 0 becomes 20, then 20 + 18.97 rounds to 39, and near
        ' the end 199 + 1.41 rounds to 200, which ends the loop.
        While animPosition < Me._PicHalfWidth
            _CurGraphics = System.Drawing.Graphics.FromImage(_BitmapBuffer)
            ' Clear CurGraphics
            _CurGraphics.Clear(Color.White)

            _CurGraphics.DrawImage(statusImage, 0, 0, _BitmapBuffer.Width, _BitmapBuffer.Height)
            Select Case Me._CurPaintAlarmState
                Case PaintAlarmState.IsOn
                    ' draw frame
                    _CurGraphics.DrawImage(redFrame, animPosition - 1, 0, _PicHalfWidth + 3, _BitmapBuffer.Height)
                Case Else
                    _CurGraphics.DrawImage(greenFrame, animPosition - 1, 0, _PicHalfWidth + 3, _BitmapBuffer.Height)
            End Select

            ' Create PaintOnGraphics for PnlPictures
            Dim PaintOnGraphics As Graphics = Me.PnlPictures.CreateGraphics()
            ' Draw image from Bitmap onto Graphics
            PaintOnGraphics.DrawImageUnscaled(_BitmapBuffer, 0, 0)
            PaintOnGraphics.Dispose()
            _CurGraphics.Dispose()
            animPosition = CInt(animPosition + Math.Sqrt(Math.Pow(20, 2) * (Me._PicHalfWidth - animPosition) / Me._PicHalfWidth))
        End While
        ' The three bitmaps were fetched once before the loop and reused for every pass, so they
        ' are disposed only after the last pass.
        statusImage.Dispose()
        redFrame.Dispose()
        greenFrame.Dispose()
        ' Finishes on the static right picture, which also records RightPicEnabled as the current
        ' state.
        PaintRightPicAsEnabled()
    End Sub

    Private Sub PaintRightPicAsEnabled()
        Try
            ' Check if BitmapBuffer is set
            If _BitmapBuffer IsNot Nothing Then
                ' Create CurGraphics for the BitmapBuffer
                _CurGraphics = System.Drawing.Graphics.FromImage(_BitmapBuffer)
                ' Clear CurGraphics
                _CurGraphics.Clear(Color.White)

                ' Status_2 replaces Status_1 as the background; the frame starts at _PicHalfWidth
                ' − 1, so with half = 200 it covers x = 199 to 398.
                _CurGraphics.DrawImage(My.Resources.Status_2, 0, 0, _BitmapBuffer.Width, _BitmapBuffer.Height)
                Select Case Me._CurPaintAlarmState
                    Case PaintAlarmState.IsOn
                        ' draw frame
                        _CurGraphics.DrawImage(My.Resources.rahmen_rot, _PicHalfWidth - 1, 0, _PicHalfWidth, _BitmapBuffer.Height)
                    Case Else
                        _CurGraphics.DrawImage(My.Resources.rahmen_grün, _PicHalfWidth - 1, 0, _PicHalfWidth, _BitmapBuffer.Height)
                End Select

                ' Create PaintOnGraphics for PnlPictures
                Dim PaintOnGraphics As Graphics = Me.PnlPictures.CreateGraphics()
                ' Draw image from Bitmap onto Graphics
                PaintOnGraphics.DrawImageUnscaled(_BitmapBuffer, 0, 0)
                PaintOnGraphics.Dispose()
                _CurGraphics.Dispose()
                '
                Me._CurrentPaintState = PaintStates.RightPicEnabled
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method PaintRightPicAsEnabled " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

 
    '************************************************************************************************
    '
    '   Close, Focus
    '
    Private Sub BtnCancel_Click(sender As System.Object, e As System.EventArgs) Handles BtnCancel.Click
        ' Closing raises FormClosing, which removes the event handlers; the calibration itself is
        ' not stopped here.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Removes both handlers so the closed form no longer receives calibration or connection-lost
    ''' events.
    ''' </summary>
    Private Sub FrmCalibration_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.DeregisterListener()
    End Sub

    Private Sub TextBoxResults_Enter(sender As System.Object, e As System.EventArgs) Handles TextBoxResults.Enter
        ' Removes any selection and moves focus to the start button whenever the result box would
        ' receive focus, so its text is never left highlighted.
        TextBoxResults.SelectionLength = 0
        BtnStart.Focus()
    End Sub

    Private Sub FrmCalibration_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        ' The result box may hold focus with its text selected when the form first appears, so the
        ' selection is cleared and focus given to the start button.
        TextBoxResults.SelectionLength = 0
        BtnStart.Focus()
    End Sub

End Class
