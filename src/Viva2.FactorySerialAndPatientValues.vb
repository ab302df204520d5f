' Resets the device to factory values, writes its serial number, and fills the patient form from
' stored patient and device parameters. SendFactory1502 erases patient data, sets every
' factory-flagged DevicePara entry to its default and sends it with a clock block. It then reads
' the parameters back, checks that each factory value came back unchanged, and refreshes realtime
' data and the main form. SendSerialNumber packs the serial string into ParaSend before sending
' and then refreshes the views. WriteValuesOfView converts the PatientPara values for display,
' computes the BMI, and stacks the pressure panels according to the Mode parameter. All three
' methods share DevicePara and ParaSend, and each catches its own exceptions.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports ObdeRa.common
Imports ObdeRa.devicelog


Partial Public Class Viva2
    Inherits MonoLevel

    ''' <summary>
    ''' The steps run in a fixed order: erase, reset to defaults, send, set the clock, read back and
    ''' compare, then refresh. No return value is ever assigned, so callers get Nothing.
    ''' </summary>
    Public Function SendFactory1502()
        Dim i As Integer
        Dim NOfSerial As Integer
        Dim j As Integer
        Dim ErrorData As Boolean
        Dim blnSerialNumberSend As Boolean = False
        Dim blnModeSend As Boolean = False
        Dim temp As String

        Try
            'Delete Patient Data
            prDeviceHandle.DeletePatientData()
            'Start Send Factory Parameters
            temp = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(temp)

            'All Parameters to Default for Factory Parameters
            For j = 0 To UBound(DevicePara)
                ' Only entries flagged Factory are reset. Changed = 1 marks them both for sending
                ' and for the read-back comparison further down.
                If DevicePara(j).Factory = True Then
                    DevicePara(j).Changed = 1
                    DevicePara(j).Value = DevicePara(j).Def
                End If
            Next j

            'Send Factory Parameters
            IniParaSend(Bound)
            WriteParaSend()
            WriteServiceParaSend()

            'Send Date and Time
            ParaSend(0) = 0
            ' The clock block is laid out as 0, seconds, minutes, hours, 255, day, month,
            ' two-digit year. Now is read once for all fields.
            Dim dtNow As Date = Now
            ' The components are taken from the single dtNow value, so a minute or hour rollover
            ' during the send cannot mix two different times.
            i = Second(dtNow)
            ParaSend(1) = i
            i = Microsoft.VisualBasic.Minute(dtNow)
            ParaSend(2) = i
            i = Microsoft.VisualBasic.Hour(dtNow)
            ParaSend(3) = i
            ParaSend(4) = 255
            i = Microsoft.VisualBasic.Day(dtNow)
            ParaSend(5) = i
            i = Microsoft.VisualBasic.Month(dtNow)
            ParaSend(6) = i
            i = Microsoft.VisualBasic.Year(dtNow)
            ' Only the last two digits of the year fit the block; a year ending in 07 sends 7.
            i = i Mod 100
            ParaSend(7) = i
            ' A nonzero result from WriteData counts as failure and is shown to the user as the
            ' error number. ErrorData then suppresses the later read-back message, so the user
            ' sees one message per failure.
            NOfSerial = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            ErrorData = False
            If NOfSerial <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & NOfSerial & vbNewLine _
                & PRFrmMain.IniLng(5) & vbNewLine _
                & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                ErrorData = True
            End If

            'Check Parameters
            Thread.Sleep(50)
            temp = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(temp)
            ' The parameters are read back from the device; a nonzero result means the read
            ' failed. The 1070 message appears only if no write error has been reported already.
            If DeviceModel.getInstance().PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Not ErrorData Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine _
                    & PRFrmMain.IniLng(5) & vbNewLine _
                    & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                End If
                ErrorData = True
            End If
            If Not ErrorData Then
                ' The read-back data is kept in DeviceParameterData before the plausibility check
                ' and the comparison use it.
                DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
                WriteDeviceParameters(99, DeviceModel.getInstance().PortCommunication.Data)
                'TEST5-680-001
                If Not PlausibilityPara() Then
                    ' A failed plausibility check only warns the user. It does not set ErrorData,
                    ' so the process continues.
                    MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine _
                    & PRFrmMain.IniLng(34) & vbNewLine _
                    & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation)
                End If
                ' Each factory parameter still marked Changed is compared with its default. A
                ' match clears the mark and records whether the serial number or the mode was
                ' confirmed. A mismatch sets ErrorData and keeps the mark.
                For j = 0 To UBound(DevicePara)
                    'TEST5-680-001
                    If (DevicePara(j).Changed = 1) And DevicePara(j).Factory Then
                        'TEST5-680-001 end
                        If DevicePara(j).Def = DevicePara(j).Value Then
                            If j = ParaNames.SerialNumber Then blnSerialNumberSend = True
                            If j = ParaNames.SerialNumber Then blnSerialNumberSend = True
                            If j = ParaNames.Mode Then blnModeSend = True
                            DevicePara(j).Changed = 0
                        Else
                            ' A mismatch at index 18 is ignored: it raises no error, and that
                            ' entry keeps Changed = 1.
                            If j <> 18 Then
                                ErrorData = True
                                DevicePara(j).Changed = 1
                            End If
                        End If
                    End If
                Next j
                If ErrorData Then 'Send not o.k.
                    MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine _
                    & PRFrmMain.IniLng(5) & vbNewLine _
                    & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                    ' Leaving here skips the realtime read and the main form update.
                    Exit Try
                End If

                'End and Read RealTime Data
                j = 0
                ' VB's Or evaluates both operands, so GetRealtimeDataRCI is called even on the
                ' pass where j > 2. That gives up to four calls (j = 0 to 3), with no error if all
                ' four fail.
                Do Until GetRealtimeDataRCI() Or j > 2
                    j = j + 1
                Loop

                ' The two flags tell the main form whether the serial number and the mode were
                ' confirmed by the read-back.
                PRFrmMain.updateCurrentDeviceData(blnSerialNumberSend, blnModeSend)
            End If
        Catch ex As Exception
            ' Exceptions are only logged here; the user gets no message.
            log.Error("error, while tried to send factory settings", ex)
        End Try

    End Function

    Public Overrides Function SendSerialNumber()
        Dim NOfSerial As Long, i As Long
        Dim text As String

        Try
            'Send Parameters
            prDeviceHandle.IniParaSend()
            i = ParaNames.SerialNumber
            ' The serial is packed only when it is marked changed. Otherwise ParaSend keeps the
            ' content left by IniParaSend, and the parameters are still sent.
            If DevicePara(i).Changed = "1" Then
                NOfSerial = 113
                text = DevicePara(i).Value
                ' Bytes 113 to 144 (32 bytes) hold one character code each, padded with zeros. For
                ' example, "AB12" gives 65, 66, 49, 50 followed by 28 zeros. Longer strings are
                ' cut off after 32 characters.
                Do While NOfSerial < 145
                    If Len(text) > 0 Then
                        ParaSend(NOfSerial) = Asc(Left(text, 1))
                        text = Mid(text, 2)
                    Else
                        ParaSend(NOfSerial) = 0
                    End If
                    NOfSerial = NOfSerial + 1
                Loop
            End If

            prDeviceHandle.SendParameters(False, True)
            ' The mark is cleared whether or not SendParameters succeeded.
            DevicePara(ParaNames.SerialNumber).Changed = 0
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
            identifyDevice()
        Catch ex As Exception
            log.Error("error in Method SendSerialNumber", ex)
        End Try


    End Function

    ''' <summary>
    ''' Every field is rewritten in black from the stored values. The layout of the pressure panels
    ''' depends on DevicePara Mode, not on anything in the form.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient)
        Dim BMISquare As Single, BMIMan As Single
        Dim Step_Renamed As Integer
        Dim n As Integer
        Dim actC As Color

        Try
            'Writes all Values which are saved in the PatientPara Array in View
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value
            Frm.TxtPatID.ForeColor = Color.Black
            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value
            Frm.TxtFName.ForeColor = Color.Black
            ' 1 selects male and 2 selects female; any other value clears both buttons.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnFemale.ForeColor = Color.Black
            ' IsInitialized is flipped before and after the birthday is set, so it holds the
            ' opposite value only while TxtBirthday changes. An exception in between leaves it
            ' flipped.
            Frm.IsInitialized = Not Frm.IsInitialized
            If Not PatientPara(PatientNames.Birthday).Value = 0 Then
                ' The birthday is packed as year * 65536 + month * 256 + day. For example,
                ' 129762057 unpacks to year 1980, month 3, day 9. A value of 0 means unset and
                ' shows an empty box.
                Frm.TxtBirthday.Text = DateSerial(PatientPara(PatientNames.Birthday).Value \ 65536, (PatientPara(PatientNames.Birthday).Value \ 256) And 255, (PatientPara(PatientNames.Birthday).Value) And 255).ToShortDateString
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.TxtBirthday.ForeColor = Color.Black
            Frm.IsInitialized = Not Frm.IsInitialized
            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value
            Frm.TxtPhone.ForeColor = Color.Black
            ' A unit value of 0 selects kg or cm; any other value selects lb or in.
            If UnitWeight = 0 Then
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"
            Else
                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"
            End If
            If UnitHeight = 0 Then
                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"
            Else
                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"
            End If
            If Not PatientPara(PatientNames.Weight).Value = 0 Then
                If UnitWeight = 1 Then
                    ' Value / Convert gives kg, and the factor 2.204623 converts kg to lb. For
                    ' example, a value of 805 with Convert 10 gives 80.5 kg, shown as 177.5 lb.
                    Frm.TxtWeight.Text = Format(2.204623 * PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If
            Frm.TxtWeight.ForeColor = Color.Black
            If Not PatientPara(PatientNames.Height).Value = 0 Then
                If UnitHeight = 1 Then
                    ' Inches are cm * 0.393701 rounded to a whole number; 180 cm shows as 71.
                    Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If
            Frm.TxtHeight.ForeColor = Color.Black
            ' A blood pressure value of 0 means unset, so the box is left empty.
            If Not PatientPara(PatientNames.BPdias).Value = 0 Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If
            Frm.TxtMin.ForeColor = Color.Black
            If Not PatientPara(PatientNames.BPsys).Value = 0 Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""
            End If
            Frm.TxtMax.ForeColor = Color.Black
            ' An empty box here means the stored value was 0. The extra height test keeps the
            ' division below away from zero.
            If (Not Frm.TxtWeight.Text = "") And (Not Frm.TxtHeight.Text = "") Then
                If Not PatientPara(PatientNames.Height).Value = 0 Then
                    BMISquare = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                    BMIMan = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert
                    ' PatientPara(PatientNames.Weight) is stored in kg and PatientPara(PatientNames.Height) in cm, whatever unit is shown.
                    ' BMI is kg / m², e.g. 80.5 kg and 180 cm give 80.5 / 1.8² = 24.8.
                    BMIMan = BMIMan / 100
                    Frm.LblBMIValue.Visible = True
                    Frm.LblBMIValue.Text = Format(BMISquare / (BMIMan ^ 2), "0.0")
                End If
            End If
            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value
            Frm.TxtComment.ForeColor = Color.Black

            'Sets the position of the Panels
            Step_Renamed = Frm.PnlStartPressure.Top - Frm.PnlMode.Top - Frm.PnlMode.Height 'Distance Pos between Panels
            n = Frm.PnlStartPressure.Top
            ' Mode 1 stacks the min and max panels, mode 2 only the min panel. Mode 0 adds none,
            ' so the serial and version panels follow directly below the start pressure panel.
            If DevicePara(ParaNames.Mode).Value = 1 Then
                n = n + Step_Renamed + Frm.PnlStartPressure.Height
                Frm.PnlMinPressure.Top = n
                n = n + Step_Renamed + Frm.PnlStartPressure.Height
                Frm.PnlMaxPressure.Top = n
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                n = n + Step_Renamed + Frm.PnlStartPressure.Height
                Frm.PnlMinPressure.Top = n
            End If

            'Sets the Pressure Labels
            If DevicePara(ParaNames.Mode).Value = 0 Then
                ' Each shown pressure is Value / Convert followed by the unit text of that
                ' parameter.
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressCPAP).Value / DevicePara(ParaNames.PressCPAP).Convert & " " & DevicePara(ParaNames.PressCPAP).Unit
            ElseIf DevicePara(ParaNames.Mode).Value = 1 Then
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.StartPress).Value / DevicePara(ParaNames.StartPress).Convert & " " & DevicePara(ParaNames.StartPress).Unit
                Frm.LblMaxPressureValue.Text = DevicePara(ParaNames.MaxPress).Value / DevicePara(ParaNames.MaxPress).Convert & " " & DevicePara(ParaNames.MaxPress).Unit
                Frm.LblMinPressureValue.Text = DevicePara(ParaNames.MinPress).Value / DevicePara(ParaNames.MinPress).Convert & " " & DevicePara(ParaNames.MinPress).Unit
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressFlex).Value / DevicePara(ParaNames.PressFlex).Convert & " " & DevicePara(ParaNames.PressFlex).Unit
                Frm.LblMinPressureValue.Text = DevicePara(ParaNames.FlexLevel).Value / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit
            End If
            ' A Mode value outside 0 to 2 leaves the captions and panel visibility as they were.
            If DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblModeValue.Text = "CPAP"
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
            ElseIf DevicePara(ParaNames.Mode).Value = 1 Then
                Frm.LblModeValue.Text = "APAP"
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(23)
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(24)
                Frm.LblMaxPressure.Text = PRFrmMain.PatLng(25)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = True
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblModeValue.Text = "VARIO"
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                Frm.LblMinPressure.Text = "VARIO-Level"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
            End If
            n = n + Step_Renamed + Frm.PnlStartPressure.Height
            Frm.PnlSN.Top = n
            n = n + Step_Renamed + Frm.PnlStartPressure.Height
            Frm.PnlSVersion.Top = n
            ' At most 16 characters of the serial are shown, although SendSerialNumber packs up to
            ' 32.
            Frm.LblSNValue.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
            ' The fractional part is shown as three digits, so 2.5 shows as 2.500 and 2.015 as
            ' 2.015.
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

        Catch Ex As Exception
            ' Exceptions are reported only when Debugvar is set. Otherwise they pass silently and
            ' the form may be only partly filled.
            If Debugvar Then ErrorMessage("WriteValuesOfView(FrmPatient), " & Ex.ToString, "AutoTREND")
        End Try
    End Function
End Class
