#Region "Imports"

Imports System.Threading
Imports ObdeRa.devicecom
Imports log4net
Imports ObdeRa.common
Imports System.Windows.Forms

#End Region

Partial Public Class PRISMA2 : Inherits BiLevel

#Region "Patient"

    Public Sub SendPatientData()

        Dim i As Long
        Dim Blocknr As Long
        Dim RealtimeFlag As Long
        Dim x As Long
        Dim SendenOK As Boolean
        Dim Index(2603) As Byte
        Dim ChangeFlag() As Long
        Dim CommentTemp As String

        Try
            SendenOK = False
            Call IniPatientSend()
            Call WritePatientSend()
            ' A result of 0 continues to the read-back check. Any other result except 99999 is
            ' reported with its number and sets SendenOK. That stops the method after the
            ' read-back, so no value comparison is done.
            Blocknr = Devicelog.DeviceModel.getInstance.PortCommunication.WriteData(128, Deklarationen.ParaSend, _
                Deklarationen.prDeviceHandle.GetBlockNumber(128))
            If Blocknr <> 0 And Blocknr <> 99999 Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & Blocknr & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                    5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
                SendenOK = True
            End If
            ' With this result the read-back is loaded and shown, but the Changed/Saved
            ' comparison below is skipped and the method returns here.
            If Blocknr = 99999 Then
                ReDim ChangeFlag(15)
                For x = 0 To 15
                    ChangeFlag(x) = 0
                Next x
                System.Threading.Thread.Sleep(50)
                If Devicelog.DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 _
                Then
                    For i = 0 To 40
                        If i <= Deklarationen.LastReadSequenz Then
                            Select Case i
                                Case 0 To 4
                                    If i <= 2 Then
                                        ChangeFlag(i) = 1
                                    End If
                                    If i = 3 Then
                                        ChangeFlag(5) = 1
                                    End If
                                    If i = 4 Then
                                        ChangeFlag(6) = 1
                                    End If
                                Case 5
                                    ChangeFlag(7) = 1
                                    ChangeFlag(3) = 1
                                    ChangeFlag(4) = 1
                                    ChangeFlag(9) = 1
                                    ChangeFlag(10) = 1
                                    ChangeFlag(11) = 1
                                    ChangeFlag(12) = 1
                                Case 6 To 8
                                    If i = 6 Then
                                        ChangeFlag(8) = 1
                                    End If
                                    If i = 7 Then
                                        ChangeFlag(13) = 1
                                    End If
                                    If i = 8 Then
                                        ChangeFlag(14) = 1
                                    End If
                                Case 40
                                    ChangeFlag(15) = 1
                            End Select
                        End If
                    Next i
                    Deklarationen.PatientData = Devicelog.DeviceModel.getInstance.PortCommunication.Data
                    Call WritePatientData(False, Devicelog.DeviceModel.getInstance.PortCommunication.Data)
                    If PlausibilityPatientPara() = False Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                            5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
                    End If
                End If
                Deklarationen.prDeviceHandle.WriteValuesofView(Deklarationen.prFrmPatient)
                Exit Sub
            End If
            System.Threading.Thread.Sleep(50)
            Dim s0 As String = ResourceTools.getResourceString( _
                    Deklarationen.PRFrmMain.IniLng, 45, "Checking Patient Data")
            ChangeProgressComment(s0)
            ' A failed read-back reports 1070 only if no write error was shown already, so the
            ' user sees one message. Either way the method exits before Data is used.
            If Devicelog.DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If SendenOK = False Then
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1070" & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                        5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
                End If
                SendenOK = True
            End If
            If SendenOK = True Then
                Exit Sub
            End If
            ' The read-back must be unpacked into Device.PatientPara before the loop below,
            ' because that loop compares these freshly read Values with Saved.
            Deklarationen.PatientData = Devicelog.DeviceModel.getInstance.PortCommunication.Data
            Call WritePatientData(False, Devicelog.DeviceModel.getInstance.PortCommunication.Data)
            If PlausibilityPatientPara() = False Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                    5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
            End If

            ' Only parameters still flagged Changed are checked. A read-back equal to Saved
            ' clears the flag, and any other value keeps it set and leads to message 1080.
            ' SendenOK is always False on entry here because every earlier path that sets it
            ' exits first.
            For x = 0 To UBound(Device.PatientPara)
                If Device.PatientPara(x).Changed = 1 Then
                    If Device.PatientPara(x).Value = Device.PatientPara(x).Saved Then
                        Device.PatientPara(x).Changed = 0
                    Else
                        SendenOK = True
                        Device.PatientPara(x).Changed = 1
                    End If
                End If
            Next x
            If SendenOK = True Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1080" & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                    5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation, Deklarationen.ProgName)
            End If
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so callers cannot tell a failed send
            ' from a successful one.
            log.Error("error while tried to send Patientdata", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every patient parameter gets Def as both Value and Saved and is flagged Changed.
    ''' SendPatientData then sends all of them and treats a read-back equal to the default as
    ''' accepted.
    ''' </summary>
    Function DeletePatientData()
        Dim i As Integer
        Try
            For i = 0 To UBound(Device.PatientPara)
                Device.PatientPara(i).Value = Device.PatientPara(i).Def
                Device.PatientPara(i).Saved = Device.PatientPara(i).Def
                Device.PatientPara(i).Changed = 1
            Next i
            Call SendPatientData()
        Catch ex As Exception
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("DeletePatientData, " & ex.ToString(), "AutoTREND.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' The three forms are refreshed even when SendFactory1502 stops early on an error, because
    ''' it returns without throwing.
    ''' </summary>
    Overrides Function SendFactorySettings()
        Try
            Call Me.SendFactory1502()
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)
            Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)
        Catch ex As Exception
            log.Error("error in Method SendFactorySettings", ex)
        End Try
    End Function

    ''' <summary>
    ''' PatientPara is read strictly by position: 0 ID, 1 last name, 2 first name, 3 street, 4
    ''' city, 5 zip code, 6 sex, 7 birthday, 8 weight, 9 height, 10 max, 11 min, 12 phone, 13
    ''' insurance, 14 GP, 15 comment. The BMI block uses 8 and 9 directly, so reordering the
    ''' fields breaks both the form and the BMI.
    ''' </summary>
    Function RefreshPatientData()
        Dim x As Integer
        Dim Convert As Single
        Dim BMI As Single
        Dim buff As Single

        Try

            '---------------------------------------
            ' Statistik
            '---------------------------------------
            x = 0
            Deklarationen.prFrmPatient.TxtPatID.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtPatID.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtLName.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtLName.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtFName.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtFName.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtStreet.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtStreet.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtCity.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtCity.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtZipCode.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtZipCode.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.RBtnMale.ForeColor = Color.Black
            Deklarationen.prFrmPatient.RBtnMale.Text = Deklarationen.PRFrmMain.PatLng(16)

            Deklarationen.prFrmPatient.RBtnFemale.ForeColor = Color.Black
            Deklarationen.prFrmPatient.RBtnFemale.Text = Deklarationen.PRFrmMain.PatLng(17)


            ' A value of 1 selects male and 2 selects female. Any other value clears both
            ' buttons.
            If Device.PatientPara(x).Value = 1 Then
                Deklarationen.prFrmPatient.RBtnMale.Checked = True
            ElseIf Device.PatientPara(x).Value = 2 Then
                Deklarationen.prFrmPatient.RBtnFemale.Checked = True
            Else
                Deklarationen.prFrmPatient.RBtnMale.Checked = False
                Deklarationen.prFrmPatient.RBtnFemale.Checked = False
            End If
            x = x + 1

            If Device.PatientPara(x).Value <> 0 Then
                ' The birthday is packed as year * 65536 + month * 256 + day. For example,
                ' 131728143 gives 131728143 \ 65536 = 2010, (131728143 \ 256) And 255 = 3, and
                ' 131728143 And 255 = 15. Zero means no birthday is stored and leaves the box
                ' empty.
                Dim dateValue As Date = _
                DateSerial( _
                CInt(Device.PatientPara(x).Value \ &H10000), _
                CInt((Device.PatientPara(x).Value \ &H100) And &HFF), _
                CInt(Device.PatientPara(x).Value And &HFF))
                Deklarationen.prFrmPatient.TxtBirthday.Text = dateValue.ToShortDateString
            Else
                Deklarationen.prFrmPatient.TxtBirthday.Text = ""
            End If
            x = x + 1


            Deklarationen.prFrmPatient.TxtWeight.ForeColor = Color.Black
            If Device.PatientPara(x).Value <> 0 Then
                ' Weight is shown as Value / Convert with one decimal, e.g. 755 / 10 gives
                ' "75.5". Zero leaves the box empty, which also suppresses the BMI.
                Deklarationen.prFrmPatient.TxtWeight.Text = Format((Device.PatientPara(x).Value / Device.PatientPara(x).Convert), _
                    "0.0")
            Else
                Deklarationen.prFrmPatient.TxtWeight.Text = ""
            End If
            Deklarationen.prFrmPatient.RBtnKg.Checked = True
            x = x + 1

            If Device.PatientPara(x).Value <> 0 Then
                Deklarationen.prFrmPatient.TxtHeight.Text = Device.PatientPara(x).Value
            Else
                Deklarationen.prFrmPatient.TxtHeight.Text = ""
            End If
            Deklarationen.prFrmPatient.RBtnCm.Checked = True
            x = x + 1


            Deklarationen.prFrmPatient.TxtMax.ForeColor = Color.Black
            If Device.PatientPara(x).Value <> 0 Then
                Deklarationen.prFrmPatient.TxtMax.Text = Device.PatientPara(x).Value
            Else
                Deklarationen.prFrmPatient.TxtMax.Text = ""
            End If
            x = x + 1


            Deklarationen.prFrmPatient.TxtMin.ForeColor = Color.Black
            If Device.PatientPara(x).Value <> 0 Then
                Deklarationen.prFrmPatient.TxtMin.Text = Device.PatientPara(x).Value
            Else
                Deklarationen.prFrmPatient.TxtMin.Text = ""
            End If
            x = x + 1


            Deklarationen.prFrmPatient.TxtPhone.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtPhone.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtInsurance.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtInsurance.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtGP.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtGP.Text = Device.PatientPara(x).Value
            x = x + 1

            Deklarationen.prFrmPatient.TxtComment.ForeColor = Color.Black
            Deklarationen.prFrmPatient.TxtComment.Text = Device.PatientPara(x).Value

            ' The BMI is computed only when both weight and height are shown, i.e. both are
            ' nonzero.
            If (Deklarationen.prFrmPatient.TxtWeight.Text <> "") And (Deklarationen.prFrmPatient.TxtHeight.Text <> "") Then

                ' This guard keeps the height divisor from being zero.
                If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                    BMI = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert
                    Convert = Device.PatientPara(PatientNames.Height).Value

                    If Deklarationen.prFrmPatient.RBtnLb.Checked Then
                        ' 0.45359237 is the exact kilograms per pound. Heights are turned into
                        ' metres, 0.0254 per inch or /100 for centimetres.
                        BMI = BMI * 0.45359237
                    End If

                    If Deklarationen.prFrmPatient.RBtnIn.Checked Then
                        Convert = Convert * 0.0254
                    Else
                        Convert = Convert / 100
                    End If

                    ' Example: weight 80 and height 180 cm give 80 / 1.8 ^ 2 = 24.7.
                    Deklarationen.prFrmPatient.LblBMIValue.Text = Format(BMI / (Convert ^ 2), "0.0")
                End If
            Else
                Deklarationen.prFrmPatient.LblBMIValue.Text = ""
            End If

        Catch ex As Exception
            ' Exceptions here are reported only when Debugvar is set. Otherwise they are
            ' swallowed and the form keeps whatever was filled so far.
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("RefreshPatientData, " & ex.ToString(), "AutoTREND1502.vb")
            End If
        End Try
    End Function

#End Region

#Region "Sendefunktionen"

    '------------------------------------------------------------------------------
    'Prozedur SendFactory1502()
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    'Beschreibung der Fehlermeldungen:
    '------------------------------------------------------------------------------
    '1070      : Beim Versuch die Einstellungen zu Übertragen ist ein Gerätefehler
    '            aufgetreten. Bitte Versuchen Sie es erneut.
    'Defaultmeldung : Beschreibung des Fehlers Bitte informieren Sie Ihren 
    'Servicetechniker über diesen Fehler. 
    '-----------------------------------------------------------------------------
    'Sendet ausgehend von gewissen Defaultwerten, welche noch in den einzelnen 
    'Prozeduren definiert werden die Parametereinstellungen an das Gerät.
    '------------------------------------------------------------------------------

    Public Function SendFactory1502()


        Dim Blocknummer As Integer, idx As Integer

        Dim UBounde As Integer, i As Integer, j As Integer
        Dim fehler As Boolean
        Dim NeuFaktor As Boolean
        Dim NeuSerial As Boolean
        Dim s0 As String

        Try
            NeuFaktor = False
            NeuSerial = False
            ' Patient data are reset and sent before the device parameters. DeletePatientData
            ' does its own send, check and messages.
            Call Deklarationen.prDeviceHandle.DeletePatientData()

            s0 = ResourceTools.getResourceString( _
                                    Deklarationen.PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(s0)

            'Default
            For i = 0 To UBound(Device.DevicePara)
                ' Only parameters marked Factory are reset to Def and flagged. All others keep
                ' their current value in the block that is sent.
                If Device.DevicePara(i).Factory = True Then
                    Device.DevicePara(i).Changed = 1
                    Device.DevicePara(i).Value = Device.DevicePara(i).Def
                End If
            Next i

            Call Me.IniParaSend(Bound)
            Call Me.WriteParaSend()
            Call Me.WriteServiceParaSend()

            ' This runs after WriteParaSend so that bytes 0 to 7 of ParaSend hold the current
            ' local time and date: 0 = 0, 1 seconds, 2 minutes, 3 hours, 4 = &HFF, 5 day, 6
            ' month, 7 year.
            Deklarationen.ParaSend(0) = 0

            Dim dtNow As Date = Now
            Dim Sekunden As Integer
            Sekunden = Second(dtNow)
            Deklarationen.ParaSend(1) = CByte(Sekunden)

            Dim Minuten As Integer
            Minuten = Minute(dtNow)
            Deklarationen.ParaSend(2) = CByte(Minuten)

            Dim Stunden As Integer
            Stunden = Hour(dtNow)
            Deklarationen.ParaSend(3) = CByte(Stunden)

            Deklarationen.ParaSend(4) = &HFF

            Dim Tag As Integer
            Tag = DateAndTime.Day(dtNow)
            Deklarationen.ParaSend(5) = CByte(Tag)

            Dim Monat As Integer
            Monat = Month(dtNow)
            Deklarationen.ParaSend(6) = CByte(Monat)

            Dim Jahr As Integer
            Jahr = Year(dtNow)
            ' Only the last two digits of the year are sent, which keeps the value in 0..99 so
            ' CByte cannot overflow.
            Jahr = Jahr Mod 100
            Deklarationen.ParaSend(7) = CByte(Jahr)


            Blocknummer = Devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, Deklarationen.ParaSend, _
                Deklarationen.prDeviceHandle.GetBlockNumber(16))				 'Schreiben der WerteDeviceParameter on serial port
            fehler = False
            ' Here any nonzero result counts as a write error. Unlike the patient send, no
            ' result value is treated differently.
            If Blocknummer <> 0 Then '<-- nur wenn fehler

                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & Blocknummer & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                    5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation) 'writedev param failed
                fehler = True
            End If

            System.Threading.Thread.Sleep(50)

            s0 = ResourceTools.getResourceString( _
                                    Deklarationen.PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(s0)

            ' 1070 is shown only if no write error was reported already. Both failures leave
            ' the function before the read-back is parsed.
            If Devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then 'error in readcyc, retries happened in readCyc
                If fehler = False Then
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1070" & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                        5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation)
                End If
                fehler = True
            End If
            If fehler = True Then
                Exit Function
            End If
            Deklarationen.DeviceParameterData = Devicelog.DeviceModel.getInstance.PortCommunication.Data
            Call WriteDeviceParameters(99, Devicelog.DeviceModel.getInstance.PortCommunication.Data) 'writeDevParam.

            If PlausibilityPara() = False Then
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                    34) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(35), vbExclamation) 'invalid parameters after change
            End If


            'Check if there a err or there are changes which are not allowed
            For i = 0 To UBound(Device.DevicePara)
                ' Only Factory parameters still flagged Changed are checked. A read-back equal
                ' to Def clears the flag. A match on SerialNumber or Mode sets the flags
                ' passed to updateCurrentDeviceData.
                If Device.DevicePara(i).Changed = 1 And Device.DevicePara(i).Factory Then
                    If Device.DevicePara(i).Def = Device.DevicePara(i).Value Then
                        If i = Deklarationen.ParaNames.SerialNumber Then
                            NeuSerial = True
                        End If
                        If i = Deklarationen.ParaNames.SerialNumber Then
                            NeuSerial = True
                        End If
                        If i = Deklarationen.ParaNames.Mode Then
                            NeuFaktor = True
                        End If

                        Device.DevicePara(i).Changed = 0 'Wert wurde gesendet und vom Gerät anerkannt
                    Else '-> Wert nicht anerkannt
                        If i <> 18 Then
                            fehler = True
                            Device.DevicePara(i).Changed = 1 'Wert wurde vom Gerät nicht anerkannt
                        End If
                    End If
                End If
            Next i
            If fehler = True Then

                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1080" & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng( _
                    5) & Chr(13) & Chr(10) & Deklarationen.PRFrmMain.IniLng(39), vbExclamation) 'new param not recognized
            Else
                i = 0
                ' At most four calls to GetRealtimeDataRCI are made. `And` evaluates both
                ' sides, so the call runs with i = 0, 1, 2 and 3 before the counter stops the
                ' loop. Any call returning True ends it early.
                While GetRealtimeDataRCI() = False And i <= 2
                    i = i + 1
                End While
                ' This is reached only when every factory value was read back as sent.
                Deklarationen.PRFrmMain.updateCurrentDeviceData(NeuSerial, NeuFaktor)
            End If

        Catch ex As Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try

    End Function

#End Region

End Class
