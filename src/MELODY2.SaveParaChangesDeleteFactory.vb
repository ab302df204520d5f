' Records edits to device and patient parameters, and resets a connected device to its factory
' state. The three saveParaChanges overloads share one pattern: indices below 256 address
' device.DevicePara directly, and higher indices address device.PatientPara at the index minus
' 256. Each accepted write sets Changed to 1 only when the new value differs from Saved, then
' stores it in Value. DeleteFactory wipes device memory and patient data, and sends every
' factory-flagged parameter's default in one write together with the current clock. It then reads
' the parameters back and checks each one before refreshing the views. The two click handlers zero
' a counter on screen and pass the zero to SaveParaChanges, so the same Changed bookkeeping
' applies.
Imports ObdeRa.devicelog

Partial Public Class MELODY2

    Inherits ObdeRa.BiLevel

    ''' <summary>
    ''' Indices not named in either list fall through with no change. Values above 255 select a
    ''' patient parameter: 262 and 264 to 267 map to PatientPara slots 6 and 8 to 11.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)

        Select Case ParaIndex

            Case Is < 256
                Select Case ParaIndex
                    Case ParaNames.FilterTime, ParaNames.StandByTime, ParaNames.BlowerTime, ParaNames.TherapyTime, ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, ParaNames.AlarmClockState, ParaNames.MaskAlarmState, _
                    ParaNames.AutoState, ParaNames.PinState, ParaNames.PinCode, ParaNames.DateDay, ParaNames.DateMonth, ParaNames.DateYear, ParaNames.TimeHour, ParaNames.TimeMinute, ParaNames.TimeSecond, ParaNames.AlarmClockHour, ParaNames.AlarmClockMinute
                        ' Changed is recomputed against Saved on every call, so typing a value
                        ' back to its saved state clears the flag again.
                        If device.DevicePara(ParaIndex).Saved = lValue Then
                            device.DevicePara(ParaIndex).Changed = 0
                        Else
                            device.DevicePara(ParaIndex).Changed = 1
                        End If
                        device.DevicePara(ParaIndex).Value = lValue

                End Select
            Case Else
                Select Case ParaIndex
                    Case 262, 264, 265, 266, 267
                        If device.PatientPara(ParaIndex - 256).Saved = lValue Then
                            device.PatientPara(ParaIndex - 256).Changed = 0
                        Else
                            device.PatientPara(ParaIndex - 256).Changed = 1
                        End If
                        device.PatientPara(ParaIndex - 256).Value = lValue
                End Select
        End Select

    End Function

    ''' <summary>
    ''' String counterpart of the Long overload. Patient indices 256 to 261 and 268 to 271 map to
    ''' PatientPara slots 0 to 5 and 12 to 15.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)
        Dim savedChar As Char, newChar As Char


        Select Case ParaIndex
            Case Is < 256
                Select Case ParaIndex
                    Case ParaNames.SerialNumber
                        If device.DevicePara(ParaIndex).Saved = sValue Then
                            device.DevicePara(ParaIndex).Changed = 0
                        Else
                            device.DevicePara(ParaIndex).Changed = 1
                        End If
                        device.DevicePara(ParaIndex).Value = sValue
                    Case ParaNames.IntroText
                        ' The intro text counts as unchanged when both sides match after trimming
                        ' and ignoring case, so extra spaces or a different letter case do not
                        ' mark it as edited.
                        If StrComp(Trim(device.DevicePara(ParaIndex).Saved), Trim(sValue), vbTextCompare) = 0 Then
                            device.DevicePara(ParaIndex).Changed = 0
                        Else
                            ' Saved is taken untrimmed but the new text is trimmed. If both start
                            ' with a NUL character the texts are also treated as equal, even when
                            ' later characters differ.
                            savedChar = Left(device.DevicePara(ParaIndex).Saved, 1)
                            newChar = Left(Trim(sValue), 1)
                            If savedChar = Chr(0) And newChar = Chr(0) Then
                                device.DevicePara(ParaIndex).Changed = 0
                            Else
                                device.DevicePara(ParaIndex).Changed = 1
                            End If
                        End If
                        device.DevicePara(ParaIndex).Value = sValue
                    Case ParaNames.Language
                        ' The language is stored as its position in PRFrmMain.LngLng, not as text.
                        ' With LngLng holding English and Deutsch, the input deutsch gives 1.
                        Dim i As Integer
                        For i = 0 To UBound(PRFrmMain.LngLng)
                            If StrComp(sValue, PRFrmMain.LngLng(i), vbTextCompare) = 0 Then Exit For
                        Next
                        ' When no entry matches, the For loop leaves i at UBound plus one, and the
                        ' edit is discarded by restoring Value from Saved.
                        If i > UBound(PRFrmMain.LngLng) Then
                            device.DevicePara(ParaIndex).Value = device.DevicePara(ParaIndex).Saved
                            device.DevicePara(ParaIndex).Changed = 0
                        Else
                            If i <> device.DevicePara(ParaIndex).Saved Then
                                device.DevicePara(ParaIndex).Changed = 1
                            Else
                                device.DevicePara(ParaIndex).Changed = 0
                            End If
                            device.DevicePara(ParaIndex).Value = i
                        End If
                End Select
            Case Else
                Select Case ParaIndex
                    Case 256, 257, 258, 259, 260, 261, 268, 269, 270, 271
                        If device.PatientPara(ParaIndex - 256).Saved = sValue Then
                            device.PatientPara(ParaIndex - 256).Changed = 0
                        Else
                            device.PatientPara(ParaIndex - 256).Changed = 1
                        End If
                        device.PatientPara(ParaIndex - 256).Value = sValue

                End Select
        End Select

    End Function

    ''' <summary>
    ''' Only index 263 (patient slot 7) is handled; device indices below 256 are ignored.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As Date)

        Dim Day As Integer

        Select Case ParaIndex
            Case Is < 256

            Case Else
                Select Case ParaIndex - 256
                    Case 7
                        ' The date is packed into one integer: the day in the low byte, the month
                        ' in the next byte and the year above that. Day 5, month 2, year 10 gives
                        ' 5 + 512 + 655360 = 655877.
                        Day = dValue.Day + dValue.Month * 256 + dValue.Year * 65536
                        If device.PatientPara(ParaIndex - 256).Saved = Day Then
                            device.PatientPara(ParaIndex - 256).Changed = 0
                        Else
                            device.PatientPara(ParaIndex - 256).Changed = 1
                        End If
                        device.PatientPara(ParaIndex - 256).Value = Day
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Fixes the index numbers of the five views, from patient at 0 through times and counters at
    ''' 4. Any exception is reported only when Debugvar is set.
    ''' </summary>
    Public Overrides Sub DefViewIndex()

        Try
            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewTimesCounters = 4

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("DefViewIndex, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    Public Overrides Function DeleteFactory()

        Dim LoopSendCounter As Integer
        Dim ParaFault As Boolean
        Dim i As Integer
        Dim errcode As Integer
        Dim protocolError As Boolean
        Dim snCheckFault As Boolean = False
        Dim ModeChange As Boolean = False
        Dim sOut As String
        Dim sCaption As String
        Try
            ' Nothing else runs unless the device memory was deleted, and the 500 ms pause comes
            ' before the next command.
            If Not prDeviceHandle.DeleteMemory Then Exit Function
            Threading.Thread.Sleep(500)
            sCaption = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data Export")
            ChangeProgressCaption(sCaption)

            sOut = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
            ChangeProgressComment(sOut)
            prDeviceHandle.DeletePatientData()
            sOut = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(sOut)
            ' Every factory-flagged parameter is reset to its default and marked Changed, which is
            ' the set the verification loop checks later.
            For i = 0 To UBound(device.DevicePara)
                If device.DevicePara(i).Factory = True Then
                    device.DevicePara(i).Changed = 1
                    device.DevicePara(i).Value = device.DevicePara(i).Def
                End If
            Next
            ' The send buffer is built only after the defaults are set, and its first eight bytes
            ' are then overwritten with the clock.
            IniParaSend(Bound)
            WriteParaSend()
            WriteServiceParaSend()
            ' Bytes 1 to 7 carry the PC clock as second, minute, hour, a fixed 0xFF, day, month
            ' and year. The year is taken Mod 100, so only its last two digits are sent and CByte
            ' cannot overflow.
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            i = DateAndTime.Second(dtNow)
            ParaSend(1) = CByte(i)
            i = DateAndTime.Minute(dtNow)
            ParaSend(2) = CByte(i)
            i = DateAndTime.Hour(dtNow)
            ParaSend(3) = CByte(i)
            ParaSend(4) = &HFFS
            i = DateAndTime.Day(dtNow)
            ParaSend(5) = CByte(i)
            i = DateAndTime.Month(dtNow)
            ParaSend(6) = CByte(i)
            i = DateAndTime.Year(dtNow)
            i = i Mod 100
            ParaSend(7) = CByte(i)

            '********************** 29.06.2007
            errcode = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            protocolError = False

            ' A non-zero code from the write aborts the whole reset after showing the code, and no
            ' read-back is attempted.
            If errcode <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & errcode & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Exit Function
            Else
                Threading.Thread.Sleep(50)
                sOut = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")

                ChangeProgressComment(sOut) ' "Check Parameters"
                ' The parameters are read back from the device and passed to WriteDeviceParameters
                ' before any check, so the checks below run after the device's answer has been
                ' stored.
                If DeviceModel.getInstance().PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) = 0 Then
                    DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data()
                    WriteDeviceParameters(99, DeviceModel.getInstance().PortCommunication.Data())
                    ' Check parameters
                    If PlausibilityPara() = False Then
                        ' A failed plausibility check only warns; the reset continues.
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' Each factory parameter still marked Changed is verified. Matching its
                    ' default clears the flag, while a mismatch at any index except 18 stops the
                    ' reset with message 1080.
                    For i = 0 To UBound(device.DevicePara)
                        If device.DevicePara(i).Changed = 1 And device.DevicePara(i).Factory = True Then
                            If device.DevicePara(i).Def = device.DevicePara(i).Value Then
                                ' A confirmed serial number or mode reset is passed on to
                                ' updateCurrentDeviceData below.
                                If i = ParaNames.SerialNumber Then snCheckFault = True
                                If i = ParaNames.SerialNumber Then snCheckFault = True
                                If i = ParaNames.Mode Then ModeChange = True  ' 14.11.2003
                                device.DevicePara(i).Changed = 0
                            Else
                                If i <> 18 Then
                                    ParaFault = True
                                    device.DevicePara(i).Changed = 1
                                End If
                            End If
                        End If
                    Next
                    If ParaFault = True Then
                        MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                        Exit Function
                    End If
                    LoopSendCounter = 0
                    ' The real-time read is retried until it succeeds or the counter passes 2. Or
                    ' does not short-circuit, so the call is made once more when the counter
                    ' reaches 3, giving four calls at most.
                    Do Until GetRealtimeDataRCI() = True Or LoopSendCounter > 2
                        LoopSendCounter = LoopSendCounter + 1
                    Loop
                    ' The main form and the patient, settings and times views are refreshed only
                    ' after verification has passed.
                    PRFrmMain.updateCurrentDeviceData(snCheckFault, ModeChange)
                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
                Else
                    If protocolError = False Then
                        ' Message 1070 reports that the read-back failed.
                        MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    Exit Function
                End If
            End If

        Catch exc As Exception
            ' Exceptions are logged and shown to the user.
            log.Error("error, while tried to delete memory and send factory settings", exc)
            ' Any exception during the sequence is logged and shown, and the steps already
            ' completed are not undone.
            MsgBox(exc.Message & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
        End Try
    End Function

    ''' <summary>
    ''' Resets the filter age to zero on the times and counters form and records the change.
    ''' </summary>
    Public Overrides Function FADeleteClicked()
        Dim resetValue As Long
        Try
            resetValue = 0
            ' Manufacturer mode shows the value in an editable box; other modes show it in a label
            ' formatted as 0.0 h.
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtFilterAge.Text = resetValue
            Else
                prFrmTimesCounters.LblFilterAgeValue.Text = Format((resetValue), "0.0") & " h"

            End If

            ' The saved filter time is compared against the reset value times 60. Since the reset
            ' value is 0, the label turns red whenever a non-zero filter time is saved.
            If resetValue * 60 <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If
            ' resetValue is declared Long, so the Long overload is chosen.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, resetValue)

        Catch exc As Exception

            If Debugvar = True Then ErrorMessage("FADeleteClicked, " & exc.ToString, "AutoCPAP")

        End Try
    End Function

    ''' <summary>
    ''' Same reset as FADeleteClicked, applied to the standby time.
    ''' </summary>
    Public Overrides Function SBDeleteClicked()
        Dim resetValue As Long
        Try
            resetValue = 0
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtStandby.Text = resetValue
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format((resetValue), "0.0") & " h"

            End If

            ' Here the factor is the parameter's own Convert value instead of 60. With a reset
            ' value of 0 the product is 0 either way, so both controls turn red whenever the saved
            ' standby time is non-zero.
            If resetValue * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, resetValue)

        Catch exc As Exception

            If Debugvar = True Then ErrorMessage("BtnSBDelete_Click, " & exc.ToString, "FrmTimesCounters")

        End Try
    End Function

End Class
