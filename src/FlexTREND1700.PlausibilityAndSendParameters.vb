' Validates therapy day records and device parameters, and runs the read and write exchanges of
' the parameter set through the shared port communication object. ReadParameters reads the raw
' block, stores it, passes it to WriteDeviceParameters, corrects DevicePara with PlausibilityPara
' and refreshes the views. SendParameters writes a block, reads it back the same way and compares
' the result with a snapshot taken before the write. The click handlers wrap SendParameters or the
' date-and-time write and then refresh the matching views. DevicePara is shared state that these
' methods read and change, and PlausibilityPara runs after each read of the block.
Imports System.Threading
Imports System.IO.StringWriter
Imports Microsoft.Win32
Imports ObdeRa.common
Imports ObdeRa.devicelog

Partial Public Class FlexTREND1700


    Inherits Device

    ''' <summary>
    ''' Returns True only when each Days column holds its own index in row 0, rows 2, 3 and 4 lie
    ''' within 0–23, 0–59 and 0–59, and each Pressure entry's row 0 points at an existing Days
    ''' column. An empty Days(0, 0) sets TherapyData to False and returns False. On an early failure
    ''' TherapyData keeps its previous value. Any exception, for example a non-numeric cell in CDbl,
    ''' also yields False and is reported only when Debugvar is set.
    ''' </summary>
    Public Function PlausibilityDevice() As Boolean
        Dim Count As Long
        Dim Index As Long
        Dim Erg As Boolean
        Try
            Erg = True
            If Days(0, 0) <> "" Then
                ' Example: column 2 must hold 2 in row 0, so a gap or a reordered column stops the
                ' check at the first mismatch.
                For Index = 0 To UBound(Days, 2)
                    'Tagestrend mit fortlaufendem index
                    If Days(0, Index) <> Index Then
                        Erg = False
                        Exit Try
                    End If

                    ' Startzeiten
                    If CDbl(Days(2, Index)) < 0 Or CDbl(Days(2, Index)) > 23 Then
                        Erg = False
                        Exit Try
                    End If
                    If CDbl(Days(3, Index)) < 0 Or CDbl(Days(3, Index)) > 59 Then
                        Erg = False
                        Exit Try
                    End If
                    If CDbl(Days(4, Index)) < 0 Or CDbl(Days(4, Index)) > 59 Then
                        Erg = False
                        Exit Try
                    End If

                Next Index

                ' A Pressure column whose day number is 5 fails when Days has only columns 0 to 4,
                ' so every pressure record must belong to a day checked above.
                For Index = 0 To UBound(Pressure, 2)

                    'Tag Index darf nicht größer sein als Anzahl der Tage
                    If Pressure(0, Index) > UBound(Days, 2) Then
                        Erg = False
                        Exit Try
                    End If
                Next


                ' TherapyData becomes True only when all checks above pass.
                TherapyData = True
                Erg = True
            Else
                TherapyData = False
                Erg = False
            End If

        Catch ex As Exception
            Erg = False
            If Debugvar Then
                Call ErrorMessage("PlausibilityDevice, " & ex.ToString, "AutoTREND")
            End If
        End Try
        Return Erg
    End Function
    ''' <summary>
    ''' Applies the same checks as PlausibilityDevice to DaysUsage, without the Pressure
    ''' cross-check. When DaysUsage is Nothing, Erg is still True at the Exit Try, so the method
    ''' returns True and leaves TherapyData unchanged. An empty first cell gets no special treatment
    ''' here.
    ''' </summary>
    Public Function PlausibilityDeviceUsage() As Boolean
        Dim Count As Long
        Dim Index As Long
        Dim Erg As Boolean
        Try
            Erg = True
            If DaysUsage Is Nothing Then

                Exit Try
            End If
            For Index = 0 To UBound(DaysUsage, 2)
                'Tagestrend mit fortlaufendem index
                If DaysUsage(0, Index) <> Index Then
                    Erg = False
                    Exit Try
                End If
                ' Startzeiten
                If CDbl(DaysUsage(2, Index)) < 0 Or CDbl(DaysUsage(2, Index)) > 23 Then
                    Erg = False
                    Exit Try
                End If
                If CDbl(DaysUsage(3, Index)) < 0 Or CDbl(DaysUsage(3, Index)) > 59 Then
                    Erg = False
                    Exit Try
                End If
                If CDbl(DaysUsage(4, Index)) < 0 Or CDbl(DaysUsage(4, Index)) > 59 Then
                    Erg = False
                    Exit Try
                End If
            Next Index
            TherapyData = True
            Erg = True

        Catch ex As Exception
            Erg = False
            If Debugvar Then
                Call ErrorMessage("PlausibilityDeviceUsage, " & ex.ToString, "TREND210FDA")
            End If
        End Try
        Return Erg
    End Function

    ''' <summary>
    ''' Corrects DevicePara in place and returns False when anything was changed, so callers can
    ''' warn the user. Only entries of DataTypes.Int are clamped to Min/Max and snapped onto the
    ''' VStep grid. The cross-parameter rules below copy one parameter's value into another without
    ''' rechecking range or step. If an exception occurs, the result is whatever Erg held at that
    ''' point.
    ''' </summary>
    Public Function PlausibilityPara() As Boolean
        Dim Erg As Boolean
        Dim Changed As Boolean
        Dim Index As Long
        Dim Count As Long
        Try
            Erg = True
            Changed = False

            For Index = 0 To UBound(DevicePara)

                'Bei Integer Werten auf Step runden
                If DevicePara(Index).DataTyp = DataTypes.Int Then

                    'Min usw prüfen
                    If DevicePara(Index).Value < DevicePara(Index).Min Then
                        DevicePara(Index).Value = DevicePara(Index).Min
                        Changed = True
                    End If
                    If DevicePara(Index).Value > DevicePara(Index).Max Then
                        DevicePara(Index).Value = DevicePara(Index).Max
                        Changed = True
                    End If
                    If (DevicePara(Index).Value - DevicePara(Index).Min) Mod DevicePara(Index).VStep <> 0 Then
                        ' Integer division truncates, so the value rounds toward zero onto the
                        ' step grid counted from Min. Example: Value 7, Min 0, VStep 2 gives Count
                        ' 3 and Value 6.
                        Count = (DevicePara(Index).Value - DevicePara(Index).Min) \ DevicePara(Index).VStep
                        ' Änderungen wir Übernommen
                        DevicePara(Index).Value = DevicePara(Index).Min + DevicePara(Index).VStep * Count
                        Changed = True
                    End If
                    ' Decrementing Index makes the loop revisit the same entry, so a corrected
                    ' value is checked again until it passes unchanged. Example: Min 1, Max 10,
                    ' VStep 2 and Value 11 is clamped to 10, then (10-1) Mod 2 = 1 gives Count 4
                    ' and Value 9. The second pass finds 9 in range and on the grid and moves on.
                    If Changed Then
                        Index = Index - 1
                        Erg = False
                        Changed = False
                    End If
                End If

            Next


            ' These three conditions are chained with ElseIf, so only the first one that holds is
            ' fixed per call. StartPress itself is never altered; the bound is moved to it
            ' instead. Example: StartPress 6 with MinPress 8 sets MinPress to 6.
            If DevicePara(ParaNames.StartPress).Value < DevicePara(ParaNames.MinPress).Value Then
                DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.StartPress).Value
                Erg = False
            ElseIf DevicePara(ParaNames.StartPress).Value > DevicePara(ParaNames.MaxPress).Value Then
                DevicePara(ParaNames.MaxPress).Value = DevicePara(ParaNames.StartPress).Value
                Erg = False
            ElseIf DevicePara(ParaNames.StartPress).Value < DevicePara(ParaNames.SoftPressAPAP).Value Then
                DevicePara(ParaNames.SoftPressAPAP).Value = DevicePara(ParaNames.StartPress).Value
                Erg = False
            End If

            ' Keeps MinPress at or below MaxPress by lowering MinPress rather than raising
            ' MaxPress.
            If DevicePara(ParaNames.MinPress).Value > DevicePara(ParaNames.MaxPress).Value Then
                DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.MaxPress).Value
                Erg = False
            End If

            ' Each soft pressure is capped by its matching pressure by lowering the soft value,
            ' never by raising the main one.
            If DevicePara(ParaNames.SoftPressCPAP).Value > DevicePara(ParaNames.PressCPAP).Value Then
                DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value
                Erg = False
            End If
            If DevicePara(ParaNames.SoftPressFlex).Value > DevicePara(ParaNames.PressFlex).Value Then
                DevicePara(ParaNames.SoftPressFlex).Value = DevicePara(ParaNames.PressFlex).Value
                Erg = False
            End If
            ' AutoPress is lowered to AutoPress2 when it exceeds it, which keeps AutoPress at or
            ' below AutoPress2.
            If DevicePara(ParaNames.AutoPress).Value > DevicePara(ParaNames.AutoPress2).Value Then
                DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress2).Value
                Erg = False
            End If
            If DevicePara(ParaNames.AutoPress2).Value < DevicePara(ParaNames.AutoPress).Value Then
                DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress).Value
                Erg = False
            End If
        Catch ex As Exception
            If Debugvar Then
                Call ErrorMessage("PlausibilityPara, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
        Return Erg
    End Function

    ''' <summary>
    ''' Replaces the shared Deklarationen.ParaNames collection with a new one and fills it by
    ''' calling ParaNamesflex and then initializeFlexParameter, in that order. It is declared as a
    ''' Function without a return statement, so it returns Nothing.
    ''' </summary>
    Public Function DefStructPara()
        Deklarationen.ParaNames = New ParaNameCollection
        Deklarationen.ParaNames.ParaNamesflex()
        Deklarationen.ParaNames.initializeFlexParameter()
    End Function


    ''' <summary>
    ''' Reads the parameter block with ReadData(0, EMPTY_COMMAND), where 0 means success. A
    ''' successful buffer must have an upper bound greater than Bound, otherwise it is rejected with
    ''' message code 1090. A result of 1111 returns False without any message, and other codes are
    ''' shown to the user. Exceptions are logged, and the function returns False, the value assigned
    ''' first.
    ''' </summary>
    Public Overrides Function ReadParameters() As Boolean

        Dim Erg As Integer

        Try
            ReadParameters = False
            Erg = DeviceModel.getInstance.PortCommunication.ReadData(0, Devicecom.RCISubCommand.EMPTY_COMMAND)
            If Erg = 0 Then

                If UBound(DeviceModel.getInstance.PortCommunication.Data) > Bound Then

                    DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data

                    '*****  Ini   *****
                    WriteDeviceParameters(0, DeviceModel.getInstance.PortCommunication.Data)

                    'Plausibilität Device
                    If PlausibilityPara() = False Then
                        ' A False result here only triggers a warning with code 1060. The values
                        ' PlausibilityPara corrected stay in DevicePara and are what the views
                        ' below display.
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & vbCrLf & Deklarationen.PRFrmMain.IniLng(34) & vbCrLf & Deklarationen.PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If




                    prDeviceHandle.WriteValuesOfView(prFrmPatient)

                    prDeviceHandle.WriteValuesOfView(prFrmSettings)

                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)


                    ReadParameters = True
                Else
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1090" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False
                End If
            Else
                If Erg = 1111 Then
                    ReadParameters = False
                    Exit Function
                Else
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & CStr(Erg) & vbCrLf & Deklarationen.PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False
                End If
            End If
            Exit Function
        Catch ex As Exception

            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the normal parameter block (Clock and TimesCounters both False) and then refreshes the
    ''' settings view. Errors are logged, and the function returns Nothing.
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
    ''' Writes date and time through WriteDateAndTime. Only on success are the patient and
    ''' times-counters views refreshed and identifyDevice called, returning True. A failed write
    ''' returns False, and an exception is logged with the default False returned.
    ''' </summary>
    Public Function SendServiceParametersClicked() As Boolean

        Try

            If WriteDateAndTime() = True Then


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

    ''' <summary>
    ''' Writes ParaSend to the device and verifies it by reading the parameters back. With Clock
    ''' False, ParaSend is rebuilt from the normal parameters (BlocNum 0) or, when TimesCounters is
    ''' True, from the service parameters (BlocNum 1). With Clock True, ParaSend is sent as it
    ''' stands and the method ends right after the write. Afterwards, parameters flagged as changed
    ''' in the sent block are compared with their values from before the write.
    ''' </summary>
    Public Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)

        Dim Index As Long
        Dim Erg As Long
        Dim TempParaTab() As Object
        Dim ChangedMode As Boolean
        Dim ChangedSerialNumber As Boolean
        Dim BlocNum As Integer
        ChangedSerialNumber = False
        ChangedMode = False
        Dim msg As String
        Try
            Dim changed As Boolean = False

            If Not Clock Then
                IniParaSend()
                If Not TimesCounters Then
                    WriteParaSend()
                    BlocNum = 0
                Else
                    WriteServiceParaSend()
                    BlocNum = 1
                End If

            End If

            ' Keeps every DevicePara value from before the read-back overwrites DevicePara, so
            ' each changed parameter can be checked for arrival later.
            ReDim TempParaTab(UBound(DevicePara))
            For Index = 0 To UBound(DevicePara)
                TempParaTab(Index) = DevicePara(Index).Value
            Next

            '12,14,16 ist Block
            Erg = DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            ' In clock mode a result of 16 gets its own message, and any other non-zero result
            ' gets a general error with that code. Either way the method exits below without
            ' reading back.
            If Clock And Erg = 16 Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If

            If Clock And ((Erg <> 0)) And Erg <> 16 Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & CStr(Erg) & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                changed = True

            End If


            If Clock Then
                Exit Sub
            End If


            ' A write error sets changed, so after the read attempt below the method ends without
            ' verification.
            If (Not Clock) And ((Erg <> 0)) Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & CStr(Erg) & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                changed = True
            End If


            'brauch ich zum Lesen
            Thread.Sleep(50)

            msg = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(msg)

            ' Reads the block back. A failure reports code 1070 only when no earlier message was
            ' shown, so each send raises at most one of these errors.
            If DeviceModel.getInstance.PortCommunication.ReadData(0, Devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then

                If Not changed Then
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1070" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                changed = True

            End If

            If changed Then
                Exit Sub
            End If

            ' From here DevicePara holds the read-back values, corrected by PlausibilityPara,
            ' while TempParaTab still holds the values from before the send.
            DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data

            WriteDeviceParameters(0, DeviceModel.getInstance.PortCommunication.Data)

            'Plausibilität Device
            If PlausibilityPara() = False Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & vbCrLf & Deklarationen.PRFrmMain.IniLng(34) & vbCrLf & Deklarationen.PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If


            'Jetzt ueber Paras und Vergleich mit Tab machen
            For Index = 0 To UBound(TempParaTab)
                ' Only parameters with Changed = 1 whose Form matches the sent block are checked.
                ' A mismatch keeps the flag at 1 and leads to message 1080. Because
                ' PlausibilityPara ran first, a value it corrected also counts as a mismatch. A
                ' match clears the flag, and a matching SerialNumber or Mode sets the flag passed
                ' to updateCurrentDeviceData. TimeSecond is cleared without comparison.
                If (DevicePara(Index).Changed = 1) And (DevicePara(Index).Form = BlocNum) Then
                    If Not (Index = ParaNames.TimeSecond) Then
                        ' Pruefen auf Werte also Uhrzeit Seriennummer
                        If Not (DevicePara(Index).Value = TempParaTab(Index)) Then
                            changed = True
                            DevicePara(Index).Changed = 1
                        Else
                            If Index = ParaNames.SerialNumber Then
                                ChangedSerialNumber = True
                            End If
                            If Index = ParaNames.Mode Then
                                ChangedMode = True
                            End If
                            DevicePara(Index).Changed = 0

                        End If

                    Else
                        DevicePara(Index).Changed = 0
                    End If
                End If
            Next

            If changed Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1080" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            Index = 0
            ' Repeats ReadData(64) until it returns 0. And does not short-circuit, so ReadData
            ' runs before Index is tested. With repeated failures Index goes 0, 1, 2, 3 and
            ' ReadData is called four times. The final result is not checked.
            Do While (DeviceModel.getInstance.PortCommunication.ReadData(64, Devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 And Index <= 2)
                Index = Index + 1
            Loop


            ' Reached after both matching and mismatching sends, but not after the early exits. It
            ' passes whether SerialNumber and Mode matched their sent values.
            PRFrmMain.updateCurrentDeviceData(ChangedSerialNumber, ChangedMode)

        Catch ex As Exception

            log.Error("error in Method SendParameters", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Performs the same send as SendParametersClicked, but then refreshes the patient and settings
    ''' views through prDeviceHandle.
    ''' </summary>
    Public Overridable Sub SendParametersClickedDuringReal()
        Try

            SendParameters(False, False)

            prDeviceHandle.WriteValuesofView(prFrmPatient)

            prDeviceHandle.WriteValuesofView(prFrmSettings)

        Catch ex As Exception

            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try
    End Sub
End Class
