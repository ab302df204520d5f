Imports System.Threading
Imports log4net
Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef

Partial Public Class MonoLevel
    Inherits Device

    Public Overridable Function WriteParaSend() ' for all devices
        Try
            Dim Bu As Long
            For Bu = 0 To UBound(ParaSend)
                ' ParaSend(Bu) starts as a copy of DeviceParameterData(Bu + 16), so every setting
                ' not flagged as changed below goes back to the device exactly as it was read.
                ParaSend(Bu) = DeviceParameterData(Bu + 16)
            Next

            Dim PBOld As Integer

            ' Each bit field of byte 0 is written the same way: the old bit is subtracted out,
            ' then the new bit is ORed in. Subtraction binds tighter than Or, so with byte 0 = 5
            ' and AutoState 0, (5 - 1) Or 0 gives 4. This only works when Value is 0 or 1; larger
            ' values set other bits.
            If DevicePara(ParaNames.AutoState).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(0) And 1
                ParaSend(0) = ParaSend(0) - PBOld Or 1 * DevicePara(ParaNames.AutoState).Value
            End If
            If DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(0) And 2
                ' The bit is inverted here: MaskAlarmState 1 clears bit value 2 and 0 sets it.
                ParaSend(0) = ParaSend(0) - PBOld Or 2 * (1 - DevicePara(ParaNames.MaskAlarmState).Value)
            End If
            If DevicePara(ParaNames.LCD).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(0) And 4
                ParaSend(0) = ParaSend(0) - PBOld Or 4 * DevicePara(ParaNames.LCD).Value
            End If
            If DevicePara(ParaNames.BlowerState).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(0) And 16
                ' Unlike the other flags, the bit is ORed with MasterMode.TURBINE_STATUS_ON times
                ' the value instead of a literal 16.
                ParaSend(0) = ParaSend(0) - PBOld Or MasterMode.TURBINE_STATUS_ON * DevicePara(ParaNames.BlowerState).Value
            Else
                ' If the user changed the master mode MANUAL to AUTO or SEMY, the pump will be
                ' switched off at all. Even he is working and the mode will be ON after the mode change.
                ' to avoid it the prog will replace a 16 to the ParaSend if the pump is working
                PBOld = ParaSend(0) And 16
                ' When BlowerState is not flagged, bit 16 follows the live running state of the
                ' current device rather than the value read back.
                If (DeviceModel.getInstance().CurrentDevice.IsBlowerRunning) Then
                    ParaSend(0) = ParaSend(0) - PBOld Or 16
                Else
                    ParaSend(0) = ParaSend(0) - PBOld
                End If

            End If
            If DevicePara(ParaNames.SoftStartState).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(0) And 32
                ParaSend(0) = ParaSend(0) - PBOld Or 32 * DevicePara(ParaNames.SoftStartState).Value
            End If
            If DevicePara(ParaNames.DisplayAccuracy).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(0) And 64
                ParaSend(0) = ParaSend(0) - PBOld Or 64 * DevicePara(ParaNames.DisplayAccuracy).Value
            End If
            If DevicePara(ParaNames.HeatingState).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(0) And 128
                ParaSend(0) = ParaSend(0) - PBOld Or 128 * DevicePara(ParaNames.HeatingState).Value
            End If
            If DevicePara(ParaNames.PressureInsp).Changed = ParaChangedState.Changed Then
                ParaSend(1) = DevicePara(ParaNames.PressureInsp).Value
            End If
            If DevicePara(ParaNames.SoftStartTime).Changed = ParaChangedState.Changed Then
                ParaSend(2) = DevicePara(ParaNames.SoftStartTime).Value
            End If
            If DevicePara(ParaNames.MaskTestTime).Changed = ParaChangedState.Changed Then
                ParaSend(3) = DevicePara(ParaNames.MaskTestTime).Value
            End If
            If DevicePara(ParaNames.MaskAlarmTime).Changed = ParaChangedState.Changed Then
                ' The device takes twice the stored value, so MaskAlarmTime 15 is sent as 30.
                ParaSend(4) = DevicePara(ParaNames.MaskAlarmTime).Value * 2
            End If
            If DevicePara(ParaNames.BlockGate).Changed = ParaChangedState.Changed Then
                ParaSend(5) = DevicePara(ParaNames.BlockGate).Value
            End If
            If DevicePara(ParaNames.PressureExsp).Changed = ParaChangedState.Changed Then
                ParaSend(6) = DevicePara(ParaNames.PressureExsp).Value
            End If
            If DevicePara(ParaNames.SlopeExsp).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(7) And 15
                ' Only the low four bits of byte 7 hold the slope. Values above 15 are masked, so
                ' 20 is sent as 4.
                ParaSend(7) = ParaSend(7) - PBOld Or (15 And DevicePara(ParaNames.SlopeExsp).Value)
            End If
            If DevicePara(ParaNames.BlockTMode).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(7) And 16
                ParaSend(7) = ParaSend(7) - PBOld Or 16 * DevicePara(ParaNames.BlockTMode).Value
            End If
            If DevicePara(ParaNames.MenuType).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(7) And 32
                ParaSend(7) = ParaSend(7) - PBOld Or 32 * DevicePara(ParaNames.MenuType).Value
            End If
            If DevicePara(ParaNames.MenuScroll).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(7) And 64
                ParaSend(7) = ParaSend(7) - PBOld Or 64 * DevicePara(ParaNames.MenuScroll).Value
            End If
            If DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed Then
                ' Language value 1 puts 248 in byte 8; any other value puts 242.
                If (DevicePara(ParaNames.Language).Value = 1) Then
                    ParaSend(8) = 248
                Else
                    ParaSend(8) = 242
                End If
                ParaSend(9) = ParaSend(9)
            End If
            If DevicePara(ParaNames.Frequency).Changed = ParaChangedState.Changed Then
                ParaSend(21) = DevicePara(ParaNames.Frequency).Value
            End If
            If DevicePara(ParaNames.InspirationPerCent).Changed = ParaChangedState.Changed Then
                ParaSend(22) = DevicePara(ParaNames.InspirationPerCent).Value
            End If
            ' Byte 23 is rewritten when either the pressure or the alarm state changes. An alarm
            ' state of 0 forces the pressure to 0, so switching the alarm off also clears the
            ' threshold.
            If DevicePara(ParaNames.MaskAlarmPress).Changed = ParaChangedState.Changed Or DevicePara(ParaNames.MaskAlarmState).Changed = ParaChangedState.Changed Then
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(23) = 0
                Else
                    ParaSend(23) = DevicePara(ParaNames.MaskAlarmPress).Value
                End If
            End If
            If DevicePara(ParaNames.Trigger).Changed = ParaChangedState.Changed Then
                ParaSend(25) = DevicePara(ParaNames.Trigger).Value
            End If
            If DevicePara(ParaNames.DelayTime).Changed = ParaChangedState.Changed Then
                ParaSend(28) = DevicePara(ParaNames.DelayTime).Value
            End If
            If DevicePara(ParaNames.SlopeInsp).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(35) And 15
                ParaSend(35) = ParaSend(35) - PBOld Or (15 And DevicePara(ParaNames.SlopeInsp).Value)
            End If

            ' Byte 35 keeps the mode in bit values 32 and 64. BIPAPS clears both, BIPAPST sets 32
            ' and BIPAPT sets 64. A mode matching none of the three leaves the byte unchanged.
            If DevicePara(ParaNames.Mode).Changed = ParaChangedState.Changed Then
                PBOld = ParaSend(35) And 96
                If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                    ParaSend(35) = ParaSend(35) - PBOld
                End If
                If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value Then
                    ParaSend(35) = ParaSend(35) - PBOld Or 32
                End If
                If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                    ParaSend(35) = ParaSend(35) - PBOld Or 64
                End If
            End If
            If DevicePara(ParaNames.PinCode).Changed = ParaChangedState.Changed Then
                ' The PIN fills bytes 36 to 39 as character codes, padded with Chr(0): "12"
                ' becomes codes for '1', '2', 0, 0. Characters after the fourth are not sent.
                Dim Pin As String = CStr(DevicePara(ParaNames.PinCode).Value).PadRight(4, Chr(0))
                ParaSend(36) = Asc(Mid(Pin, 1, 1))
                ParaSend(37) = Asc(Mid(Pin, 2, 1))
                ParaSend(38) = Asc(Mid(Pin, 3, 1))
                ParaSend(39) = Asc(Mid(Pin, 4, 1))
            End If
            ' saveCIParameter is given the buffer after the standard fields are set and before the
            ' intro text bytes are written.
            saveCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend) ' V4.07.2
            If DevicePara(ParaNames.IntroText).Changed = ParaChangedState.Changed Then
                ' A match of "SydaRia" in any letter case is replaced by the six characters with
                ' codes 0 to 5. This also changes the stored IntroText value, not only the bytes
                ' sent.
                Dim Hit As Integer = InStr(CStr(DevicePara(ParaNames.IntroText).Value), "SydaRia",  _
                                    CompareMethod.Text)
                If (Hit > 0) Then
                    Dim Kl As String = ""
                    For Bu = 0 To 5
                        Kl = Kl + Chr(Bu)
                    Next
                    Kl += ""
                    DevicePara(ParaNames.IntroText).Value = Replace(DevicePara(ParaNames.IntroText).Value, _
                                                           "SydaRia", Kl)
                End If
                ' The loop strips leading spaces one at a time and stops at the first other
                ' character. Erg stays True only when the text is empty or all spaces.
                Dim SValue As String = CStr(DevicePara(ParaNames.IntroText).Value)
                Dim Erg As Boolean = True
                For Bu = 0 To Len(SValue) - 1
                    If StrComp(Left(SValue, 1), " ", CompareMethod.Text) <> 0 Then
                        Erg = False
                        Exit For
                    Else
                        SValue = Right(SValue, SValue.Length - 1)
                    End If
                Next

                ' The text is padded to 32 characters with Chr(0). Longer text is cut at 32 by the
                ' loop below.
                SValue = CStr(DevicePara(ParaNames.IntroText).Value).PadRight(32, Chr(0))
                If Erg = True Then
                    ' A blank text is replaced by two 16-character lines, each a Chr(0) followed
                    ' by 15 spaces.
                    SValue = vbNullChar & "               " & _
                             vbNullChar & "               "
                End If
                ' Bytes 48 to 79 receive DeviceTextCode of characters 1 to 32, so byte 48 holds
                ' character 1.
                For Bu = 48 To 79
                    ParaSend(Bu) = DeviceTextCode(Mid(SValue, Bu - 47, 1))
                Next
            End If

            ' Saved takes Value for every parameter, flagged or not. The Changed flags are not
            ' cleared here. If an exception is thrown earlier, this step is skipped.
            For Bu = 0 To UBound(DevicePara)
                DevicePara(Bu).Saved = DevicePara(Bu).Value
            Next
        Catch e As System.Exception
            ' Without Debugvar the error is dropped, and ParaSend may be only partly filled.
            If (Debugvar) Then
                ErrorMessage("WriteParaSend, " & e.ToString(), "AutoTREND.vb") '27654
            End If

        End Try
    End Function

    Public Overridable Function AcceptPatientDataClicked()
        Try
            Dim KK As Integer

            ' PatDataSave ends True only when no patient parameter was flagged as changed.
            PatDataSave = True
            For KK = 0 To UBound(PatientPara)
                If PatientPara(KK).Changed = ParaChangedState.Changed Then
                    ' Each changed value is committed to Saved and its flag cleared before the
                    ' view is redrawn.
                    PatientPara(KK).Saved = PatientPara(KK).Value
                    PatDataSave = False
                    PatientPara(KK).Changed = ParaChangedState.NotChanged
                End If
            Next
            WriteValuesOfView(prFrmPatient)
            ' The patient buffer is initialized before it is written, the same order IniParaSend
            ' and WriteParaSend follow.
            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()
        Catch e As Exception
            log.Error("error in Method AcceptPatientDataClicked", e)
        End Try
    End Function

    Public Overridable Function SendFactorySettings()
        Try
            Dim KK As Integer
            Dim Werror As Boolean
            Dim ErrorText As String

            ' The calling thread is blocked for three seconds before any parameter is touched.
            Thread.Sleep(3000)

            ' Only parameters marked Factory are reset to Def and flagged changed, so
            ' WriteParaSend puts them into the buffer.
            For KK = 0 To UBound(DevicePara)
                If DevicePara(KK).Factory Then
                    DevicePara(KK).Changed = ParaChangedState.Changed
                    DevicePara(KK).Value = DevicePara(KK).Def
                End If
            Next KK

            IniParaSend(79)
            WriteParaSend()
            ' The buffer is copied back into DeviceParameterData at offsets 16 to 95.
            ' WriteServiceParaSend refills ParaSend from there, so without this copy the factory
            ' values would be lost.
            For KK = 0 To 79
                DeviceParameterData(KK + 16) = ParaSend(KK)
            Next KK
            WriteServiceParaSend()
            Dim Cerror As Integer
            ' A non-zero result from WriteData is shown as an error code and marks the run as
            ' failed, but the read-back is still attempted.
            Cerror = DeviceModel.getInstance().PortCommunication.WriteData(&H41, ParaSend) ' Parameter Send Instruction to DID
            Werror = False
            If Cerror <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & Cerror & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & _
                       PRFrmMain.IniLng(39), vbExclamation, ProgName) '27231
                Werror = True
            End If

            Thread.Sleep(50)
            ErrorText = resourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(ErrorText)
            ' A failed read-back shows its own message only if no write error was already shown,
            ' so at most one message appears.
            If DeviceModel.getInstance().PortCommunication.ReadData(CommandTypes.READ_DEVICEPARAMETER, Bound + 1) <> 0 Then
                If Werror = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & _
                   vbCrLf & PRFrmMain.IniLng(39), vbExclamation, ProgName) '27236
                End If
                Werror = True
            End If
            If Werror = True Then
                ' The jump lands after End Try, so the views are not refreshed after a failed
                ' write or read.
                GoTo VerlassenFactoryActions
            End If

            ' The received bytes replace DeviceParameterData before plausibility is checked. A
            ' failed plausibility check shows a message but does not stop the run.
            DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
            WriteDeviceParameters(&H63, DeviceModel.getInstance().PortCommunication.Data) ' Parameter rec
            If PlausibilityPara() = False Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & _
                PRFrmMain.IniLng(35), vbExclamation, ProgName) '27242
            End If

            ' Every Factory parameter still flagged, except FilterTime and txtOffset, is compared
            ' with Def. A match clears the flag; a mismatch keeps it and sets Werror. Werror can
            ' only be False on arrival here, so message 1080 reports mismatches alone.
            For KK = 0 To UBound(DevicePara)
                If (DevicePara(KK).Changed = ParaChangedState.Changed And DevicePara(KK).Factory And _
                        KK <> ParaNames.FilterTime And KK <> ParaNames.txtOffset) Then
                    If DevicePara(KK).Value = DevicePara(KK).Def Then
                        DevicePara(KK).Changed = ParaChangedState.NotChanged
                    Else
                        Werror = True
                        DevicePara(KK).Changed = ParaChangedState.Changed
                    End If
                End If
            Next KK
            ' txtOffset is cleared in every case, whether or not it matched.
            DevicePara(ParaNames.txtOffset).Changed = ParaChangedState.NotChanged ' Offset ist nur ein Hilfsparameter
            If Werror Then
                MsgBox(PRFrmMain.IniLng(4) + "1080" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + _
                PRFrmMain.IniLng(39), vbExclamation, ProgName) '27247
            End If
            ' All three views are refreshed so their controls show the values after the reset.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
        Catch ex As System.Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try
VerlassenFactoryActions:
    End Function
End Class
