' Keeps the MELODY2 parameter set consistent with the connected device. PlausibilityPara clamps
' every integer parameter to its Min/Max range, snaps it onto its step grid, and then applies
' rules between pressures. ReadParameters and SendParameters both move data through the port to
' DeviceParameterData and WriteDeviceParameters, and only then run PlausibilityPara.
' SendParameters keeps a copy of DevicePara before it writes, so the values read back can be
' compared with it and the Changed flags settled. saveParaChanges converts a selection index from
' the UI into a parameter value and sets Changed against Saved.
Option Strict Off
Option Explicit On

Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.db
Imports Tools
Imports Tools.actionhandler
Imports log4net

Partial Public Class MELODY2
    Inherits BiLevel
    ''' <summary>
    ''' Returns True only if no parameter needed correcting. Any clamp or snap sets the result to
    ''' False, but the corrected values stay in DevicePara. Only parameters of DataTypes.Int are
    ''' range-checked.
    ''' </summary>
    Public Overrides Function PlausibilityPara() As Boolean
        Dim CorServPara As Boolean
        Dim AktParaChange As Boolean
        Try
            CorServPara = True
            AktParaChange = False
            For BoundIndex As Long = 0 To UBound(DevicePara)

                If DevicePara(BoundIndex).DataTyp = DataTypes.Int Then

                    If DevicePara(BoundIndex).Value < DevicePara(BoundIndex).Min Then
                        DevicePara(BoundIndex).Value = DevicePara(BoundIndex).Min
                        AktParaChange = True
                    End If

                    If DevicePara(BoundIndex).Value > DevicePara(BoundIndex).Max Then
                        DevicePara(BoundIndex).Value = DevicePara(BoundIndex).Max
                        AktParaChange = True
                    End If

                    ' Checks whether the value sits on a whole step above Min. Example: Min 500,
                    ' VStep 50, Value 1230 gives 730 Mod 50 = 30, so the value is snapped down.
                    If ((DevicePara(BoundIndex).Value - DevicePara(BoundIndex).Min) Mod DevicePara(BoundIndex).VStep) <> 0 Then
                        Dim Multiplicator As Long
                        ' Integer division rounds down to a whole step counted from Min, e.g. Value
                        ' 1234 with Min 0 and VStep 50 gives 24, so the value becomes 1200.
                        Multiplicator = (DevicePara(BoundIndex).Value - DevicePara(BoundIndex).Min) \ DevicePara(BoundIndex).VStep
                        DevicePara(BoundIndex).Value = DevicePara(BoundIndex).Min + DevicePara(BoundIndex).VStep * Multiplicator
                        AktParaChange = True
                    End If

                    If AktParaChange Then
                        ' Stepping the index back makes the loop check the same parameter again,
                        ' so a value that was clamped is also tested against the step grid.
                        ' Example: 2100 with Max 2000 clamps to 2000, and the repeat pass finds
                        ' (2000-500) Mod 50 = 0 and moves on. Resetting AktParaChange lets that
                        ' repeat pass end the loop for this parameter.
                        BoundIndex = BoundIndex - 1
                        CorServPara = False
                        AktParaChange = False
                    End If
                End If
            Next
            'Plausivcheck ob exspirationdruck > IPAP
            If DevicePara(ParaNames.PressureExsp).Value > DevicePara(ParaNames.PressureInsp).Value Then
                ' These rules between parameters run after the per-parameter pass, so they compare
                ' values that are already clamped.
                DevicePara(ParaNames.PressureExsp).Value = DevicePara(ParaNames.PressureInsp).Value
                CorServPara = False
            End If
            'if softpressure > exspirationpressure, set to exspirationpressure
            If DevicePara(ParaNames.SoftPressBIPAP).Value > DevicePara(ParaNames.PressureExsp).Value Then
                DevicePara(ParaNames.SoftPressBIPAP).Value = DevicePara(ParaNames.PressureExsp).Value
                CorServPara = False
            End If

            ' After this step AutoPress is never above AutoPress2.
            If DevicePara(ParaNames.AutoPress).Value > DevicePara(ParaNames.AutoPress2).Value Then
                DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress2).Value
                CorServPara = False
            End If
            If DevicePara(ParaNames.AutoPress2).Value < DevicePara(ParaNames.AutoPress).Value Then
                DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress).Value
                CorServPara = False
            End If
        Catch ex As Exception
            ' The error is reported only when Debugvar is set. The function still returns whatever
            ' CorServPara held when the failure happened.
            If Debugvar Then ErrorMessage("PlausibilityPara, " + ex.ToString(), "AutoTREND.vb")
        End Try
        PlausibilityPara = CorServPara
    End Function

    ''' <summary>
    ''' ParaNames must be rebuilt and initialized before DevicePara is indexed by name. Def, Saved
    ''' and Value are set to the same number, so these parameters start out unchanged for the
    ''' comparison in saveParaChanges.
    ''' </summary>
    Public Overrides Function DefStructPara()
        ParaNames = New ParaNameCollection()
        ParaNames.ParaNamesHUL2()
        ParaNames.initializeHulParameter()
        DevicePara(ParaNames.PressCPAP).Min = 500
        DevicePara(ParaNames.PressCPAP).Max = 2000
        DevicePara(ParaNames.SoftPressBIPAP).Min = 500
        DevicePara(ParaNames.SoftPressBIPAP).Max = 2000
        DevicePara(ParaNames.SoftPressBIPAP).Def = 500
        DevicePara(ParaNames.SoftPressBIPAP).Saved = 500
        DevicePara(ParaNames.SoftPressBIPAP).Value = 500
        DevicePara(ParaNames.SoftPressCPAP).Min = 500
        DevicePara(ParaNames.SoftPressCPAP).Max = 2000
        DevicePara(ParaNames.SoftPressCPAP).Def = 500
        DevicePara(ParaNames.SoftPressCPAP).Saved = 500
        DevicePara(ParaNames.SoftPressCPAP).Value = 500
        DevicePara(ParaNames.MenuType).Def = 1
        DevicePara(ParaNames.MenuType).Saved = 1
        DevicePara(ParaNames.MenuType).Value = 1
    End Function

    ''' <summary>
    ''' Returns True only when the read gives code 0, enough data arrives and the views are
    ''' refreshed. Code 1111 fails without a message. Any other nonzero code is shown to the user as
    ''' the error number.
    ''' </summary>
    Public Overrides Function ReadParameters() As Boolean
        Dim NbOfReadNotOkData As Integer
        Dim ReadNotOk As Boolean
        Try
            ReadParameters = False
            NbOfReadNotOkData = DeviceModel.getInstance().PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND)
            If NbOfReadNotOkData = 0 Then
                ' The received array must reach past index Bound, otherwise the block counts as
                ' incomplete (message 1090).
                If (UBound(DeviceModel.getInstance().PortCommunication.Data) > Bound) Then
                    DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
                    WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)
                    ' If corrections were needed, warning 1060 is shown, but the read still counts
                    ' as successful and the corrected values are the ones shown in the views.
                    ReadNotOk = Not (PlausibilityPara())
                    If ReadNotOk = True Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
                    ReadParameters = True
                Else
                    MsgBox(PRFrmMain.IniLng(4) & "1090" & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False
                End If
            ElseIf (NbOfReadNotOkData = 1111) Then
                ReadParameters = False
            Else
                MsgBox(PRFrmMain.IniLng(4) & NbOfReadNotOkData & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                ReadParameters = False
            End If
        Catch ex As Exception
            ' On an exception the result stays False from the first assignment.
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try

    End Function
    ''' <summary>
    ''' Does a normal parameter send, meaning no clock write and no service set, then refreshes the
    ''' settings view. No return value is assigned.
    ''' </summary>
    Public Overrides Function SendParametersClicked()
        Try
            Me.SendParameters(False, False)
            ' write values of view
            WriteValuesOfView(prFrmSettings)
        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns False when WriteDateAndTime fails, and also when an exception is logged, because
    ''' that path assigns no value.
    ''' </summary>
    Public Overrides Function SendServiceParametersClicked() As Boolean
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

    ''' <summary>
    ''' Clock True writes ParaSend as it stands and returns straight after the write. Clock False
    ''' rebuilds the buffer first, then reads it back and verifies it.
    ''' </summary>
    Public Overrides Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        Dim ResultWriteData As Long
        Dim IndexClock As Integer
        Dim ParaIndex As Long
        Dim WriteResultFault As Boolean
        Dim WriteResultOrig As Boolean
        Dim ParaOrigVal() As Object
        Dim ParaValOk As Boolean
        Dim ParaChangeBeforeReset As Boolean
        WriteResultOrig = False
        ParaChangeBeforeReset = False
        Try
            WriteResultFault = False
            ' IndexClock picks which Form group of parameters is checked after read-back: 0 for
            ' the normal set, 1 for the service set chosen by TimesCounters.
            If Clock = False Then
                'nicht für Firmearbeiten notwendig : Durch die Einführung der COMMon-Modells für Durchflussgerät
                '(dient nicht nur Firmearbeiten z.B. Datenverwaltung)
                '(bei wenn das Datum und die Zeit nicht richtig, auch die Daten in Archivdatei nicht richtig)
                'sollte das Datum und die Zeit immer richtig sein
                IniParaSend(Bound)
                If TimesCounters = False Then
                    WriteParaSend()
                    IndexClock = 0
                Else
                    WriteServiceParaSend()
                    IndexClock = 1
                End If
            End If

            ' The copy is taken before the write and the read-back. PlausibilityPara may alter
            ' DevicePara later, and a differing value is then reported as fault 1080.
            ReDim ParaOrigVal(UBound(DevicePara))
            For ParaIndex = 0 To UBound(DevicePara)
                ParaOrigVal(ParaIndex) = DevicePara(ParaIndex).Value
            Next ParaIndex
            ResultWriteData = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            ' In clock mode, result 16 gets its own message and is not marked as a fault.
            If Clock = True And ResultWriteData = 16 Then
                MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If
            If Clock = True And ResultWriteData <> 0 And ResultWriteData <> 16 Then
                MsgBox(PRFrmMain.IniLng(4) & ResultWriteData & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                WriteResultFault = True
            End If
            If (Clock = True) Then
                Exit Sub
            End If
            ' Even after a write fault the read-back below still runs, and its own message 1070 is
            ' then held back so the user sees only one error.
            If Clock = False And ResultWriteData <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & ResultWriteData & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                WriteResultFault = True
            End If

            Threading.Thread.Sleep(50)
            ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters"))
            If DeviceModel.getInstance().PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Not WriteResultFault Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                WriteResultFault = True
            End If
            If WriteResultFault Then Exit Sub
            DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
            WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)
            ' ParaValOk is True when PlausibilityPara had to correct something, not when the
            ' values were fine.
            ParaValOk = Not PlausibilityPara()
            If ParaValOk = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If
            ' For each changed parameter in the current Form group, a read-back equal to the copy
            ' clears Changed. A differing value keeps Changed at 1 and raises 1080. TimeSecond is
            ' always cleared without comparing.
            For ParaIndex = 0 To UBound(ParaOrigVal)
                ' And here is not short-circuit, so both conditions are always evaluated.
                If CBool(DevicePara(ParaIndex).Changed = 1 And DevicePara(ParaIndex).Form = IndexClock) Then
                    If ParaIndex <> ParaNames.TimeSecond Then
                        If DevicePara(ParaIndex).Value = ParaOrigVal(ParaIndex) Then
                            'if SerialNumber is changing, a new db connection is needed
                            If ParaIndex = ParaNames.SerialNumber Then WriteResultOrig = True
                            'if the mode has changed, the menu has to be reinitialized
                            If ParaIndex = ParaNames.Mode Then ParaChangeBeforeReset = True
                            DevicePara(ParaIndex).Changed = 0
                        Else
                            WriteResultFault = True
                            DevicePara(ParaIndex).Changed = 1
                        End If
                    Else
                        DevicePara(ParaIndex).Changed = 0
                    End If
                End If
            Next ParaIndex
            If WriteResultFault Then MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            ' ParaIndex is reused as a retry counter. Or does not short-circuit, so ReadData(64)
            ' is called with the counter at 0, 1, 2 and 3, which is at most four calls, until one
            ' returns 0.
            System.Threading.Thread.Sleep(500)
            ParaIndex = 0
            Do Until DeviceModel.getInstance().PortCommunication.ReadData(64, devicecom.RCISubCommand.EMPTY_COMMAND) = 0 Or ParaIndex > 2
                ParaIndex += 1
            Loop
            'if serial number has changed, a new connection to db is needed
            PRFrmMain.updateCurrentDeviceData(WriteResultOrig, ParaChangeBeforeReset)
        Catch ex As Exception
            log.Error("error in Method SendParameters", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same send as SendParametersClicked, but refreshes the patient and settings views through
    ''' prDeviceHandle.
    ''' </summary>
    Public Overrides Sub SendParametersClickedDuringReal()

        Try
            Me.SendParameters(False, False)
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmSettings)
        Catch ex As Exception
            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Stepped parameters take Min + SelectedIndex * VStep. Example: Min 500, VStep 50, index 10
    ''' gives 1000, and Changed is 1 unless Saved is 1000. Mode and MenuType store the index itself.
    ''' For ParaIndex 256 or more, only ParaIndexNew is computed and DevicePara is left as it is.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
        If ParaIndex < 256 Then
            Select Case ParaIndex
                Case ParaNames.PressureInsp, ParaNames.PressureExsp,
                    ParaNames.SoftPressBIPAP, ParaNames.SoftPressCPAP,
                    ParaNames.PressCPAP, ParaNames.SoftStartTime,
                    ParaNames.MaskTestTime, ParaNames.MaskAlarmPress,
                    ParaNames.MaskAlarmTime, ParaNames.MaskAlarmState,
                    ParaNames.AlarmClockSlumber, ParaNames.FilterCycle,
                    ParaNames.BlowerCycle, ParaNames.DisplayIntro,
                    ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy,
                    ParaNames.EEPROMStorage, ParaNames.DisplayParameter,
                    ParaNames.StandByCycle, ParaNames.AutoPress,
                    ParaNames.AutoTime, ParaNames.AutoPress2,
                    ParaNames.SlopeExsp, ParaNames.SlopeInsp,
                    ParaNames.Frequency, ParaNames.DelayTime,
                    ParaNames.Trigger, ParaNames.InspirationPerCent

                    ' Changed is decided before Value is overwritten. Both use the same formula,
                    ' so choosing the saved value again clears the flag.
                    If ((DevicePara(ParaIndex).Min + SelectedIndex * DevicePara(ParaIndex).VStep) = DevicePara(ParaIndex).Saved) Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If
                    DevicePara(ParaIndex).Value = (SelectedIndex * DevicePara(ParaIndex).VStep) + DevicePara(ParaIndex).Min
                Case ParaNames.Mode, ParaNames.MenuType
                    If (SelectedIndex <> DevicePara(ParaIndex).Saved) Then
                        DevicePara(ParaIndex).Changed = 1
                    Else
                        DevicePara(ParaIndex).Changed = 0
                    End If
                    DevicePara(ParaIndex).Value = SelectedIndex
            End Select
        Else
            Dim ParaIndexNew As Integer
            ParaIndexNew = ParaIndex - 256
        End If
    End Function
End Class
