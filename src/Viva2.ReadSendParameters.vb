' Checks therapy usage records and device parameters, reads the parameter block from the device,
' and sends edited parameters back with a read-back check. ReadParameters and SendParameters both
' take the data received from the port, keep it in DeviceParameterData, pass it to
' WriteDeviceParameters and then call PlausibilityPara, which corrects DevicePara in place and
' reports whether anything changed. SendParameters takes a snapshot of DevicePara before the
' read-back and compares it with the values afterwards, clearing the Changed flag of each
' confirmed parameter. The click handlers wrap these calls and refresh the forms through
' Deklarationen.prDeviceHandle.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Threading
Imports ObdeRa.common

Partial Public Class Viva2 : Inherits MonoLevel

    ''' <summary>
    ''' Returns True when every column of DaysUsage passes the checks. Row 0 must equal the column
    ''' index, row 2 must be 0 to 23, and rows 3 and 4 must be 0 to 59. Row 1 is not checked. The
    ''' first failing column returns False at once. For example, a column holding 24 in row 2 fails.
    ''' </summary>
    Public Overrides Function PlausibilityDeviceUsage() As Boolean
        Dim Counter As Long
        Dim DayCount As Long
        Dim MinBoundsError As Double
        Dim MaxBoundsError As Double
        Dim GermanDateError As Double
        Dim TimeError As Double

        Dim i As Long

        Try
            PlausibilityDeviceUsage = True
            '-----------------contronl DaysUsage-----------------
            If DaysUsage Is Nothing Then
                Exit Function
            End If


            For i = 0 To UBound(DaysUsage, 2)
                ' Row 0 must hold the running index, so columns must run 0, 1, 2 … with no gaps. A
                ' value of 4 in column 3 fails.
                If DaysUsage(0, i) <> i Then
                    PlausibilityDeviceUsage = False
                    Exit Function
                End If
                If DaysUsage(2, i) < 0 Or DaysUsage(2, i) > 23 Then
                    PlausibilityDeviceUsage = False
                    Exit Function
                End If
                If DaysUsage(3, i) < 0 Or DaysUsage(3, i) > 59 Then

                    PlausibilityDeviceUsage = False

                    Exit Function

                End If
                If DaysUsage(4, i) < 0 Or DaysUsage(4, i) > 59 Then

                    PlausibilityDeviceUsage = False

                    Exit Function

                End If
            Next

            ' TherapyData is set only after all columns have passed.
            TherapyData = True
            Return True

        Catch ex As Exception
            PlausibilityDeviceUsage = False
            If ObdeRa.Deklarationen.Debugvar Then
                ErrorMessage("PlausibilityDeviceUsage, " & ex.ToString, "TREND210FDA")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Corrects DevicePara in place and returns False if any value was changed. Integer parameters
    ''' are first forced into Min..Max and onto their VStep grid. Then the pressure pairs are
    ''' ordered. A caller that gets False must treat the corrected values as the ones now in effect.
    ''' </summary>
    Public Overrides Function PlausibilityPara() As Boolean
        Dim Change As Boolean
        Dim i As Long
        Dim Multi As Long

        Try
            PlausibilityPara = True
            Change = False

            For i = 0 To UBound(DevicePara)

                If DevicePara(i).DataTyp = DataTypes.Int Then

                    If DevicePara(i).Value < DevicePara(i).Min Then

                        DevicePara(i).Value = DevicePara(i).Min

                        Change = True

                    End If

                    If DevicePara(i).Value > DevicePara(i).Max Then

                        DevicePara(i).Value = DevicePara(i).Max

                        Change = True

                    End If

                    ' The \ operator truncates, so off-grid values round toward zero. Value 17
                    ' with VStep 5 gives Multi 3, so the value becomes 15.
                    If (DevicePara(i).Value Mod DevicePara(i).VStep) <> 0 Then

                        Multi = DevicePara(i).Value \ DevicePara(i).VStep

                        DevicePara(i).Value = DevicePara(i).VStep * Multi

                        Change = True

                    End If

                    If Change Then

                        ' Stepping i back makes the loop check the same parameter again with its
                        ' corrected value. Value 103 with Max 100 and VStep 3 is clamped to 100,
                        ' then rounded to 99. The repeat pass finds 99 in range and on the grid,
                        ' so the loop moves on.
                        i = i - 1

                        PlausibilityPara = False   'Parameter changed

                        ' Change is reset so the repeat pass starts clean and cannot cause an
                        ' endless re-check.
                        Change = False

                    End If

                End If

            Next

            '------------control pressure-------------

            If DevicePara(ParaNames.PressureExsp).Value > DevicePara(ParaNames.PressureInsp).Value Then

                'pressure exsp. > pressure insp.

                DevicePara(ParaNames.PressureExsp).Value = DevicePara(ParaNames.PressureInsp).Value

                PlausibilityPara = False   'Parameter changed

            End If

            ' This check runs after the exspiration value may already have been lowered. With insp
            ' 10, exsp 12 and soft 11, exsp becomes 10 first and then soft becomes 10.
            If DevicePara(ParaNames.SoftPressBIPAP).Value > DevicePara(ParaNames.PressureExsp).Value Then

                'pressure exsp. soft > pressure insp.

                DevicePara(ParaNames.SoftPressBIPAP).Value = DevicePara(ParaNames.PressureExsp).Value

                PlausibilityPara = False   'Parameter changed

            End If

            If DevicePara(ParaNames.SoftPressCPAP).Value > DevicePara(ParaNames.PressCPAP).Value Then

                'pressure exsp. soft > pressure cpap

                DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value

                PlausibilityPara = False   'Parameter changed

            End If

            'control of autopress !
            If DevicePara(ParaNames.AutoPress).Value > DevicePara(ParaNames.AutoPress2).Value Then

                ' The lower auto pressure is pulled down to the upper one, not the other way
                ' round.
                DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress2).Value

                PlausibilityPara = False   'Parameter changed

            End If

            If DevicePara(ParaNames.AutoPress2).Value < DevicePara(ParaNames.AutoPress).Value Then

                DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress).Value

                PlausibilityPara = False   'Parameter changed

            End If

        Catch ex As Exception
            ' On an exception the result keeps its last assigned value, and the error is shown
            ' only when Debugvar is set.
            If ObdeRa.Deklarationen.Debugvar Then
                ErrorMessage("PlausibilityPara, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds ParaNames and sets this model's defaults. Mode starts at 0 and MenuType at 1.
    ''' Frequency, InspirationPerCent and DelayTime are marked as not factory parameters.
    ''' </summary>
    Public Overrides Function DefStructPara() As Object
        ParaNames = New ParaNameCollection()
        ParaNames.ParaNamesHUL2()
        ParaNames.initializeHulParameter()

        ' Def, Saved and Value are set together so that the default, stored and current values
        ' agree from the start.
        DevicePara(ParaNames.Mode).Def = 0
        DevicePara(ParaNames.Mode).Saved = 0
        DevicePara(ParaNames.Mode).Value = 0

        DevicePara(ParaNames.Frequency).Factory = False
        DevicePara(ParaNames.InspirationPerCent).Factory = False
        DevicePara(ParaNames.DelayTime).Factory = False

        DevicePara(ParaNames.MenuType).Def = 1
        DevicePara(ParaNames.MenuType).Saved = 1
        DevicePara(ParaNames.MenuType).Value = 1

    End Function

    ''' <summary>
    ''' Returns True only when a reply of more than Bound elements was received and decoded. The
    ''' return code 1111 returns False without a message. Any other nonzero code shows its number.
    ''' </summary>
    Public Overrides Function ReadParameters() As Boolean
        Dim CommErrorCode As Long
        Dim Mess As String


        Try

            ReadParameters = False

            CommErrorCode = devicelog.DeviceModel.getInstance().PortCommunication.ReadData( _
                                            0, devicecom.RCISubCommand.EMPTY_COMMAND)

            If CommErrorCode = 0 Then

                'message minimum length

                If UBound(devicelog.DeviceModel.getInstance().PortCommunication.Data) > Bound Then

                    DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data

                    WriteDeviceParameters(0, devicelog.DeviceModel.getInstance().PortCommunication.Data)

                    ' A correction by PlausibilityPara only raises warning 1060. The corrected
                    ' values are still shown, and the method returns True.
                    If Not PlausibilityPara Then

                        Mess = PRFrmMain.IniLng(4) & "1060" & vbCrLf & _
                                 PRFrmMain.IniLng(34) & vbCrLf & _
                                 PRFrmMain.IniLng(35)

                        MsgBox(Mess, MsgBoxStyle.Exclamation, ProgName)

                    End If

                    ' All three views are refreshed from the decoded values.
                    Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
                    Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)
                    Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)

                    ReadParameters = True

                Else

                    ' A reply that is not longer than Bound is rejected with code 1090, and
                    ' nothing is decoded.
                    MsgBox(PRFrmMain.IniLng(4) & "1090" & vbCrLf & _
                            PRFrmMain.IniLng(5), _
                             MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False

                End If

            ElseIf CommErrorCode = 1111 Then

                'device has no data available

                Return False

            Else

                MsgBox(PRFrmMain.IniLng(4) & CommErrorCode & vbCrLf & _
                        PRFrmMain.IniLng(5), _
                             MsgBoxStyle.Exclamation, ProgName)
                ReadParameters = False

            End If


        Catch ex As Exception
            ' Exceptions are only logged. The result stays False from its start value.
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try
    End Function


    ''' <summary>
    ''' Sends the normal parameter set and then refreshes only the settings view.
    ''' </summary>
    Public Overrides Sub SendParametersClicked()

        Try

            Call SendParameters(False, False)

            Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmSettings)

        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes date and time. Only on success does it refresh the patient and times views and call
    ''' identifyDevice. An exception is logged and the function returns its default False.
    ''' </summary>
    Public Overrides Function SendServiceParametersClicked() As Boolean
        Try

            If WriteDateAndTime() Then

                Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmPatient)
                Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmTimesCounters)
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
    ''' Clock True skips building ParaSend and returns right after the write, so there is no
    ''' read-back or verification. Otherwise Form selects the normal set (0) or the service set (1),
    ''' and only parameters of that Form are verified afterwards. Change records any failure, so
    ''' later steps are skipped and only one message is shown.
    ''' </summary>
    Public Overrides Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        Dim i As Long
        Dim PValue() As Object
        Dim CommErrorCode As Long
        Dim Mess As String
        Dim Change As Boolean
        Dim Multi As Long
        Dim M As Long
        Dim Form As Integer

        Dim Serial As Boolean = False
        Dim Mode As Boolean = False

        Try

            Change = False

            If Not Clock Then

                IniParaSend(Bound)

                If Not TimesCounters Then

                    WriteParaSend()

                    Form = 0

                Else

                    WriteServiceParaSend()

                    Form = 1

                End If

            End If

            ' Snapshot of the values being sent. The read-back below overwrites DevicePara, so
            ' this copy is the only record of what was sent.
            ReDim PValue(UBound(DevicePara))

            For i = 0 To UBound(DevicePara)

                PValue(i) = DevicePara(i).Value

            Next

            CommErrorCode = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, _
                                            Deklarationen.prDeviceHandle.GetBlockNumber(16))

            ' In clock mode, return code 16 shows message 40 instead of the general error message.
            If Clock And CommErrorCode = 16 Then

                MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)

            End If

            If Clock And CommErrorCode <> 0 And CommErrorCode <> 16 Then

                Mess = PRFrmMain.IniLng(4) & CommErrorCode & vbCrLf & _
                        PRFrmMain.IniLng(5) & vbCrLf & _
                              PRFrmMain.IniLng(39)

                MsgBox(Mess, MsgBoxStyle.Exclamation, ProgName)

                Change = True

            End If

            If Clock Then Exit Sub

            ' A failed write sets Change so that the read-back and verification are skipped.
            If Not Clock And CommErrorCode <> 0 Then

                Mess = PRFrmMain.IniLng(4) & CommErrorCode & vbCrLf & _
                        PRFrmMain.IniLng(5) & vbCrLf & _
                              PRFrmMain.IniLng(39)

                MsgBox(Mess, MsgBoxStyle.Exclamation, ProgName)

                Change = True

            End If

            Threading.Thread.Sleep(50)

            ChangeProgressComment(getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters"))   'checking data

            ' A failed read-back reports 1070 only if no write error was shown already, so the
            ' user sees one message.
            If devicelog.DeviceModel.getInstance().PortCommunication.ReadData( _
                    0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then

                If Not Change Then

                    Mess = PRFrmMain.IniLng(4) & "1070" & vbCrLf & _
                            PRFrmMain.IniLng(5) & vbCrLf & _
                                  PRFrmMain.IniLng(39)

                    MsgBox(Mess, MsgBoxStyle.Exclamation, ProgName)

                End If

                Change = True

            End If

            ' Any failure in writing or reading stops the method before the read-back data is
            ' decoded.
            If Change Then Exit Sub

            DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data

            WriteDeviceParameters(0, devicelog.DeviceModel.getInstance().PortCommunication.Data)

            If Not PlausibilityPara() Then

                Mess = PRFrmMain.IniLng(4) & "1060" & vbCrLf & _
                          PRFrmMain.IniLng(34) & vbCrLf & _
                          PRFrmMain.IniLng(35)

                MsgBox(Mess, MsgBoxStyle.Exclamation, ProgName)

            End If

            ' Each parameter flagged Changed = 1 in the current Form is compared with its
            ' snapshot. A match clears the flag and records whether SerialNumber or Mode was
            ' confirmed. A mismatch keeps the flag and sets Change, which leads to message 1080.
            ' TimeSecond has its flag cleared without any comparison.
            For i = 0 To UBound(PValue)

                If DevicePara(i).Changed = 1 And DevicePara(i).Form = Form Then

                    If i <> ParaNames.TimeSecond Then

                        If DevicePara(i).Value = PValue(i) Then

                            If i = ParaNames.SerialNumber Then Serial = True
                            If i = ParaNames.Mode Then Mode = True

                            DevicePara(i).Changed = 0

                        Else

                            Change = True

                            DevicePara(i).Changed = 1

                        End If

                    Else

                        DevicePara(i).Changed = 0

                    End If

                End If

            Next

            If Change Then

                Mess = PRFrmMain.IniLng(4) & "1080" & vbCrLf & _
                         PRFrmMain.IniLng(5) & vbCrLf & _
                               PRFrmMain.IniLng(39)

                MsgBox(Mess, MsgBoxStyle.Exclamation, ProgName)

            End If


            ' After a pause, register 64 is polled until it returns 0. Because VB Or does not
            ' short-circuit, ReadData runs at every evaluation, including when i is 3. This gives
            ' at most four reads, with i at 0, 1, 2 and 3. After that, the Serial and Mode flags
            ' are passed to updateCurrentDeviceData.
            Thread.Sleep(500)

            i = 0

            Do While Not (devicelog.DeviceModel.getInstance().PortCommunication.ReadData( _
                                        64, devicecom.RCISubCommand.EMPTY_COMMAND) = 0 Or _
                                                                             i > 2)

                i = i + 1

            Loop

            ' copy data to register

            Deklarationen.PRFrmMain.updateCurrentDeviceData(Serial, Mode)

        Catch ex As Exception
            ' Exceptions are logged without a message to the user.
            log.Error("error in Method SendParameters", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same send as SendParametersClicked, but it refreshes the patient and settings views.
    ''' </summary>
    Public Overrides Sub SendParametersClickedDuringReal()

        Try

            Call SendParameters(False, False)

            Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmPatient)
            Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmSettings)

        Catch ex As Exception
            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try

    End Sub
End Class
