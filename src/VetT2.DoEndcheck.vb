Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog

' The end check of the VetT2 family: FrmEndcheck.BtnSend_Click calls prDeviceHandle.DoEndcheck,
' which the family did not hold. It follows the end check of the AutoCPAP family (AutoCPAP.DoEndcheck),
' whose dialog layout, turbine switch-off and parameter send (VetT2.Endcheck.vb) this family shares.
Partial Public Class VetT2
    Inherits Device

    ''' <summary>
    ''' Runs the end check from the options ticked on prFrmEndcheck: option 1 alone deletes the
    ''' memory; any other option writes the parameters (0 factory values and default patient data,
    ''' 2 counters zeroed, 3 language, 4 serial number, 5 intro text, 6 sales version) with the PC
    ''' clock, reads them back and compares. Returns True only when the run reaches its end.
    ''' </summary>
    Public Function DoEndcheck() As Boolean
        Dim Index, i As Integer
        Dim retcode As Boolean
        Dim SN As Boolean = False
        Dim CPAPMode As Boolean = False
        Dim EndcheckValues() As Object
        Dim ClearMemory, WriteDevice As Boolean
        Dim ErrText As String
        Try
            DoEndcheck = False
            With prFrmEndcheck
                For Index = 0 To UBound(.EndcheckOptions)
                    ' Index 1 sets ClearMemory and any other ticked index sets WriteDevice, so
                    ' ticking options 1 and 3 sets both flags and runs the delete and then the
                    ' write.
                    If Index = 1 And .EndcheckOptions(Index) Then
                        ClearMemory = True
                    ElseIf .EndcheckOptions(Index) Then
                        WriteDevice = True
                    End If
                Next
            End With
            ' With nothing ticked the function returns False here, before either form is disabled,
            ' so no re-enabling is needed on this path.
            If Not WriteDevice And Not ClearMemory Then Exit Function
            ' Both forms stay disabled while the device is being talked to; each later exit,
            ' including the Catch, enables them again.
            PRFrmMain.Enabled = False
            prFrmEndcheck.Enabled = False

            ' The memory is deleted before anything is written, also together with other options.
            If ClearMemory Then prDeviceHandle.DeleteMemory()

            If WriteDevice Then
                ChangeProgressCaption(ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data export"))
                ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.IniLng, 37, "Sending Parameters"))
                ' Every DevicePara change below falls between this call and
                ' WriteParaSend/WriteServiceParaSend, so the values set in these steps are the
                ' ones sent in block 16.
                IniParaSend()

                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) Then
                    For Index = 0 To UBound(DevicePara)
                        ' Only parameters flagged Factory get their default; Changed = 1 marks
                        ' them for the read-back comparison further down.
                        If DevicePara(Index).Factory Then
                            DevicePara(Index).Changed = 1
                            DevicePara(Index).Value = DevicePara(Index).Def
                        End If
                    Next
                End If

                ' Without option 2 the counters keep their saved values and are not checked.
                For Each counter As Integer In New Integer() {ParaNames.FilterTime, ParaNames.StandByTime, ParaNames.BlowerTime, _
                                                              ParaNames.TherapyTime, ParaNames.BlowerServiceTime, ParaNames.StandByServiceTime}
                    If prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) Then
                        DevicePara(counter).Value = 0
                        DevicePara(counter).Changed = 1
                    Else
                        ' Restoring Saved and clearing Changed drops any unsaved edit of a
                        ' counter, so it is neither sent as edited nor compared after the
                        ' read-back.
                        DevicePara(counter).Value = DevicePara(counter).Saved
                        DevicePara(counter).Changed = 0
                    End If
                Next

                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) Then
                    DevicePara(ParaNames.Language).Changed = 1
                    ' Without option 3 the language parameter keeps whatever value and Changed
                    ' state it already had.
                    DevicePara(ParaNames.Language).Value = prFrmEndcheck.SavedLanguageIndex
                End If
                ' Unlike the language, serial number and intro text are actively reset to their
                ' saved values when not ticked, so pending edits of them are not written.
                If Not prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) Then
                    DevicePara(ParaNames.SerialNumber).Changed = 0
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Saved
                End If
                If Not prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) Then
                    DevicePara(ParaNames.IntroText).Changed = 0
                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Saved
                End If

                WriteParaSend()
                WriteServiceParaSend()
                ' Bytes 1 to 7: seconds, minutes, hours, 255, day, month, two-digit year of the PC clock.
                ParaSend(0) = 0
                ' Now is read once, so all seven bytes come from the same instant; reading it per
                ' field could mix 23:59:59 of one day with the date of the next.
                Dim dtNow As Date = Now
                ParaSend(1) = CByte(Second(dtNow))
                ParaSend(2) = CByte(Minute(dtNow))
                ParaSend(3) = CByte(Hour(dtNow))
                ParaSend(4) = 255
                ParaSend(5) = CByte(DateAndTime.Day(dtNow))
                ParaSend(6) = CByte(Month(dtNow))
                ' Mod 100 keeps only the last two digits of the year, so it fits in one byte.
                ParaSend(7) = CByte(Year(dtNow) Mod 100)

                ' The intended values are copied before the read-back, because the read-back
                ' refills DevicePara and these copies are what the device answer is checked
                ' against.
                ReDim EndcheckValues(UBound(DevicePara))
                For Index = 0 To UBound(DevicePara)
                    EndcheckValues(Index) = DevicePara(Index).Value
                Next

                ErrText = vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
                ' A nonzero return is an error code shown to the user; the function then returns
                ' False and skips the read-back, the patient data and the view refresh.
                i = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, GetBlockNumber(16))
                If i <> 0 Then
                    MsgBox(PRFrmMain.IniLng(4) + CStr(i) + ErrText, MsgBoxStyle.Exclamation, ProgName)
                    PRFrmMain.Enabled = True
                    prFrmEndcheck.Enabled = True
                    prFrmEndcheck.Activate()
                    Exit Function
                End If

                Threading.Thread.Sleep(50)
                ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.ServiceLng, 38, "Checking Parameters"))
                ' retcode is True when the read fails; in the other branch it starts False and is
                ' reused as the mismatch flag.
                retcode = DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0
                If retcode Then
                    MsgBox(PRFrmMain.IniLng(4) + "1070" + ErrText, MsgBoxStyle.Exclamation, ProgName)
                Else
                    DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
                    ' The comparison below assumes this call has put the values read back into
                    ' DevicePara.
                    WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)
                    ' A failed plausibility check only warns; the comparison still runs.
                    If Not PlausibilityPara() Then
                        MsgBox(PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(34) + vbCrLf + PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' Only the parameters written are checked against what the device gives back.
                    For Index = 0 To UBound(EndcheckValues)
                        ' A written parameter that comes back equal is cleared; any difference
                        ' sets retcode. SN and CPAPMode turn True only when serial number or mode
                        ' was written and confirmed, so an unticked serial number leaves SN False.
                        If DevicePara(Index).Changed = 1 Then
                            If DevicePara(Index).Value = EndcheckValues(Index) Then
                                If Index = ParaNames.SerialNumber Then SN = True
                                If Index = ParaNames.Mode Then CPAPMode = True
                                DevicePara(Index).Changed = 0
                            Else
                                retcode = True
                            End If
                        End If
                    Next
                    If retcode Then
                        MsgBox(PRFrmMain.IniLng(4) + "1080" + ErrText, MsgBoxStyle.Exclamation, ProgName)
                    End If
                    Index = 0
                    ' Or evaluates both operands, so with every read failing GetRealtimeDataRCI
                    ' runs at Index 0, 1, 2 and 3, four calls, before Index > 2 ends the loop; the
                    ' outcome is not checked.
                    Do Until GetRealtimeDataRCI() Or Index > 2
                        Index += 1
                    Loop
                    PRFrmMain.updateCurrentDeviceData(SN, CPAPMode)
                End If

                ' Factory settings also reset the patient data to its defaults.
                If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) Then
                    ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data"))
                    For Index = 0 To UBound(PatientPara)
                        ' Value and Saved both get the default, so the later comparison checks the
                        ' device answer against the defaults.
                        PatientPara(Index).Value = PatientPara(Index).Def
                        PatientPara(Index).Saved = PatientPara(Index).Def
                        PatientPara(Index).Changed = 1
                    Next
                    IniPatientSend()
                    WritePatientSend()
                    ' The patient block 128 is sent from the same ParaSend buffer, after
                    ' IniPatientSend and WritePatientSend have run.
                    i = DeviceModel.getInstance().PortCommunication.WriteData(128, ParaSend, prDeviceHandle.GetBlockNumber(128))
                    If i = 0 Then
                        Threading.Thread.Sleep(50)
                        ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data"))
                        ' The read at 112 runs only if the write returned 0; a nonzero code from
                        ' either call ends the function with False.
                        i = DeviceModel.getInstance().PortCommunication.ReadData(7 * 16, RCISubCommand.EMPTY_COMMAND)
                    End If
                    If i <> 0 Then
                        MsgBox(PRFrmMain.IniLng(4) + CStr(i) + ErrText, MsgBoxStyle.Exclamation, ProgName)
                        PRFrmMain.Enabled = True
                        prFrmEndcheck.Enabled = True
                        prFrmEndcheck.Activate()
                        Exit Function
                    End If
                    PatientData = DeviceModel.getInstance().PortCommunication.Data
                    WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
                    ' Cleared so a parameter mismatch from block 16 is not reported again for the
                    ' patient data.
                    retcode = False
                    For Index = 0 To UBound(PatientPara)
                        If PatientPara(Index).Changed = 1 Then
                            If PatientPara(Index).Value = PatientPara(Index).Saved Then
                                PatientPara(Index).Changed = 0
                            Else
                                retcode = True
                            End If
                        End If
                    Next
                    If retcode Then
                        MsgBox(PRFrmMain.IniLng(4) + "1080" + ErrText, MsgBoxStyle.Exclamation, ProgName)
                    End If
                    prDeviceHandle.RefreshPatientData()
                End If

                ' The patient, settings and counter views are refreshed from the new values before
                ' the device is identified again.
                prDeviceHandle.WriteValuesOfView(prFrmPatient)
                prDeviceHandle.WriteValuesOfView(prFrmSettings)
                prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
                identifyDevice()
            End If

            ' The clear-only path also ends here; mismatch and plausibility messages shown above
            ' do not change the True result.
            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True
            prFrmEndcheck.Activate()
            DoEndcheck = True
        Catch ex As Exception
            log.Error("error in Method DoEndcheck", ex)
            ' The forms are enabled again, but the end check form is not activated; the result
            ' stays False from the start of the function.
            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True
        End Try
    End Function

End Class
