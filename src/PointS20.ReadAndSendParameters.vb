' Device parameters are read from and written to the device through the shared DeviceModel port
' communication, held in Device.DevicePara, corrected against their limits and shown in the
' patient, settings and times/counters views. ReadParameters reads the parameter block, loads it
' with WriteDeviceParameters, runs PlausibilityPara and refreshes the views. SendParameters builds
' and writes the ParaSend buffer, reads the block back and compares it with a snapshot taken
' before the write to decide which Changed flags to clear. saveParaChanges sets values and Changed
' flags from list selections, and SendParameters later checks those flags. DefStructPara creates
' the ParaNames collection that every other method uses as indices.
Imports System.IO.Ports
Imports System.Threading
Imports ObdeRa.common
Imports ObdeRa.Commands.RCI
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports log4net

Partial Public Class PointS20
    Inherits MonoLevel


    ''' <summary>
    ''' Returns True only if nothing had to be corrected, because every correction sets the result
    ''' to False. If an exception occurs, it is reported only when Debugvar is set, and the result
    ''' stays as set so far.
    ''' </summary>
    Public Overrides Function PlausibilityPara() As Boolean
        Try
            Dim i As Long
            Dim changed As Boolean
            Dim diff As Long
            PlausibilityPara = True
            changed = False
            For i = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(i).DataTyp = Device.DataTypes.Int Then
                    If Device.DevicePara(i).Value < Device.DevicePara(i).Min Then Device.DevicePara(i).Value = Device.DevicePara(i).Min : changed = True
                    If Device.DevicePara(i).Value > Device.DevicePara(i).Max Then Device.DevicePara(i).Value = Device.DevicePara(i).Max : changed = True
                    ' The value is rounded down to a multiple of VStep counted from Min. For
                    ' example, 47 with Min 0 and VStep 5 becomes 45.
                    If ((Device.DevicePara(i).Value - Device.DevicePara(i).Min) Mod Device.DevicePara(i).VStep) <> 0 Then diff = CLng((Device.DevicePara(i).Value - Device.DevicePara(i).Min) \ Device.DevicePara(i).VStep) : Device.DevicePara(i).Value = CObj(Device.DevicePara(i).Min + Device.DevicePara(i).VStep * diff) : changed = True
                    ' Stepping i back makes the For loop check the same parameter again with its
                    ' corrected value. Resetting changed means the second pass reports only new
                    ' corrections, so the loop moves on once a value passes unchanged.
                    If changed = True Then i -= 1 : PlausibilityPara = False : changed = False
                End If
            Next

            ' Checks that compare parameters with each other run after the per-parameter limits,
            ' so they compare values that are already in range.
            If Device.DevicePara(ParaNames.SoftPressCPAP).Value > Device.DevicePara(ParaNames.PressCPAP).Value Then
                Device.DevicePara(ParaNames.SoftPressCPAP).Value = Device.DevicePara(ParaNames.PressCPAP).Value
                PlausibilityPara = False
            End If

            ' AutoPress above AutoPress2 is pulled down to it. For example, 120 and 100 both end
            ' as 100.
            If Device.DevicePara(ParaNames.AutoPress).Value > Device.DevicePara(ParaNames.AutoPress2).Value Then
                Device.DevicePara(ParaNames.AutoPress).Value = Device.DevicePara(ParaNames.AutoPress2).Value
                PlausibilityPara = False
            End If
            If Device.DevicePara(ParaNames.AutoPress2).Value < Device.DevicePara(ParaNames.AutoPress).Value Then
                Device.DevicePara(ParaNames.AutoPress2).Value = Device.DevicePara(ParaNames.AutoPress).Value
                PlausibilityPara = False
            End If
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("PlausibilityPara, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds ParaNames with the POINT name set, initializes the parameter table, and then
    ''' overrides a few defaults for this device.
    ''' </summary>
    Public Shadows Function DefStructPara()

        ParaNames = New ParaNameCollection
        ParaNames.ParaNamesPOINT()

        ParaNames.initializePointParameter()

        ' Def, Saved and Value are set to the same number, so saveParaChanges reports no change
        ' until a different value is picked.
        Device.DevicePara(ParaNames.AutoPress).Def = 100
        Device.DevicePara(ParaNames.AutoPress).Saved = CObj(100)
        Device.DevicePara(ParaNames.AutoPress).Value = CObj(100)

        ' With a step of 10, saveParaChanges maps list index n to Min + 10n, and PlausibilityPara
        ' rounds LCD down to a multiple of 10 above Min.
        Device.DevicePara(ParaNames.LCD).VStep = 10

        Device.DevicePara(ParaNames.Mode).Def = DeviceMode.BIPAPS.Value
        Device.DevicePara(ParaNames.Mode).Saved = CObj(DeviceMode.BIPAPS.Value)
        Device.DevicePara(ParaNames.Mode).Value = CObj(DeviceMode.BIPAPS.Value)

    End Function


    ''' <summary>
    ''' Returns True only when the read reports 0 and the reply is at least RCIParameterSize long.
    ''' An exception is logged, and the result keeps the False set at the start.
    ''' </summary>
    Public Overrides Function ReadParameters() As Boolean

        Try

            Dim ret As Integer

            ReadParameters = False

            ret = DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND)
            If ret = 0 Then

                ' A short reply is rejected before anything is stored, so DeviceParameterData and
                ' the parameter table keep their earlier contents.
                If DeviceModel.getInstance().PortCommunication.Data.Length >= DeviceModel.getInstance().CurrentDevice.RCIParameterSize Then
                    DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
                    WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)

                    ' Corrections made by PlausibilityPara exist only in memory. The message warns
                    ' about them, but the corrected values still reach the views, and the result
                    ' is still True.
                    If PlausibilityPara() = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
                    ReadParameters = True
                Else
                    MsgBox(PRFrmMain.IniLng(4) & "1090" & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False
                End If
            ElseIf ret = 1111 Then 'USB-Communication
                ' No message is shown for this code, so the caller sees only False.
                ReadParameters = False
            Else
                ' Any other status code is shown in the message itself.
                MsgBox(PRFrmMain.IniLng(4) & ret & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                ReadParameters = False
            End If
        Catch ex As Exception
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try
    End Function


    ''' <summary>
    ''' Sends the normal (non-service) parameters and refreshes only the settings view. Any failure
    ''' inside SendParameters is reported there by message box or log.
    ''' </summary>
    Public Overrides Sub SendParametersClicked()
        Try
            SendParameters(False, False)
            WriteValuesOfView(prFrmSettings)
        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The patient and times views are refreshed, and the device identified again, only after
    ''' WriteDateAndTime succeeds. If an exception occurs, it is logged and the function returns its
    ''' default False.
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
    ''' When Clock is True, ParaSend is sent as it already stands and the method ends right after
    ''' the write, with no read-back. Otherwise the buffer is rebuilt, written, read back and
    ''' compared. Head records that an error message has already been shown, so later checks do not
    ''' repeat it and the send stops.
    ''' </summary>
    Public Overrides Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        Dim Parasend_Form As Integer
        Dim saveSerialNumber As Boolean = False
        Dim saveMode As Boolean = False
        Dim EEPROMstate, i As Long
        Dim message As String

        Try
            Dim Head As Boolean = False

            If Clock = False Then
                IniParaSend()
                ' Parasend_Form limits the later Changed check to parameters whose Form matches
                ' the buffer just built: 0 for normal parameters, 1 for service parameters.
                If TimesCounters = False Then WriteParaSend() : Parasend_Form = 0 Else WriteServiceParaSend() : Parasend_Form = 1

            End If

            ' Snapshot of the values before the write. After the read-back, a value that still
            ' matches shows that the device stored it.
            Dim WriteChangedParaBack(UBound(Device.DevicePara))

            'aktuelle Parameter im array sichern
            For i = 0 To UBound(Device.DevicePara)
                WriteChangedParaBack(i) = Device.DevicePara(i).Value
            Next

            ' For clock sends, status 16 gets its own warning and counts as no error. For normal
            ' sends, any status other than 0 shows the error and stops.
            EEPROMstate = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            If Clock = True And EEPROMstate = 16 Then
                MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If
            If (Clock = True) And (EEPROMstate <> 0) And (EEPROMstate <> 16) Then
                MsgBox(PRFrmMain.IniLng(4) & EEPROMstate & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Head = True
            End If
            If Clock = True Then Exit Sub
            If (Clock = False) And (EEPROMstate <> 0) Then
                MsgBox(PRFrmMain.IniLng(4) & EEPROMstate & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Head = True
            End If
            ' Short pause between the write and the read-back.
            Thread.Sleep(50)
            message = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(message)
            If (DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0) Then
                If Head = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                Head = True
            End If
            If Head = True Then Exit Sub

            ' The read-back data replaces the parameter table, so the comparison below checks the
            ' values returned by the device after PlausibilityPara has corrected them.
            DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data

            WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)

            If PlausibilityPara() = False Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' A parameter marked Changed in the current form is cleared when its read-back value
            ' equals the snapshot. Otherwise it stays Changed, and message 1080 is shown once
            ' after the loop. For example, PressCPAP set to 80 and read back as 80 is cleared, but
            ' read back as 75 it stays Changed. A plausibility correction also counts as a
            ' mismatch.
            For i = 0 To UBound(WriteChangedParaBack)
                If (Device.DevicePara(i).Changed = 1) And (Device.DevicePara(i).Form = Parasend_Form) Then
                    If i <> Deklarationen.ParaNames.TimeSecond Then 'deact bacause of change each minute
                        If Device.DevicePara(i).Value = WriteChangedParaBack(i) Then
                            ' Confirmed SerialNumber and Mode changes are recorded for
                            ' updateCurrentDeviceData at the end.
                            If i = ParaNames.SerialNumber Then saveSerialNumber = True
                            If i = ParaNames.Mode Then saveMode = True
                            Device.DevicePara(i).Changed = 0
                        Else
                            Head = True
                            Device.DevicePara(i).Changed = 1
                        End If
                    Else
                        Device.DevicePara(i).Changed = 0
                    End If
                End If
            Next

            If Head = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' The &H40 read is repeated until it returns 0, up to four calls in total. Or
            ' evaluates both operands, so the read is issued even on the check where i has reached
            ' 3.
            i = 0
            Do Until DeviceModel.getInstance().PortCommunication.ReadData(&H40, RCISubCommand.EMPTY_COMMAND) = 0 Or i > 2
                i += 1
            Loop

            ' Passes whether a serial number or mode change was confirmed by the read-back.
            PRFrmMain.updateCurrentDeviceData(saveSerialNumber, saveMode)

        Catch ex As Exception
            log.Error("error in Method SendParameters", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same send as SendParametersClicked, but refreshes the patient and settings views.
    ''' </summary>
    Public Overrides Sub SendParametersClickedDuringReal()
        Try

            SendParameters(False, False)
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmSettings)
        Catch ex As Exception
            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try
    End Sub


    ''' <summary>
    ''' For listed step parameters, the list index becomes Value = Min + SelectedIndex * VStep.
    ''' Changed is 0 only if that equals Saved. For example, Min 40, VStep 5 and index 4 give 60,
    ''' which counts as unchanged if Saved is 60. Mode and MenuType take the index itself as the
    ''' value. Parameters below 256 that are not listed are left as they are.
    ''' </summary>
    Public Overridable Overloads Sub saveParaChanges(ParaIndex As Integer, SelectedIndex As Integer)

        Select Case ParaIndex
            Case Is < 256
                Select Case ParaIndex
                    Case ParaNames.PressFlex, ParaNames.FlexLevel, ParaNames.SoftPressFlex, ParaNames.SoftPressAPAP, ParaNames.SoftPressCPAP, ParaNames.SoftPressBIPAP, ParaNames.PressCPAP, _
                        ParaNames.SoftStartTime, ParaNames.MaskTestTime, ParaNames.MaskAlarmPress, ParaNames.MaskAlarmTime, ParaNames.AlarmClockSlumber, ParaNames.MaskAlarmState, ParaNames.FilterCycle, ParaNames.BlowerCycle, ParaNames.DisplayIntro, ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, ParaNames.DisplayParameter, _
                        ParaNames.StandByCycle, ParaNames.AutoPress, ParaNames.AutoTime, ParaNames.AutoPress2, ParaNames.LCD, ParaNames.PressureUnit, ParaNames.PressureInsp, ParaNames.PressureExsp, ParaNames.SlopeExsp, ParaNames.SlopeInsp, ParaNames.ITrigger, ParaNames.ETrigger
                        If (Device.DevicePara(ParaIndex).Min + (SelectedIndex * Device.DevicePara(ParaIndex).VStep)) = Device.DevicePara(ParaIndex).Saved Then
                            Device.DevicePara(ParaIndex).Changed = 0
                        Else
                            Device.DevicePara(ParaIndex).Changed = 1
                        End If
                        Device.DevicePara(ParaIndex).Value = (SelectedIndex * Device.DevicePara(ParaIndex).VStep) + Device.DevicePara(ParaIndex).Min
                    Case ParaNames.Mode, ParaNames.MenuType
                        If SelectedIndex <> Device.DevicePara(ParaIndex).Saved Then
                            Device.DevicePara(ParaIndex).Changed = 1
                        Else
                            Device.DevicePara(ParaIndex).Changed = 0
                        End If
                        Device.DevicePara(ParaIndex).Value = SelectedIndex
                End Select

            Case Else
                Dim ParaIndex2 As Integer
                ParaIndex2 = ParaIndex - &H100
        End Select

    End Sub

End Class
