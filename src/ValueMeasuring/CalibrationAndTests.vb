' Drives calibration and test sequences on the current device of DeviceModel: the ADU pressure
' sweep, overpressure calibration, microphone test, barometer reading and motor voltage
' calibration. Each public Start method first checks for a current device. Where the sequence
' needs it, it then sends a start subcommand or a prepared parameter block through
' PortCommunication. It reads the device state once or in a poll loop, decodes the reply bytes
' into the nested value classes or enums, reports progress through a shared event and returns an
' RCI error code. The RCI ADU sweep and the motor voltage calibration read the full parameter
' block, keep a byte copy, push test values through sendInitialValues and write the copy back in a
' Finally block. All state is shared, including the cancel flag that both ADU paths check between
' pressure steps, and every sequence blocks the calling thread with sleeps.
Imports ObdeRa.ValueMeasuring
Imports ObdeRa.devicedef
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog

Namespace ValueMeasuring

    Public NotInheritable Class CalibrationAndTests

#Region "class-properties"
        ''' <summary>
        ''' Logger named after the declaring type through reflection; the nested BaroTestValues
        ''' class also writes to it.
        ''' </summary>
        Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

        ''' <summary>
        ''' Backing field of ADUtestIsCancelled. Both ADU paths read it between pressure steps and
        ''' again in their Finally blocks, where True turns the result into APP_CANCEL. Nothing in
        ''' this class clears it, so a value left True from an earlier run makes the next sweep of
        ''' either kind stop after its first pressure step.
        ''' </summary>
        Private Shared m_ADUtestIsCancelled As Boolean

        ''' <summary>
        ''' event raised for every value that should be displayed 
        ''' </summary>
        ''' <param name="determinedValue">determined pressure value</param>
        ''' <param name="demandValue">ADU value given by the user to be reached</param>
        Public Shared Event PressureValueDetermined(ByVal determinedValue As Single, ByVal demandValue As Single)
        ''' <summary>
        ''' event raised for every value that should be displayed and as result the calibration value
        ''' </summary>
        ''' <param name="State">state of the calibration process</param>
        ''' <param name="isValue">current determined value for ADU</param>
        ''' <param name="demandValue">value that correspond to the applying pressure measured with a manometer</param>
        Public Shared Event CalibrationValuesDetermined(ByVal State As CalibrationStates, ByVal isValue As Integer, ByVal demandValue As Integer)
        ''' <summary>
        ''' event raised for informing to a new determined value in one of the overpressure calibration steps
        ''' </summary>
        ''' <param name="OPState">determined statas of the overpressure calibration</param>
        ''' <param name="OPResult">if the Provent is idle this value isn't valid</param>
        Public Shared Event OPCalibrationValuesDetermined(ByVal OPState As OPCalibrationStates, ByVal OPResult As OPCalibrationResults)
        ''' <summary>
        ''' event raised for giving information to the current state of the microphone test
        ''' </summary>
        ''' <param name="MICTestState">current determined state of the microphone test</param>
        Public Shared Event MICtestValuesDetermined(ByVal MICTestState As MICtestStates)
        ''' <summary>
        ''' event raised for informing to a new determined BAROvalue
        ''' </summary>
        ''' <param name="BAROtestValues">determined state and value of the BAROtest</param>
        Public Shared Event BAROtestValuesDetermined(ByVal BAROtestValues As BaroTestValues)

