' A dialog that runs a motor-voltage calibration on the device and an ADC pressure test that
' streams motor values back. The constructor subscribes to events on the DeviceModel singleton's
' port communication and on CalibrationAndTests, and FormClosing unsubscribes them. Choosing a
' pressure starts device debugging, whose data lands on a worker thread and is marshalled to the
' UI with BeginInvoke. Starting calibration or closing the form while debugging runs only stops
' debugging and sets a flag. onDebugDataThreadDone acts on that flag once the debug worker reports
' it has finished.
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.ValueMeasuring

Public Class FrmCalibration
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Set when Start was pressed while debugging was running. onDebugDataThreadDone then calls
    ''' startCalibration again, and startCalibration clears the flag once it gets past that check.
    ''' </summary>
    Private m_CalibrationShallStart As Boolean = False
    ''' <summary>
    ''' Pressure most recently passed to startDeviceDebugging, or -1 before any selection. A first
    ''' pick therefore never counts as a repeat.
    ''' </summary>
    Private m_lastPressure As Integer = -1
    ''' <summary>
    ''' Set by FormClosing when it cancelled a close to let debugging stop. onDebugDataThreadDone
    ''' then calls Close again.
    ''' </summary>
    Private m_CalibrationGuiShallBeClosed As Boolean = False

    Public Sub New()
        InitializeComponent()
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon()
        ' Subscribing here pairs with DeregisterListener in FormClosing. Until that runs, the
        ' singleton's events keep calling into this form.
        RegisterListener()
    End Sub

    Private Sub RegisterListener()
        Try
            ' ADC-Test
            AddHandler DeviceModel.getInstance().PortCommunication.DebugDataInterpreted, AddressOf OnDebugDataReceived
            AddHandler DeviceModel.getInstance().PortCommunication.DebugDataWorkerDone, AddressOf onDebugDataThreadDone

            ' Calibration
            AddHandler CalibrationAndTests.CalibrationValuesDetermined, AddressOf OnCalibrationValuesDetermined

            ' Verbindung
            AddHandler DeviceModel.getInstance().PortCommunication.RegularRequester.ConnectionLose, AddressOf OnConnectionLosed
        Catch ex As Exception
            log.ErrorFormat("Error in method RegisterListener " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' RemoveHandler must name the same methods that RegisterListener added, or those handlers stay
    ''' attached. It is only reached from FormClosing when no debugging is running.
    ''' </summary>
    Private Sub DeregisterListener()
        Try
            ' ADC-Test
            RemoveHandler DeviceModel.getInstance().PortCommunication.DebugDataInterpreted, AddressOf OnDebugDataReceived
            RemoveHandler DeviceModel.getInstance().PortCommunication.DebugDataWorkerDone, AddressOf onDebugDataThreadDone

            'Calibration
            RemoveHandler CalibrationAndTests.CalibrationValuesDetermined, AddressOf OnCalibrationValuesDetermined

            ' Verbindung
            RemoveHandler DeviceModel.getInstance().PortCommunication.RegularRequester.ConnectionLose, AddressOf OnConnectionLosed
        Catch ex As Exception
            log.ErrorFormat("Error in method DeregisterListener " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    Private Sub FrmCalibration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Captions come from the resource tables by numeric id, and the quoted text is the
            ' fallback. Three motor labels share id 19.
            LblPressure.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 12, "Pressure") + ":"
            LblCalibration.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 22, "Calibration") + ":"

            LblMotorCap.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 19, "Motor") + ":"
            LblCalibrationActualCap.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 19, "Motor") + ":"
            LblCalibrationDemandCap.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 19, "Motor") + ":"

            LblCalibActualValueText.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 25, "actual value")
            LblCalibDemandValueText.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 24, "demand value")

            Me.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 22, "Calibration")

            Me.BtnCalibrationStart.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 1, "start")
            LblCalibrationState.Text = String.Empty
            Me.LblMotorValue.Text = "0.00"
            Me.LblCalibrationActualValue.Text = "0.00"
            Me.LblCalibrationDemandValue.Text = "0.00"

            ' The combo gets every integer from Min to Max inclusive, so Min 4 and Max 20 give 17
            ' entries. A zero Diff hides the whole ADC panel instead.
            If (CalibrationAndTests.ADCPressureRange.Diff <> 0) Then
                For i As Integer = CalibrationAndTests.ADCPressureRange.Min To CalibrationAndTests.ADCPressureRange.Max
                    Me.CboPressure.Items.Add(i)
                Next i
                PnlADCPressureLbl.Width = PnlCalibrationLbl.Width
            Else
                PnlADCValues.Visible = False
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler FrmCalibration_Load " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    Private Sub BtnCalibrationStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCalibrationStart.Click
        startCalibration()
    End Sub

    Private Sub CboPressure_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboPressure.SelectedIndexChanged
        Try
            ' When the calibration check reports true, the selection is ignored and debugging is
            ' not started.
            If PRFrmMain.checkCalibrationAndShowMessage() Then
                ' Mode and Pressure are changed during calibration, so they are saved in the defaut data.
                Return
            End If

            With (DeviceModel.getInstance())
                ' A port opened at 9600 baud is refused with a message, and debugging is not
                ' started.
                If (.PortCommunication.BaudrateOfOpenPort() = 9600) Then
                    Dim errText1 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 83, "The transfer rate is too low.")
                    Dim errText2 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 60, "Please check the connection to the device.")
                    MsgBox(errText1 & Environment.NewLine & _
                            errText2, MsgBoxStyle.OkOnly, ProgName)
                    Return
                End If

                ' Picking the same pressure again while debugging still runs does nothing. For
                ' example, choosing 12 twice sends only one request. A different pressure, or the
                ' same one after debugging stopped, restarts it.
                If (m_lastPressure = CboPressure.SelectedItem And .PortCommunication.IsDeviceDebuggingRunning) Then
                    Return
                End If

                m_lastPressure = CInt(CboPressure.SelectedItem)

                ' The device takes the pressure scaled by 100, so selecting 12 sends 1200.
                .PortCommunication.startDeviceDebugging(m_lastPressure * 100)
            End With
        Catch ex As Exception
            log.ErrorFormat("error while debug session, err: {0}, stack trace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles CalibrationValuesDetermined by showing the state text, its colour and both values.
    ''' States other than the three listed leave the state label empty.
    ''' </summary>
    Private Sub OnCalibrationValuesDetermined(ByVal curState As CalibrationAndTests.CalibrationStates, ByVal curActualValue As Integer, ByVal curDemandValue As Integer)
        Dim strCalibState As String = String.Empty
        Try
            Select Case curState
                Case CalibrationAndTests.CalibrationStates.running
                    strCalibState = ResourceTools.getResourceString(PRFrmMain.ADULng, 3, "Running")
                    LblCalibrationState.ForeColor = Color.Black
                Case CalibrationAndTests.CalibrationStates.successful
                    strCalibState = ResourceTools.getResourceString(PRFrmMain.ADULng, 23, "successful")
                    LblCalibrationState.ForeColor = Color.Black
                Case CalibrationAndTests.CalibrationStates.failed
                    strCalibState = ResourceTools.getResourceString(PRFrmMain.BootLng, 7, "Failed")
                    LblCalibrationState.ForeColor = Color.Red
                    ' Only a failure renames the button to Restart. Later states do not change the
                    ' caption back.
                    BtnCalibrationStart.Text = ResourceTools.getResourceString(PRFrmMain.BootLng, 4, "Restart")
            End Select

            LblCalibrationState.Text = strCalibState
            ' Zero means calibration was restarted or stopped, and it is shown as "0" instead of
            ' the initial "0.00".
            If (curActualValue <> 0) Then
                LblCalibrationActualValue.Text = curActualValue.ToString()
            Else
                ' Restart of calibration or stop of calibration.
                LblCalibrationActualValue.Text = "0"
            End If

            If (curDemandValue <> 0) Then
                LblCalibrationDemandValue.Text = curDemandValue.ToString()
            Else
                LblCalibrationDemandValue.Text = "0"
            End If
            ' Refresh repaints the panel at once, so the new values show before any message box
            ' below blocks.
            PnlCalibrationContent.Refresh()

            If (curActualValue <> 0) Then
                ' A flow warning appears only for a failed state with an actual value above 10000.
                ' A failure at 12000 warns, while one at 9000 shows only the red state text.
                If ((curState = CalibrationAndTests.CalibrationStates.failed) And (curActualValue > 10000)) Then
                    Dim errtext As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 92, "While performing the calibration, a flow was detected. Please make sure the air outlet is closed and repeat the calibration.")
                    System.Windows.Forms.MessageBox.Show(errtext, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Method OnCalibrationValuesDetermined " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two phases. The first phase stops a running ADC test and returns, leaving
    ''' onDebugDataThreadDone to re-enter once the worker ends. The second phase runs the
    ''' calibration with the button disabled and the port engaged.
    ''' </summary>
    Private Sub startCalibration()
        Dim errTextStart As String
        Try
            If (PRFrmMain.checkCalibrationAndShowMessage()) Then
                Return
            End If

            If (DeviceModel.getInstance().PortCommunication().IsDeviceDebuggingRunning()) Then
                DeviceModel.getInstance().PortCommunication().StopDebugging()

                ' The flag lets the debug-worker-finished callback re-run this method once
                ' debugging has ended.
                m_CalibrationShallStart = True

                Return
            End If
        Catch ex As Exception
            log.ErrorFormat("Error while checking whether ADC-Test is running before starting Calibration, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
            ' After a failed check the calibration is not attempted.
            Return
        End Try

        Try
            m_CalibrationShallStart = False

            Me.BtnCalibrationStart.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' engageCurPort here is matched by disengageCurPort in Finally, so the port is
            ' released even when the start throws.
            DeviceModel.getInstance().PortCommunication().engageCurPort()

            ' Only APP_TRANSFER_ERROR produces a message. Other return codes are not reported
            ' here.
            If (CalibrationAndTests.StartMotorVoltageCalibration() = RCI.ErrorCodes.APP_TRANSFER_ERROR) Then
                errTextStart = ResourceTools.getResourceString(PRFrmMain.IniLng, 4, "Error:")
                errTextStart &= Environment.NewLine
                errTextStart &= ResourceTools.getResourceString(PRFrmMain.ADULng, 17, "The original parameters could not be written correctly to the device.")
                errTextStart &= Environment.NewLine
                errTextStart &= ResourceTools.getResourceString(PRFrmMain.ADULng, 18, "Please check the Parameter Pressure and Mode.")
                MsgBox(errTextStart, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            log.ErrorFormat("error while start Calibration, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        Finally
            ' Finally always refreshes the parameter-changed status, releases the port and
            ' restores the cursor and button, whether the start succeeded, failed or threw.
            PRFrmMain.catchParameterChangedStatus()
            DeviceModel.getInstance().PortCommunication().disengageCurPort()
            Me.Cursor = Cursors.Default
            BtnCalibrationStart.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' needed for updating UI by delegate
    ''' </summary>
    Delegate Sub UpdateLabelDelegate(ByVal aLabel As Label, ByVal val As Integer)

    ''' <summary>
    ''' A value of -1 leaves the label's previous text unchanged.
    ''' </summary>
    Private Sub setLabelTo(ByVal aLabel As Label, ByVal val As Integer)
        If (val <> -1) Then
            aLabel.Text = val.ToString()
        End If
    End Sub

    ''' <summary>
    ''' BeginInvoke queues the label update on the UI thread without making the device worker thread
    ''' wait for it.
    ''' </summary>
    Private Sub OnDebugDataReceived(ByVal sender As Object, ByVal aDebugDataEvent As DebugDataEvent)
        Try
            ' This event is raised in a thread inside DeviceCommunicator
            LblMotorValue.BeginInvoke(New UpdateLabelDelegate(AddressOf setLabelTo), New Object() {LblMotorValue, aDebugDataEvent.DebugData.TurbineValue})
        Catch ex As Exception
            log.ErrorFormat("error while debug data received, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub onDebugDataThreadDone()
        Dim aDelegate As DebugDataWorkerFinishedDelegate

        Try
            ' When called from the worker thread, the method re-posts itself to the UI thread and
            ' returns. The flags are only acted on from the UI thread.
            If (Not Me.BtnCalibrationStart.InvokeRequired()) Then
                If (m_CalibrationShallStart) Then
                    startCalibration()
                End If
                ' Both flags can be set, in which case calibration starts and then the form is
                ' asked to close.
                If (m_CalibrationGuiShallBeClosed) Then
                    Me.Close()
                End If
            Else
                aDelegate = New DebugDataWorkerFinishedDelegate(AddressOf Me.onDebugDataThreadDone)
                Me.BeginInvoke(aDelegate, New Object() {})
            End If
        Catch ex As Exception
            log.ErrorFormat("error while catching event DebugThreadFinished, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Delegate Sub ConnectionLoosingDelegate()
    ''' <summary>
    ''' Uses the same re-post pattern to reach the UI thread. The Close call still passes through
    ''' FormClosing, which can postpone it while debugging runs.
    ''' </summary>
    Private Sub OnConnectionLosed()
        If (Me.BtnCalibrationStart.InvokeRequired()) Then
            Me.BeginInvoke(New ConnectionLoosingDelegate(AddressOf OnConnectionLosed), New Object() {})
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmCalibration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' When the close is cancelled, the wait cursor remains until the form is closed again
        ' after debugging stops.
        Me.Cursor = Cursors.WaitCursor

        If (DeviceModel.getInstance().PortCommunication().IsDeviceDebuggingRunning()) Then
            DeviceModel.getInstance().PortCommunication().StopDebugging()

            m_CalibrationGuiShallBeClosed = True
            ' Cancelling keeps the form open, with its listeners attached, until the debug worker
            ' finishes. onDebugDataThreadDone then closes it again.
            e.Cancel = True
        Else
            DeregisterListener()
        End If
    End Sub

End Class
