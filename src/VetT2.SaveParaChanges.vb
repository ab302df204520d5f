' Records a user's edit to a device or patient parameter and refreshes the forms that show it, and
' provides the fixed tables and block lists this device type uses to talk to the device. Each
' saveParaChanges overload takes the edited value as a list index, a number, a string or a date.
' It stores the value and sets a Changed flag by comparing it with the Saved value, then passes
' the index to changeSendButtonState. Indices below 256 select DevicePara, and 256 and above
' select PatientPara at index minus 256. Realtime polling through the shared RegularRequester is
' paused for a parameter read and resumed afterwards, and it blocks sending patient data.
Imports log4net

Partial Public Class VetT2
    Inherits Device

#Region "needed overrides"
    Public Overridable Sub ReadParametersClickedDuringReal()
        Try
            ' Does nothing unless realtime polling is running.
            If Not devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then Exit Sub
            ' The regular requester is stopped before ReadParameters and restarted only after all
            ' three views have been rewritten, so the read and the view refresh happen with
            ' polling paused.
            devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.stopComplete(False)
            Me.ReadParameters()
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
            ' Polling resumes with the EZM request type, whatever type was running before.
            devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.start(devicecom.RegularyDataRequester.RequestType.EZM, False)
        Catch ex As Exception
            log.Error("error in Method ReadParametersClickedDuringReal", ex)
        End Try
    End Sub

    Public Overridable Function IniParaSend()
        Try
            Dim lngFor As Long, lM As Long
            lM = 219
            ' ReDim to lM gives 220 entries, indices 0 to 219.
            ReDim ParaSend(lM)
            For lngFor = 0 To 44
                ParaSend(lngFor) = 255
            Next
            ' In this range only indices divisible by 4 get 127. For example, 48 gets 127 while
            ' 45, 46 and 47 get 255.
            For lngFor = 45 To 80
                If lngFor Mod 4 = 0 Then ParaSend(lngFor) = 127 Else ParaSend(lngFor) = 255
            Next
            For lngFor = 81 To 144
                ParaSend(lngFor) = 255
            Next
            ' Same rule over a shorter range: 148, 152 and 156 get 127, and 145 gets 255.
            For lngFor = 145 To 156
                If lngFor Mod 4 = 0 Then ParaSend(lngFor) = 127 Else ParaSend(lngFor) = 255
            Next
            For lngFor = 157 To lM
                ParaSend(lngFor) = 255
            Next
            ' Set after the fill loops, so it overrides the 255 that index 205 got from the last
            ' loop.
            ParaSend(205) = 127
        Catch ex As Exception
            log.Error("error in Method IniParaSend", ex)
        End Try
    End Function

    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Dim MyArray() As Byte, Index As Integer
        Try
            ' CMD 16 gives a four-byte list in which only the last byte varies. The checks run
            ' from the newest protocol or software version down, and the first that matches wins.
            ' With RCIprotocolVersion 0 and SoftwareVersion 2.5, the check for 3 fails and the
            ' check for 2.14 matches, so the byte is 23.
            If CMD = 16 Then
                ReDim MyArray(3)
                MyArray(0) = 61
                MyArray(1) = 52
                MyArray(2) = 64
                If devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                    MyArray(3) = 43
                ElseIf devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 3 Then
                    MyArray(3) = 29
                ElseIf devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= CSng(2.14) Then
                    MyArray(3) = 23
                ElseIf devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= CSng(2.13) Then
                    MyArray(3) = 21
                ElseIf ParaNames.MaskType <> -1 Then
                    MyArray(3) = 13
                Else
                    MyArray(3) = 12
                End If
                Return MyArray
            ElseIf CMD = 128 Then
                ' CMD 128 gives 41 bytes, all 64 except index 5. Any other CMD, or an exception,
                ' leaves the function returning Nothing.
                ReDim MyArray(0 + 40)
                For Index = 0 To 40
                    MyArray(Index) = 64
                Next
                MyArray(5) = 44
                Return MyArray
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
        Dim blnState As Boolean, Helpvar As Integer, lngFor As Integer
        If ParaIndex < 256 Then
            Select Case ParaIndex
                Case ParaNames.MinPress, ParaNames.MaxPress, ParaNames.StartPress, ParaNames.PressStep, ParaNames.SoftPressAPAP, _
                    ParaNames.SoftPressCPAP, ParaNames.PressCPAP, ParaNames.SoftStartTime, ParaNames.MaskTestTime, ParaNames.MaskAlarmPress, _
                    ParaNames.MaskAlarmTime, ParaNames.AlarmClockSlumber, ParaNames.PressureUnit, ParaNames.SoftPressBIPAP, ParaNames.FilterCycle, _
                    ParaNames.BlowerCycle, ParaNames.DisplayIntro, ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, _
                    ParaNames.DisplayParameter, ParaNames.StandByCycle, ParaNames.LCD, _
                    ParaNames.AutoPress, ParaNames.AutoTime, ParaNames.AutoPress2, ParaNames.PressFlex, ParaNames.FlexLevel, _
                    ParaNames.SoftPressFlex, ParaNames.PressureInsp, ParaNames.PressureExsp, ParaNames.SlopeExsp, ParaNames.SlopeInsp, _
                    ParaNames.ITrigger, ParaNames.ETrigger, ParaNames.Trigger, ParaNames.RampAtPressureChange, ParaNames.Frequency, _
                    ParaNames.InspirationPerCent, ParaNames.DelayTime, ParaNames.PinState, ParaNames.PinCode, ParaNames.HeatingStep, _
                    ParaNames.MaskType, _
                    ParaNames.AZV, ParaNames.InspirationPerTime, ParaNames.SafetyFrequency, ParaNames.TargetVolume, ParaNames.AdditionalPressure, _
                    ParaNames.AlarmAirOutlet, ParaNames.AlarmLowMinuteVolume, ParaNames.AlarmApnea, ParaNames.MinimumInspirationTime, _
                    ParaNames.MaximumInspirationTime, _
                    ParaNames.EDS, ParaNames.MaskAlarmState, ParaNames.IFlex, ParaNames.EFlex, ParaNames.IFlexResistance, _
                    ParaNames.EFlexResistance, ParaNames.IntroDeviceNameTimeout, ParaNames.ResistanceOscillation
                    ' For these parameters SelectedIndex is a position in a value list, turned
                    ' into a value as Min + SelectedIndex * VStep. With Min 4, VStep 0.5 and index
                    ' 6, the value is 7. It counts as changed unless it equals Saved.
                    blnState = DevicePara(ParaIndex).Min + (SelectedIndex * DevicePara(ParaIndex).VStep) = DevicePara(ParaIndex).Saved
                    If blnState Then DevicePara(ParaIndex).Changed = 0 Else DevicePara(ParaIndex).Changed = 1
                    DevicePara(ParaIndex).Value = (SelectedIndex * DevicePara(ParaIndex).VStep) + DevicePara(ParaIndex).Min

                ' SalesVersion stores the list index itself as its value, with no Min or VStep
                ' scaling.
                Case ParaNames.SalesVersion
                    Helpvar = SelectedIndex
                    blnState = Helpvar = DevicePara(ParaIndex).Saved
                    If blnState Then DevicePara(ParaIndex).Changed = 0 Else DevicePara(ParaIndex).Changed = 1
                    DevicePara(ParaIndex).Value = Helpvar


                ' Mode and MenuType also store the raw index. The test here is written as
                ' inequality, so its true result sets Changed to 1.
                Case ParaNames.Mode, ParaNames.MenuType
                    blnState = SelectedIndex <> DevicePara(ParaIndex).Saved
                    If blnState Then DevicePara(ParaIndex).Changed = 1 Else DevicePara(ParaIndex).Changed = 0
                    DevicePara(ParaIndex).Value = SelectedIndex
            End Select
        Else
            ' For patient indices this overload records nothing. It only calls
            ' changeSendButtonState below.
            lngFor = ParaIndex - 256
        End If
        changeSendButtonState(ParaIndex)
    End Function
    ''' <summary>
    ''' Selected when the value is a Long, such as counters, times and date parts. PinState and
    ''' PinCode appear in both this overload and the Integer one, so the argument's type decides
    ''' which applies.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
        Dim blnState As Boolean
        If ParaIndex < 256 Then
            Select Case ParaIndex
                Case ParaNames.FilterTime, ParaNames.StandByTime, ParaNames.BlowerTime, ParaNames.TherapyTime, _
                    ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, _
                    ParaNames.AlarmClockState, ParaNames.AlarmClock, ParaNames.AutoActive, ParaNames.AutoState, _
                    ParaNames.PinState, ParaNames.PinCode, ParaNames.DateDay, ParaNames.DateMonth, ParaNames.DateYear, _
                    ParaNames.TimeHour, ParaNames.TimeMinute, ParaNames.TimeSecond, ParaNames.AlarmClockHour, ParaNames.AlarmClockMinute
                    blnState = DevicePara(ParaIndex).Saved = lValue
                    If blnState Then DevicePara(ParaIndex).Changed = 0 Else DevicePara(ParaIndex).Changed = 1
                    DevicePara(ParaIndex).Value = lValue

            End Select
        Else
            ' Only patient offsets 6 to 11 take numeric values here. Other indices still reach
            ' changeSendButtonState without being stored.
            Select Case (ParaIndex - 256)
                Case 6, 7, 8, 9, 10, 11
                    blnState = Device.PatientPara(ParaIndex - 256).Saved = lValue
                    If blnState Then Device.PatientPara(ParaIndex - 256).Changed = 0 Else Device.PatientPara(ParaIndex - 256).Changed = 1
                    Device.PatientPara(ParaIndex - 256).Value = lValue
            End Select
        End If
        changeSendButtonState(ParaIndex)
    End Function
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)
        Dim blnState As Boolean, LanguageIndex As Integer
        Dim cHChar As Char, lngFor As Integer
        If ParaIndex < 256 Then
            Select Case ParaIndex
                Case ParaNames.SerialNumber
                    blnState = Device.DevicePara(ParaIndex).Saved = sValue
                    If blnState Then Device.DevicePara(ParaIndex).Changed = 0 Else Device.DevicePara(ParaIndex).Changed = 1
                    Device.DevicePara(ParaIndex).Value = sValue
                Case ParaNames.IntroText
                    ' The comparison ignores case. Value is written only when the text differs, so
                    ' a change in case alone leaves both Changed at 0 and Value as it was.
                    blnState = StrComp(CStr(Device.DevicePara(ParaIndex).Saved), sValue, CompareMethod.Text) = 0
                    If blnState Then
                        Device.DevicePara(ParaIndex).Changed = 0
                    Else
                        Device.DevicePara(ParaIndex).Changed = 1
                        Device.DevicePara(ParaIndex).Value = sValue
                    End If
                Case ParaNames.Language
                    ' The language is stored as its position in PRFrmMain.LngLng, matched by name
                    ' without regard to case. It is not stored as the name itself.
                    For LanguageIndex = 0 To UBound(PRFrmMain.LngLng)
                        If StrComp(sValue, PRFrmMain.LngLng(LanguageIndex), Microsoft.VisualBasic.CompareMethod.Text) = 0 Then Exit For
                    Next
                    ' If no match is found, the loop leaves LanguageIndex one past the last index. The
                    ' language then falls back to Saved and counts as unchanged.
                    If LanguageIndex > UBound(PRFrmMain.LngLng) Then
                        Device.DevicePara(ParaIndex).Value = Device.DevicePara(ParaIndex).Saved
                        Device.DevicePara(ParaIndex).Changed = 0
                    Else
                        blnState = LanguageIndex <> Device.DevicePara(ParaIndex).Saved
                        If blnState Then Device.DevicePara(ParaIndex).Changed = 1 Else Device.DevicePara(ParaIndex).Changed = 0
                        Device.DevicePara(ParaIndex).Value = LanguageIndex
                    End If
            End Select
        Else
            'EZM
            Select Case (ParaIndex - 256)
                ' Patient offsets 0 to 5 and 12 to 15 hold strings. The numeric offsets 6 to 11
                ' are handled by the Long overload.
                Case 0, 1, 2, 3, 4, 5, _
                12, 13, 14, 15
                    blnState = Device.PatientPara(ParaIndex - 256).Saved = sValue
                    If blnState Then Device.PatientPara(ParaIndex - 256).Changed = 0 Else Device.PatientPara(ParaIndex - 256).Changed = 1
                    Device.PatientPara(ParaIndex - 256).Value = sValue
            End Select
        End If
        changeSendButtonState(ParaIndex)
    End Function
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As Date)
        Dim blnState As Boolean
        Dim PackedDate As Integer
        If ParaIndex >= 256 Then
            Select Case ParaIndex - 256
                Case 7
                    ' Packs the date as day in the low byte, month in the next byte and year from
                    ' bit 16 up. Year 9999 gives about 655 million, within Integer range. Offset 7
                    ' can also arrive as a Long through the other overload and be stored unpacked.
                    PackedDate = dValue.Day + (dValue.Month * 256) + (dValue.Year * 65536)
                    blnState = Device.PatientPara(ParaIndex - 256).Saved = PackedDate
                    If blnState Then Device.PatientPara(ParaIndex - 256).Changed = 0 Else Device.PatientPara(ParaIndex - 256).Changed = 1
                    Device.PatientPara(ParaIndex - 256).Value = PackedDate
            End Select
        End If
        changeSendButtonState(ParaIndex)
    End Function