#End Region

        ''' <summary>
        ''' range for last ADC value for pressure sensor
        ''' </summary>
        Public Shared ReadOnly Property ADCPressureRange() As Common.Range
            Get
                ' Default result. Callers get Range(0,0) when no model or device is set, when the
                ' ID matches no Case, or when the single-ID first Case reports SoftwareVersion
                ' 1.304 or lower.
                ADCPressureRange = New Common.Range(0, 0)
                ' Checks both the model instance and its current device before the ID is read.
                If Not DeviceModel.getInstance Is Nothing AndAlso Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    With DeviceModel.getInstance.CurrentDevice
                        ' Maps device IDs to an ADC pressure range. For example, an ID in the last
                        ' group yields Range(4, 30), and an ID in the two-ID group just above it
                        ' yields Range(4, 25). Select Case takes the first matching Case, so each
                        ' ID must appear in only one Case.
                        Select Case .ID
                            Case AcceptedDevices.AUTOTREND.ID
                                ' The comparison is strictly greater. A device reporting 1.304
                                ' keeps Range(0,0), while 1.305 gets Range(4,18).
                                If .SoftwareVersion > 1.304F Then
                                    ADCPressureRange = New Common.Range(4, 18)
                                End If
                            Case AcceptedDevices.FLEXTREND.ID, AcceptedDevices.PRISMA2.ID, AcceptedDevices.VIVA2.ID, AcceptedDevices.TREND_EVENT.ID
                                ADCPressureRange = New Common.Range(4, 18)
                            Case AcceptedDevices.MELODY2.ID
                                ADCPressureRange = New Common.Range(5, 20)
                            Case AcceptedDevices.POINT.ID, AcceptedDevices.POINTS20.ID, _
                                    AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VECTORETIS20.ID, AcceptedDevices.VECTORETIST20.ID, _
                                    AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETS20.ID, AcceptedDevices.VECTORETST20.ID, _
                                    AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.CARATETIS20.ID, AcceptedDevices.CARATETIST20.ID, _
                                    AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.TREND2S20.ID, AcceptedDevices.TREND2ST20.ID, _
                                    AcceptedDevices.VIVA4AUTO.ID, AcceptedDevices.VIVA4FLEX.ID, _
                                    AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.MELODY4ST20.ID, _
                                    AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIST20.ID, _
                                    AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.CARACPAP.ID, _
                                    AcceptedDevices.PRUEFENPOINT2.ID, _
                                    AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, _
                                    AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYFLEX.ID, AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, _
                                    AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, _
                                    AcceptedDevices.POINT2S20.ID, AcceptedDevices.ATMOVITALS20.ID
                                ADCPressureRange = New Common.Range(4, 20)
                            Case AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID
                                ADCPressureRange = New Common.Range(4, 25)
                            Case AcceptedDevices.VECTORETST30.ID, AcceptedDevices.VECTORETIST30.ID, _
                                    AcceptedDevices.TREND2ST30.ID, _
                                    AcceptedDevices.MELODY4ST30.ID, _
                                    AcceptedDevices.ICARATETIST30.ID, _
                                    AcceptedDevices.CARATETIST30.ID, _
                                    AcceptedDevices.ATMOIVORYST30.ID
                                ADCPressureRange = New Common.Range(4, 30)
                            ' Unknown IDs keep the Range(0,0) set at the top.
                            Case Else
                        End Select

                    End With
                End If
            End Get
        End Property

        ''' <summary>
        ''' Public switch for aborting a running ADU sweep. Both sweeps call Application.DoEvents,
        ''' so a UI handler that sets this property runs on the same thread between steps, and the
        ''' change is seen at the next check.
        ''' </summary>
        Public Shared Property ADUtestIsCancelled() As Boolean
            Get
                Return m_ADUtestIsCancelled
            End Get
            Set(ByVal value As Boolean)
                m_ADUtestIsCancelled = value
            End Set
        End Property


        ''' <summary>
        ''' starts a ADU test, values for the ADU test are send to the device and then the values will be updated and measured value will be displayed with events 
        ''' </summary>
        Public Shared Function StartADUTest() As Devicecom.RCI.ErrorCodes
            Dim isCancelled As Boolean = False
            ' Stays APP_TRANSFER_ERROR when no current device is set, which leads to the reconnect
            ' message below.
            StartADUTest = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Dim ErrText As String
            Try
                log.InfoFormat(">> starting ADU test session")
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then


                    With DeviceModel.getInstance.CurrentDevice
                        ' IsCIProtocoll selects the CI path. Every other device goes through the
                        ' RCI parameter-block path.
                        If Not .IsCIProtocoll Then
                            StartADUTest = doADUtestForRCIdevices()
                        Else
                            StartADUTest = doADUtestForOldCIdevices()
                        End If
                    End With
                End If
                ' APP_CANCEL is excluded so a user cancel gets no dialog. The identity-mismatch
                ' branch in doADUtestForRCIdevices shows its own message and also returns
                ' APP_CANCEL, so the user does not get a second dialog.
                If (StartADUTest <> Devicecom.RCI.ErrorCodes.OK) And (StartADUTest <> Devicecom.RCI.ErrorCodes.APP_CANCEL) Then
                    ErrText = Common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ADULng, 15, "Please connect the Device.")
                    ErrText &= Environment.NewLine
                    ErrText &= Common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ADULng, 16, "Please restart the ADU Test")
                    MsgBox(ErrText)
                End If
            Catch ex As Exception
                ' Exceptions are logged and not rethrown, and the function returns the last code
                ' assigned before the throw.
                log.ErrorFormat("error in Method StartADUTest " & ex.ToString, ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' starts a calibration for the overpressure adjustment
        ''' </summary>
        Public Shared Function StartOverPressureCalibration() As Devicecom.RCI.ErrorCodes
            ' Default result when there is no device or the first state read fails.
            StartOverPressureCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                log.InfoFormat(">> start overpressure calibration")
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Dim model As DeviceModel = DeviceModel.getInstance
                    ' The current state gates the start: only Not_Calibrated or Ready allow the
                    ' start subcommand. Any other state is reported to listeners and returned as
                    ' DATA_CHANGE_NOT_ALLOWED.
                    Dim curOPC As OPCalibrationsValues = getOPCalibrationValues()
                    If Not curOPC Is Nothing Then
                        Select Case curOPC.CurOPworkingState
                            Case OPCalibrationStates.Not_Calibrated _
                             , OPCalibrationStates.Ready
                                ' Only the error code of this ReadData call is used. Nothing from
                                ' its reply data is examined.
                                StartOverPressureCalibration = model.PortCommunication.ReadData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, RCISubCommand.OVERPRESSURE_CALIBRATION_START)
                                If StartOverPressureCalibration = Devicecom.RCI.ErrorCodes.OK Then
                                    Dim isFinished As Boolean = False
                                    Dim isFailed As Boolean = False
                                    Dim overPressureCalibrationTime As Integer = 0
                                    ' Polls every 500 ms, and each poll raises the event before
                                    ' anything is decided. The states Not_Calibrated, Ready and
                                    ' Alert_Active set isFinished. The listed error results set
                                    ' isFailed. Both checks run on every poll, so one reply can
                                    ' set both flags, and isFailed then decides the return code.
                                    While Not (isFinished Or isFailed)
                                        curOPC = getOPCalibrationValues()
                                        If Not curOPC Is Nothing Then
                                            RaiseEvent OPCalibrationValuesDetermined(curOPC.CurOPworkingState, curOPC.CurResult)
                                            ' Ready is also an allowed start state. A device that
                                            ' still reports Ready on the first poll therefore ends
                                            ' the loop at once, and the result stays OK.
                                            Select Case curOPC.CurOPworkingState
                                                Case OPCalibrationStates.Not_Calibrated _
                                                    , OPCalibrationStates.Ready _
                                                    , OPCalibrationStates.Alert_Active
                                                    isFinished = True
                                            End Select
                                            ' OK, Successful and result bytes outside the enum are
                                            ' not in this list. They keep the loop going until a
                                            ' finishing state appears or the timeout is reached.
                                            Select Case curOPC.CurResult
                                                Case OPCalibrationResults.Abort _
                                                    , OPCalibrationResults.No_Flow_TimeOut _
                                                    , OPCalibrationResults.Value_Failure _
                                                    , OPCalibrationResults.Flow_Detected_TimeOut _
                                                    , OPCalibrationResults.Battery_Operation _
                                                    , OPCalibrationResults.Bacteriafilter_Connected _
                                                    , OPCalibrationResults.Moistener_Connected
                                                    isFailed = True
                                            End Select

                                        Else
                                            ' A failed or too-short read counts as failure at
                                            ' once, with no retry.
                                            isFailed = True
                                        End If
                                        ' The counter reaches 61 on the 61st poll. With the 500 ms
                                        ' sleep, the loop gives up after roughly 30 seconds plus
                                        ' read time.
                                        overPressureCalibrationTime += 1
                                        If overPressureCalibrationTime > 60 Then
                                            isFailed = True
                                        End If
                                        System.Threading.Thread.Sleep(500)
                                    End While
                                    ' Alert_Active ends the loop without setting isFailed. It
                                    ' therefore returns OK unless an error result arrived on the
                                    ' same poll, and listeners learn the state only through the
                                    ' event.
                                    If isFailed Then
                                        StartOverPressureCalibration = Devicecom.RCI.ErrorCodes.APP_RECEIVING_ERROR
                                    End If
                                Else
                                    ' The start subcommand was refused or not answered, and its
                                    ' specific code is replaced by APP_TRANSFER_ERROR.
                                    StartOverPressureCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                                End If
                            Case Else
                                StartOverPressureCalibration = Devicecom.RCI.ErrorCodes.DATA_CHANGE_NOT_ALLOWED
                                ' Lets listeners show why the calibration was refused.
                                RaiseEvent OPCalibrationValuesDetermined(curOPC.CurOPworkingState, curOPC.CurResult)
                        End Select
                    Else
                        ' No state could be read before starting.
                        StartOverPressureCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                    End If

                End If
            Catch ex As Exception
                ' Logged under the name StartCalibration; the function returns its last assigned
                ' code.
                log.ErrorFormat("error in Method StartCalibration " & ex.ToString, ex.StackTrace)
            End Try
        End Function


        ''' <summary>
        ''' starts a test for the microphone states are running, completed and failed, at the end sends the test result
        ''' </summary>
        Public Shared Function StartMICtest() As Devicecom.RCI.ErrorCodes
            ' Defaults to CHECK_MICRO_IDLE (value 0). getCurMICtestState leaves the variable
            ' untouched when the reply is empty, so an OK read without data is treated as idle.
            Dim MicState As MICtestStates
            StartMICtest = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                log.InfoFormat(">> start testing the microphone")
                Dim model As DeviceModel = DeviceModel.getInstance
                If Not model.CurrentDevice Is Nothing Then

                    ' The first read checks communication and gates the start: only IDLE or
                    ' COMPLETE may begin a new test. A failed first read returns its error code
                    ' without raising any event.
                    StartMICtest = getCurMICtestState(MicState)
                    If StartMICtest = Devicecom.RCI.ErrorCodes.OK Then
                        Select Case MicState
                            Case MICtestStates.CHECK_MICRO_IDLE _
                            , MICtestStates.CHECK_MICRO_COMPLETE
                                ' Only the error code matters here; any reply data is not
                                ' examined.
                                StartMICtest = model.PortCommunication.ReadData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, RCISubCommand.MIC_TEST_START)
                                If StartMICtest = Devicecom.RCI.ErrorCodes.OK Then
                                    Dim isFinished As Boolean = False
                                    Dim isFailed As Boolean = False
                                    Dim MICselftestTime As Integer = 0
                                    ' Polls every 500 ms and raises the event for each state read.
                                    ' IDLE or COMPLETE ends the run. INIT and the four WAIT and
                                    ' RUN states keep polling. Any other value sets isFailed,
                                    ' including every CHECK_MICRO_ERROR_ member and bytes outside
                                    ' the enum.
                                    While Not (isFinished Or isFailed)
                                        StartMICtest = getCurMICtestState(MicState)
                                        ' A failed read leaves the loop at once, and its error
                                        ' code becomes the return value.
                                        If StartMICtest = Devicecom.RCI.ErrorCodes.OK Then
                                            RaiseEvent MICtestValuesDetermined(MicState)
                                            Select Case MicState
                                                Case MICtestStates.CHECK_MICRO_IDLE _
                                                    , MICtestStates.CHECK_MICRO_COMPLETE
                                                    isFinished = True
                                                Case MICtestStates.CHECK_MICRO_INIT _
                                                    , MICtestStates.CHECK_MICRO_CLOSED_WAIT _
                                                    , MICtestStates.CHECK_MICRO_CLOSED_RUN _
                                                    , MICtestStates.CHECK_MICRO_OPEN_WAIT _
                                                    , MICtestStates.CHECK_MICRO_OPEN_RUN

                                                Case Else
                                                    ' failed case the Microcontroller MICstate was an error Value
                                                    isFailed = True
                                            End Select
                                        Else
                                            Exit While
                                        End If
                                        ' The 61st poll sets isFailed, about 30 seconds in.
                                        ' isFailed does not change the return code: after an error
                                        ' state or a timeout, the function still returns the OK of
                                        ' the last read, and the outcome reaches listeners only
                                        ' through the states already raised.
                                        MICselftestTime += 1
                                        If MICselftestTime > 60 Then
                                            'while the micro reports be in state waiting or running then the test fails
                                            isFailed = True
                                        End If
                                        ' The sleep also runs after the pass that sets a flag, so
                                        ' the function returns about half a second after the final
                                        ' state.
                                        System.Threading.Thread.Sleep(500)
                                    End While
                                End If
                            Case Else
                                ' A test in progress or an error state blocks a new start; the
                                ' current state is raised so listeners can show it.
                                StartMICtest = Devicecom.RCI.ErrorCodes.DATA_CHANGE_NOT_ALLOWED
                                RaiseEvent MICtestValuesDetermined(MicState)
                        End Select
                    Else

                    End If
                End If

            Catch ex As Exception
                log.ErrorFormat("error in Method StartMICtest " & ex.ToString, ex.StackTrace)
            End Try

        End Function

        ''' <summary>
        ''' starts a test for comparing the internal barometer to the applied one
        ''' </summary>
        Public Shared Function StartBaroTest() As Devicecom.RCI.ErrorCodes
            ' Default result for a missing device or a failed read.
            StartBaroTest = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                log.InfoFormat(">> start testing the barometer")
                Dim model As DeviceModel = DeviceModel.getInstance
                If Not model.CurrentDevice Is Nothing Then

                    Dim curBAROtestValue As BaroTestValues
                    ' One-shot read; no start command is sent and nothing is polled. The ByRef
                    ' argument is filled only when the reply has at least 9 bytes.
                    StartBaroTest = getCurBAROtestVaue(curBAROtestValue)
                    If StartBaroTest = Devicecom.RCI.ErrorCodes.OK Then
                        If Not curBAROtestValue Is Nothing Then
                            RaiseEvent BAROtestValuesDetermined(curBAROtestValue)
                        Else
                            ' A short reply is reported as BAR_VALUE_UNKNOWN with pressure and
                            ' temperature -1, the same placeholder used for a failed read below.
                            ' It is returned as APP_TRANSFER_ERROR.
                            RaiseEvent BAROtestValuesDetermined(New BaroTestValues(BAROstates.BAR_VALUE_UNKNOWN, -1, -1))
                            StartBaroTest = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                        End If
                    Else
                        'no value could be read
                        RaiseEvent BAROtestValuesDetermined(New BaroTestValues(BAROstates.BAR_VALUE_UNKNOWN, -1, -1))
                    End If


                End If

            Catch ex As Exception
                ' Exceptions are logged; the last assigned code is returned.
                log.ErrorFormat("error in Method StartBaroTest " & ex.ToString, ex.StackTrace)
            End Try

        End Function

        ''' <summary>
        ''' starts and executes the calibration of the motor voltage
        ''' </summary>
        Public Shared Function StartMotorVoltageCalibration() As Devicecom.RCI.ErrorCodes
            ' Default result. Every early exit below also assigns APP_TRANSFER_ERROR, which then
            ' triggers the final failed event.
            StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR

            Dim isFinished As Boolean = False
            Dim isFailed As Boolean = False
            Dim calValues As CalibrationValues
            ' Opens the averaging phase. It is set once the device leaves the failed state with a
            ' last actual value of 10000 or less.
            Dim isInCorrectTime = False

            ' Collects ActualValue samples during the one-second window after isInCorrectTime
            ' opens; they are averaged once.
            Dim averageValues As New ArrayList
            Dim originalDevicePara As Byte()
            Dim originalParaCopy As Byte()
            Dim lastActualValue As Integer
            ' Running total. It is declared outside the loop and summed only once, because
            ' isFinished is set right after averaging.
            Dim sumValues As Integer

            Try
                log.InfoFormat(">> start calibration motorvoltage")
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Dim model As DeviceModel = DeviceModel.getInstance
                    ' Full RCI parameter block. Its length must equal RCIParameterSize before
                    ' anything is changed on the device.
                    originalDevicePara = model.PortCommunication.getAllParameterRCI
                    If Not originalDevicePara Is Nothing Then
                        If originalDevicePara.Length = model.CurrentDevice.RCIParameterSize Then
                            '---make a copy of the original parameters, save the original Values
                            ReDim originalParaCopy(originalDevicePara.Length - 1)
                            ' The copy is needed because sendInitialValues writes into
                            ' originalDevicePara itself. The Finally block restores only when this
                            ' copy exists, so a missing or wrong-sized block skips the restore.
                            originalDevicePara.CopyTo(originalParaCopy, 0)
                            '---send a default value set for testing
                            StartMotorVoltageCalibration = sendInitialValues(originalDevicePara, defaultValueMode.CalibrationValues)
                            ' In calibration mode, sendInitialValues sets every pressure field to
                            ' 600 and turns the turbine back on in its last write.
                            If StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.OK Then
                                calValues = getCalibrationValues()
                                If Not calValues Is Nothing Then
                                    ' The device must report running (0) after the initial values
                                    ' before the start subcommand is sent. Otherwise the run ends
                                    ' with APP_TRANSFER_ERROR.
                                    If calValues.CalibrationState = CalibrationStates.running Then
                                        ' The subcommand goes out as payload of
                                        ' ACCEPT_SUBCOMMANDS, together with a one-byte array
                                        ' holding its CmdSize. Both arrays are reused below for
                                        ' CALIBRATION_OK and CALIBRATION_failed.
                                        Dim sendValueBytes() As Byte = ByteTools.getBytes(Devicecom.RCISubCommand.CALIBRATION_START_MOTORVOLTAGE.CmdValue, Devicecom.RCISubCommand.CALIBRATION_START_MOTORVOLTAGE.CmdSize)
                                        Dim sendSizeBytes() As Byte = New Byte(0) {}
                                        sendSizeBytes(0) = CByte(Devicecom.RCISubCommand.CALIBRATION_START_MOTORVOLTAGE.CmdSize)
                                        StartMotorVoltageCalibration = model.PortCommunication.WriteData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, sendValueBytes, sendSizeBytes)
                                        If StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.OK Then
                                            ' First progress event, sent with zero values before
                                            ' anything has been read back.
                                            RaiseEvent CalibrationValuesDetermined(CalibrationStates.running, 0, 0)
                                            ' After one second, the next read must report failed
                                            ' (1); any other state ends with APP_TRANSFER_ERROR.
                                            ' Inside the loop, failed is the phase in which
                                            ' DemandValue is forwarded to listeners and
                                            ' ActualValue is remembered.
                                            System.Threading.Thread.Sleep(1000)

                                            calValues = getCalibrationValues()
                                            If Not calValues Is Nothing Then
                                                If calValues.CalibrationState = CalibrationStates.failed Then
                                                    Dim calibrationCounter As Integer = 0
                                                    Dim startTime As Date = Date.Now
                                                    Dim curTime As Date = Date.Now
                                                    ' Three-phase loop. While the device reports failed,
                                                    ' listeners get the demand value and the last actual
                                                    ' value is kept. The first read in any other state,
                                                    ' or a running read before the window opens, checks
                                                    ' that last value: above 10000 ends the run as
                                                    ' failed, otherwise the window opens after a
                                                    ' one-second pause. Running reads inside the window
                                                    ' are collected, and the first one after it averages
                                                    ' them and sends CALIBRATION_OK or
                                                    ' CALIBRATION_failed.
                                                    While Not (isFinished Or isFailed)
                                                        calValues = getCalibrationValues()
                                                        If Not calValues Is Nothing Then
                                                            If calValues.CalibrationState = CalibrationStates.failed Then
                                                                RaiseEvent CalibrationValuesDetermined(CalibrationStates.running, 0, calValues.DemandValue)
                                                                lastActualValue = calValues.ActualValue
                                                            ElseIf (calValues.CalibrationState = CalibrationStates.running) And isInCorrectTime Then
                                                                ' curTime is taken at the end of the previous pass.
                                                                ' The first running read after the second has
                                                                ' elapsed therefore triggers averaging and is not
                                                                ' itself added.
                                                                If curTime.Subtract(startTime).TotalMilliseconds < 1000 Then
                                                                    averageValues.Add(calValues.ActualValue)
                                                                Else
                                                                    For Each curValue As Integer In averageValues
                                                                        sumValues += curValue
                                                                    Next
                                                                    ' Example: samples 1180, 1190 and 1205 sum to 3575.
                                                                    ' Dividing by 3 gives 1191.67, which rounds to
                                                                    ' 1191.7. With DemandValue 1200, the accepted range
                                                                    ' is above 1170 and below 1300, so CALIBRATION_OK is
                                                                    ' sent and succeed is raised with CInt(1191.7) =
                                                                    ' 1192.
                                                                    Dim averageValue As Single = CSng(Math.Round(sumValues / averageValues.Count, 1))
                                                                    ' The tolerance is asymmetric: 30 below the demand
                                                                    ' and 100 above it, both bounds exclusive.
                                                                    If (averageValue > calValues.DemandValue - 30) And (averageValue < calValues.DemandValue + 100) Then
                                                                        sendValueBytes = ByteTools.getBytes(Devicecom.RCISubCommand.CALIBRATION_OK.CmdValue, Devicecom.RCISubCommand.CALIBRATION_OK.CmdSize)
                                                                        sendSizeBytes(0) = CByte(Devicecom.RCISubCommand.CALIBRATION_OK.CmdSize)
                                                                        StartMotorVoltageCalibration = model.PortCommunication.WriteData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, sendValueBytes, sendSizeBytes)
                                                                        ' This write result becomes the return value for
                                                                        ' now. When a parameter copy exists, the Finally
                                                                        ' block later replaces it with the result of the
                                                                        ' restore writes.
                                                                        RaiseEvent CalibrationValuesDetermined(CalibrationStates.succeed, CInt(averageValue), calValues.DemandValue)
                                                                    Else
                                                                        sendValueBytes = ByteTools.getBytes(Devicecom.RCISubCommand.CALIBRATION_failed.CmdValue, Devicecom.RCISubCommand.CALIBRATION_failed.CmdSize)
                                                                        sendSizeBytes(0) = CByte(Devicecom.RCISubCommand.CALIBRATION_failed.CmdSize)
                                                                        StartMotorVoltageCalibration = model.PortCommunication.WriteData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, sendValueBytes, sendSizeBytes)
                                                                        RaiseEvent CalibrationValuesDetermined(CalibrationStates.failed, CInt(averageValue), calValues.DemandValue)
                                                                    End If
                                                                    isFinished = True
                                                                End If
                                                            Else
                                                                ' lastActualValue is still 0 if no read inside the
                                                                ' loop reported failed, so the window then opens
                                                                ' directly.
                                                                If lastActualValue > 10000 Then
                                                                    RaiseEvent CalibrationValuesDetermined(CalibrationStates.failed, lastActualValue, calValues.DemandValue)
                                                                    isFinished = True
                                                                Else
                                                                    isInCorrectTime = True
                                                                    ' One-second pause before the sampling window starts
                                                                    ' on the next line.
                                                                    System.Threading.Thread.Sleep(1000)
                                                                    startTime = Date.Now
                                                                End If
                                                            End If
                                                        Else
                                                            ' A failed read ends the loop; a failed event with
                                                            ' zero values follows after it.
                                                            isFailed = True
                                                        End If
                                                        calibrationCounter += 1
                                                        curTime = Now
                                                        ' The loop is capped at 201 passes. The failed and
                                                        ' sampling phases have no sleep, so the time this
                                                        ' covers depends on how fast reads return.
                                                        If calibrationCounter > 200 Then
                                                            isFailed = True
                                                        End If
                                                    End While
                                                    If isFailed Then
                                                        RaiseEvent CalibrationValuesDetermined(CalibrationStates.failed, 0, 0)
                                                    End If
                                                Else
                                                    StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                                                End If
                                            Else
                                                StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                                            End If
                                        End If
                                    Else
                                        StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                                    End If
                                Else
                                    StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                                End If
                            End If
                        Else
                            StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                        End If
                    Else
                        StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
                    End If
                End If
                ' Any non-OK code at this point, including a refused start or an unreadable state,
                ' produces a failed event with zero values.
                If StartMotorVoltageCalibration <> Devicecom.RCI.ErrorCodes.OK Then
                    RaiseEvent CalibrationValuesDetermined(CalibrationStates.failed, 0, 0)
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method StartMotorVoltageCalibration " & ex.ToString, ex.StackTrace)
            Finally
                ' Restores only when the copy was made, which means the full parameter block was
                ' read with the expected size.
                If originalParaCopy Is Nothing Then
                    log.ErrorFormat("couldn't set back original device parameter")
                Else
                    ' prepareChangedDevicePara gets the saved copy and the working array.
                    ' AutomaticActive is then cleared in the working array before the first
                    ' restore write.
                    DeviceParameters.prepareChangedDevicePara(originalParaCopy, originalDevicePara, False)
                    If originalDevicePara(RCIParameterDefinition.AutomaticActive.DataIndex) > 0 Then
                        originalDevicePara(RCIParameterDefinition.AutomaticActive.DataIndex) = 0
                    End If
                    Dim neededSize() As Byte = DeviceModel.getInstance.CurrentDevice.getParameterBlocksWritingSize(devicecom.RCIcommand.PARAMETER_WRITE_CPAP)
                    ' Assigning the function name inside Finally replaces the earlier result. When
                    ' the copy exists, the caller receives the outcome of these restore writes,
                    ' not of the calibration.
                    StartMotorVoltageCalibration = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, originalDevicePara, neededSize)
                    If StartMotorVoltageCalibration = Devicecom.RCI.ErrorCodes.OK Then
                        ' Sent only if the first restore write succeeded. It repeats the
                        ' preparation from the copy without clearing AutomaticActive, so it
                        ' carries whatever value that preparation leaves in the working array.
                        DeviceParameters.prepareChangedDevicePara(originalParaCopy, originalDevicePara, False)
                        StartMotorVoltageCalibration = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, originalDevicePara, neededSize)
                    End If
                End If
            End Try
        End Function

        ''' <summary>
        ''' gets the calibration values and status during the calibration
        ''' </summary>
        Private Shared Function getCalibrationValues() As CalibrationValues
            ' Returns Nothing for a missing device, a read error, a short reply or an exception;
            ' every caller treats Nothing as failure.
            getCalibrationValues = Nothing
            Dim res As Devicecom.RCI.ErrorCodes = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Dim model As DeviceModel = DeviceModel.getInstance
                    res = model.PortCommunication.ReadData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, RCISubCommand.CALIBRATION_READ_MOTORVOLTAGE)
                    If res = Devicecom.RCI.ErrorCodes.OK Then
                        'convert data to the answer strucktur
                        If Not model.PortCommunication.Data.Length < 5 Then
                            Dim calState As Byte = CByte(ByteTools.decodeByte(model.PortCommunication.Data, 0, 1, False))
                            Dim isValue As Integer = ByteTools.decodeByte(model.PortCommunication.Data, 1, 2, True)
                            Dim DemandValue As Integer = ByteTools.decodeByte(model.PortCommunication.Data, 3, 2, True)
                            getCalibrationValues = New CalibrationValues(calState, isValue, DemandValue)
                        End If
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method getCalibrationValues " & ex.ToString, ex.StackTrace)
            End Try
        End Function


        ''' <summary>
        ''' gets the current state of the overpressure calibration and the resulting value if the calibration state is equal to ready
        ''' </summary>
        Private Shared Function getOPCalibrationValues() As OPCalibrationsValues
            ' Returns Nothing for a missing device, a read error, a short reply or an exception.
            getOPCalibrationValues = Nothing
            Dim res As Devicecom.RCI.ErrorCodes = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Dim model As DeviceModel = DeviceModel.getInstance
                    res = model.PortCommunication.ReadData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, RCISubCommand.OVERPRESSURE_CALIBRATION_READ)
                    If res = Devicecom.RCI.ErrorCodes.OK Then
                        'convert data to the answer strucktur
                        If Not model.PortCommunication.Data.Length < 2 Then
                            getOPCalibrationValues = New OPCalibrationsValues(CType(model.PortCommunication.Data(0), OPCalibrationStates), _
                                                                              CType(model.PortCommunication.Data(1), OPCalibrationResults))
                        End If
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method getCalibrationValues " & ex.ToString, ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' gets the current state of the result of the mictest
        ''' </summary>
        Private Shared Function getCurMICtestState(ByRef MICstateResult As MICtestStates) As Devicecom.RCI.ErrorCodes
            ' Returns the ReadData code. MICstateResult is written only on OK with at least one
            ' byte of data; otherwise the caller's value stays unchanged.
            getCurMICtestState = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Dim model As DeviceModel = DeviceModel.getInstance
                    getCurMICtestState = model.PortCommunication.ReadData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, RCISubCommand.MIC_TEST_READ)
                    If getCurMICtestState = Devicecom.RCI.ErrorCodes.OK Then
                        'convert data to the answer strucktur
                        If Not model.PortCommunication.Data.Length < 1 Then
                            MICstateResult = CType(model.PortCommunication.Data(0), MICtestStates)
                        End If
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method getCalibrationValues " & ex.ToString, ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' gets the current state and the latest value from the barometer test
        ''' </summary>
        Private Shared Function getCurBAROtestVaue(ByRef BAROtestResult As BaroTestValues) As Devicecom.RCI.ErrorCodes
            ' Returns the ReadData code. BAROtestResult is written only on OK with at least 9
            ' bytes; otherwise it keeps the caller's value, which is Nothing in StartBaroTest.
            getCurBAROtestVaue = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    Dim model As DeviceModel = DeviceModel.getInstance
                    getCurBAROtestVaue = model.PortCommunication.ReadData(devicecom.RCIcommand.ACCEPT_SUBCOMMANDS.CmdValue, RCISubCommand.BARO_TEST_READ)
                    If getCurBAROtestVaue = Devicecom.RCI.ErrorCodes.OK Then
                        'convert data to the answer strucktur
                        If Not model.PortCommunication.Data.Length < 9 Then
                            BAROtestResult = New BaroTestValues(model.PortCommunication.Data)
                        End If
                    End If
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method getCurBAROtestVaue " & ex.ToString, ex.StackTrace)
            End Try
        End Function


        ''' <summary>
        ''' Saves the parameter block, switches the device to test values and idles for two seconds.
        ''' It then steps the pressure set point through PressureRange in steps of 0.5, measuring
        ''' after each write and raising measured and demanded pressure. Example: a range of 4 to 20
        ''' gives 33 steps (4, 4.5, …, 20), each written as CInt(value * 100), so 4.5 becomes 450.
        ''' The Finally block writes the saved parameters back.
        ''' </summary>
        Private Shared Function doADUtestForRCIdevices() As Devicecom.RCI.ErrorCodes
            Dim res As Devicecom.RCI.ErrorCodes = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Dim originalDevicePara As Byte()
            Dim originalParaCopy As Byte()
            Try
                Dim curBreathDevice As devicedef.BreathDevice = DeviceModel.getInstance.CurrentDevice
                If curBreathDevice.ID.Equals(AcceptedDevices.AUTOTREND.ID) _
                    And (curBreathDevice.SoftwareVersion = 1.3F) Then
                    '--- wait to work around a rci - synchronisation - error in the autotrend  software 1.3
                    System.Threading.Thread.Sleep(500)
                End If
                ' Full parameter block read before anything is changed.
                originalDevicePara = DeviceModel.getInstance.PortCommunication.getAllParameterRCI
                If Not originalDevicePara Is Nothing Then
                    ' On a size mismatch no copy exists, so APP_RECEIVED_DATA_SIZE_WRONG survives
                    ' the Finally block unchanged.
                    If originalDevicePara.Length = curBreathDevice.RCIParameterSize Then
                        ReDim originalParaCopy(originalDevicePara.Length - 1)
                        originalDevicePara.CopyTo(originalParaCopy, 0)
                        ' sendInitialValues writes into originalDevicePara. From here on that
                        ' array holds the test settings and serves as the working array for every
                        ' step.
                        res = sendInitialValues(originalDevicePara, defaultValueMode.ADU_Values)
                        If res = Devicecom.RCI.ErrorCodes.OK Then
                            '--- making the necessary value range for the adu test
                            setDeviceInIdle(2000)
                            Dim RangeForPressureSet As Common.Range
                            RangeForPressureSet = DeviceModel.getInstance.CurrentDevice.PressureRange
                            ' The loop variable is a Single and 0.5 is exact in binary, so the
                            ' steps do not drift when Min and Max are multiples of 0.5.
                            For wantedDisplayPressure As Single = RangeForPressureSet.Min To RangeForPressureSet.Max Step 0.5
                                ' Each step prepares the working array from itself and then
                                ' overwrites only the pressure fields.
                                DeviceParameters.prepareChangedDevicePara(originalDevicePara, originalDevicePara, True)
                                setPressureValuesInParaArray(originalDevicePara, CInt(wantedDisplayPressure * 100))
                                Dim neededSize() As Byte = DeviceModel.getInstance.CurrentDevice.getParameterBlocksWritingSize(devicecom.RCIcommand.PARAMETER_WRITE_CPAP)
                                res = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, originalDevicePara, neededSize)
                                ' The write happens before the cancel check. A cancelled run
                                ' therefore still sends one more set point, which the Finally
                                ' block then overwrites.
                                If (res <> Devicecom.RCI.ErrorCodes.OK) Or ADUtestIsCancelled Then
                                    Exit For
                                End If
                                ' DoEvents lets the UI repaint and lets a cancel handler set
                                ' ADUtestIsCancelled.
                                System.Windows.Forms.Application.DoEvents()
                                ' Blocks for about two seconds. Returns the last realtime
                                ' pressure, or 0 if a read returns nothing.
                                Dim determinedPressure As Single = getPressureValueAfter2Seconds()
                                ' Measured value first, demanded value second.
                                RaiseEvent PressureValueDetermined(determinedPressure, wantedDisplayPressure)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        End If
                    Else
                        res = Devicecom.RCI.ErrorCodes.APP_RECEIVED_DATA_SIZE_WRONG
                    End If
                Else
                    res = Devicecom.RCI.ErrorCodes.APP_RECEIVING_ERROR
                End If


            Catch ex As Exception
                log.ErrorFormat("error in Method doADUtestForRCIdevices " & ex.ToString, ex.StackTrace)
            Finally
                ' No copy means nothing can be restored; the earlier code is kept.
                If originalParaCopy Is Nothing Then
                    log.ErrorFormat("couldn't set back original device parameter")
                Else
                    DeviceParameters.prepareChangedDevicePara(originalParaCopy, originalDevicePara, False)
                    ' AutomaticActive is cleared for the first restore write, the same as in
                    ' StartMotorVoltageCalibration.
                    If originalDevicePara(RCIParameterDefinition.AutomaticActive.DataIndex) > 0 Then
                        originalDevicePara(RCIParameterDefinition.AutomaticActive.DataIndex) = 0
                    End If
                    ' Identifies the connected device again before writing.
                    Dim identifiedDevice As devicedef.BreathDevice = DeviceModel.getInstance.PortCommunication.identifyRCIDevice

                    ' If the connected device no longer matches the one the test started with in
                    ' every field EqualsComplete compares, the original parameters are not
                    ' written. The user is asked to check pressure and mode instead.
                    If DeviceModel.getInstance.CurrentDevice.EqualsComplete(identifiedDevice) Then
                        Dim neededSize() As Byte = DeviceModel.getInstance.CurrentDevice.getParameterBlocksWritingSize(devicecom.RCIcommand.PARAMETER_WRITE_CPAP)
                        ' From here, res reflects the restore writes and replaces any error from
                        ' the sweep.
                        res = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, originalDevicePara, neededSize)
                        If res = Devicecom.RCI.ErrorCodes.OK Then
                            ' The second write repeats the preparation from the copy without
                            ' clearing AutomaticActive. It is sent only after the first write
                            ' succeeded.
                            DeviceParameters.prepareChangedDevicePara(originalParaCopy, originalDevicePara, False)
                            res = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, originalDevicePara, neededSize)
                        End If
                    Else
                        Dim ErrMsg As String = Common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ADULng, 17, "The original parameters could not be written correctly to the device.")
                        ErrMsg &= Environment.NewLine
                        ErrMsg &= Common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ADULng, 18, "Please check the Parameter Pressure and Mode.")
                        MsgBox(ErrMsg)
                        ' APP_CANCEL stops StartADUTest from adding its reconnect dialog after
                        ' this one.
                        res = Devicecom.RCI.ErrorCodes.APP_CANCEL
                    End If
                End If
                ' A cancel overrides every other code, including restore failures.
                If ADUtestIsCancelled Then
                    res = Devicecom.RCI.ErrorCodes.APP_CANCEL
                End If
            End Try
            doADUtestForRCIdevices = res
        End Function

        ''' <summary>
        ''' Reads the main parameters as the restore source and sends start-of-range defaults.
        ''' Depending on soft start and standby, it sends the "!" command. It then steps from Min to
        ''' Max by StepSize, writing a fresh parameter set with command 80 at each step, waiting two
        ''' seconds and raising the display pressure. The Finally block writes the original state
        ''' back.
        ''' </summary>
        Private Shared Function doADUtestForOldCIdevices() As Devicecom.RCI.ErrorCodes
            Dim res As Devicecom.RCI.ErrorCodes = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Dim curStates As CI_CPAP_BIPAPMainParameters
            ' Pause between CI commands: 1000 ms for the two IDs checked into IsCalypso and 300 ms
            ' otherwise. IsCalypso is also passed on to every getMainParametersCI call.
            Dim timeOFFSET As Integer = 300
            Try
                Dim curBreathDevice As devicedef.BreathDevice = DeviceModel.getInstance.CurrentDevice
                Dim IsCalypso As Boolean = (curBreathDevice.ID.Equals(AcceptedDevices.CALYPSO.ID) Or curBreathDevice.ID.Equals(AcceptedDevices.TRENDLIFE.ID))
                If IsCalypso Then
                    timeOFFSET = 1000
                End If
                System.Threading.Thread.Sleep(timeOFFSET)

                ' curStates holds the state before the test. The Finally block restores from it
                ' and skips the restore when it is Nothing.
                curStates = DeviceModel.getInstance.PortCommunication.getMainParametersCI(IsCalypso)
                If Not curStates Is Nothing Then

                    res = sendCI_defaultValuesForADUtesting(curBreathDevice.CI_DeviceGroup)
                    If res = Devicecom.RCI.ErrorCodes.OK Then
                        System.Threading.Thread.Sleep(timeOFFSET)
                        ' "!" is sent only when the first read showed IsSoftStart and not
                        ' IsStandby. After a re-read, it is sent again if the device now reports
                        ' standby.
                        If (curStates.IsSoftStart And Not curStates.IsStandby) Then
                            DeviceModel.getInstance.PortCommunication.write("!")
                        End If
                        System.Threading.Thread.Sleep(timeOFFSET)
                        Dim stateAfter As CI_CPAP_BIPAPMainParameters = DeviceModel.getInstance.PortCommunication.getMainParametersCI(IsCalypso)
                        If stateAfter.IsStandby Then
                            DeviceModel.getInstance.PortCommunication.write("!")
                        End If
                        System.Threading.Thread.Sleep(timeOFFSET)
                        '---Bereich aus der Config auslesen

                        Dim RangeForPressureSet As Common.PressureRange
                        RangeForPressureSet = DeviceModel.getInstance.CurrentDevice.PressureRange
                        ' Steps by the range's own StepSize, not by the fixed 0.5 of the RCI path.
                        For i As Single = RangeForPressureSet.Min To RangeForPressureSet.Max Step RangeForPressureSet.StepSize
                            ' Groups other than S_Group and P_Group keep the previous stateAfter
                            ' object, so its raw data is written again unchanged.
                            Select Case curBreathDevice.CI_DeviceGroup
                                Case CIDeviceType.S_Group
                                    ' The step value is passed as the first and fourth argument;
                                    ' the remaining numbers are passed as given.
                                    stateAfter = New CI_CPAP_BIPAPMainParameters(i, 0, 20, i, &H90, 0, 5, 80)
                                Case CIDeviceType.P_Group
                                    stateAfter = New CI_CPAP_BIPAPMainParameters(i, 0, 20)
                            End Select

                            ' A write error ends the sweep and goes to the Finally block with that
                            ' code.
                            res = DeviceModel.getInstance.PortCommunication.WriteData(80, stateAfter.RawSendingData)
                            If res <> Devicecom.RCI.ErrorCodes.OK Then
                                Exit For
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            Dim timeP2S As Date = Date.Now
                            Dim timeP2S_Now As Date = Date.Now
                            Dim timeDiff As TimeSpan
                            ' Waits until two whole seconds have passed. TimeSpan.Seconds is the
                            ' seconds component, which equals the whole elapsed seconds while the
                            ' span is under a minute. A cancel ends the wait early, but the
                            ' pressure is still read and raised once more before the For loop
                            ' exits.
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                If ADUtestIsCancelled Then
                                    Exit Do
                                End If
                                System.Threading.Thread.Sleep(50)
                                timeP2S_Now = Date.Now
                                timeDiff = timeP2S_Now.Subtract(timeP2S)
                            Loop While timeDiff.Seconds() < 2
                            ' Re-read after the wait. Its DisplayPressureInHectoPascal is reported
                            ' against the step value i.
                            stateAfter = DeviceModel.getInstance.PortCommunication.getMainParametersCI(IsCalypso)
                            RaiseEvent PressureValueDetermined(stateAfter.DisplayPressureInHectoPascal, i)
                            System.Windows.Forms.Application.DoEvents()
                            If ADUtestIsCancelled Then
                                Exit For
                            End If
                        Next
                    End If
                Else
                    res = Devicecom.RCI.ErrorCodes.APP_RECEIVING_ERROR
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method doADUtestForOldCIdevices " & ex.ToString, ex.StackTrace)
            Finally
                If curStates Is Nothing Then
                    log.ErrorFormat("couldn't set back original device parameter")
                Else
                    Dim ResultStarting As Devicecom.RCI.ErrorCodes = Devicecom.RCI.ErrorCodes.OK
                    ' Remembers the first error from the test run so the restore writes below
                    ' cannot hide it.
                    If res <> Devicecom.RCI.ErrorCodes.OK Then
                        ResultStarting = res
                    End If
                    ' Works on a copy of the original raw data with the lowest bit of byte 2
                    ' cleared (value And &HFE). This variant is written first. Then "!" is sent if
                    ' the device was originally in standby, and finally the unmodified original
                    ' data is written.
                    Dim RawData((curStates.RawSendingData.Length - 1)) As Byte
                    curStates.RawSendingData.CopyTo(RawData, 0)
                    RawData(2) = CByte(RawData(2) And &HFE)
                    'start 
                    res = CType(DeviceModel.getInstance.PortCommunication.WriteData(80, RawData), devicecom.RCI.ErrorCodes)
                    System.Threading.Thread.Sleep(timeOFFSET)
                    If curStates.IsStandby Then
                        DeviceModel.getInstance.PortCommunication.write("!")
                    End If
                    System.Threading.Thread.Sleep(timeOFFSET)
                    If curStates.IsAutomatic Then
                        ' Waits an extra five seconds before the final write when the original
                        ' state had IsAutomatic set.
                        System.Threading.Thread.Sleep(5000)
                    End If
                    res = CType(DeviceModel.getInstance.PortCommunication.WriteData(80, curStates.RawSendingData), devicecom.RCI.ErrorCodes)
                    ' The result is the earlier test error if there was one, otherwise the outcome
                    ' of the last restore write. The first restore write's result is discarded.
                    If ResultStarting <> devicecom.RCI.ErrorCodes.OK Then
                        res = ResultStarting
                    End If
                End If
                ' A cancel overrides every other code.
                If ADUtestIsCancelled Then
                    res = devicecom.RCI.ErrorCodes.APP_CANCEL
                End If
            End Try
            doADUtestForOldCIdevices = res
        End Function

        ''' <summary>
        ''' Reads realtime data every 500 ms for about two seconds and returns the value from the
        ''' last read, divided by 100 to convert pascal to hectopascal. A read that returns Nothing
        ''' ends the wait at once with 0. An exception also yields 0, the default return value.
        ''' </summary>
        Private Shared Function getPressureValueAfter2Seconds() As Single
            Try
                Dim timeP2S As Date = Date.Now
                Dim timeP2S_Now As Date = Date.Now
                Dim timeDiff As TimeSpan
                Do
                    System.Windows.Forms.Application.DoEvents()
                    Dim CurReceiveData() As Byte = DeviceModel.getInstance.PortCommunication.getRealtimeData
                    If Not CurReceiveData Is Nothing Then
                        Dim curvalue As New RCIRealtimeData(CurReceiveData)
                        ' This version check applies to every device, not to one ID. Above 1.304
                        ' MaskPressure is used, otherwise DisplayPressureInPascal. For example,
                        ' 450 Pa becomes 4.5, which matches a demand of 4.5 that was written as
                        ' 450.
                        If DeviceModel.getInstance.CurrentDevice.SoftwareVersion > 1.304F Then
                            'in the ADU test in later software versions for the Autotrend ACV
                            'it was possible to use the mask pressure like the expiration pressure did
                            'for this case it is possible to compare the value to the given one
                            getPressureValueAfter2Seconds = CSng(curvalue.MaskPressure / 100.0)
                        Else
                            getPressureValueAfter2Seconds = CSng(curvalue.DisplayPressureInPascal / 100.0)
                        End If

                    Else
                        ' Returns at once, without waiting out the two seconds.
                        Return 0
                    End If
                    System.Threading.Thread.Sleep(500)
                    timeP2S_Now = Date.Now
                    timeDiff = timeP2S_Now.Subtract(timeP2S)
                Loop While timeDiff.Seconds() < 2
            Catch ex As Exception
                log.ErrorFormat("error in Method getPressureValueAfter2Seconds " & ex.ToString, ex.StackTrace)
            End Try
        End Function


        ''' <summary>
        ''' reads data of the device with a given time period
        ''' </summary>
        ''' <param name="IdleTime">time in milliseconds</param>
        Private Shared Sub setDeviceInIdle(ByVal IdleTime As Integer)
            ' timeDiff starts at zero, so at least one read happens. With 2000 ms the loop makes
            ' about four 500 ms passes. The realtime data is read and discarded, and DoEvents
            ' keeps the UI responsive.
            Try
                Dim IdleStart As Date = Date.Now
                Dim Idle_Now As Date = Date.Now
                Dim timeDiff As TimeSpan
                Do While timeDiff.TotalMilliseconds() < IdleTime
                    System.Windows.Forms.Application.DoEvents()
                    DeviceModel.getInstance.PortCommunication.getRealtimeData()
                    System.Threading.Thread.Sleep(500)
                    Idle_Now = Date.Now
                    timeDiff = Idle_Now.Subtract(IdleStart)
                Loop
            Catch ex As Exception
                log.ErrorFormat("error in Method setDeviceInIdle " & ex.ToString, ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Sends the device's start-of-range pressure as the initial CI state using command 80.
        ''' CInt rounds halves to even, so a Min of 4.5 becomes 4 and 5.5 becomes 6. For groups
        ''' other than S_Group and P_Group, newState stays Nothing; the resulting exception is
        ''' logged and APP_TRANSFER_ERROR is returned.
        ''' </summary>
        Private Shared Function sendCI_defaultValuesForADUtesting(ByVal group As CIDeviceType) As Devicecom.RCI.ErrorCodes
            Dim res As Devicecom.RCI.ErrorCodes = devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Dim newState As CI_CPAP_BIPAPMainParameters
            Try
                Dim RangeForPressureSet As Common.Range
                RangeForPressureSet = DeviceModel.getInstance.CurrentDevice.PressureRange
                Select Case group
                    Case CIDeviceType.S_Group
                        newState = New CI_CPAP_BIPAPMainParameters(CInt(RangeForPressureSet.Min), _
                                              0, _
                                              20, _
                                              CInt(RangeForPressureSet.Min), _
                                              &H90, _
                                              0, _
                                              5, _
                                              80)
                    Case CIDeviceType.P_Group
                        newState = New CI_CPAP_BIPAPMainParameters(CInt(RangeForPressureSet.Min), _
                                                                   0, _
                                                                   20)

                End Select


                res = CType(DeviceModel.getInstance.PortCommunication.WriteData(80, newState.RawSendingData), devicecom.RCI.ErrorCodes)
            Catch ex As Exception
                log.ErrorFormat("error in Method sendCI_defaultValuesForADUtesting " & ex.ToString, ex.StackTrace)
            End Try
            sendCI_defaultValuesForADUtesting = res
        End Function

        ''' <summary>
        ''' getting current value from the device and send the buffered initial values to the device,
        ''' save also the original values to restore them after calibration or testing 
        ''' </summary>
        Private Shared Function sendInitialValues(ByVal devicePara As Byte(), ByVal aMode As defaultValueMode) As Devicecom.RCI.ErrorCodes
            ' Makes three writes in sequence, each sent only after the previous one returned OK,
            ' and each preceded by prepareChangedDevicePara on the same array. Arrays are passed
            ' as references, so the caller's array ends up holding the test values.
            sendInitialValues = Devicecom.RCI.ErrorCodes.APP_TRANSFER_ERROR
            Try
                log.InfoFormat("send default values for testing")
                If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    With DeviceModel.getInstance.CurrentDevice
                        Dim neededSize() As Byte = .getParameterBlocksWritingSize(devicecom.RCIcommand.PARAMETER_WRITE_CPAP)
                        '---send motor to idle
                        'make a copy of the values to send them
                        DeviceParameters.prepareChangedDevicePara(devicePara, devicePara, True)
                        'stop motor
                        devicePara(RCIParameterDefinition.AutomaticActive.DataIndex) = 0
                        ' PressureChangeOver and ResistanceOscillation are cleared only when their
                        ' index lies inside the array.
                        If devicePara.Length > RCIParameterDefinition.PressureChangeOver.DataIndex Then
                            devicePara(RCIParameterDefinition.PressureChangeOver.DataIndex) = 0
                        End If
                        ' First write: AutomaticActive off, and PressureChangeOver cleared when
                        ' present.
                        sendInitialValues = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, devicePara, neededSize)
                        If sendInitialValues = Devicecom.RCI.ErrorCodes.OK Then
                            'turn fan off
                            DeviceParameters.prepareChangedDevicePara(devicePara, devicePara, True)
                            devicePara(RCIParameterDefinition.DeviceTurbineOn.DataIndex) = 0
                            ' Second write: turbine off before the mode and pressures change.
                            sendInitialValues = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, devicePara, neededSize)
                            If sendInitialValues = Devicecom.RCI.ErrorCodes.OK Then
                                'make a copy of the values to send them
                                DeviceParameters.prepareChangedDevicePara(devicePara, devicePara, True)
                                ' CPAP by default; BIPAPS for the two IDs in the condition.
                                Dim newMODE As Integer = DeviceMode.CPAP.Value
                                If (.ID = AcceptedDevices.PRISMA2.ID) Or (.ID = AcceptedDevices.MELODY2.ID) Then
                                    newMODE = DeviceMode.BIPAPS.Value
                                End If
                                devicePara(RCIParameterDefinition.Mode.DataIndex) = CByte(newMODE)
                                Select Case aMode
                                    Case defaultValueMode.CalibrationValues
                                        ' Calibration mode sets every pressure field to 600. ADU
                                        ' mode uses the range minimum times 100, so a Min of 4
                                        ' gives 400.
                                        setPressureValuesInParaArray(devicePara, 600)
                                    Case defaultValueMode.ADU_Values
                                        Dim curRange As Common.Range
                                        curRange = DeviceModel.getInstance.CurrentDevice.PressureRange
                                        setPressureValuesInParaArray(devicePara, curRange.Min * 100)
                                End Select

                                ' Mask test time and soft start time are zeroed along with the new
                                ' mode and pressures.
                                devicePara(RCIParameterDefinition.MaskTestTime.DataIndex) = 0
                                devicePara(RCIParameterDefinition.SoftStartTime.DataIndex) = 0
                                If devicePara.Length > RCIParameterDefinition.ResistanceOscillation.DataIndex Then
                                    devicePara(RCIParameterDefinition.ResistanceOscillation.DataIndex) = 0
                                End If
                                devicePara(RCIParameterDefinition.DeviceTurbineOn.DataIndex) = 1
                                ' Third write turns the turbine back on together with the new
                                ' mode, pressures and zeroed timing fields.
                                sendInitialValues = DeviceModel.getInstance.PortCommunication.WriteData(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, devicePara, neededSize)
                            End If
                        End If
                    End With
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method sendDefaultValuesForTesting " & ex.ToString, ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Writes the same two-byte encoding of the pressure into every CPAP, Auto, Flex and BiPAP
        ''' pressure field the block contains. A field is skipped when its second byte would lie
        ''' past the end of the array.
        ''' </summary>
        Private Shared Sub setPressureValuesInParaArray(ByRef devicePara() As Byte, ByVal PressureValueInPascal As Integer)
            Try
                ' Encoded once with size 2 and copied into each field in the byte order
                ' ByteTools.getBytes produces.
                Dim pressValInBytes() As Byte = ByteTools.getBytes(PressureValueInPascal, 2)
                If ((RCIParameterDefinition.PressureSetPointCpap.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.PressureSetPointCpap.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.PressureSetPointCpap.DataIndex + 1) = pressValInBytes(1)
                End If
                If ((RCIParameterDefinition.SoftStartPressureCpap.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.SoftStartPressureCpap.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.SoftStartPressureCpap.DataIndex + 1) = pressValInBytes(1)
                End If

                If ((RCIParameterDefinition.PressureMinimumAuto.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.PressureMinimumAuto.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.PressureMinimumAuto.DataIndex + 1) = pressValInBytes(1)
                End If
                If ((RCIParameterDefinition.PressureMaximumAuto.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.PressureMaximumAuto.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.PressureMaximumAuto.DataIndex + 1) = pressValInBytes(1)
                End If
                If ((RCIParameterDefinition.PressureStartAuto.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.PressureStartAuto.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.PressureStartAuto.DataIndex + 1) = pressValInBytes(1)
                End If

                If ((RCIParameterDefinition.SoftStartPressureAuto.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.SoftStartPressureAuto.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.SoftStartPressureAuto.DataIndex + 1) = pressValInBytes(1)
                End If
                If ((RCIParameterDefinition.PressureBaseFlex.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.PressureBaseFlex.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.PressureBaseFlex.DataIndex + 1) = pressValInBytes(1)
                End If
                If ((RCIParameterDefinition.SoftStartPressureFlex.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.SoftStartPressureFlex.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.SoftStartPressureFlex.DataIndex + 1) = pressValInBytes(1)
                End If

                If ((RCIParameterDefinition.Ipap.DataIndex + 1) < devicePara.Length) Then
                    ' For the three listed device IDs with SoftwareVersion 4.3 or higher, Ipap
                    ' gets 200 more than the other fields. For example, 450 becomes 650 in Ipap
                    ' while Epap stays 450.
                    If ((DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYS20.ID) Or _
                        (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST20.ID) Or _
                        (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST30.ID)) And _
                           (DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= 4.3F) Then

                        Dim freezeValueCorrectionBytes() As Byte = ByteTools.getBytes(PressureValueInPascal + 200, 2)
                        devicePara(RCIParameterDefinition.Ipap.DataIndex) = freezeValueCorrectionBytes(0)
                        devicePara(RCIParameterDefinition.Ipap.DataIndex + 1) = freezeValueCorrectionBytes(1)
                    Else
                        devicePara(RCIParameterDefinition.Ipap.DataIndex) = pressValInBytes(0)
                        devicePara(RCIParameterDefinition.Ipap.DataIndex + 1) = pressValInBytes(1)
                    End If

                End If

                If ((RCIParameterDefinition.Epap.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.Epap.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.Epap.DataIndex + 1) = pressValInBytes(1)
                End If

                If ((RCIParameterDefinition.SoftStartPressureBipap.DataIndex + 1) < devicePara.Length) Then
                    devicePara(RCIParameterDefinition.SoftStartPressureBipap.DataIndex) = pressValInBytes(0)
                    devicePara(RCIParameterDefinition.SoftStartPressureBipap.DataIndex + 1) = pressValInBytes(1)
                End If
            Catch ex As Exception
                log.ErrorFormat("error in Method setPressureValuesToDefault " & ex.ToString, ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Selects which pressure sendInitialValues writes: the range minimum for ADU or 600 for
        ''' calibration.
        ''' </summary>
        Private Enum defaultValueMode
            ADU_Values
            CalibrationValues
        End Enum

        ''' <summary>
        ''' The values 0 to 7 are cast straight from byte 0 of the device reply, so the member order
        ''' must not change. The aliases share values with the first names, so either name matches
        ''' the same byte in Select Case, and Enum.ToString may return either name for a shared
        ''' value.
        ''' </summary>
        Public Enum OPCalibrationStates
            Not_Calibrated
            Cal_Start
            Cal_Run_1
            Cal_Wait_Flow
            Cal_Run_2
            Cal_Finishing
            Ready
            Alert_Active
            ' names of the overpressure form (FrmOverpressure) for the states above
            Saved = Not_Calibrated
            Start = Cal_Start
            WaitingForNoFlow = Cal_Run_1
            WaitingForFlowToStart = Cal_Wait_Flow
            FlowCalibration = Cal_Run_2
            Closing = Cal_Finishing
            Not_Available = Alert_Active
        End Enum

        ''' <summary>
        ''' The values 0 to 8 come from byte 1 of the reply. The polling loop treats every member
        ''' except OK and Successful as a failure. Value_Failure has no alias.
        ''' </summary>
        Public Enum OPCalibrationResults
            OK
            Successful
            Flow_Detected_TimeOut
            No_Flow_TimeOut
            Battery_Operation
            Moistener_Connected
            Bacteriafilter_Connected
            Value_Failure
            Abort
            ' names of the overpressure form (FrmOverpressure) for the results above
            completed_successfully = OK
            saved_successfully = Successful
            Flow_detected = Flow_Detected_TimeOut
            No_Flow_detected = No_Flow_TimeOut
            Battery_operation_detected = Battery_Operation
            Humidifier_detected = Moistener_Connected
            Bacteriafilter = Bacteriafilter_Connected
            cancelled = Abort
        End Enum

        ''' <summary>
        ''' Immutable state-and-result pair from one overpressure read, used only by that polling.
        ''' </summary>
        Private Class OPCalibrationsValues
            Private _OPCstate As OPCalibrationStates
            Public ReadOnly Property CurOPworkingState() As OPCalibrationStates
                Get
                    Return _OPCstate
                End Get
            End Property
            Private _OPCresult As OPCalibrationResults

            Public ReadOnly Property CurResult() As OPCalibrationResults
                Get
                    Return _OPCresult
                End Get
            End Property

            Public Sub New(ByVal curOPCstate As OPCalibrationStates, _
                           ByVal curOPCresult As OPCalibrationResults)
                _OPCstate = curOPCstate
                _OPCresult = curOPCresult
            End Sub

        End Class
        ''' <summary>
        ''' BAR_VALUE_UNKNOWN is 0. A BaroTestValues built from a too-short array keeps its default
        ''' fields and therefore reads as BAR_VALUE_UNKNOWN and DEFECT.
        ''' </summary>
        Public Enum BAROstates
            BAR_VALUE_UNKNOWN
            BAR_VALUE_OK
            ' names of the sensor test form (FrmSensortest)
            DEFECT = BAR_VALUE_UNKNOWN
            SUCCEEDED = BAR_VALUE_OK
        End Enum

        ''' <summary>
        ''' Public because the event hands it to listeners. One constructor takes explicit values,
        ''' as used for the -1 placeholder; the other decodes raw reply bytes.
        ''' </summary>
        Public Class BaroTestValues
            Private _BAROstate As BAROstates
            Public ReadOnly Property CurBAROstate() As BAROstates
                Get
                    Return _BAROstate
                End Get
            End Property
            Private _BAROpressure As Integer
            Public ReadOnly Property CurBAROpressure() As Integer
                Get
                    Return _BAROpressure
                End Get
            End Property
            Private _BAROtemperature As Integer

            Public ReadOnly Property CurBAROtemperature() As Integer
                Get
                    Return _BAROtemperature
                End Get
            End Property

            ''' <summary>
            ''' Stores the given values without checking them.
            ''' </summary>
            Public Sub New(ByVal CurBAROstate As BAROstates, _
                           ByVal CurBAROpressure As Integer, _
                           ByVal CurBAROtemperasture As Integer)
                _BAROstate = CurBAROstate
                _BAROpressure = CurBAROpressure
                _BAROtemperature = CurBAROtemperasture

            End Sub

            ''' <summary>
            ''' Byte 0 is the state, cast without a range check. Bytes 1-4 are the pressure and
            ''' bytes 5-8 the temperature, both read as Int32 through BitConverter in the machine's
            ''' byte order. Fewer than 9 bytes leave every field at zero. A Nothing array throws,
            ''' the exception is logged, and the fields stay at zero as well.
            ''' </summary>
            Public Sub New(ByVal CurRAWdata As Byte())
                Try
                    If Not CurRAWdata.Length < 9 Then
                        _BAROstate = CType(CurRAWdata(0), BAROstates)
                        _BAROpressure = BitConverter.ToInt32(CurRAWdata, 1)
                        _BAROtemperature = BitConverter.ToInt32(CurRAWdata, 5)
                    End If
                Catch ex As Exception
                    log.ErrorFormat("Error while instantiating a BaroTestValue - object " & ex.ToString, ex.StackTrace)
                End Try

            End Sub

        End Class

        ''' <summary>
        ''' The values 0 to 12 are cast from byte 0 of the microphone reply. StartMICtest treats 0
        ''' and 6 as finished, 1 to 5 as in progress and every other value as failure, so inserting
        ''' or reordering members would change that mapping.
        ''' </summary>
        Public Enum MICtestStates
            CHECK_MICRO_IDLE
            CHECK_MICRO_INIT
            CHECK_MICRO_CLOSED_WAIT
            CHECK_MICRO_CLOSED_RUN
            CHECK_MICRO_OPEN_WAIT
            CHECK_MICRO_OPEN_RUN
            CHECK_MICRO_COMPLETE
            CHECK_MICRO_ERROR_FLOW_DETECTED
            CHECK_MICRO_ERROR_NO_FLOW_DETECTED
            CHECK_MICRO_ERROR_FLOWDIFF_TO_LOW
            CHECK_MICRO_ERROR_MICRO_MALFUNCTION
            CHECK_MICRO_ERROR_HUMIDIFIER_DETECTED
            CHECK_MICRO_ERROR_THERAPY_RUN
            ' names of the sensor test form (FrmSensortest) for the states above
            IDLE = CHECK_MICRO_IDLE
            SHOW_CLOSEAIROUT_PART1 = CHECK_MICRO_INIT
            SHOW_CLOSEAIROUT_PART2 = CHECK_MICRO_CLOSED_WAIT
            SHOW_STARTCLOSEDTEST = CHECK_MICRO_CLOSED_RUN
            SHOW_OPENAIROUT_PART1 = CHECK_MICRO_OPEN_WAIT
            SHOW_OPENAIROUT_PART2 = CHECK_MICRO_OPEN_RUN
            COMMAND_END = CHECK_MICRO_COMPLETE
            ALARM_FLOW_CLOSE = CHECK_MICRO_ERROR_FLOW_DETECTED
            ALARM_FLOW_OPEN = CHECK_MICRO_ERROR_NO_FLOW_DETECTED
            ALARM_FLOW_FLUCTUATION = CHECK_MICRO_ERROR_FLOWDIFF_TO_LOW
            VALUE_ERROR = CHECK_MICRO_ERROR_MICRO_MALFUNCTION
            ALARM_HUMIDIFIER = CHECK_MICRO_ERROR_HUMIDIFIER_DETECTED
            INFO_NO_MICTEST_IN_THERAPY = CHECK_MICRO_ERROR_THERAPY_RUN
        End Enum

        ''' <summary>
        ''' running is 0, failed 1 and succeed 2. These are compared against the raw state byte of
        ''' the motor calibration reply, and are also sent to listeners in
        ''' CalibrationValuesDetermined. successful is an alias of succeed.
        ''' </summary>
        Public Enum CalibrationStates
            running
            failed
            succeed
            ' name of the calibration form (FrmCalibration)
            successful = succeed
        End Enum

        ''' <summary>
        ''' Holds one decoded motor calibration reply. The state is kept as the raw byte, so values
        ''' outside CalibrationStates stay visible to the comparisons in
        ''' StartMotorVoltageCalibration.
        ''' </summary>
        Private Class CalibrationValues
            Private m_CalibrationState As Byte

            Public ReadOnly Property CalibrationState() As Byte
                Get
                    Return m_CalibrationState
                End Get
            End Property
            Private m_ActualValue As Integer

            Public ReadOnly Property ActualValue() As Integer
                Get
                    Return m_ActualValue
                End Get
            End Property
            Private m_DemandValue As Integer

            Public ReadOnly Property DemandValue() As Integer
                Get
                    Return m_DemandValue
                End Get
            End Property

            ''' <summary>
            ''' Stores the three decoded values as given.
            ''' </summary>
            Public Sub New(ByVal aState As Byte, ByVal aActValue As Integer, ByVal aDemandValue As Integer)

                m_CalibrationState = aState
                m_ActualValue = aActValue
                m_DemandValue = aDemandValue
            End Sub

        End Class

    End Class


End Namespace
