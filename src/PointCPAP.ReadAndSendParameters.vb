' Reads this device's parameter block over the port connection into DevicePara and pushes the
' values to the patient, settings and time/counter views. It also sends edited parameters and
' verifies them by reading the block back and comparing it with a snapshot taken before sending.
' The saveParaChanges overloads record edits from the views as Value plus a Changed flag measured
' against Saved. PlausibilityPara clamps values to their Min/Max/VStep grid and enforces pressure
' ordering. Every read path stores the raw data, decodes it with WriteDeviceParameters and only
' then runs PlausibilityPara, so the check always sees freshly read values.
Imports ObdeRa.common
Imports ObdeRa.devicecom


Partial Public Class PointCPAP
    Inherits MonoLevel

#Region "Methods"
    Public Overrides Function ReadParameters() As Boolean
        Try
            Dim iresult As Integer
            ReadParameters = False
            ' Command &H0 reads the parameter block. A result of 0 means success, 1111 returns
            ' False without a message, and any other code is shown to the user as the error
            ' number.
            iresult = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H0, RCISubCommand.EMPTY_COMMAND)
            If iresult = 0 Then
                ' A reply shorter than RCIParameterSize is rejected with code 1090 before any
                ' parameter is touched.
                If devicelog.DeviceModel.getInstance.PortCommunication.Data.Length >= devicelog.DeviceModel.getInstance.CurrentDevice.RCIParameterSize Then
                    DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data
                    WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)
                    ' always use that reading, do not use Mask
                    If Not PlausibilityPara() Then
                        ' Code 1060 only warns. The corrected values stay in DevicePara and are
                        ' still shown and reported as a successful read.
                        MsgBox(PRFrmMain.IniLng(4) + "1060" + vbNewLine + PRFrmMain.IniLng(34) + vbNewLine + PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' here the valuesare written to the controls on screen, in devices subclasses
                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    ' The function result becomes True only after all three views are refreshed,
                    ' so an exception while writing a view leaves the False set at the start.
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
                    ReadParameters = True
                Else
                    MsgBox(PRFrmMain.IniLng(4) + "1090" + vbNewLine + PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    Return False
                End If
            ElseIf iresult = 1111 Then
                Return False
            Else
                MsgBox(PRFrmMain.IniLng(4) + CStr(iresult) + vbNewLine + PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                Return False
            End If
        Catch ex As Exception
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try
    End Function 'End function ReadParameters

    Public Overrides Sub SendParametersClicked()
        Try
            ' Neither clock nor service data is sent, so ParaSend is built from the normal
            ' parameters and only the settings view is refreshed afterwards.
            SendParameters(False, False)

            WriteValuesOfView(prFrmSettings)

        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try

    End Sub
    Public Overrides Function SendServiceParametersClicked() As Boolean
        Try
            ' Returns True only when WriteDateAndTime succeeds and nothing throws. An exception
            ' leaves the default False.
            If WriteDateAndTime() = True Then

                prDeviceHandle.WriteValuesofView(prFrmPatient)

                prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
                ' This runs last, after both views have been refreshed.
                identifyDevice() ' will reset service times and Device informations
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            log.Error("error in Method SendServiceParametersClicked", ex)

        End Try

    End Function
    ''' <summary>
    ''' With Clock True, ParaSend is not rebuilt, so whatever it already holds is sent, and the
    ''' method leaves right after the write. SendType selects which Form group is verified after the
    ''' read-back: 0 for settings, 1 for times/counters.
    ''' </summary>
    Public Overrides Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        Dim i As Long
        Dim SendType As Integer
        Dim BackUpSerial As Boolean = False
        Dim BackUpMode As Boolean = False
        Try
            Dim iResult As Long
            Dim comresult As Boolean = False
            If Clock = False Then
                IniParaSend()
                If TimesCounters = False Then
                    WriteParaSend()
                    SendType = 0
                Else
                    WriteServiceParaSend()
                    SendType = 1
                End If
            End If

            ' Snapshot of every value before sending, so the read-back can be compared with what
            ' was sent.
            Dim Vergleich(UBound(DevicePara)) As Object

            For i = 0 To UBound(DevicePara)
                Vergleich(i) = DevicePara(i).Value
            Next
            '							&H10 ist der Befehl der im RCI für send beim BiPaP steht
            '							16 ist der Befehl der im RCI (neu) für send beim S8steht
            'Die Parameter werden an das Gerät gesendet.
            iResult = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(&H10, ParaSend, prDeviceHandle.GetBlockNumber(&H10))
            ' In clock mode, result &H10 gets its own message and any other non-zero result is
            ' shown as an error.
            If Clock And (iResult = &H10) Then Call MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            If Clock And (iResult <> &H0) And (iResult <> &H10) Then
                MsgBox(PRFrmMain.IniLng(4) + CStr(iResult) + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                comresult = True ' Fehler
            End If
            If Clock = True Then

                Exit Sub
            End If

            ' A failed write does not stop the method here. The read-back below is still
            ' attempted, and comresult makes it leave before the data is used.
            If Not Clock And (iResult) <> &H0 Then
                MsgBox(PRFrmMain.IniLng(4) + CStr(iResult) + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                comresult = True ' Fehler

            End If

            System.Threading.Thread.Sleep(50)
            Dim comment As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(comment)
            ' Code 1070 is shown only if no error message was shown yet, so one failed send
            ' produces a single dialog.
            If ((devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H0, RCISubCommand.EMPTY_COMMAND) <> &H0)) Then ' Daten vom Gerät lesen

                If Not comresult = True Then MsgBox(PRFrmMain.IniLng(4) + "1070" + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName) ' Fehler
                comresult = True ' Fehler

            End If

            If comresult = True Then Exit Sub
            ' always use that reading, do not use Mask

            DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data


            Dim paraChanged As Boolean



            ' The read-back overwrites DevicePara. PlausibilityPara then runs on it before the
            ' comparison, so a value it corrects no longer matches the snapshot and stays flagged
            ' as changed.
            WriteDeviceParameters(&H0, devicelog.DeviceModel.getInstance.PortCommunication.Data)

            ' Bei Wiederholung des Senden der Parameter sollte die Parameter Plausibilistion nicht kosmetisch verändert werden
            ' darum Fehlermeldung

            If Not PlausibilityPara() Then
                MsgBox(PRFrmMain.IniLng(4) + "1060" + vbNewLine + PRFrmMain.IniLng(34) + vbNewLine + PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            For i = 0 To UBound(Vergleich)

                ' Only parameters the user changed in the group just sent are compared. Matching
                ' values are cleared as accepted, mismatches keep Changed = 1 and trigger code
                ' 1080.
                If (DevicePara(i).Changed = 1) And (DevicePara(i).Form = SendType) Then
                    ' TimeSecond is never compared. Its Changed flag is simply cleared.
                    If Not (i = ParaNames.TimeSecond) Then
                        If (DevicePara(i).Value = Vergleich(i)) Then
                            ' These flags record that the serial number or mode was accepted by
                            ' the device and are handed to updateCurrentDeviceData.
                            If (i = ParaNames.SerialNumber) Then BackUpSerial = True
                            If (i = ParaNames.Mode) Then BackUpMode = True
                            DevicePara(i).Changed = 0

                        Else

                            paraChanged = True
                            DevicePara(i).Changed = 1

                        End If
                    Else
                        DevicePara(i).Changed = 0

                    End If
                End If
            Next

            If paraChanged Then MsgBox(PRFrmMain.IniLng(4) + "1080" + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

            i = 0
            ' Because Or evaluates both sides, ReadData(&H40) is called up to four times: i
            ' reaches 3 after three failures, the fourth call still runs, and then i > 2 ends the
            ' loop. The result is not used further.
            Do While Not ((devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H40, RCISubCommand.EMPTY_COMMAND) = &H0) Or (i > 2)) ' Daten vom Gerät lesen
                i = i + 1
            Loop
            PRFrmMain.updateCurrentDeviceData(BackUpSerial, BackUpMode)

        Catch ex As Exception
            log.Error("error in Method SendParameters", ex)


        End Try
    End Sub


    Public Overrides Sub SendParametersClickedDuringReal()

        Try
            SendParameters(False, False)
            ' Unlike SendParametersClicked, this refreshes the patient and settings views.
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmSettings)
        Catch ex As Exception
            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Use this overload for list selections. For the calculated parameters, Value = Min +
    ''' SelectedIndex * VStep; for example, Min 40, VStep 5 and index 3 give 55. Changed is 1 only
    ''' when that differs from Saved. Indices not listed, and indices 256 or above, leave every
    ''' parameter unchanged.
    ''' </summary>
    Public Overridable Overloads Sub saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)

        If ParaIndex < 256 Then
            Dim Saveparaindex As Integer = ParaIndex
            Select Case Saveparaindex
                Case ParaNames.PressFlex, ParaNames.FlexLevel, ParaNames.SoftPressFlex, ParaNames.SoftPressAPAP, ParaNames.SoftPressCPAP, ParaNames.PressCPAP, ParaNames.SoftStartTime, ParaNames.MaskTestTime, ParaNames.MaskAlarmPress, ParaNames.MaskAlarmTime, ParaNames.MaskAlarmState, ParaNames.AlarmClockSlumber, ParaNames.FilterCycle, ParaNames.BlowerCycle, ParaNames.DisplayIntro, ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, ParaNames.DisplayParameter, ParaNames.StandByCycle, ParaNames.AutoPress, ParaNames.AutoTime, ParaNames.AutoPress2, ParaNames.LCD, ParaNames.PressureUnit 'calc value
                    If (DevicePara(ParaIndex).Min + SelectedIndex * DevicePara(ParaIndex).VStep) = DevicePara(ParaIndex).Saved Then DevicePara(ParaIndex).Changed = 0 Else DevicePara(ParaIndex).Changed = 1
                    DevicePara(ParaIndex).Value = SelectedIndex * DevicePara(ParaIndex).VStep + DevicePara(ParaIndex).Min

                ' For these parameters the list position itself is stored as the value.
                Case ParaNames.Mode, ParaNames.MenuType 'name in index
                    If SelectedIndex <> DevicePara(ParaIndex).Saved Then DevicePara(ParaIndex).Changed = 1 Else DevicePara(ParaIndex).Changed = 0
                    DevicePara(ParaIndex).Value = SelectedIndex

            End Select


        Else
            Dim TmpParaIndex As Integer = ParaIndex - 256

        End If
    End Sub

    ''' <summary>
    ''' Use this overload for direct numeric values. MaskAlarmState appears in both overloads, so
    ''' the argument type (Integer or Long) decides which rule applies.
    ''' </summary>
    Public Overridable Overloads Sub saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)

        If ParaIndex < 256 Then
            Dim savepara As Integer = ParaIndex
            Select Case savepara
                Case ParaNames.FilterTime, ParaNames.StandByTime, ParaNames.BlowerTime, ParaNames.TherapyTime, ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, ParaNames.AlarmClockState, ParaNames.MaskAlarmState, ParaNames.AutoState, ParaNames.PinState, ParaNames.PinCode, ParaNames.DateDay, ParaNames.DateMonth, ParaNames.DateYear, ParaNames.TimeHour, ParaNames.TimeMinute, ParaNames.TimeSecond, ParaNames.AlarmClockHour, ParaNames.AlarmClockMinute 'value
                    If (DevicePara(ParaIndex).Saved = lValue) Then DevicePara(ParaIndex).Changed = 0 Else DevicePara(ParaIndex).Changed = 1
                    DevicePara(ParaIndex).Value = lValue
            End Select
        Else
            ' Indices from 256 upward address PatientPara; for example, 258 maps to
            ' PatientPara(2). Only the listed patient fields are updated.
            Dim tmpindex As Integer = ParaIndex - 256
            Select Case tmpindex
                Case PatientParaNames.PatientID, PatientParaNames.PatientYear, PatientParaNames.Weight, PatientParaNames.Height, PatientParaNames.CragePercentage
                    If (PatientPara(ParaIndex - 256).Saved = lValue) Then PatientPara(ParaIndex - 256).Changed = 0 Else PatientPara(ParaIndex - 256).Changed = 1
                    PatientPara(ParaIndex - 256).Value = lValue

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Returns True only if no value had to be corrected. Only parameters of type Int are
    ''' grid-checked. A VStep of 0 makes Mod throw, which ends the check in the handler with the
    ''' result set so far.
    ''' </summary>
    Public Overrides Function PlausibilityPara() As Boolean
        Dim changed As Boolean 'variable containing the value, if one and and which para was forced to be changed
        Dim ModWithMinMax As Long 'value to cast to Vstep
        Dim i As Long
        Try
            PlausibilityPara = True
            changed = False
            'if a parameter was forced to change, check it again, because its value
            'must be recalculated

            '***** Check Min/max prevent for illegal step encoding -> delete mod from given values if neccessary


            For i = 0 To UBound(DevicePara)
                'Wert innerhalb mod Schrittwert
                If DevicePara(i).DataTyp = Device.DataTypes.Int Then

                    If DevicePara(i).Value < (DevicePara(i).Min) Then 'Checken ob Wert nicht zu klein

                        DevicePara(i).Value = DevicePara(i).Min
                        changed = True
                    End If

                    If DevicePara(i).Value > (DevicePara(i).Max) Then 'Checken ob Wert nicht zu groß

                        DevicePara(i).Value = DevicePara(i).Max
                        changed = True
                    End If

                    ' Values are rounded down to a multiple of VStep counted from Min; for
                    ' example 57 with Min 0 and VStep 5 becomes 55.
                    If (((DevicePara(i).Value - DevicePara(i).Min) Mod DevicePara(i).VStep) <> 0) Then 'Checken ob Wert nicht mehr im StepZ liegt
                        ModWithMinMax = (DevicePara(i).Value - DevicePara(i).Min) \ DevicePara(i).VStep
                        DevicePara(i).Value = DevicePara(i).Min + DevicePara(i).VStep * ModWithMinMax
                        changed = True
                    End If

                    ' After any correction the same index is checked again, so the corrected
                    ' value goes through all three rules once more.
                    ' The result turns False, and the corrected value stays in DevicePara.
                    If changed Then
                        ' Stepping i back makes Next revisit the same index. The second pass finds
                        ' the corrected value valid, so this cannot loop forever.
                        i = i - 1
                        PlausibilityPara = False
                        changed = False
                    End If
                End If
            Next i


            'Set CPAP>SOFT-CPAP Flag

            If DevicePara(ParaNames.SoftPressCPAP).Value > DevicePara(ParaNames.PressCPAP).Value Then
                ' The soft-start pressure is capped at the CPAP pressure. This runs after the grid
                ' loop, so it is not checked again.
                DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value
                PlausibilityPara = False
            End If


            If DevicePara(ParaNames.AutoPress).Value > DevicePara(ParaNames.AutoPress2).Value Then

                ' Keeps AutoPress at or below AutoPress2 by lowering AutoPress to match.
                DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress2).Value

                PlausibilityPara = False

            End If

            If DevicePara(ParaNames.AutoPress2).Value < DevicePara(ParaNames.AutoPress).Value Then

                DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress).Value
                PlausibilityPara = False
            End If


        Catch ex As Exception
            ' Errors are reported only when Debugvar is set. Otherwise they are swallowed and the
            ' result reflects the checks completed so far.
            If Debugvar Then Call ErrorMessage("PlausibilityPara, " + ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Shadows means a call through a base-class reference reaches the base version, not this one.
    ''' No return value is assigned, so the function returns Nothing.
    ''' </summary>
    Public Shadows Function DefStructPara() As Object

        ParaNames = New ParaNameCollection()

        ' The parameter name set for this device is loaded before the parameters are initialized,
        ' and the lines below index DevicePara through it.
        ParaNames.ParaNamesPOINT()

        ParaNames.initializePointParameter()

        ' AutoPress starts at 100 for its default, saved and current value, so it shows as
        ' unchanged until edited.
        DevicePara(ParaNames.AutoPress).Def = 100
        DevicePara(ParaNames.AutoPress).Saved = 100
        DevicePara(ParaNames.AutoPress).Value = 100

        If (devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing) Then
            ' The LCD step of 10 applies only when a current device is known and reports software
            ' version 2 or higher. Otherwise the step set during initialization is kept.
            If (devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= 2) Then
                DevicePara(ParaNames.LCD).VStep = 10
            End If
        End If

    End Function
#End Region


End Class  ' End class Point_CPAP