#End Region

    ''' <summary>
    ''' Sends the edited parameter to the form that shows it. Every saveParaChanges overload ends
    ''' here, even when it stored nothing.
    ''' </summary>
    Private Sub changeSendButtonState(ByVal curParaIndex As Integer)
        Dim curPara As Parameter
        Try
            If curParaIndex >= 256 Then
                curPara = Device.PatientPara(curParaIndex - 256)
                ' Patient parameters go only to the patient form and raise no ParameterChanged
                ' event.
                prFrmPatient.changeSendButtonFrame(curPara)
            ElseIf curParaIndex >= 0 Then
                curPara = Device.DevicePara(curParaIndex)
                ' Tells the listeners (parameter popup, VET views) about the new value.
                RaiseParameterChanged(curPara)
                ' Form picks the target view. The settings form receives the Parameter, while the
                ' times and counters form receives the index. Any other Form value, or a negative
                ' index, updates no send button.
                Select Case curPara.Form
                    Case 0
                        prFrmSettings.changeSendButtonFrame(curPara)
                    Case 1
                        prFrmTimesCounters.changeSendButtonFrame(curParaIndex)
                    Case 2
                        'only dataevents which are read-only
                End Select
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method changeSendButtonState" + ex.ToString, ex.StackTrace)
        End Try
    End Sub
    Public Overrides Sub DefViewIndex()
        Try
            ' These numbers are the positions of the five views. Each field gets a distinct value
            ' from 0 to 4.
            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewTimesCounters = 4
        Catch ex As Exception
            If Debugvar Then ErrorMessage("DefViewIndex, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub
    Public Overridable Function AcceptPatientDataClicked()
        Try
            ' Patient data is sent only when the device is online and realtime polling is stopped.
            If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then
                If devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                    ' Realtime polling blocks the send. The user gets a message and must stop
                    ' polling first.
                    MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                    Exit Function
                End If
                SendPatientData()
            Else
                ' When the device is offline, answering Yes starts a device search through the
                ' main form's menu handler. Nothing is sent afterwards in this call.
                If MsgBox(PRFrmMain.IniLng(7) & vbCrLf & PRFrmMain.IniLng(25), vbQuestion + vbYesNo, ProgName) = vbYes Then
                    PRFrmMain.MnuASearch_Click(Nothing, Nothing)
                    'EZM: check if device normally is online
                End If
            End If
        Catch ex As Exception
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try
    End Function
End Class
