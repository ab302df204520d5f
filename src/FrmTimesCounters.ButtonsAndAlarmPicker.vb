' Event handlers for the times-and-counters form: sending edited parameters to the connected
' device, resetting unsent edits, opening service dialogs (ADU, overpressure or calibration,
' sensor test, end check) and recording alarm clock edits. Most handlers first read the current
' device from the DeviceModel singleton and require it to be online as CPAP with real-time
' monitoring stopped; otherwise they show a message or offer a device search. The send path pauses
' TimerNow, engages the port, shows a progress view and disables the main form, and its Finally
' block undoes each of these steps. The alarm picker handlers share the IsFocusAlarm flag, so that
' only edits made while the picker has the focus become parameter changes.
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports log4net

Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

#Region "Attributes"

#End Region

#Region "Private Sub"
    ''' <summary>
    ''' Has three outcomes: an online CPAP device gets its parameters sent, an online PDB or SD
    ''' device is handed to SendParametersToSD, and an offline device triggers a device search
    ''' prompt. Nothing is sent while real-time monitoring runs. The Exit Sub at the calibration
    ''' check still runs the Finally block.
    ''' </summary>
    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click
        ' The MDI parent main form supplies the calibration check, the language tables, the
        ' progress view and the enabling of the main window used below.
        Dim parentFrmMain As FrmMain = CType(Me.MdiParent, FrmMain)

        Dim txt_cmd As String
        ' Records whether this handler stopped TimerNow, so that the Finally block only restarts a
        ' timer that this handler itself paused.
        Dim timerPaused As Boolean = False
        Try
            If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                    With DeviceModel.getInstance().CurrentDevice
                        If .OnlineState = OnlineState.ONLINE And .DataSource Is DeviceGroup.CPAP Then
                            ' A True result from the calibration check abandons the send before
                            ' the timer, port or progress view is touched.
                            If parentFrmMain.checkCalibrationAndShowMessage() = True Then
                                Exit Sub
                            End If
                            TimerNow.Enabled = False
                            timerPaused = True
                            ' VB evaluates And before Or, so this reads (mode 1 and its service
                            ' panel visible) or (mode 2 and PnlSN visible). The serial number is
                            ' only written when the panel that matches ServiceMode is shown.
                            If (ServiceMode = 1 And PnlSNSerivce.Visible Or ServiceMode = 2 And PnlSN.Visible) Then
                                If ServiceMode = 1 Then
                                    txt_cmd = TxtSNPnl.Text
                                Else
                                    txt_cmd = TxtSN.Text
                                End If
                                Dim i As Long
                                ' Pads the text to at least 16 characters: each pass appends a
                                ' space while the length is still <= i. Example: "AB12" (length 4)
                                ' gains one space for each i from 4 to 15 and ends at 16
                                ' characters. Text already 16 or more characters long is
                                ' unchanged.
                                For i = 0 To 15
                                    If Len(txt_cmd) <= i Then txt_cmd = txt_cmd & " "
                                Next

                                Dim Buffer As String = ""
                                ' Devices that do not use the CI protocol get the last 16
                                ' characters of the stored serial number appended after the 16
                                ' padded characters. For CI devices Buffer stays empty and the
                                ' text is cut to its first 8 characters, e.g. "ABCDEFGHIJ      "
                                ' becomes "ABCDEFGH".
                                If Not .IsCIProtocoll Then
                                    Buffer = Strings.Right(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16)
                                Else
                                    If txt_cmd.Length > 8 Then
                                        txt_cmd = txt_cmd.Remove(8, txt_cmd.Length - 8)
                                    End If
                                End If

                                prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, txt_cmd & Buffer)

                                ' The validity warning uses the raw textbox text, not the padded
                                ' or cut value saved above. ServiceMode is 1 or 2 on this path.
                                ' The flag is cleared whether or not the number was valid, so the
                                ' warning appears at most once per change.
                                If m_SerialnumberWasChanged = True Then
                                    Dim str_tmp As String
                                    If ServiceMode = 1 Then
                                        str_tmp = TxtSNPnl.Text
                                    Else
                                        str_tmp = TxtSN.Text
                                    End If
                                    If RCIParameterDefinition.isSerialNumberValid(str_tmp) = False And ServiceMode <> 0 Then

                                        ' Language 4 selects the German text and every other
                                        ' language the English text.
                                        If PRFrmMain.CurrentLanguage = 4 Then
                                            MsgBox("Hinweis!" & Chr(13) & Chr(10) & "Fehlerhafte Seriennummer!", MsgBoxStyle.OkOnly, ProgName)
                                        Else
                                            MsgBox("Note!" & Chr(13) & Chr(10) & "Incorrect serial number!", MsgBoxStyle.OkOnly, ProgName)
                                        End If

                                    End If
                                    m_SerialnumberWasChanged = False
                                End If
                            End If
                            ' The port is engaged before the progress view opens. disengageCurPort
                            ' in Finally releases it on every exit path, including after an
                            ' exception.
                            DeviceModel.getInstance.PortCommunication.engageCurPort()
                            Dim title As String = getResourceString(parentFrmMain.IniLng, 36, "Data Export")
                            Dim msg As String = getResourceString(parentFrmMain.IniLng, 37, "Sending Parameters")
                            Dim cancelString As String = getResourceString(parentFrmMain.BtnLng, 3, "Cancel")
                            ' Used as the maximum of the progress view that the main form shows
                            ' during the transfer.
                            Dim range As Integer = 28  'count parameters (CPAP)
                            Dim addCancel As Boolean = True
                            parentFrmMain.TryToInitProgressView(title, msg, range, cancelString, addCancel)

                            parentFrmMain.TryToShowProgressView()
                            ' Disabling the main form keeps the user from starting other actions
                            ' during the transfer. Finally re-enables it.
                            parentFrmMain.Enabled = False
                            ' Only when SendServiceParametersClicked reports True is the manual
                            ' time edit discarded: the flag is cleared, the second counter goes
                            ' back to 0, and the date picker stops user painting and repaints. On
                            ' False these stay as they are for a retry.
                            If prDeviceHandle.SendServiceParametersClicked Then
                                m_TimeWasManuallyChanged = False
                                m_totalSecondCounter = 0
                                m_DatePicker.stopUserPainting()
                                m_DatePicker.Refresh()
                            End If
                            TimerNow.Enabled = True
                            parentFrmMain.catchParameterChangedStatus()
                        ' The parentheses group the three data sources so that ONLINE applies to
                        ' all of them. Any other online data source falls through with no action.
                        ElseIf .OnlineState = OnlineState.ONLINE And (.DataSource Is DeviceGroup.PDB Or .DataSource Is DeviceGroup.SD_Device Or .DataSource Is DeviceGroup.SD_INIT) Then
                            PRFrmMain.SendParametersToSD() ' Use the send Button for CRITICAL ALERT SERIES 
                        ' Joins IniLng entries 7 and 25 with CR LF. Yes starts the device search
                        ' through the main form's menu handler.
                        ElseIf .OnlineState = OnlineState.OFFLINE Then
                            If MsgBox(PRFrmMain.IniLng(7) + Chr(13) + Chr(10) + PRFrmMain.IniLng(25), CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), ProgName) = MsgBoxResult.Yes Then PRFrmMain.MnuASearch_Click(sender, e)
                        End If
                    End With
                End If
            Else
                ' Only the message is shown, but the Finally block still closes the progress view,
                ' disengages the port and re-enables the main form.
                MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
            End If
        Catch ex As Exception
            ' The exception is logged and not rethrown. Finally then restores the timer, port and
            ' form state.
            log.Error("error in Clickeventhandler BtnSend_Click in FrmTimesCounters", ex)
        Finally
            parentFrmMain.TryToCloseProgressView()           ' ...cancel progress view, and
            If timerPaused Then TimerNow.Enabled = True
            DeviceModel.getInstance.PortCommunication.disengageCurPort()
            parentFrmMain.Enabled = True
            ' Called last, after the timer, port and main form have been restored, so the send
            ' button reflects the state after the attempt.
            changeSendButtonFrame()
        End Try
    End Sub

    ''' <summary>
    ''' Walks every DevicePara index and reverts only entries with Form = 1 and Changed = 1 through
    ''' ResetParametersClicked. It then rewrites the view values onto this form, clears the manual
    ''' time flag and refreshes the send button. Exceptions are shown only when Debugvar is True and
    ''' are otherwise ignored.
    ''' </summary>
    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReset.Click
        Dim n As Integer
        Try
            For n = 0 To UBound(prDeviceHandle.DevicePara) ' reset all parameters of the actual DETAILVIEW
                If prDeviceHandle.DevicePara(n).Form = 1 And prDeviceHandle.DevicePara(n).Changed = 1 Then
                    prDeviceHandle.ResetParametersClicked(n)
                End If
            Next n
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
            m_TimeWasManuallyChanged = False
            changeSendButtonFrame()
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("BtnReset_Click, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Sub

    ''' <summary>
    ''' 15.04.2020 Aufruf der ADU-Abfrage aus Datei FrmADU.vb welche im Anschluss nur über CPAP gesteuert wird
    ''' </summary>
    Private Sub BtnADU_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnADU.Click
        ' The ADU dialog opens only for an online CPAP device with real-time monitoring stopped.
        ' It is modal and disposed as soon as ShowDialog returns. When CurrentDevice is Nothing,
        ' nothing happens.
        Try
            ' wegen Rückkehr aus anderem Thread immer aktuellen Wert verwenden, daher Property verschachtelt abfragen
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                With DeviceModel.getInstance().CurrentDevice
                    If .OnlineState = OnlineState.ONLINE And .DataSource Is DeviceGroup.CPAP Then
                        If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                            Dim aduForm As New FrmADU

                            aduForm.ShowDialog(Me)
                            aduForm.Dispose()
                        Else
                            ' getResourceString falls back to the given English text when the
                            ' language table has no entry 23.
                            Dim msg As String = getResourceString(PRFrmMain.DataLng, 23, "Please conclude the transmitting of the real time monitoring first.")
                            MsgBox(msg, MsgBoxStyle.OkOnly, ProgName)
                        End If
                    Else
                        ' dann müsste jetzt noch angeboten werden, eine Verbindung herzustellen...
                        Dim offlineText As String = getResourceString(PRFrmMain.IniLng, 7, "You are offline.")
                        Dim searchQuestion As String = getResourceString(PRFrmMain.IniLng, 25, "Do you want to search for a device?")
                        ' Any device that is not online as CPAP, including an online non-CPAP
                        ' device, gets the offline prompt. Yes starts the device search.
                        If MsgBox(offlineText & Environment.NewLine & searchQuestion, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), ProgName) = MsgBoxResult.Yes Then PRFrmMain.MnuASearch_Click(sender, e)
                    End If
                End With
            End If
        Catch ex As Exception
            ' The exception is logged with its stack trace and not rethrown, so the form stays
            ' usable.
            log.ErrorFormat("error in Eventhandler BtnADU_Click " + ex.ToString, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' In Abhängikeit vom Device bzw. dem UI-Status wird die Kallibrierungsroutine geöffnet
    ''' </summary>
    Private Sub BtnCalibration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCalibration.Click
        ' Uses the same online CPAP and real-time checks as the ADU button. The thirteen device
        ' IDs listed below open the overpressure dialog, and every other CPAP device gets a setup
        ' instruction followed by the calibration dialog.
        Try
            ' wegen Rückkehr aus anderem Thread immer aktuellen Wert verwenden, daher Property verschachtelt abfragen
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                With DeviceModel.getInstance().CurrentDevice
                    If .OnlineState = OnlineState.ONLINE And .DataSource Is DeviceGroup.CPAP Then
                        If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                            ' Or does not short-circuit, so all thirteen comparisons run.
                            ' BtnSensortest_Click repeats the same list, and a device added to one
                            ' list is not covered by the other.
                            If DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2AUTOCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.CARAAUTOCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2CPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.CARACPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.PRUEFENPOINT2.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALAUTOCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2ST20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALS20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALST20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALST25.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2S20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2ST25.ID) Then
                                Dim overpressureForm As New FrmOverpressure()
                                overpressureForm.ShowDialog(Me)
                                overpressureForm.Dispose()
                            Else
                                ' hier Hinweis ob Einrichten Durchflusswiderstand Druckmessanschluss OK?
                                Dim msg As String = getResourceString(PRFrmMain.IniLng, 91, "Insert the flow resistor into the air outlet opening and connect the pressure measuring connection to the measuring tube. Close the air outlet and only then start the calibration.")
                                ' MessageBox.Show blocks until OK is pressed, so the setup
                                ' instruction is acknowledged before the calibration dialog opens.
                                MessageBox.Show(msg, BtnCalibration.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                Dim calibrationForm As New FrmCalibration()
                                calibrationForm.ShowDialog(Me)
                                calibrationForm.Dispose()
                            End If
                        Else
                            Dim msg As String = getResourceString(PRFrmMain.DataLng, 23, "Please conclude the transmitting of the real time monitoring first.")
                            MsgBox(msg, MsgBoxStyle.OkOnly, ProgName)
                        End If
                    Else
                        ' dann müsste jetzt noch angeboten werden, eine Verbindung herzustellen...
                        Dim offlineText As String = getResourceString(PRFrmMain.IniLng, 7, "You are offline.")
                        Dim searchQuestion As String = getResourceString(PRFrmMain.IniLng, 25, "Do you want to search for a device?")
                        If MsgBox(offlineText & Environment.NewLine & searchQuestion, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), ProgName) = MsgBoxResult.Yes Then PRFrmMain.MnuASearch_Click(sender, e)
                    End If
                End With
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler BtnCalibration_Click " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sensortest ohne Kallibirierung
    ''' </summary>
    Private Sub BtnSensortest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSensortest.Click
        ' Follows the calibration handler's checks, but only devices in the ID list get the sensor
        ' test. Any other online CPAP device gets no dialog and no message.
        Try
            ' wegen Rückkehr aus anderem Thread immer aktuellen Wert verwenden, daher Property verschachtelt abfragen
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                With DeviceModel.getInstance().CurrentDevice
                    If .OnlineState = OnlineState.ONLINE And .DataSource Is DeviceGroup.CPAP Then
                        If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                            If DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2AUTOCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.CARAAUTOCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2CPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.CARACPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.PRUEFENPOINT2.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALAUTOCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALCPAP.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2ST20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALS20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALST20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.ATMOVITALST25.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2S20.ID) _
                             Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.POINT2ST25.ID) Then

                                ' The sensor test dialog is modal and disposed right after it
                                ' closes.
                                Dim sensortestForm As New FrmSensortest()
                                sensortestForm.ShowDialog(Me)
                                sensortestForm.Dispose()
                            End If
                        Else
                            Dim msg As String = getResourceString(PRFrmMain.DataLng, 23, "Please conclude the transmitting of the real time monitoring first.")
                            MsgBox(msg, MsgBoxStyle.OkOnly, ProgName)
                        End If
                    Else
                        ' dann müsste jetzt noch angeboten werden, eine Verbindung herzustellen...
                        Dim offlineText As String = getResourceString(PRFrmMain.IniLng, 7, "You are offline.")
                        Dim searchQuestion As String = getResourceString(PRFrmMain.IniLng, 25, "Do you want to search for a device?")
                        If MsgBox(offlineText & Environment.NewLine & searchQuestion, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), ProgName) = MsgBoxResult.Yes Then PRFrmMain.MnuASearch_Click(sender, e)
                    End If
                End With
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler BtnSensortest_Click " + ex.ToString, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when ServiceMode is 2 and the device is not PRUEFENPOINT2. It tests the Online
    ''' field rather than the device's OnlineState. Any exception, for example from a missing
    ''' current device, is logged and swallowed.
    ''' </summary>
    Private Sub BtnEndcheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEndcheck.Click
        'ServiceMode = 2 -> TP2/PP2/KP2
        Try
            If ServiceMode <> 2 Or DeviceModel.getInstance().CurrentDevice.ID.Equals(AcceptedDevices.PRUEFENPOINT2.ID) Then Exit Sub

            If Online = False Then
                If MsgBox(PRFrmMain.IniLng(7) + Chr(13) + Chr(10) + PRFrmMain.IniLng(25), CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), ProgName) = MsgBoxResult.Yes Then PRFrmMain.MnuASearch_Click(sender, e)
            Else
                If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                    ' Any previous end check dialog is disposed before a new one is created, so
                    ' the form holds at most one instance. The instance stays referenced after
                    ' ShowDialog returns until the next click replaces it.
                    If prFrmEndcheck IsNot Nothing Then prFrmEndcheck.Dispose()
                    prFrmEndcheck = New FrmEndcheck()

                    prFrmEndcheck.ShowDialog(Me)

                Else
                    ' DataLng entry 23 is the same real-time warning the other buttons show
                    ' through getResourceString, here read without a fallback.
                    MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                End If
            End If

        Catch ex As Exception
            log.Error("error in Method BtnEndcheck_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the alarm time (hour and minute) entered by the user as parameter changes.
    ''' Only done while the picker has the focus, so periodic updates of the picker are not saved.
    ''' </summary>
    Private Sub DTPAlarm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DTPAlarm.ValueChanged
        If IsFocusAlarm = True Then

            ' Hour and minute are compared with the stored parameters separately, and only a
            ' differing part is saved, as a Long. Example: picker 07:30 against stored hour 7 and
            ' minute 15 saves only minute 30.
            Dim d_DateTime As DateTime = DTPAlarm.Value

            ' Uhrzeit nur senden, wenn verändert
            If Hour(d_DateTime) <> prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Value Then prDeviceHandle.SaveParaChanges(ParaNames.AlarmClockHour, CLng(d_DateTime.Hour))
            If Minute(d_DateTime) <> prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Value Then prDeviceHandle.SaveParaChanges(ParaNames.AlarmClockMinute, CLng(d_DateTime.Minute))

        End If
    End Sub
    Private Sub DTPAlarm_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DTPAlarm.Enter
        ' Together with DTPAlarm_Leave, this brackets the time the picker has the focus, and only
        ' ValueChanged events inside that window are saved.
        IsFocusAlarm = True
    End Sub

    Private Sub DTPAlarm_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DTPAlarm.Leave
        ' Clearing the flag on Leave means programmatic updates of DTPAlarm made while it lacks
        ' the focus are not saved as parameter changes.
        IsFocusAlarm = False
    End Sub
#End Region

End Class
