' Sends a patient record and the factory default parameters to the connected device, reads each
' back to check it, and fills the patient form from the stored values. SendPatientData writes
' block 128 from Deklarationen.ParaSend, then reads block 112 and loads the returned
' PortCommunication.Data into PatientPara through WritePatientData. DeletePatientData resets every
' patient entry and then reuses SendPatientData. SendFactory1502 first calls DeletePatientData,
' then resets the factory-flagged DevicePara entries, stamps the clock into ParaSend and writes
' block 16, followed by a read of block 0. The shared state is ParaSend, the PatientPara and
' DevicePara arrays, and PortCommunication.Data, which the read just before each copy provides.
Imports System.Threading.Thread
Imports System.Text
Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.common.prop

Partial Public Class FlexTREND1700
    Inherits Device


#Region "Datenverarbeitung"
    Public Sub SendPatientData()
        Try
            Dim PatientChanged As Boolean
            Dim block As Int64
            Dim X, SequenzeCount As Int64
            Dim DeletePatientSequenz() As Int64
            Dim DeletePatSeq(2603) As Byte

            PatientChanged = False

            'Send Pat parameters
            IniPatientSend()
            WritePatientSend()
            ' IniPatientSend and WritePatientSend run before this write, which sends ParaSend as
            ' block 128. A result of 0 counts as success, and 99999 takes the separate path below.
            ' Any other value is shown as an error code and stops the send before the read-back.
            block = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(128, Deklarationen.ParaSend, Deklarationen.prDeviceHandle.GetBlockNumber(128))
            If block <> 0 And block <> 99999 Then
                MsgBox(PRFrmMain.IniLng(4) & block & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
                PatientChanged = True
            End If


            ' On 99999 the Changed flags are not compared. Instead block 112 is read once and the
            ' DeletePatientSequenz flags are built from LastReadSequenz, then the data is stored
            ' and the view refreshed.
            If block = 99999 Then
                ReDim DeletePatientSequenz(15)
                For X = 0 To 15
                    DeletePatientSequenz(X) = 0
                Next
                System.Threading.Thread.Sleep(50)        'sleep 50ms
                If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 Then
                    For SequenzeCount = 0 To 40
                        ' Only counts up to LastReadSequenz are mapped. For example, with
                        ' LastReadSequenz = 5 the flags at 0, 1, 2, 5, 6, 7, 3, 4, 9, 10, 11 and
                        ' 12 are set, while 8, 13, 14 and 15 stay 0. Counts 9 to 39 match no case.
                        If SequenzeCount <= Deklarationen.LastReadSequenz Then
                            Select Case SequenzeCount
                                Case 0, 1, 2, 3, 4
                                    If SequenzeCount <= 2 Then DeletePatientSequenz(SequenzeCount) = 1 'PatID, Name
                                    If SequenzeCount = 3 Then DeletePatientSequenz(5) = 1       'Addresse
                                    If SequenzeCount = 4 Then DeletePatientSequenz(6) = 1       'PatGroup
                                Case 5 'Birthday
                                    DeletePatientSequenz(7) = 1
                                    DeletePatientSequenz(3) = 1 'Weight
                                    DeletePatientSequenz(4) = 1 'Height
                                    DeletePatientSequenz(9) = 1 'Min
                                    DeletePatientSequenz(10) = 1 'Max
                                    DeletePatientSequenz(11) = 1 'Phone
                                    DeletePatientSequenz(12) = 1 '- Fax
                                Case 6, 7, 8
                                    If SequenzeCount = 6 Then DeletePatientSequenz(8) = 1 '- Mobile
                                    If SequenzeCount = 7 Then DeletePatientSequenz(13) = 1 'Insurance
                                    If SequenzeCount = 8 Then DeletePatientSequenz(14) = 1 'GP
                                Case 40
                                    DeletePatientSequenz(15) = 1 'Comment
                            End Select
                        End If
                    Next
                Else
                    ' If the read fails on this path, error 1070 is shown and the method returns
                    ' without changing PatientData.
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
                    Exit Sub
                End If
                Deklarationen.PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
                ' A failed plausibility check only warns. The data received stays stored and the
                ' form is still refreshed.
                If Not PlausibilityPatientPara() Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
                Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmPatient)   ' refresh Screen
                Exit Sub
            End If

            System.Threading.Thread.Sleep(50)        'sleep 50ms
            ChangeProgressComment(getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data"))
            If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                ' The 1070 message appears only if the write had not already reported an error, so
                ' one failed send gives one message.
                If Not PatientChanged Then MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
                PatientChanged = True
            End If
            ' When the write or the read failed, the method returns before PatientData or any
            ' Changed flag is touched.
            If PatientChanged Then
                Exit Sub
            End If

            Deklarationen.PatientData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            WritePatientData(False, devicelog.DeviceModel.getInstance().PortCommunication.Data)
            If Not PlausibilityPatientPara() Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
            ' Each entry flagged Changed = 1 is compared with its Saved value after the read-back.
            ' A match clears the flag, and a mismatch keeps it set and leads to error 1080.
            ' Unflagged entries are skipped.
            For X = 0 To UBound(PatientPara)
                If PatientPara(X).Changed = 1 Then
                    If PatientPara(X).Value = PatientPara(X).Saved Then
                        PatientPara(X).Changed = 0
                    Else
                        PatientChanged = True
                        PatientPara(X).Changed = 1
                    End If
                End If
            Next
            If PatientChanged Then MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)   ' refresh Screen
        Catch ex As Exception
            log.Error("error while tried to send Patientdata", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Value and Saved are both set to Def and every entry is flagged. The read-back in
    ''' SendPatientData therefore checks every field, and any field the device does not return as
    ''' its default raises 1080.
    ''' </summary>
    Public Function DeletePatientData()
        Try
            Dim pos As Integer

            For pos = 0 To UBound(PatientPara)
                PatientPara(pos).Value = PatientPara(pos).Def
                PatientPara(pos).Saved = PatientPara(pos).Def
                PatientPara(pos).Changed = 1
            Next

            SendPatientData()
        Catch ex As Exception
            ' Exceptions are reported only when Debugvar is True; otherwise they are dropped.
            If Deklarationen.Debugvar = True Then Deklarationen.ErrorMessage("DeletePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    ''' <summary>
    ''' The three views are refreshed even when SendFactory1502 stopped early, because that method
    ''' catches its own exceptions and leaves its Try on a failed send.
    ''' </summary>
    Public Function SendFactorySettings()
        Try
            SendFactory1502()
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)
        Catch ex As Exception
            log.Error("error in Method SendFactorySettings", ex)
        End Try
    End Function

    ''' <summary>
    ''' Fields are read by position, so the statement order must match PatientPara: 0 ID, 1 last
    ''' name, 2 first name, 3 street, 4 city, 5 zip, 6 sex, 7 birthday, 8 weight, 9 height, 10 max,
    ''' 11 min, 12 phone, 13 insurance, 14 GP, 15 comment. Inserting a field shifts every later one.
    ''' </summary>
    Public Function RefreshPatientData()
        Try
            Dim pos As Integer
            Dim BMI, BMIHoehe, BMIGewicht As Single

            pos = 0
            With Deklarationen.prFrmPatient
                .TxtPatID.ForeColor = Color.Black
                .TxtPatID.Text = PatientPara(pos).Value
                pos = pos + 1
                .TxtLName.ForeColor = Color.Black
                .TxtLName.Text = PatientPara(pos).Value
                pos = pos + 1
                .TxtFName.ForeColor = Color.Black
                .TxtFName.Text = PatientPara(pos).Value
                pos = pos + 1
                .TxtStreet.ForeColor = Color.Black
                .TxtStreet.Text = PatientPara(pos).Value
                pos = pos + 1
                .TxtCity.ForeColor = Color.Black
                .TxtCity.Text = PatientPara(pos).Value
                pos = pos + 1
                .TxtZipCode.ForeColor = Color.Black
                .TxtZipCode.Text = PatientPara(pos).Value
                pos = pos + 1
                .RBtnMale.ForeColor = Color.Black
                .RBtnMale.Text = PRFrmMain.PatLng(16)
                .RBtnFemale.ForeColor = Color.Black
                .RBtnFemale.Text = PRFrmMain.PatLng(17)
                ' Sex is coded 1 for male and 2 for female. Any other value clears both buttons.
                If PatientPara(pos).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf PatientPara(pos).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If
                pos = pos + 1

                If PatientPara(pos).Value <> 0 Then
                    ' The date is packed as year*65536 + month*256 + day. For example, 66051 =
                    ' 1*65536 + 2*256 + 3 gives year 1, month 2, day 3. It is shown in the current
                    ' culture's short date format, and 0 means no birthday.
                    .TxtBirthday.Text = DateSerial(PatientPara(pos).Value \ 65536, (PatientPara(pos).Value \ 256) And 255, PatientPara(pos).Value And 255).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                pos = pos + 1

                .TxtWeight.ForeColor = Color.Black
                If PatientPara(pos).Value <> 0 Then
                    ' Weight is stored scaled by Convert. If Convert is 10, a Value of 755 is
                    ' shown as "75.5".
                    .TxtWeight.Text = Format(PatientPara(pos).Value / PatientPara(pos).Convert, "0.0")
                Else
                    .TxtWeight.Text = ""
                End If
                .RBtnKg.Checked = True
                pos = pos + 1

                If PatientPara(pos).Value <> 0 Then
                    .TxtHeight.Text = PatientPara(pos).Value
                Else
                    .TxtHeight.Text = ""
                End If
                .RBtnCm.Checked = True
                pos = pos + 1

                .TxtMax.ForeColor = Color.Black
                If PatientPara(pos).Value <> 0 Then
                    .TxtMax.Text = PatientPara(pos).Value
                Else
                    .TxtMax.Text = ""
                End If
                pos = pos + 1

                .TxtMin.ForeColor = Color.Black
                If PatientPara(pos).Value <> 0 Then
                    .TxtMin.Text = PatientPara(pos).Value
                Else
                    .TxtMin.Text = ""
                End If
                pos = pos + 1

                .TxtPhone.ForeColor = Color.Black
                .TxtPhone.Text = PatientPara(pos).Value
                pos = pos + 1

                .TxtInsurance.ForeColor = Color.Black
                .TxtInsurance.Text = PatientPara(pos).Value
                pos = pos + 1

                .TxtGP.ForeColor = Color.Black
                .TxtGP.Text = PatientPara(pos).Value
                pos = pos + 1

                .TxtComment.ForeColor = Color.Black
                .TxtComment.Text = PatientPara(pos).Value

                ' BMI is computed only when both boxes hold text and the height value is nonzero.
                ' It reads the PatientNames.Weight and PatientNames.Height entries directly, not
                ' pos. For example, 755 / 10 = 75.5 kg at 175 cm gives 75.5 / 1.75^2 = 24.65,
                ' shown as "24.7". If the height value is 0 while its box has text, the label is
                ' left unchanged.
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    If PatientPara(PatientNames.Height).Value <> 0 Then
                        BMIGewicht = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                        BMIHoehe = PatientPara(PatientNames.Height).Value
                        If .RBtnLb.Checked Then
                            ' 0.45359237 is kilograms per pound and 0.0254 is metres per inch, so
                            ' the formula always works in kg and m.
                            BMIGewicht = BMIGewicht * 0.45359237
                        End If

                        If .RBtnIn.Checked Then
                            BMIHoehe = BMIHoehe * 0.0254
                        Else
                            BMIHoehe = BMIHoehe / 100
                        End If
                        .LblBMIValue.Text = Format(BMIGewicht / (BMIHoehe ^ 2), "0.0")
                    End If
                Else
                    .LblBMIValue.Text = ""
                End If
            End With
        Catch ex As Exception
            If Deklarationen.Debugvar = True Then Deklarationen.ErrorMessage("RefreshPatientData, " & ex.ToString, "AutoTREND1502.vb")
        End Try
    End Function

    ''' <summary>
    ''' Every failure leaves the Try through Exit Try, so updateCurrentDeviceData runs only after a
    ''' clean write, read and verification. The patient data is reset and sent first, through
    ''' DeletePatientData.
    ''' </summary>
    Public Function SendFactory1502()
        Dim j As Integer
        Dim block As Integer
        Dim ParaChanged As Boolean = False
        Dim SerialChanged As Boolean = False
        Dim TimeMachineChanged As Boolean = False

        Try
            Deklarationen.prDeviceHandle.DeletePatientData()

            Dim Text As String = getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(Text)

            Dim i As Integer
            ' Only entries with Factory set are reset to Def and flagged. All others keep their
            ' current value and flag.
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Factory Then
                    DevicePara(i).Changed = 1
                    DevicePara(i).Value = DevicePara(i).Def
                End If
            Next

            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()

            ' Bytes 0 to 7 are overwritten after the Write*Send calls so that they carry the
            ' device clock: 0, seconds, minutes, hours, &HFF, day, month and two-digit year. For
            ' example, 14:05:09 on day 3 of month 7 of a year ending in 24 gives 0, 9, 5, 14,
            ' &HFF, 3, 7, 24. A single Now keeps all the fields from the same instant.
            Deklarationen.ParaSend(0) = 0
            Dim dtNow As Date = Now
            j = Second(dtNow)
            Deklarationen.ParaSend(1) = j
            j = Minute(dtNow)
            Deklarationen.ParaSend(2) = j
            j = Hour(dtNow)
            Deklarationen.ParaSend(3) = j
            Deklarationen.ParaSend(4) = &HFF
            j = DateAndTime.Day(dtNow)
            Deklarationen.ParaSend(5) = j
            j = Month(dtNow)
            Deklarationen.ParaSend(6) = j
            j = Year(dtNow)
            j = j Mod 100
            Deklarationen.ParaSend(7) = j

            block = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, Deklarationen.ParaSend, Deklarationen.prDeviceHandle.GetBlockNumber(16))
            ParaChanged = False
            ' Unlike the patient send, there is no 99999 case here; any nonzero block is treated
            ' as an error.
            If block <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & block & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation)  'Communication Error
                ParaChanged = True
            End If

            System.Threading.Thread.Sleep(50)        'sleep 50ms

            Text = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(Text)
            If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Not ParaChanged Then MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation)
                ParaChanged = True
            End If

            If ParaChanged Then Exit Try

            Deklarationen.DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance().PortCommunication.Data)
            If Not PlausibilityPara() Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), vbExclamation)

            ' Verification compares Value with Def, not with Saved. A match clears the flag and
            ' records whether SerialNumber or Mode were among the entries verified. A mismatch at
            ' index 18 neither flags the entry nor fails the send.
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Changed = 1 And DevicePara(i).Factory Then
                    If DevicePara(i).Def = DevicePara(i).Value Then
                        If i = Deklarationen.ParaNames.SerialNumber Then SerialChanged = True
                        If i = Deklarationen.ParaNames.SerialNumber Then SerialChanged = True
                        If i = Deklarationen.ParaNames.Mode Then TimeMachineChanged = True
                        DevicePara(i).Changed = 0
                    Else
                        If i <> 18 Then
                            ParaChanged = True
                            DevicePara(i).Changed = 1
                        End If
                    End If
                End If
            Next

            If ParaChanged Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), vbExclamation)
                Exit Try
            End If

            i = 0
            ' VB's And evaluates both operands, so GetRealtimeDataRCI is called before i is
            ' tested. It runs up to four times, with i from 0 to 3, and its final result is not
            ' checked before the main form is updated.
            Do While True <> GetRealtimeDataRCI() And i <= 2
                i = i + 1
            Loop

            ' The flags set during verification tell the main form whether the serial number or
            ' Mode entry was confirmed.
            Deklarationen.PRFrmMain.updateCurrentDeviceData(SerialChanged, TimeMachineChanged)

        Catch ex As Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try

    End Function

#End Region

End Class
