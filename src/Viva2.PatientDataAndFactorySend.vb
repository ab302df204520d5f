' Sends the patient record to the device, reads it back to check it, and loads the result into the
' patient form. SendPatientData calls IniPatientSend and WritePatientSend, writes block 128
' through the shared PortCommunication, and reads block 112. It decodes that buffer with
' WritePatientData and checks it with PlausibilityPatientPara. It then compares each changed
' parameter's Value with its Saved copy. DeletePatientData resets Device.PatientPara to defaults
' and calls SendPatientData. RefreshPatientData fills the form from Device.PatientPara using a
' fixed index order. The other two methods refresh the views after factory settings are sent or
' after parameters are reread during realtime polling.
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.common

Partial Public Class Viva2
    Inherits MonoLevel


#Region "Public Sub"

    'Patientendaten senden
    Public Sub SendPatientData()
        ' Any exception in the sequence is only logged, so the caller gets no failure signal.
        Try
            ' PErrorOccured records a failed write, read or comparison. Later steps use it to
            ' avoid a second message and to skip the view update.
            Dim PErrorOccured As Boolean = False
            Dim Rc As Long
            Dim PI As Long

            Dim para(2603) As Byte

            Dim LastBlock As Long

            Dim Label As String

            ' Both calls run before the block-128 write below, so their effects are in place when
            ' ParaSend is sent.
            IniPatientSend()    'Patienten-Parameter aktualisieren
            WritePatientSend()  'Patient in aktuellen Daten speichern

            'Balocknummer ermitteln
            Rc = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(128, Deklarationen.ParaSend, Deklarationen.prDeviceHandle.GetBlockNumber(128))
            ' Any nonzero code other than 99999 is shown with the code appended after IniLng(4).
            ' For example, Rc = 5 shows that text, then "5", then IniLng(5) and IniLng(39). Code
            ' 99999 gets its own branch instead of an error.
            If (Rc <> 0) And (Rc <> &H1869F) Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & Rc & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                PErrorOccured = True
            End If
            ' This branch compares nothing: it reads the device's current values into the
            ' parameters and the view, then returns.
            If Rc = &H1869F Then '99999
                '*** Aktuelle Parameter senden *** (Wenn als erstes versucht wurde, Patientendaten zu senden und dabei geantwortet wurde das die Version sich nicht vergleichen lässt)
                'Alle DateSequenzen müssen gefunden werden, an der Steile 112, im Puffer 128, steht die Versionsnummer

                ' Alle gefundenen Datensequenzen merken
                Dim SeqVersionStatus() As Long
                ReDim SeqVersionStatus(15)

                ' Clears all 16 slots (0 to 15) before the loop below marks which ones were found.
                For PI = 0 To 15
                    SeqVersionStatus(PI) = 0
                Next PI

                Threading.Thread.Sleep(50)

                ' ReadData returns 0 on success. Only then is its Data buffer kept in PatientData
                ' and decoded.
                If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 Then
                    'Lesen, welche Datensequenzen vorhanden sind
                    For PI = 0 To 40
                        ' Sequence indices above LastReadSequenz are ignored. Indices 9 to 39
                        ' match no Case and set nothing. For example, LastReadSequenz = 5 marks
                        ' slots 0, 1 and 2, slots 5 and 6 from PI 3 and 4, and slots 3, 4, 7, 9,
                        ' 10, 11 and 12 from PI 5. Slot 15 is set only when LastReadSequenz
                        ' reaches 40.
                        If PI <= Deklarationen.LastReadSequenz Then
                            Select Case PI
                                Case 0, 1, 2, 3, 4
                                    If PI <= 2 Then
                                        SeqVersionStatus(PI) = 1
                                    End If
                                    If PI = 3 Then
                                        SeqVersionStatus(5) = 1
                                    End If
                                    If PI = 4 Then
                                        SeqVersionStatus(6) = 1
                                    End If
                                Case 5
                                    SeqVersionStatus(7) = 1
                                    SeqVersionStatus(3) = 1
                                    SeqVersionStatus(4) = 1
                                    SeqVersionStatus(9) = 1
                                    SeqVersionStatus(10) = 1
                                    SeqVersionStatus(11) = 1
                                    SeqVersionStatus(12) = 1
                                Case 6, 7, 8
                                    If PI = 6 Then
                                        SeqVersionStatus(8) = 1
                                    End If
                                    If PI = 7 Then
                                        SeqVersionStatus(13) = 1
                                    End If
                                    If PI = 8 Then
                                        SeqVersionStatus(14) = 1
                                    End If
                                Case 40 'letzte Gültige-Sequenz
                                    SeqVersionStatus(15) = 1
                            End Select
                        End If
                    Next PI

                    'Patientendaten-Werte lesen *************************************************
                    PatientData = devicelog.DeviceModel.getInstance.PortCommunication.Data

                    'Patientendaten-Byte-Werten auf Patientendaten-Parameter-Werten übertragen
                    WritePatientData(False, devicelog.DeviceModel.getInstance.PortCommunication.Data)

                    'Plausibilität der Werte überprüfen
                    If PlausibilityPatientPara() = False Then
                        ' A failed plausibility check shows code 1060, but the decoded values
                        ' remain applied.
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                    End If
                Else
                    ' Code 1070 means block 112 could not be read, so the parameters keep their
                    ' previous values before the view is refreshed.
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1070" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                End If

                'Patienten-Parameter aktualisieren
                Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmPatient)

                ' Returning here skips the Changed/Saved comparison further down.
                Return
            End If

            Threading.Thread.Sleep(50)
            ' Looks up resource string 45 with "Checking Patient Data" as the default text for the
            ' progress display.
            Label = ObdeRa.common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 45, "Checking Patient Data")

            'Tätigkeit
            Me.ChangeProgressComment(Label)

            'Patientendaten-Werte lesen *************************************************
            If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                ' Shows 1070 only if the write had not already produced a message, so one failure
                ' path gives one message.
                If PErrorOccured = False Then
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1070" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                End If
                PErrorOccured = True
            End If
            If PErrorOccured = True Then
                ' Leaves without decoding or refreshing the view when either the write or the read
                ' failed.
                Exit Sub
            End If
            'Patientendaten-Byte-Werten auf Patientendaten-Parameter-Werten übertragen
            PatientData = devicelog.DeviceModel.getInstance.PortCommunication.Data
            WritePatientData(False, devicelog.DeviceModel.getInstance.PortCommunication.Data)
            'Plausibilität der Werte überprüfen
            If PlausibilityPatientPara() = False Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
            End If

            ' Checks every parameter marked Changed = 1 against its Saved value after the
            ' read-back. A match clears the flag, e.g. Value 80 and Saved 80 gives Changed 0. Any
            ' mismatch sets PErrorOccured, so message 1080 appears once after the loop, however
            ' many parameters differ.
            For PI = 0 To UBound(Device.PatientPara)
                'Von was alles soll das Änderunsprotokoll geschrieben werden (aktuell wie gerade eingetragen oder halt was aktuelles aus dem Gerät gelesen wurde)
                If Device.PatientPara(PI).Changed = 1 Then
                    If Device.PatientPara(PI).Value = Device.PatientPara(PI).Saved Then
                        Device.PatientPara(PI).Changed = 0
                    Else
                        PErrorOccured = True

                        ' The mismatched parameter stays flagged, so it is still marked as changed
                        ' on the next send.
                        Device.PatientPara(PI).Changed = 1

                    End If
                End If
            Next

            If PErrorOccured = True Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1080" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
            End If

            'Patienten-Parameter aktualisieren
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)

        Catch ex As Exception
            log.Error("error while tried to send Patientdata", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Sets both Value and Saved to Def and flags every parameter as changed. The verification in
    ''' SendPatientData therefore expects the defaults to come back from the device.
    ''' </summary>
    Public Function DeletePatientData()
        Try
            Dim I As Integer
            For I = 0 To UBound(Device.PatientPara)
                Device.PatientPara(I).Value = Device.PatientPara(I).Def
                Device.PatientPara(I).Saved = Device.PatientPara(I).Def
                Device.PatientPara(I).Changed = 1
            Next
            SendPatientData()
        Catch ex As Exception
            ' The exception is reported only when Debugvar is True; otherwise it is dropped
            ' silently.
            If Debugvar = True Then ErrorMessage("DeletePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    Public Overrides Function SendFactorySettings()
        Try

            ' The factory values are sent first, so the three view refreshes below show what the
            ' device now holds.
            SendFactory1502()

            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)

        Catch ex As Exception
            log.Error("error in Method SendFactorySettings", ex)

        End Try
    End Function

    Public Overridable Sub ReadParametersClickedDuringReal()

        Try
            ' Works only while realtime polling runs; otherwise the method returns without reading
            ' anything.
            Dim savedRealTimeStarted As Boolean = devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning

            If Not savedRealTimeStarted Then
                Exit Sub
            End If

            ' Polling is stopped first, so ReadParameters runs while the periodic requester is
            ' idle.
            devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.stopComplete(False)

            ' Lets pending window messages be processed before the parameter read starts.
            System.Windows.Forms.Application.DoEvents()

            ReadParameters()

            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)

            ' Polling always restarts with the EZM request type, whatever type was running before.
            devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.start(devicecom.RegularyDataRequester.RequestType.EZM, False)

        Catch ex As Exception
            log.Error("error in Method ReadParametersClickedDuringReal", ex)

        End Try
    End Sub

    'Patientendaten aktualisieren 
    Public Function RefreshPatientData()

        Dim pc As Single
        Dim height As Single

        Try
            Dim I As Integer

            Dim d As Date

            ' Relies on a fixed index order in Device.PatientPara: 0 ID, 1 last name, 2 first
            ' name, 3 street, 4 city, 5 zip, 6 sex, 7 birthday, 8 weight, 9 height, 10 max, 11
            ' min, 12 phone, 13 insurance, 14 GP, 15 comment. Reordering the array breaks this
            ' mapping.
            I = 0
            With Deklarationen.prFrmPatient
                .TxtPatID.ForeColor = Color.Black
                .TxtPatID.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtLName.ForeColor = Color.Black
                .TxtLName.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtFName.ForeColor = Color.Black
                .TxtFName.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtStreet.ForeColor = Color.Black
                .TxtStreet.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtCity.ForeColor = Color.Black
                .TxtCity.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtZipCode.ForeColor = Color.Black
                .TxtZipCode.Text = Device.PatientPara(I).Value
                I = I + 1
                .RBtnMale.ForeColor = Color.Black
                .RBtnMale.Text = Deklarationen.PRFrmMain.PatLng(16)
                .RBtnFemale.ForeColor = Color.Black
                .RBtnFemale.Text = Deklarationen.PRFrmMain.PatLng(17)
                ' Sex is coded 1 for male and 2 for female; any other value leaves both buttons
                ' unchecked.
                If Device.PatientPara(I).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf Device.PatientPara(I).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If
                I = I + 1
                ' A stored 0 means no birthday, so the box is cleared.
                If Device.PatientPara(I).Value <> 0 Then
                    ' The value packs the year above bit 16, the month in bits 8 to 15 and the day
                    ' in the low byte. For example, 131073297 splits into 131073297 \ 65536 =
                    ' 2000, (\ 256) And 255 = 5, and And 255 = 17.
                    d = DateSerial(Device.PatientPara(I).Value \ 65536, Device.PatientPara(I).Value \ 256 And 255, Device.PatientPara(I).Value And 255)
                    .TxtBirthday.Text = d.ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                I = I + 1
                .TxtWeight.ForeColor = Color.Black
                If Device.PatientPara(I).Value <> 0 Then
                    ' Weight is stored scaled by Convert. For example, Value 755 with Convert 10
                    ' shows "75.5".
                    .TxtWeight.Text = Format(Device.PatientPara(I).Value / Device.PatientPara(I).Convert, "0.0")
                Else
                    .TxtWeight.Text = ""
                End If
                ' Stored weight and height are metric, so the kg and cm buttons are selected
                ' whenever the form is filled.
                .RBtnKg.Checked = True
                I = I + 1
                If Device.PatientPara(I).Value <> 0 Then
                    .TxtHeight.Text = Device.PatientPara(I).Value
                Else
                    .TxtHeight.Text = ""
                End If
                .RBtnCm.Checked = True
                I = I + 1
                .TxtMax.ForeColor = Color.Black
                ' For the numeric fields, zero is shown as an empty box rather than "0".
                If Device.PatientPara(I).Value <> 0 Then
                    .TxtMax.Text = Device.PatientPara(I).Value
                Else
                    .TxtMax.Text = ""
                End If
                I = I + 1
                .TxtMin.ForeColor = Color.Black
                If Device.PatientPara(I).Value <> 0 Then
                    .TxtMin.Text = Device.PatientPara(I).Value
                Else
                    .TxtMin.Text = ""
                End If
                I = I + 1
                .TxtPhone.ForeColor = Color.Black
                .TxtPhone.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtInsurance.ForeColor = Color.Black
                .TxtInsurance.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtGP.ForeColor = Color.Black
                .TxtGP.Text = Device.PatientPara(I).Value
                I = I + 1
                .TxtComment.ForeColor = Color.Black
                .TxtComment.Text = Device.PatientPara(I).Value

                ' BMI is computed only when both boxes have text. Since a zero height leaves its
                ' box empty, the inner check on Height repeats that condition.
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                        pc = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert       'Weight (kg)
                        height = Device.PatientPara(PatientNames.Height).Value   'Height (cm)
                        'Convert to metrisch
                        If (.RBtnLb.Checked = True) Then
                            'Pound > Kilogram Conversion 1 kg = 2,2 lb
                            pc = pc * 0.45359237
                        End If

                        ' Inches go straight to metres (× 0.0254), and centimetres are divided by
                        ' 100 below, so the formula always uses metres.
                        If (.RBtnIn.Checked = True) Then
                            'Inch > 'cm Conversion 1 inch = 2,54 cm
                            height = height * 0.0254
                        Else
                            ' Example: weight 755 / 10 = 75.5 kg and height 180 → 1.8 m, so BMI =
                            ' 75.5 / 3.24 = "23.3".
                            height = height / 100
                        End If

                        'Calculate BMI with Weight and Height
                        .LblBMIValue.Text = Format(pc / height ^ 2, "0.0")

                    End If
                Else
                    ' Clearing the label keeps an old BMI from staying visible when weight or
                    ' height is missing.
                    .LblBMIValue.Text = ""
                End If

            End With

        Catch ex As Exception
            ' As in DeletePatientData, exceptions are shown only in debug mode and are otherwise
            ' ignored.
            Select Case Deklarationen.Debugvar
                Case Is = True
                    ErrorMessage("RefreshPatientData, " & ex.ToString, "AutoTREND1502.vb")
            End Select
        End Try
    End Function

#End Region


End Class
