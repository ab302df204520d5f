' Resets patient and factory parameters on the connected device, sends them, reads them back and
' checks that the device now holds what was sent. The patient path builds ParaSend and writes
' block &H80. It then reads block &H70, decodes the reply into PatientPara and compares every
' entry flagged as Changed against its Saved value. The factory path follows the same pattern with
' block &H10 written and block &H0 read. It checks DevicePara against defaults, then polls
' realtime data and updates the main form. Both paths rely on ReadData leaving its reply in
' PortCommunication.Data, which is decoded immediately afterwards; RefreshPatientData then maps
' PatientPara into the patient form by fixed index order.
Imports System.Threading
Imports log4net
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog

Partial Public Class MELODY2
    Inherits ObdeRa.BiLevel

    '#Region " SendPatientData "

    'wird bei Aufruf die zu übertragenden Patientendaten schicken;

    Public Sub SendPatientData()
        Dim Para(2603) As Byte
        Dim comment As String
        Dim Blockanteil As Long
        Dim x As Long
        Dim Blocknummer As Long
        Dim Flag() As Long
        Dim ParaError As Boolean
        Try
            ParaError = False
            '###ERweiterung1.2.1
            IniPatientSend()
            WritePatientSend() 'Patientenparameter initialisieren und "Null"-Parameter reinschreiben
            'ENDE Erweiterung1.2.1

            Blockanteil = DeviceModel.getInstance.PortCommunication.WriteData(&H80, ParaSend, prDeviceHandle.GetBlockNumber(&H80))
            If Blockanteil <> 0 And Blockanteil <> 99999 Then  ' write to device failed 99999 = timeout 
                MsgBox(PRFrmMain.IniLng(4) & Blockanteil & vbNewLine & _
                 PRFrmMain.IniLng(5) & vbNewLine & _
                PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                ParaError = True
            End If

            ' Timeout branch: the write result is not trusted, so the device's patient block is
            ' read back and shown without the Changed/Saved verification done further down.
            If Blockanteil = 99999 Then 'check if more than one request can be received
                ReDim Flag(15)
                For x = 0 To 15
                    Flag(x) = 0
                Next
                System.Threading.Thread.Sleep(50)
                ' ReadData returns 0 on success and leaves the reply in PortCommunication.Data,
                ' which the decode step below consumes.
                If DeviceModel.getInstance.PortCommunication.ReadData(&H70, RCISubCommand.EMPTY_COMMAND) = 0 Then
                    ' Maps each block number up to LastReadSequenz onto Flag slots. Blocks 0–2 map
                    ' to the same slot, 3 to 5, 4 to 6, 6 to 8, 7 to 13 and 8 to 14. Block 5 sets
                    ' 3, 4, 7 and 9–12, block 40 sets 15, and blocks 9–39 set nothing. For
                    ' example, LastReadSequenz = 5 sets slots 0–7 and 9–12.
                    For Blocknummer = 0 To 40
                        If Blocknummer <= LastReadSequenz Then
                            Select Case Blocknummer
                                Case 0, 1, 2, 3, 4
                                    If Blocknummer <= 2 Then
                                        Flag(Blocknummer) = 1
                                    End If
                                    If Blocknummer = 3 Then
                                        Flag(5) = 1
                                    End If
                                    If Blocknummer = 4 Then
                                        Flag(6) = 1
                                    End If
                                Case 5
                                    Flag(7) = 1
                                    Flag(3) = 1
                                    Flag(4) = 1
                                    Flag(9) = 1
                                    Flag(10) = 1
                                    Flag(11) = 1
                                    Flag(12) = 1
                                Case 6, 7, 8
                                    If Blocknummer = 6 Then
                                        Flag(8) = 1
                                    End If
                                    If Blocknummer = 7 Then
                                        Flag(13) = 1
                                    End If
                                    If Blocknummer = 8 Then
                                        Flag(14) = 1
                                    End If
                                Case 40
                                    Flag(15) = 1
                                Case Else
                            End Select
                        End If
                    Next Blocknummer
                Else
                    ' If the read fails on the timeout path, fixed code 1070 is reported and the
                    ' method leaves without touching PatientPara or the form.
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & _
                            PRFrmMain.IniLng(5) & vbNewLine & _
                             PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    Exit Sub
                End If

                PatientData = DeviceModel.getInstance.PortCommunication.Data
                WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                ' A failed plausibility check only warns; the form is still refreshed with the
                ' decoded values.
                If PlausibilityPatientPara() = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & _
                           PRFrmMain.IniLng(5) & vbNewLine & _
                           PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                prDeviceHandle.WriteValuesofView(prFrmPatient)
                Exit Sub
            End If

            System.Threading.Thread.Sleep(50)
            ' Resource index 45 is used with an English fallback if the language table has no
            ' entry.
            comment = ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
            ChangeProgressComment(comment)
            ' The read-back is attempted even after a failed write. The 1070 message is suppressed
            ' when a write error was already shown, so the user sees only one message per attempt.
            If DeviceModel.getInstance.PortCommunication.ReadData(&H70, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If ParaError = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & _
                            PRFrmMain.IniLng(5) & vbNewLine & _
                             PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ParaError = True
            End If
            If ParaError = True Then
                Exit Sub
            End If

            ' The raw reply is kept in PatientData and also decoded into PatientPara, overwriting
            ' the Value fields that the verification loop compares next.
            PatientData = DeviceModel.getInstance.PortCommunication.Data
            WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)

            If PlausibilityPatientPara() = False Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & _
                        PRFrmMain.IniLng(5) & vbNewLine & _
                       PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If
            ' Each parameter marked Changed = 1 must come back with Value equal to Saved. Matches
            ' clear the flag, while mismatches keep it at 1 and trigger error 1080. For example,
            ' Saved 70 but device value 72 leaves Changed = 1 and raises ParaError.
            For x = 0 To UBound(PatientPara)
                If PatientPara(x).Changed = 1 Then
                    If PatientPara(x).Value = PatientPara(x).Saved Then
                        PatientPara(x).Changed = 0
                    Else
                        ParaError = True
                        PatientPara(x).Changed = 1
                    End If
                End If
            Next
            If ParaError = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & _
                        PRFrmMain.IniLng(5) & vbNewLine & _
                        PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If
            ' The form is refreshed even after a 1080 error, so it shows what the device actually
            ' returned.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
        Catch ex As Exception
            ' Exceptions are only logged; PatientPara may be left partly decoded.
            log.Error("error while tried to send Patientdata", ex)
        End Try
    End Sub
    '#End Region ' SendPatientData

    '#Region " DeletePatientData "
    '' nach löschen des Patienten :
    '' variablen Initialisieren und Da neue Patientendaten
    '' auf das Gerät übertragen
    Public Function DeletePatientData() As Object
        Dim i As Integer
        Try
            'Listen Initialisieren
            For i = 0 To UBound(PatientPara)
                PatientPara(i).Value = PatientPara(i).Def
                PatientPara(i).Saved = PatientPara(i).Def
                PatientPara(i).Changed = 1
            Next
            SendPatientData()
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("DeletePatientData, " + ex.ToString, "AutoTREND.vb")
        End Try
    End Function
    '#End Region ' DeletePatientData

    '#Region " SendFactorySettings "
    'Öffentlichen Methode zum Senden der Factory Settings - Parameter
    'der Serial Number
    Public Overrides Function SendFactorySettings() As Object
        Try
            ' SendFactory1502 catches its own exceptions and may exit early on errors. The three
            ' views are refreshed in every case, showing whatever state DevicePara and PatientPara
            ' were left in.
            SendFactory1502()

            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
        Catch ex As Exception
            log.Error("error in Method SendFactorySettings", ex)
        End Try

    End Function
    '#End Region ' SendFactorySettings

    '' sendet die Factory Parameter komponentenweise

    '' Neu 2.Ebene
    Public Function setComp(ByVal str(,) As String)
    End Function

    '#Region " RefreshPatientData "
    'Subroutine to write the Patient Data
    'of the selected Patient in the
    'TextBoxes of the Patient form
    Public Function RefreshPatientData()
        Dim CounterParameter As Integer
        Dim WorkDate As Date 'Aux variable to use to correctly
        'visualize the date of birth
        'Additional Aux variables
        Dim Weight As Single
        Dim Height As Single
        Try
            ' Fields are read by consecutive index from 0 in this order: ID, last name, first
            ' name, street, city, ZIP, sex, birthday, weight, height, max, min, phone, insurance,
            ' GP and comment. Inserting or reordering a block shifts every field after it.
            With prFrmPatient

                'PatID
                CounterParameter = 0
                .TxtPatID.ForeColor = Color.Black
                .TxtPatID.Text = PatientPara(CounterParameter).Value
                'LName
                CounterParameter = CounterParameter + 1
                .TxtLName.ForeColor = Color.Black
                .TxtLName.Text = PatientPara(CounterParameter).Value
                'FName
                CounterParameter = CounterParameter + 1
                .TxtFName.ForeColor = Color.Black
                .TxtFName.Text = PatientPara(CounterParameter).Value
                'Street
                CounterParameter = CounterParameter + 1
                .TxtStreet.ForeColor = Color.Black
                .TxtStreet.Text = PatientPara(CounterParameter).Value
                'City
                CounterParameter = CounterParameter + 1
                .TxtCity.ForeColor = Color.Black
                .TxtCity.Text = PatientPara(CounterParameter).Value
                'ZIP Code 
                CounterParameter = CounterParameter + 1
                .TxtZipCode.ForeColor = Color.Black
                .TxtZipCode.Text = PatientPara(CounterParameter).Value
                'Sex
                CounterParameter = CounterParameter + 1
                .RBtnMale.ForeColor = Color.Black
                .RBtnMale.Text = PRFrmMain.PatLng(16)
                .RBtnFemale.ForeColor = Color.Black
                .RBtnFemale.Text = PRFrmMain.PatLng(17)
                ' Sex is coded 1 for male and 2 for female; any other value clears both buttons.
                If PatientPara(CounterParameter).Value = 1 Then
                    .RBtnMale.Checked = True
                Else
                    If PatientPara(CounterParameter).Value = 2 Then
                        .RBtnFemale.Checked = True
                    Else
                        .RBtnMale.Checked = False
                        .RBtnFemale.Checked = False
                    End If
                End If
                'Birthday
                CounterParameter = CounterParameter + 1
                ' The birthday is packed as year × 65536 + month × 256 + day, and 0 means no date.
                ' For example, 130417428 gives 130417428 \ 65536 = 1990, month (…\256) And 255 = 3
                ' and day And 255 = 20.
                If PatientPara(CounterParameter).Value <> 0 Then
                    WorkDate = DateSerial((PatientPara(CounterParameter).Value \ 65536), _
                        (PatientPara(CounterParameter).Value \ 256) And 255, _
                        PatientPara(CounterParameter).Value And 255)
                    .TxtBirthday.Text = WorkDate.ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                'Weight - Calculation for BMI Value
                CounterParameter = CounterParameter + 1
                .TxtWeight.ForeColor = Color.Black
                If PatientPara(CounterParameter).Value <> 0 Then
                    ' Weight is stored scaled by Convert. For example, Value 755 with Convert 10
                    ' shows "75.5". A zero value is treated as unset and shown empty, as are
                    ' height, max and min below.
                    .TxtWeight.Text = Format(PatientPara(CounterParameter).Value / _
                                            PatientPara(CounterParameter).Convert, "0.0")

                Else
                    .TxtWeight.Text = ""
                End If
                .RBtnKg.Checked = True 'The only possible choice on the melody2(KG)
                'Height - Calculation for BMI Value
                CounterParameter = CounterParameter + 1
                If PatientPara(CounterParameter).Value <> 0 Then
                    ' Height is shown unscaled, in centimetres.
                    .TxtHeight.Text = PatientPara(CounterParameter).Value
                Else
                    .TxtHeight.Text = ""
                End If
                .RBtnCm.Checked = True 'The only possible choice on the melody2(CM)
                'NormalMax
                CounterParameter = CounterParameter + 1
                .TxtMax.ForeColor = Color.Black
                If PatientPara(CounterParameter).Value <> 0 Then
                    .TxtMax.Text = PatientPara(CounterParameter).Value
                Else
                    .TxtMax.Text = ""
                End If
                'NormalMin
                CounterParameter = CounterParameter + 1
                .TxtMin.ForeColor = Color.Black
                If PatientPara(CounterParameter).Value <> 0 Then
                    .TxtMin.Text = PatientPara(CounterParameter).Value
                Else
                    .TxtMin.Text = ""
                End If
                'Phone
                CounterParameter = CounterParameter + 1
                .TxtPhone.ForeColor = Color.Black
                .TxtPhone.Text = PatientPara(CounterParameter).Value
                'Insurance
                CounterParameter = CounterParameter + 1
                .TxtInsurance.ForeColor = Color.Black
                .TxtInsurance.Text = PatientPara(CounterParameter).Value
                'General Practioner GP
                CounterParameter = CounterParameter + 1
                .TxtGP.ForeColor = Color.Black
                .TxtGP.Text = PatientPara(CounterParameter).Value
                'Comment1
                CounterParameter = CounterParameter + 1
                .TxtComment.ForeColor = Color.Black
                .TxtComment.Text = PatientPara(CounterParameter).Value
                'Calculate BMI
                If Not .TxtWeight.Text = "" And Not .TxtHeight.Text = "" Then
                    If PatientPara(PatientNames.Height).Value <> 0 Then 'PatientPara(PatientNames.Height) is Height
                        'PatientHeight is not zero
                        Weight = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert  'PatientPara(PatientNames.Weight) is Weight
                        Height = PatientPara(PatientNames.Height).Value  'PatientPara(PatientNames.Height) is Height
                        ' Kilograms and centimetres were just forced above, so normally the metric
                        ' branch (Height / 100) is the one taken.
                        If .RBtnLb.Checked = True Then
                            Weight = Weight * 0.45359237
                        End If
                        If .RBtnIn.Checked = True Then
                            Height = Height * 0.0254
                        Else
                            Height = Height / 100
                        End If
                        .LblBMIValue.Text = Format(Weight / (Height ^ 2), "0.0")
                    End If
                Else
                    .LblBMIValue.Text = ""
                End If
            End With
        Catch ex As Exception

            ' just throw an error if the verbose mode is on
            If Debugvar = True Then
                ' Errors are only reported in verbose mode; otherwise the form may stay partly
                ' filled.
                ErrorMessage("RefreshPatientData, " + ex.ToString, "AutoTREND1502.vb")
            End If
        End Try
    End Function

    Public Function SendFactory1502()
        Dim Blocknummer As Integer
        Dim ParaError As Boolean
        Dim ParaMode As Boolean
        Dim SerialNumber As Boolean
        Dim x As Integer
        Dim comment As String
        SerialNumber = False
        ParaMode = False
        Try
            ' Patient data is reset and sent before any device parameter is changed.
            prDeviceHandle.DeletePatientData()

            comment = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(comment)

            ' Only Factory-flagged parameters are reset to Def and marked Changed; all others keep
            ' their values and flags.
            For x = 0 To UBound(DevicePara)
                If DevicePara(x).Factory Then
                    DevicePara(x).Changed = 1
                    DevicePara(x).Value = DevicePara(x).Def
                End If
            Next
            ' The timestamp written next overwrites bytes 0–7 of ParaSend, so it must come after
            ' these buffer-filling calls.
            IniParaSend(Bound)
            WriteParaSend()
            WriteServiceParaSend()

            '####################################################
            ParaSend(0) = 0
            ' The time is captured once, so seconds, minutes, hours and date all come from the
            ' same instant and cannot roll over between calls.
            Dim dtNow As Date = Now
            x = Second(dtNow)
            ParaSend(1) = x
            x = Minute(dtNow)
            ParaSend(2) = x
            x = Hour(dtNow)
            ParaSend(3) = x
            ParaSend(4) = &HFF
            x = DateAndTime.Day(dtNow)
            ParaSend(5) = x
            x = Month(dtNow)
            ParaSend(6) = x
            x = Year(dtNow)
            x = x Mod 100
            ParaSend(7) = x

            '##################################################
            '#### 1502 SIGNAL/PARAMETER IDENTIFICATION BLOCK
            '##################################################
            Blocknummer = DeviceModel.getInstance.PortCommunication.WriteData(&H10, ParaSend, prDeviceHandle.GetBlockNumber(&H10))
            ParaError = False

            ' Unlike the patient send, any non-zero result counts as failure here; there is no
            ' timeout branch.
            If Blocknummer <> 0 Then
                ' write to device failed 
                MsgBox(PRFrmMain.IniLng(4) & Blocknummer & vbNewLine & _
                       PRFrmMain.IniLng(5) & vbNewLine & _
                       PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                ParaError = True
            End If

            System.Threading.Thread.Sleep(50)
            comment = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(comment)

            If DeviceModel.getInstance.PortCommunication.ReadData(&H0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If ParaError = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & _
                           PRFrmMain.IniLng(5) & vbNewLine & _
                           PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                End If
                ParaError = True
            End If

            ' On a write or read error, nothing is decoded and DevicePara keeps the defaults set
            ' above.
            If ParaError = True Then Exit Function
            'receive values and calculate                
            DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data
            ' The reply is kept in DeviceParameterData and decoded into DevicePara, replacing the
            ' Value fields that the check below compares to Def.
            WriteDeviceParameters(&H63, DeviceModel.getInstance.PortCommunication.Data)

            If PlausibilityPara() = False Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & _
                       PRFrmMain.IniLng(34) & vbNewLine & _
                       PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation)
            End If
            'check all which should have been send
            For x = 0 To UBound(DevicePara)
                If DevicePara(x).Changed = 1 And DevicePara(x).Factory Then
                    If DevicePara(x).Def = DevicePara(x).Value Then
                        If x = ParaNames.SerialNumber Then
                            SerialNumber = True
                        End If
                        If x = ParaNames.Mode Then
                            ParaMode = True
                        End If
                        DevicePara(x).Changed = 0
                    Else
                        ' A mismatch at index 18 is skipped: it raises no error and its Changed
                        ' flag stays 1.
                        If x <> 18 Then
                            ParaError = True
                            DevicePara(x).Changed = 1
                        End If
                    End If
                End If
            Next
            If ParaError = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & _
                       PRFrmMain.IniLng(5) & vbNewLine & _
                       PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                Exit Function
            End If

            x = 0
            ' VB's Or evaluates both sides, so GetRealtimeDataRCI runs at every check. This gives
            ' at most four calls (x = 0, 1, 2, 3) before x > 2 ends the loop, even if none of them
            ' succeeds.
            Do Until GetRealtimeDataRCI() Or x > 2
                x = x + 1
            Loop
            ' Both flags are True only if those parameters were reset and read back at their
            ' defaults in this run.
            PRFrmMain.updateCurrentDeviceData(SerialNumber, ParaMode)

        Catch ex As Exception
            ' Exceptions are only logged; the caller still refreshes the views afterwards.
            log.Error("error, while tried to send factory settings", ex)
        End Try

    End Function


    '#End Region ' SendFactory1502

End Class
