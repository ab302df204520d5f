' Extends the BiLevel device class with two jobs for the PRISMA2: writing a changed serial number
' into the outgoing parameter buffer and sending it, and filling the patient form from the stored
' patient and device parameters. SendSerialNumber ends by refreshing the patient and
' times/counters views through prDeviceHandle.WriteValuesofView and then re-identifying the
' device, so the form can show the new serial number. WriteValuesOfView reads Device.PatientPara,
' Device.DevicePara and the Deklarationen unit settings. It converts stored values into display
' units, computes BMI and stacks the lower panels of the form.
Partial Public Class PRISMA2
    Inherits BiLevel

    Public Overrides Function SendSerialNumber()
        Try
            ' IniParaSend runs before any ParaSend slot is filled. The buffer is sent further down
            ' even when the serial number is unchanged.
            prDeviceHandle.IniParaSend()
            Dim k As Long
            Dim i As Long = Deklarationen.ParaNames.SerialNumber
            If (Device.DevicePara(i).Changed = "1") Then
                ' The serial number occupies the 32 slots 113 through 144, one character code per
                ' slot. A value such as "AB12" fills four slots and the other 28 are padded with
                ' 0. Characters past the 32nd are dropped.
                k = 113
                Dim SerialValue As String = Device.DevicePara(i).Value
                Do While k < 145
                    If Len(SerialValue) > 0 Then
                        ParaSend(k) = Asc(Left(SerialValue, 1))
                        SerialValue = Mid(SerialValue, 2)
                    Else
                        ParaSend(k) = 0
                    End If
                    k += 1
                Loop
            End If
            prDeviceHandle.SendParameters(False, True)
            ' The flag is cleared after the send, whether or not it was set, so the next call
            ' sends the serial number again only if it is marked changed.
            Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Changed = 0
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
            Me.identifyDevice()
        Catch ex As Exception
            ' A failure is logged and swallowed, so the steps after the failing call, such as the
            ' view refresh or identifyDevice, are skipped.
            log.Error("error in Method SendSerialNumber", ex)
        End Try
    End Function

    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient)
        Try
            Dim ScreenTop, ScreenStartTop As Integer
            Frm.TxtPatID.Text = Device.PatientPara(PatientNames.ID).Value
            Frm.TxtPatID.ForeColor = Color.Black
            Frm.TxtLName.Text = Device.PatientPara(PatientNames.LastName).Value
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtFName.Text = Device.PatientPara(PatientNames.FirstName).Value
            Frm.TxtFName.ForeColor = Color.Black
            ' A sex code of 1 selects male and 2 selects female. Any other code clears both
            ' buttons.
            If Device.PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf Device.PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnFemale.ForeColor = Color.Black
            ' IsInitialized is flipped here and flipped back after the birthday box is written, so
            ' its value afterward is the same as before.
            Frm.IsInitialized = Not Frm.IsInitialized
            ' The birthday is packed with the year above bit 16, the month in bits 8 to 15 and the
            ' day in the low 8 bits. A zero value means no birthday and leaves the box empty.
            If Device.PatientPara(PatientNames.Birthday).Value <> 0 Then
                Dim temp As Date
                temp = DateSerial(Device.PatientPara(PatientNames.Birthday).Value \ 65536, (Device.PatientPara(PatientNames.Birthday).Value \ 256) And 255, (Device.PatientPara(PatientNames.Birthday).Value) And 255)
                Frm.TxtBirthday.Text = temp.ToShortDateString
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.TxtBirthday.ForeColor = Color.Black
            Frm.IsInitialized = Not Frm.IsInitialized
            Frm.TxtStreet.Text = Device.PatientPara(PatientNames.Street).Value
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtCity.Text = Device.PatientPara(PatientNames.City).Value
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtZipCode.Text = Device.PatientPara(PatientNames.Zip).Value
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtPhone.Text = Device.PatientPara(PatientNames.Phone).Value
            Frm.TxtPhone.ForeColor = Color.Black
            ' A unit setting of 0 selects kg or cm for the radio buttons and labels.
            If Deklarationen.UnitWeight = 0 Then
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"
            Else
                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"
            End If
            If Deklarationen.UnitHeight = 0 Then
                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"
            Else
                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"
            End If
            ' The stored weight is divided by its Convert factor and multiplied by 2.204623 for
            ' pounds. With Value 800 and Convert 10, the box shows 80.0 for kg or 176.4 for lb. A
            ' zero weight shows an empty box.
            If Device.PatientPara(PatientNames.Weight).Value <> 0 Then
                If Deklarationen.UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Format(((2.204623 * Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert), "0.0")
                Else
                    Frm.TxtWeight.Text = Format(((Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert), "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If
            Frm.TxtWeight.ForeColor = Color.Black

            If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                If Deklarationen.UnitHeight = 1 Then
                    ' For inches the stored height is multiplied by 0.393701 and rounded to a
                    ' whole number, so 180 shows as 71.
                    Frm.TxtHeight.Text = Math.Round(Device.PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = Device.PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If
            Frm.TxtHeight.ForeColor = Color.Black
            If Device.PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = Device.PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If
            Frm.TxtMin.ForeColor = Color.Black
            If Device.PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = Device.PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""
            End If
            Frm.TxtMax.ForeColor = Color.Black

            ' BMI is shown only when both weight and height boxes are filled, which happens only
            ' when both stored values are nonzero. With weight 800 and Convert 10 (80 kg), and
            ' height 180 and Convert 1 (1.80 m), the result is 80 / 3.24, shown as 24.7.
            Frm.LblBMIValue.Text = ""
            If (Frm.TxtWeight.Text <> "") And (Frm.TxtHeight.Text <> "") Then
                If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim BMIWeight, BMIHeight As Single
                    BMIWeight = (Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert
                    BMIHeight = (Device.PatientPara(PatientNames.Height).Value) / Device.PatientPara(PatientNames.Height).Convert

                    ' stored values are kg and cm, whatever unit is displayed
                    BMIHeight = BMIHeight / 100
                    Frm.LblBMIValue.Visible = True
                    Frm.LblBMIValue.Text = Format(BMIWeight / (BMIHeight ^ 2), "0.0")
                End If
            End If
            Frm.TxtInsurance.Text = Device.PatientPara(PatientNames.Insurance).Value
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtGP.Text = Device.PatientPara(PatientNames.Physician).Value
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtComment.Text = Device.PatientPara(PatientNames.Comment).Value
            Frm.TxtComment.ForeColor = Color.Black
            ' ScreenTop is the vertical gap between the bottom of PnlMode and the top of
            ' PnlStartPressure. The panels below are stacked with that same gap.
            ScreenTop = Frm.PnlStartPressure.Top - Frm.PnlMode.Top - Frm.PnlMode.Height
            ScreenStartTop = Frm.PnlStartPressure.Top

            Frm.LblStartPressureValue.Text = (Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert) & " " & Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Unit
            Frm.LblMinPressureValue.Text = (Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert) & " " & Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Unit
            ScreenStartTop = ScreenStartTop + ScreenTop + Frm.PnlStartPressure.Height

            ' Only modes 3, 4 and 5 set the mode name and pressure captions. For any other mode
            ' these labels keep their earlier text.
            If Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 3 Then
                Frm.LblModeValue.Text = "Bilevel S"
                Frm.LblStartPressure.Text = Deklarationen.PRFrmMain.PatLng(42)
                Frm.LblMinPressure.Text = Deklarationen.PRFrmMain.PatLng(43)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
            ElseIf Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 4 Then
                Frm.LblModeValue.Text = "Bilevel ST"
                Frm.LblStartPressure.Text = Deklarationen.PRFrmMain.PatLng(42)
                Frm.LblMinPressure.Text = Deklarationen.PRFrmMain.PatLng(43)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
            ElseIf Device.DevicePara(Deklarationen.ParaNames.Mode).Value = 5 Then
                Frm.LblModeValue.Text = "Bilevel T"
                Frm.LblStartPressure.Text = Deklarationen.PRFrmMain.PatLng(42)
                Frm.LblMinPressure.Text = Deklarationen.PRFrmMain.PatLng(43)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
            End If
            ' PnlSN and PnlSVersion are placed one gap apart below the start- and min-pressure
            ' panels. With PnlMode at top 10 and height 30, PnlStartPressure at top 50, and each
            ' panel 30 high, PnlSN lands at 130 and PnlSVersion at 170.
            ScreenStartTop = ScreenStartTop + ScreenTop + Frm.PnlMinPressure.Height
            Frm.PnlSN.Top = ScreenStartTop
            ScreenStartTop = ScreenStartTop + ScreenTop + Frm.PnlSN.Height
            Frm.PnlSVersion.Top = ScreenStartTop
            ' Only the first 16 characters of the serial number are shown, with surrounding spaces
            ' trimmed.
            Frm.LblSNValue.Text = Trim(Left(Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value, 16))
            ' The version is shown as the whole part, a dot and the fraction as three digits, so
            ' 2.05 becomes "2.050".
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
        Catch ex As Exception
            ' Errors are shown only when Debugvar is set and are otherwise swallowed. Controls
            ' after the failing step keep whatever they showed before.
            If Debugvar = True Then
                Call ErrorMessage("WriteValuesOfView(FrmPatient), " + ex.ToString, "AutoTREND")
            End If
        End Try
    End Function

End Class
