' Reads the device's parameter block over the port link, decodes it into DevicePara and corrects
' the values with PlausibilityPara, which the read path and the send path both run on freshly
' decoded data. Sending builds the ParaSend buffer for either the settings block (Form 0) or the
' service block (Form 1) and snapshots the current values. It then writes the buffer, reads the
' block back, and clears a parameter's Changed flag only when its read-back value equals the
' snapshot. The click handlers wrap these steps and then refresh the patient, settings and
' times-counter views from DevicePara, while failures are reported in message boxes built from
' PRFrmMain.IniLng texts and numbered codes.
Partial Public Class AutoCPAP

    Inherits Device

#Region "Properties"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Corrects DevicePara in place and returns False if any value had to be changed. Integer
    ''' parameters are corrected one by one first, and the pressure relations between parameters are
    ''' checked only after that.
    ''' </summary>
    Public Function PlausibilityPara() As Boolean
        Dim allPlausible As Boolean
        Dim valueCorrected As Boolean
        Dim paraIndex As Long
        Try
            allPlausible = True
            valueCorrected = False
            ' Each integer parameter is limited to Min..Max and rounded down to a multiple of
            ' VStep counted from Min. Example: Value 47 with Min 0 and VStep 5 gives Teiler 9,
            ' so Value becomes 45.
            For paraIndex = 0 To UBound(DevicePara)
                If DevicePara(paraIndex).DataTyp = DataTypes.Int Then
                    If DevicePara(paraIndex).Value < DevicePara(paraIndex).Min Then
                        DevicePara(paraIndex).Value = DevicePara(paraIndex).Min
                        valueCorrected = True
                    End If
                    If DevicePara(paraIndex).Value > DevicePara(paraIndex).Max Then
                        DevicePara(paraIndex).Value = DevicePara(paraIndex).Max
                        valueCorrected = True
                    End If
                    ' Only values off the VStep grid are moved, and always downward, so a value
                    ' already clamped to Max stays on Max only if Max itself lies on the grid.
                    If (DevicePara(paraIndex).Value - DevicePara(paraIndex).Min) Mod DevicePara(paraIndex).VStep <> 0 Then
                        Dim Teiler As Long
                        Teiler = (DevicePara(paraIndex).Value - DevicePara(paraIndex).Min) \ DevicePara(paraIndex).VStep
                        DevicePara(paraIndex).Value = DevicePara(paraIndex).Min + DevicePara(paraIndex).VStep * Teiler
                        valueCorrected = True
                    End If

                    ' Stepping the counter back re-checks the same parameter, so a corrected
                    ' value passes Min, Max and VStep once more.
                    If valueCorrected = True Then
                        paraIndex = paraIndex - 1
                        allPlausible = False
                        valueCorrected = False
                    End If
                End If
            Next
            ' Only the first matching Case runs. With StartPress 6 and MinPress 8, MinPress
            ' becomes 6, and the MaxPress and SoftPressAPAP cases are not checked in that call.
            Select Case DevicePara(ParaNames.StartPress).Value
            Case Is < DevicePara(ParaNames.MinPress).Value
                DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.StartPress).Value
                allPlausible = False
            Case Is > DevicePara(ParaNames.MaxPress).Value
                DevicePara(ParaNames.MaxPress).Value = DevicePara(ParaNames.StartPress).Value
                allPlausible = False
            Case Is < DevicePara(ParaNames.SoftPressAPAP).Value
                DevicePara(ParaNames.SoftPressAPAP).Value = DevicePara(ParaNames.StartPress).Value
                allPlausible = False
            End Select
            If DevicePara(ParaNames.MinPress).Value > DevicePara(ParaNames.MaxPress).Value Then
                DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.MaxPress).Value
                allPlausible = False
            End If

            If DevicePara(ParaNames.SoftPressCPAP).Value > DevicePara(ParaNames.PressCPAP).Value Then
                DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value
                allPlausible = False
            End If

            ' The Flex and Auto pressure pairs are checked only for device software 1.7 or newer.
            ' Older devices keep whatever values these parameters hold.
            If PrSWVersion >= 1.7F Then
                If DevicePara(ParaNames.SoftPressFlex).Value > DevicePara(ParaNames.PressFlex).Value Then
                    DevicePara(ParaNames.SoftPressFlex).Value = DevicePara(ParaNames.PressFlex).Value
                    allPlausible = False
                End If

                If DevicePara(ParaNames.AutoPress).Value > DevicePara(ParaNames.AutoPress2).Value Then
                    DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress2).Value
                    allPlausible = False
                End If

                If DevicePara(ParaNames.AutoPress2).Value < DevicePara(ParaNames.AutoPress).Value Then
                    DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress).Value
                    allPlausible = False
                End If
            End If
        Catch ex As Exception
            ' An exception ends the checks early, and the result still reports any corrections
            ' made before it; the error is shown only when Debugvar is set.
            If Debugvar Then ErrorMessage("PlausibilityPara, " & ex.ToString, "AutoTREND.vb")

        End Try
        PlausibilityPara = allPlausible
    End Function

    ''' <summary>
    ''' Builds a fresh name table for the auto parameter set. It then sets the listed names to -1,
    ''' which lies outside DevicePara's 0-based range, so these names refer to no element of the
    ''' array.
    ''' </summary>
    Public Overridable Function DefStructPara()
        ParaNames = New ParaNameCollection
        ParaNames.ParaNamesAuto()
        ParaNames.initializeAutoParameter()

        ParaNames.MaskType = -1
        ParaNames.AZV = -1
        ParaNames.EDS = -1
        ParaNames.MinimumInspirationTime = -1
        ParaNames.MaximumInspirationTime = -1
        ParaNames.IFlex = -1
        ParaNames.EFlex = -1
        ParaNames.SalesVersion = -1

    End Function

    Public Overrides Function ReadParameters() As Boolean

        Dim iret As Integer
        Try

            ' Set first so that a caught exception makes the function return False.
            ReadParameters = False

            iret = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND)


            ' A result of 0 means the read succeeded. Code 1111 returns False without a message,
            ' and any other code is shown to the user.
            If iret = 0 Then
                ' A reply whose upper bound is not above Bound is treated as too short to decode
                ' and is reported with code 1090.
                If UBound(devicelog.DeviceModel.getInstance.PortCommunication.Data) > Bound Then

                    DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data

                    WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)

                    ' Values corrected by the plausibility check stay corrected in DevicePara and
                    ' in the views, and only a warning is shown; they are not written back to the
                    ' device here.
                    If PlausibilityPara() = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.WriteValuesOfView(prFrmPatient) ' schreiben der Sachen, die nur in der patientenmaske angezeigt werden, aber wichtig sind 
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
                    ReadParameters = True

                Else
                    MsgBox(PRFrmMain.IniLng(4) & "1090" & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False
                End If

            ElseIf iret = 1111 Then        ' CRC-Fehler
                ReadParameters = False

            Else
                MsgBox(PRFrmMain.IniLng(4) & iret & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                ReadParameters = False
            End If
        Catch ex As Exception
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try
    End Function

    ''' <summary>
    ''' The body is empty here, so ReadParameters and SendParameters fill DevicePara from the raw
    ''' bytes only where an override supplies the decoding.
    ''' </summary>
    Public Overridable Sub WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData As Byte())

    End Sub


    ''' <summary>
    ''' Clears PatientData and returns 2 without contacting the device.
    ''' </summary>
    Public Overridable Function ReadPatientData() As Integer
        PatientData = Nothing
        Return 2
    End Function


    ''' <summary>
    ''' Sends the settings block (neither clock nor times counters) and then refreshes only the
    ''' settings view.
    ''' </summary>
    Public Overridable Function SendParametersClicked()
        Try
            SendParameters(False, False)

            WriteValuesOfView(prFrmSettings)

        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only if WriteDateAndTime succeeded. If an exception is caught and logged, the
    ''' Boolean function returns its default, False.
    ''' </summary>
    Public Function SendServiceParametersClicked() As Boolean
        Try
            If WriteDateAndTime() Then
                prDeviceHandle.WriteValuesofView(prFrmPatient)
                prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
                identifyDevice()
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            log.Error("error in Method SendServiceParametersClicked", ex)
        End Try
    End Function

    Public Overridable Function SendSerialNumber()
        Try

            Call prDeviceHandle.IniParaSend()

            Dim i, j As Long
            Dim SerialNumber As String
            j = ParaNames.SerialNumber

            ' Bytes 113 to 144 of ParaSend, 32 in all, hold the serial number one character code
            ' per byte. "AB12" fills 113 to 116 with 65, 66, 49, 50 and zeros the rest, and
            ' characters beyond the 32nd are dropped.
            If DevicePara(j).Changed = "1" Then
                i = 113

                SerialNumber = DevicePara(j).Value
                Do While i < 145
                    If Len(SerialNumber) > 0 Then
                        ParaSend(i) = Asc(Left(SerialNumber, 1))
                        SerialNumber = Mid(SerialNumber, 2)
                    Else
                        ParaSend(i) = 0
                    End If
                    i = i + 1
                Loop
            End If
            Call prDeviceHandle.SendParameters(False, True)

            ' The flag is cleared here without comparing a read-back value, and the views and the
            ' device identity are then refreshed.
            DevicePara(ParaNames.SerialNumber).Changed = ParaChangedState.NotChanged
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmSettings)
            prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
            identifyDevice()
        Catch ex As Exception
            log.Error("error in Method SendSerialNumber", ex)
        End Try
    End Function

    ''' <summary>
    ''' With Clock True, ParaSend is sent exactly as the caller left it, and nothing is read back or
    ''' compared. Otherwise the buffer is rebuilt for the settings or the service block, and
    ''' SendBlock records which DevicePara.Form values this send covers.
    ''' </summary>
    Public Sub SendParameters(ByVal Clock As Boolean, Optional ByVal TimesCounters As Boolean = False)

        Dim SerialNumberChanged As Boolean = False
        Dim ModeChanged As Boolean = False
        Dim SendError As Boolean
        Dim RetSend As Long
        Dim LastParameterData() As Object
        Dim i As Long
        Dim SendBlock As Integer

        Try
            Dim CurrentValuesLoop As Boolean

            SendError = False
            If Not Clock Then
                IniParaSend()
                If Not TimesCounters Then
                    WriteParaSend()
                    SendBlock = 0
                Else
                    WriteServiceParaSend()
                    SendBlock = 1
                End If

            End If

            ' Snapshot of the values being sent, taken before WriteDeviceParameters overwrites
            ' DevicePara with the read-back data.
            ReDim LastParameterData(UBound(DevicePara))

            For i = 0 To UBound(DevicePara)

                LastParameterData(i) = DevicePara(i).Value
            Next i

            RetSend = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            ' On the clock path a result of 16 gets its own message, other nonzero results get the
            ' general send error, and the method then returns in every case.
            If Clock And RetSend = 16 Then
                MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If
            If Clock And RetSend <> 0 And RetSend <> 16 Then
                MsgBox(PRFrmMain.IniLng(4) & RetSend & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                SendError = True
            End If

            If Clock Then Exit Sub

            If Not Clock And RetSend <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & RetSend & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                SendError = True
            End If
            ' Waits 50 ms between the write and the read-back.
            System.Threading.Thread.Sleep(50)

            Dim newComment As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(newComment)

            ' A read-back failure shows code 1070 only when no send error was already reported, so
            ' the user sees one message per failure.
            If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If SendError = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                SendError = True
            End If
            ' A failed send or read-back leaves every Changed flag set, so those parameters remain
            ' pending.
            If SendError = True Then
                Exit Sub
            Else
                DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data
                WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)
                If Not PlausibilityPara() Then
                    MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                End If

                ' The comparison uses DevicePara after PlausibilityPara, so a value the
                ' plausibility check corrected counts as a mismatch and keeps its Changed flag.
                ' Only parameters of the block just sent are examined.
                For i = 0 To UBound(LastParameterData)
                    If DevicePara(i).Changed = ParaChangedState.Changed And DevicePara(i).Form = SendBlock Then
                        ' TimeSecond is marked unchanged without comparing its read-back value.
                        If i <> ParaNames.TimeSecond Then
                            If DevicePara(i).Value = LastParameterData(i) Then
                                If i = ParaNames.SerialNumber Then SerialNumberChanged = True
                                If i = ParaNames.Mode Then ModeChanged = True
                                DevicePara(i).Changed = ParaChangedState.NotChanged
                            Else
                                SendError = True
                                DevicePara(i).Changed = ParaChangedState.Changed
                            End If
                        Else
                            DevicePara(i).Changed = ParaChangedState.NotChanged
                        End If
                    End If
                Next i
            End If

            ' A mismatch shows code 1080, but unlike send or read errors it does not stop the
            ' realtime refresh and the main-form update below.
            If SendError = True Then MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

            'In order to reset all disabled currentvaluesparameters, loop until all currentvalues parameters are enabled
            i = 0
            CurrentValuesLoop = False
            Do While Not CurrentValuesLoop
                GetRealtimeDataRCI()

                ' Software 1.3 is polled until CurrentValues(1) is at least 128. Every other
                ' version stops after one poll.
                If PrSWVersion <> 1.3F Then
                    CurrentValuesLoop = True
                Else
                    If CurrentValues(1) >= 128 Then CurrentValuesLoop = True
                End If

                i = i + 1
                ' The counter is reset to 0 before the loop, so it stops after at most four calls
                ' to GetRealtimeDataRCI even if the value never reaches 128.
                If i > 3 Then CurrentValuesLoop = True
            Loop
            ' Passes whether the serial number or the mode was confirmed by the read-back.
            PRFrmMain.updateCurrentDeviceData(SerialNumberChanged, ModeChanged)

        Catch ex As Exception
            log.Error("error in Method SendParameters", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the settings block like SendParametersClicked, but refreshes the patient view as well
    ''' as the settings view.
    ''' </summary>
    Public Overridable Sub SendParametersClickedDuringReal()
        Try
            Call SendParameters(False, False)

            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmSettings)
        Catch ex As Exception
            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try
    End Sub

#End Region

#Region "Private Methods"

#End Region


End Class
