' Handles parameter edits and factory resets for this device class. The saveParaChanges overloads
' are picked by the type of the new value. Indices below 256 go to DevicePara, and indices from
' 256 up go to PatientPara at the index minus 256; each stores the value and marks it Changed or
' NotChanged against Saved. DeleteFactory erases the device memory, resets the factory parameters
' to Def, pushes them through the overridable send hooks, sends the PC clock, reads the block back
' and checks each value before refreshing the views. ReadParametersClickedDuringReal pauses the
' realtime requester around a parameter read.
Imports System.Threading
Imports System.Math
Imports ObdeRa.devicecom
Imports ObdeRa.common

Partial Public Class AutoCPAP
    Inherits Device

    ''' <summary>
    ''' Only acts while realtime polling runs, because the port is shared. It stops the requester,
    ''' lets pending window messages run, reads the parameters, refreshes the patient, settings and
    ''' times/counters views, then restarts polling with the EZM request type.
    ''' </summary>
    Public Overridable Sub ReadParametersClickedDuringReal()
        Try
            If Not devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                Return
            End If
            devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.stopComplete(False)
            ' Lets queued UI events finish before the blocking read starts.
            Application.DoEvents()
            ReadParameters()
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

            devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.start(RegularyDataRequester.RequestType.EZM, False)
        Catch ex As Exception
            log.Error("error in Method ReadParametersClickedDuringReal", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overridable send hook with no body here. DeleteFactory calls it first, then WriteParaSend,
    ''' then WriteServiceParaSend, and the check that follows relies on these hooks having sent the
    ''' parameters marked Changed.
    ''' </summary>
    Public Overridable Sub IniParaSend()
    End Sub

    Public Overridable Sub WriteParaSend()
    End Sub

    Public Overridable Sub WriteServiceParaSend()
    End Sub

    ''' <summary>
    ''' Index-based edit for list selections. Indices not listed in the cases below, and any index
    ''' of 256 or more, are left untouched.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
        If (ParaIndex < 256) Then
            Select Case ParaIndex
                Case ParaNames.MinPress, ParaNames.MaxPress, ParaNames.StartPress, ParaNames.PressStep, ParaNames.SoftPressAPAP, _
                ParaNames.SoftPressCPAP, ParaNames.PressCPAP, ParaNames.SoftStartTime, ParaNames.MaskTestTime, ParaNames.MaskAlarmPress, ParaNames.MaskAlarmTime, _
                ParaNames.MaskAlarmState, ParaNames.AlarmClockSlumber, ParaNames.FilterCycle, ParaNames.BlowerCycle, ParaNames.DisplayIntro, ParaNames.DisplaySWVersion, _
                ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, ParaNames.DisplayParameter, ParaNames.StandByCycle, ParaNames.AutoPress, ParaNames.AutoTime, ParaNames.AutoPress2, ParaNames.PressFlex, ParaNames.FlexLevel, ParaNames.SoftPressFlex

                    ' The selected list index becomes a value by stepping up from Min. For
                    ' example, with Min 4, VStep 0.5 and SelectedIndex 6 the value is 4 + 6 × 0.5
                    ' = 7, which counts as NotChanged if Saved is 7.
                    If DevicePara(ParaIndex).Min + SelectedIndex * DevicePara(ParaIndex).VStep = DevicePara(ParaIndex).Saved Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    End If
                    DevicePara(ParaIndex).Value = (SelectedIndex * DevicePara(ParaIndex).VStep) + DevicePara(ParaIndex).Min
                ' Mode and MenuType keep the list index itself as their value, with no Min or
                ' VStep scaling.
                Case ParaNames.Mode, ParaNames.MenuType
                    If SelectedIndex <> DevicePara(ParaIndex).Saved Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    End If
                    DevicePara(ParaIndex).Value = SelectedIndex
            End Select
        Else
            Select Case ParaIndex - 256

            End Select
        End If
    End Function

    ''' <summary>
    ''' Numeric edit for counters, times, date parts and PIN data. A parameter listed both here and
    ''' in the index overload, such as MaskAlarmState, is handled by whichever overload the argument
    ''' type selects.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
        If (ParaIndex < 256) Then
            Select Case ParaIndex
                Case ParaNames.FilterTime, ParaNames.StandByTime, ParaNames.BlowerTime, ParaNames.TherapyTime, ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, _
                ParaNames.AlarmClockState, ParaNames.MaskAlarmState, ParaNames.AutoState, ParaNames.PinState, ParaNames.PinCode, ParaNames.DateDay, ParaNames.DateMonth, ParaNames.DateYear, ParaNames.TimeHour, _
                ParaNames.TimeMinute, ParaNames.TimeSecond, ParaNames.AlarmClockHour, ParaNames.AlarmClockMinute

                    'unsigned Values
                    If DevicePara(ParaIndex).Saved = lValue Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    End If
                    DevicePara(ParaIndex).Value = lValue
            End Select
        Else
            Select Case ParaIndex - 256
                Case 6 To 11
                    ' Patient slots 6 to 11 are the numeric ones; ParaIndex 262, for example,
                    ' updates PatientPara(6).
                    If PatientPara(ParaIndex - 256).Saved = lValue Then
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.NotChanged
                    Else
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.Changed
                    End If
                    PatientPara(ParaIndex - 256).Value = lValue
            End Select
        End If
    End Function

    ''' <summary>
    ''' Text edit for the serial number, intro text, language and the text patient slots.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)
        Dim i As Integer
        Dim sChar As Char
        Dim sChar2 As Char

        If (ParaIndex < 256) Then
            Select Case ParaIndex
                Case ParaNames.SerialNumber
                    If DevicePara(ParaIndex).Saved = sValue Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    End If
                    DevicePara(ParaIndex).Value = sValue
                Case ParaNames.IntroText
                    ' The intro text compares trimmed and case-insensitive, so padding or a change
                    ' in case alone does not mark it Changed.
                    If StrComp(Trim(CStr(DevicePara(ParaIndex).Saved)), Trim(sValue), vbTextCompare) = 0 Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        sChar = Left(CStr(DevicePara(ParaIndex).Saved), 1)
                        sChar2 = Left(Trim(sValue), 1)
                        ' When the text still differs, it counts as unchanged if both the saved
                        ' text and the new one start with a null character.
                        If sChar = vbNullChar And sChar2 = vbNullChar Then
                            DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                        Else
                            DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                        End If
                    End If
                    DevicePara(ParaIndex).Value = sValue
                Case ParaNames.Language
                    ' A name found in LngLng is stored as its list position. If the loop finishes
                    ' without a match, i ends at UBound + 1, so with three entries an unknown name
                    ' leaves i = 3.
                    For i = 0 To UBound(PRFrmMain.LngLng)
                        If StrComp(sValue, PRFrmMain.LngLng(i), vbTextCompare) = 0 Then
                            Exit For
                        End If
                    Next
                    ' An unknown language name restores Saved rather than storing an invalid
                    ' position.
                    If i > UBound(PRFrmMain.LngLng) Then
                        DevicePara(ParaIndex).Value = DevicePara(ParaIndex).Saved
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        If i <> DevicePara(ParaIndex).Saved Then
                            DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                        Else
                            DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                        End If
                        DevicePara(ParaIndex).Value = i
                    End If
            End Select
        Else
            Select Case ParaIndex - 256
                ' Patient slots 0 to 5 and 12 to 15 hold text; slots 6 to 11 go through the Long
                ' overload.
                Case 0 To 5, 12 To 15
                    If PatientPara(ParaIndex - 256).Saved = sValue Then
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.NotChanged
                    Else
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.Changed
                    End If
                    PatientPara(ParaIndex - 256).Value = sValue
            End Select
        End If
    End Function

    ''' <summary>
    ''' Only DateOfBirth is handled, and only for indices of 256 or more.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As Date)
        Dim lValue As Integer
        If (ParaIndex < 256) Then

        Else
            Select Case ParaIndex - 256
                Case PatientParaNames.DateOfBirth
                    ' The date is packed as day + month × 256 + year × 65536. For example, day 15
                    ' of month 3 in year 1980 gives 15 + 768 + 129761280 = 129762063, and that
                    ' number is what gets compared with Saved.
                    lValue = dValue.Day + dValue.Month * &H100S + dValue.Year * &H10000
                    If PatientPara(ParaIndex - 256).Saved = lValue Then
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.NotChanged
                    Else
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.Changed
                    End If
                    PatientPara(ParaIndex - 256).Value = lValue
            End Select
        End If
    End Function

    ''' <summary>
    ''' Sets the fixed tab positions of the six device views.
    ''' </summary>
    Public Overrides Sub DefViewIndex()
        Try
            ' Tabsheetindizes
            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewStatistics = 4
            ViewTimesCounters = 5
        Catch ex As Exception
            ' The error is reported only when Debugvar is set; otherwise it is dropped silently.
            If Debugvar Then ErrorMessage("DefViewIndex, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    Public Overridable Function AcceptPatientDataClicked()
    End Function

    Public Overridable Sub SendFactorySettings()
    End Sub

    ''' <summary>
    ''' Factory reset sequence. Any of the three error paths jumps to GoExit and skips the view
    ''' refresh, and the flags collected during the check are passed to updateCurrentDeviceData.
    ''' </summary>
    Public Function DeleteFactory()
        Dim ChangedAuto As Boolean = False
        Dim ChangedMode As Boolean = False
        Dim ErrorConnection As Boolean = False
        Dim i, cnt, status As Integer
        Dim msg, Text As String
        Try
            prDeviceHandle.DeleteMemory()
            ' Pauses half a second after the memory delete before the next command is sent.
            System.Threading.Thread.Sleep(500)
            Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data Export")
            ChangeProgressCaption(Text)
            Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
            ChangeProgressComment(Text)
            ' Patient data is deleted only when PrSWVersion is at least 1.502.
            If (PrSWVersion >= 1.502F) Then
                prDeviceHandle.DeletePatientData()
            End If

            Text = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(Text)
            ' Factory parameters are set to their defaults and marked changed so the send hooks
            ' include them. The check below relies on these marks. LCD (byte 14) is written by none
            ' of the family's write paths, FilterCycle and BlowerCycle only from ServiceMode 1 on
            ' (WriteServiceParaSend): they are not reset, so the check does not cover them.
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Factory And i <> ParaNames.LCD And (ServiceMode >= ServiceModes.CONTROLLER Or (i <> ParaNames.FilterCycle And i <> ParaNames.BlowerCycle)) Then
                    Device.DevicePara(i).Changed = ParaChangedState.Changed
                    Device.DevicePara(i).Value = Device.DevicePara(i).Def
                End If
            Next
            Call IniParaSend()
            Call WriteParaSend()
            Call WriteServiceParaSend()
            '--- Senden der realen Zeit
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            i = Second(dtNow)
            ParaSend(1) = i
            i = Minute(dtNow)
            ParaSend(2) = i
            i = Hour(dtNow)
            ParaSend(3) = i
            ParaSend(4) = 255
            i = DateAndTime.Day(dtNow)
            ParaSend(5) = i
            i = Month(dtNow)
            ParaSend(6) = i
            i = Year(dtNow)
            ' Only the last two digits of the year are sent, so a year ending in 07 is sent as 7.
            i = i Mod 100
            ParaSend(7) = i
            ' A nonzero status is shown to the user with the status code, and ErrorConnection is
            ' set.
            status = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            If status <> 0 Then
                msg = PRFrmMain.IniLng(4) & CStr(status) & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39)
                MsgBox(msg, MsgBoxStyle.Exclamation, ProgName)
                ErrorConnection = True
            End If
            Thread.Sleep(50)
            Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(Text)
            ' Reads block 0 back. The message is shown only if the clock write did not already
            ' report an error, so the user sees one message.
            If (devicelog.DeviceModel.getInstance().PortCommunication.ReadData(CByte(0), devicecom.RCISubCommand.EMPTY_COMMAND) <> 0) Then
                If (Not ErrorConnection) Then
                    msg = PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39)
                    MsgBox(msg, MsgBoxStyle.Exclamation, ProgName)
                End If
                ErrorConnection = True
            End If
            If (ErrorConnection) Then
                GoTo GoExit
            End If

            ' Keeps the raw read-back data and passes it to WriteDeviceParameters with 99. The
            ' loop below then compares each marked factory parameter's Value with Def.
            DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data

            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance().PortCommunication.Data)
            If Not PlausibilityPara() Then
                msg = PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35)
                MsgBox(msg, MsgBoxStyle.Exclamation, ProgName)
            End If

            'Paraeter auf die Originalwerte setzen
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).Changed = ParaChangedState.Changed And Device.DevicePara(i).Factory Then
                    If Device.DevicePara(i).Def = Device.DevicePara(i).Value Then
                        If i = ParaNames.SerialNumber Then
                            ChangedAuto = True
                        End If
                        If i = ParaNames.SerialNumber Then
                            ChangedAuto = True
                        End If
                        If i = ParaNames.Mode Then
                            ChangedMode = True
                        End If
                        Device.DevicePara(i).Changed = ParaChangedState.NotChanged
                    Else
                        If Not i = 18 Then
                            ErrorConnection = True
                            Device.DevicePara(i).Changed = ParaChangedState.Changed
                        End If
                    End If
                End If
            Next
            ' Any mismatch shows error 1080 and leaves without refreshing the views.
            If ErrorConnection Then
                msg = PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39)
                MsgBox(msg, MsgBoxStyle.Exclamation, ProgName)
                GoTo GoExit
            End If
            cnt = 0
            ' Retries realtime data until it succeeds. The call runs before cnt is tested, so
            ' after three failures cnt reaches 3 and a fourth call is still made, for at most four
            ' calls in all.
            Do Until GetRealtimeDataRCI() Or cnt > 2
                cnt += 1
            Loop
            ' The flags tell updateCurrentDeviceData whether the serial number or the mode was
            ' reset.
            PRFrmMain.updateCurrentDeviceData(ChangedAuto, ChangedMode)
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

        Catch ex As Exception
            ' An exception anywhere in the sequence is only logged, so the views are not
            ' refreshed.
            log.Error("error, while tried to delete memory and send factory settings", ex)
        End Try
GoExit:
    End Function

End Class
