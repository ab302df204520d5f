' Encodes changed service, clock and counter parameters into the shared ParaSend buffer, and runs
' the patient-data exchange with the device. WriteServiceParaSend copies only parameters whose
' Changed flag is 1 into fixed offsets from ParaSendAdress, and ServiceMode decides how many of
' them are written. AcceptPatientDataClicked checks that the device is online and that no realtime
' polling is running before it calls SendPatientData. SendPatientData fills ParaSend, writes block
' 128, reads block 112 back and checks the patient parameters against it. DeletePatientData resets
' every patient parameter to its default and then goes through the same send path.
Option Strict Off
Option Explicit On

Imports System.Threading.Thread
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Partial Public Class PointS20
    Inherits MonoLevel
    ''' <summary>
    ''' Fills ParaSend in place for a later send. A parameter whose Changed flag is not 1 writes
    ''' nothing, so its bytes keep whatever the buffer already held. Multi-byte counters go into
    ''' four consecutive bytes, least significant byte first.
    ''' </summary>
    Public Overrides Function WriteServiceParaSend()
        Dim ByteAnzahl As Long
        Dim Stelle As Integer
        Dim Faktor As Integer
        Dim Textname As String
        Try
            'Asc nur ANSI-Zeichen Code unter 255
            Stelle = ParaNames.FilterTime
            ' FilterTime goes to ParaSendAdress + 57 to + 60. For example, 70000 gives 70000 Mod
            ' 256 = 112, then 273 Mod 256 = 17, then 1, then 0.
            If DevicePara(Stelle).Changed = 1 Then
                ParaSend(ParaSendAdress + 17 + 40) = (DevicePara(Stelle).Value Mod 256)
                Faktor = (DevicePara(Stelle).Value \ 256)
                ParaSend(ParaSendAdress + 18 + 40) = Faktor Mod 256
                Faktor = (Faktor \ 256)
                ParaSend(ParaSendAdress + 19 + 40) = Faktor Mod 256
                ParaSend(ParaSendAdress + 20 + 40) = (Faktor \ 256)
            End If

            ' State takes the top bit and the minute the low seven bits of one byte, so state 1 at
            ' minute 30 gives 128 + 30 = 158. The hour has its own byte, and a change to any of
            ' the three rewrites both bytes.
            If DevicePara(ParaNames.AlarmClockState).Changed = 1 Or DevicePara(ParaNames.AlarmClockHour).Changed = 1 Or DevicePara(ParaNames.AlarmClockMinute).Changed = 1 Then
                ParaSend(ParaSendAdress + 39) = (DevicePara(ParaNames.AlarmClockState).Value * 128) + (DevicePara(ParaNames.AlarmClockMinute).Value)
                ParaSend(ParaSendAdress + 40) = (DevicePara(ParaNames.AlarmClockHour).Value)
            End If
            ' The slumber value is a single byte at ParaSendAdress + 23.
            If DevicePara(ParaNames.AlarmClockSlumber).Changed = 1 Then
                ParaSend(ParaSendAdress + 23) = DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            ' Seconds are not among the trigger flags, so a change to seconds alone leaves this
            ' block unwritten. When the block is written, it always includes the current seconds
            ' value.
            If DevicePara(ParaNames.TimeMinute).Changed = 1 Or DevicePara(ParaNames.TimeHour).Changed = 1 Or DevicePara(ParaNames.DateDay).Changed = 1 Or DevicePara(ParaNames.DateMonth).Changed = 1 Or DevicePara(ParaNames.DateYear).Changed = 1 Then
                ParaSend(ParaSendAdress) = 0
                ParaSend(ParaSendAdress + 1) = DevicePara(ParaNames.TimeSecond).Value
                ParaSend(ParaSendAdress + 2) = DevicePara(ParaNames.TimeMinute).Value
                ParaSend(ParaSendAdress + 3) = DevicePara(ParaNames.TimeHour).Value
                ' A fixed &HFF sits between the hour byte and the day byte.
                ParaSend(ParaSendAdress + 4) = &HFF
                ParaSend(ParaSendAdress + 5) = DevicePara(ParaNames.DateDay).Value
                ParaSend(ParaSendAdress + 6) = DevicePara(ParaNames.DateMonth).Value
                ' Only the last two digits of the year are sent; for example, 2024 Mod 100 = 24.
                Faktor = CInt(DevicePara(ParaNames.DateYear).Value)
                Faktor = Faktor Mod 100
                ParaSend(ParaSendAdress + 7) = Faktor
            End If

            ' These two calls run on every pass, whatever the Changed flags say.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            'MANT
            If ServiceMode >= 1 Then
                ' Service mode 1 and above add the maintenance counters, each encoded like
                ' FilterTime into four bytes above ParaSendAdress + 40. Mode 2 also passes through
                ' this block.
                Stelle = ParaNames.StandByTime
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 5 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 6 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 7 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 8 + 40) = (Faktor \ 256)
                End If

                Stelle = ParaNames.BlowerTime
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 9 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 10 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 11 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 12 + 40) = (Faktor \ 256)
                End If

                Stelle = ParaNames.TherapyTime
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 13 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 14 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 15 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 16 + 40) = (Faktor \ 256)
                End If

                Stelle = ParaNames.BlowerCycle
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 25 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 26 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 27 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 28 + 40) = (Faktor \ 256)
                End If

                Stelle = ParaNames.FilterCycle
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 29 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 30 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 31 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 32 + 40) = (Faktor \ 256)
                End If

                Stelle = ParaNames.StandByServiceTime
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 105 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 106 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 107 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 108 + 40) = (Faktor \ 256)
                End If

                Stelle = ParaNames.BlowerServiceTime
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 109 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 110 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 111 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 112 + 40) = (Faktor \ 256)
                End If

                ' In this block the serial number is written only while PnlSNSerivce on
                ' prFrmTimesCounters is visible.
                If prFrmTimesCounters.PnlSNSerivce.Visible = True Then
                    Stelle = ParaNames.SerialNumber
                    If DevicePara(Stelle).Changed = "1" Then
                        ' The index starts at the absolute position &H71 and stops before
                        ' ParaSendAdress + 145. Each character becomes one byte through Asc, and
                        ' the rest is padded with 0, so a longer serial number is cut off at the
                        ' end of the range.
                        ByteAnzahl = &H71
                        Textname = CStr(DevicePara(Stelle).Value)
                        While (ByteAnzahl < ParaSendAdress + 40 + 105)
                            If Len(Textname) > 0 Then
                                ParaSend(ByteAnzahl) = Asc(Left(Textname, 1))
                                Textname = Mid(Textname, 2)
                            Else
                                ParaSend(ByteAnzahl) = 0
                            End If
                            ByteAnzahl = ByteAnzahl + 1
                        End While
                    End If
                End If
            End If

            'SANT
            If ServiceMode = 2 Then
                ' Mode 2 also sends the display and storage options as single bytes at + 16 to +
                ' 20, plus three more four-byte counters.
                Stelle = ParaNames.DisplayIntro
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 16) = DevicePara(Stelle).Value
                End If
                Stelle = ParaNames.DisplaySWVersion
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 17) = DevicePara(Stelle).Value
                End If
                Stelle = ParaNames.DisplayTherapy
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 18) = DevicePara(Stelle).Value
                End If

                Stelle = ParaNames.EEPROMStorage
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 19) = DevicePara(Stelle).Value
                End If
                Stelle = ParaNames.DisplayParameter
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 20) = DevicePara(Stelle).Value
                End If

                Stelle = ParaNames.StandByCycle
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 21 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 22 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 23 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 24 + 40) = (Faktor \ 256)
                End If


                Stelle = ParaNames.StandByRealTime
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 33 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 34 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 35 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 36 + 40) = (Faktor \ 256)
                End If

                Stelle = ParaNames.BlowerRealTime
                If DevicePara(Stelle).Changed = 1 Then
                    ParaSend(ParaSendAdress + 37 + 40) = (DevicePara(Stelle).Value Mod 256)
                    Faktor = (DevicePara(Stelle).Value \ 256)
                    ParaSend(ParaSendAdress + 38 + 40) = Faktor Mod 256
                    Faktor = (Faktor \ 256)
                    ParaSend(ParaSendAdress + 39 + 40) = Faktor Mod 256
                    ParaSend(ParaSendAdress + 40 + 40) = (Faktor \ 256)
                End If

                ' Here the serial number is written without the panel-visibility check. If the
                ' panel is visible, the mode-1 block has already written the same bytes, so the
                ' result is identical.
                Stelle = ParaNames.SerialNumber
                If DevicePara(Stelle).Changed = "1" Then
                    ByteAnzahl = &H71
                    Textname = CStr(DevicePara(Stelle).Value)
                    While (ByteAnzahl < ParaSendAdress + 40 + 105)
                        If Len(Textname) > 0 Then
                            ParaSend(ByteAnzahl) = Asc(Left(Textname, 1))
                            Textname = Mid(Textname, 2)
                        Else
                            ParaSend(ByteAnzahl) = 0
                        End If
                        ByteAnzahl = ByteAnzahl + 1
                    End While
                End If
            End If
        Catch ex As Exception
            ' Exceptions are reported only when Debugvar is set; otherwise they are swallowed.
            ' ParaSend then keeps whatever was written before the failure.
            If Debugvar = True Then
                ErrorMessage("WriteSerivceParaSend, " + ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' If the device is offline, the user is asked whether to start a device search; Yes runs the
    ''' main form's search menu handler, and the method stops either way. If realtime polling is
    ''' running, a notice is shown and the method stops.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked()
        Try
            If Not devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
                If MsgBox(PRFrmMain.IniLng(7) + ControlChars.NewLine + PRFrmMain.IniLng(25), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                    PRFrmMain.MnuASearch_Click(Nothing, Nothing)
                End If
                Return Nothing
            End If
            If devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                Return Nothing
            End If

            SendPatientData()

        Catch ex As Exception
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try
    End Function


    ''' <summary>
    ''' Writes the patient parameters as block 128, then reads block 112 back to refresh
    ''' PatientData, the patient parameters and the patient form. Failures are shown as one message
    ''' built from IniLng(4), an error code, IniLng(5) and IniLng(39).
    ''' </summary>
    Public Sub SendPatientData()
        Const CODE_BLOCK_EE1 As Long = 1

        Dim DataRead(2603) As Byte
        Dim IsResponseError As Boolean = False
        Try

            Dim PatientLastScreenSequence As Long
            Dim CurrentSequence As Long
            IsResponseError = False

            IniPatientSend()
            WritePatientSend()

            ' The WriteData result picks the path. 0 goes on to the normal read-back. 99999 takes
            ' the branch below. Any other value is shown as the error code and marks the transfer
            ' as failed, though block 112 is still read.
            PatientLastScreenSequence = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(128, ParaSend, prDeviceHandle.GetBlockNumber(128))
            If PatientLastScreenSequence <> 0 And PatientLastScreenSequence <> 99999 Then
                Dim Message As String = PRFrmMain.IniLng(4) & PatientLastScreenSequence & ControlChars.NewLine & PRFrmMain.IniLng(5) & ControlChars.NewLine & PRFrmMain.IniLng(39)
                MsgBox(Message, MsgBoxStyle.Exclamation, ProgName)
                IsResponseError = True
            End If

            ' For 99999, block 112 is read and the Changed/Saved comparison with its 1080 message
            ' is skipped, because this branch returns early.
            If PatientLastScreenSequence = 99999 Then
                Dim RCISequence(15) As Long
                For CurrentSequence = 0 To 15 ' Sequenzen die in 112 vorkommen auf Null
                    RCISequence(CurrentSequence) = 0
                Next
                System.Threading.Thread.Sleep(50)
                ' Datenbaustein 112 einlesen
                If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 Then
                    ' Every sequence from 0 to LastReadSequenz is marked in an RCISequence slot.
                    ' Sequences 0 to 2 map to slots 0 to 2; 3 maps to 5 and 4 to 6. Sequence 5
                    ' maps to slots 3, 4, 7 and 9 to 12, and 6, 7 and 8 map to 8, 13 and 14. For
                    ' example, LastReadSequenz = 4 marks slots 0, 1, 2, 5 and 6. Slot 15 is marked
                    ' only when the loop reaches 40.
                    For CurrentSequence = 0 To LastReadSequenz
                        Select Case CurrentSequence
                            Case 0 To 4
                                If CurrentSequence <= 2 Then
                                    RCISequence(CurrentSequence) = CODE_BLOCK_EE1
                                End If
                                If CurrentSequence = 3 Then
                                    RCISequence(5) = CODE_BLOCK_EE1
                                End If
                                If CurrentSequence = 4 Then
                                    RCISequence(6) = CODE_BLOCK_EE1
                                End If
                            Case 5
                                RCISequence(7) = CODE_BLOCK_EE1
                                RCISequence(3) = CODE_BLOCK_EE1
                                RCISequence(4) = CODE_BLOCK_EE1
                                RCISequence(9) = CODE_BLOCK_EE1
                                RCISequence(10) = CODE_BLOCK_EE1
                                RCISequence(11) = CODE_BLOCK_EE1
                                RCISequence(12) = CODE_BLOCK_EE1
                            Case 6 To 8
                                If CurrentSequence = 6 Then
                                    RCISequence(8) = CODE_BLOCK_EE1
                                End If
                                If CurrentSequence = 7 Then
                                    RCISequence(13) = CODE_BLOCK_EE1
                                End If
                                If CurrentSequence = 8 Then
                                    RCISequence(14) = CODE_BLOCK_EE1
                                End If
                            Case 40
                                RCISequence(15) = CODE_BLOCK_EE1
                        End Select
                    Next
                Else
                    ' A read failure in this branch reports code 1070 and returns before
                    ' PatientData or the form is touched.
                    Dim Message As String = PRFrmMain.IniLng(4) & "1070" & ControlChars.NewLine & PRFrmMain.IniLng(5) & ControlChars.NewLine & PRFrmMain.IniLng(39)
                    MsgBox(Message, MsgBoxStyle.Exclamation, ProgName)
                    Return
                End If
                'Einlesen der Daten
                PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                ' A failed plausibility check shows code 1060, but the form is still updated.
                If Not PlausibilityPatientPara Then
                    Dim Message As String = PRFrmMain.IniLng(4) + "1060" + ControlChars.NewLine + PRFrmMain.IniLng(5) + ControlChars.NewLine + PRFrmMain.IniLng(39)
                    MsgBox(Message, MsgBoxStyle.Exclamation, ProgName)
                End If
                prDeviceHandle.WriteValuesofView(prFrmPatient)
                Return
            Else
                System.Threading.Thread.Sleep(50)
                Dim label As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
                ChangeProgressComment(label)

                ' A nonzero ReadData result counts as failure, matching the = 0 success test in
                ' the 99999 branch. The 1070 message is skipped if a write error was already
                ' shown, so the user sees only one message.
                If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) Then
                    If Not IsResponseError Then
                        Dim Message As String = PRFrmMain.IniLng(4) & "1070" & ControlChars.NewLine & PRFrmMain.IniLng(5) & ControlChars.NewLine & PRFrmMain.IniLng(39)
                        MsgBox(Message, MsgBoxStyle.Exclamation, ProgName)
                    End If
                    IsResponseError = True
                End If

                ' Any write or read error returns here, before PatientData is replaced.
                If IsResponseError Then
                    Return
                End If
            End If

            'Einlesen der Daten
            PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
            If Not PlausibilityPatientPara() Then
                Dim Message As String = PRFrmMain.IniLng(4) + "1060" + ControlChars.NewLine + PRFrmMain.IniLng(5) + ControlChars.NewLine + PRFrmMain.IniLng(39)
                MsgBox(Message, MsgBoxStyle.Exclamation, ProgName)
            End If
            Dim Stelle As Long
            ' A flagged parameter counts as confirmed only if its Value equals Saved, and its flag
            ' is then cleared. A mismatch keeps the flag set and sets IsResponseError, so one 1080
            ' message after the loop covers all mismatches.
            For Stelle = 0 To UBound(PatientPara)
                If PatientPara(Stelle).Changed = 1 Then
                    If PatientPara(Stelle).Value = PatientPara(Stelle).Saved Then
                        PatientPara(Stelle).Changed = 0
                    Else
                        IsResponseError = True
                        PatientPara(Stelle).Changed = 1
                    End If
                End If
            Next

            ' IsResponseError was False on reaching the loop, so at this point it can only have
            ' been set by a mismatch.
            If IsResponseError Then
                Dim Message As String = PRFrmMain.IniLng(4) & "1080" & ControlChars.NewLine & PRFrmMain.IniLng(5) & ControlChars.NewLine & PRFrmMain.IniLng(39)
                MsgBox(Message, MsgBoxStyle.Exclamation, ProgName)
            End If

            ' The patient form is refreshed even after a 1060 or 1080 message.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)

        Catch ex As Exception
            ' Exceptions here are only logged; the user gets no message.
            log.Error("error while tried to send Patientdata", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Sets every patient parameter's Value and Saved to Def and flags all of them as changed, so
    ''' SendPatientData sends the full default set. After the read-back, each flag is cleared only
    ''' where Value still equals Saved.
    ''' </summary>
    Public Function DeletePatientData()
        Dim ParaNr As Integer
        Try
            For ParaNr = 0 To UBound(PatientPara)
                PatientPara(ParaNr).Value = PatientPara(ParaNr).Def
                PatientPara(ParaNr).Saved = PatientPara(ParaNr).Def
                PatientPara(ParaNr).Changed = 1
            Next ParaNr
            SendPatientData()
        Catch ex As Exception
            ' Errors are shown only when Debugvar is set; otherwise they are swallowed, and the
            ' parameters may already hold their defaults.
            If Debugvar = True Then
                ErrorMessage("DeletePatientData, " + ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function
End Class
