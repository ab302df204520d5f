' Fills the patient form with the stored patient record and a few device settings, turning packed
' or scaled values into display text. Each field is read by enum index from Device.PatientPara or
' Device.DevicePara, formatted, and written to its control, and the control's text colour is set
' to black. Weight, height and BMI depend on UnitWeight, UnitHeight and each parameter's Convert
' divisor. The ventilation mode decides which pressure panels show, and the panels below them are
' restacked at a fixed spacing.
Option Strict Off
Option Explicit On

Partial Public Class PointS20
    Inherits MonoLevel
    ''' <summary>
    ''' No return value is assigned, so callers always receive Nothing.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient) As Object
        Try
            Dim XPos As Integer
            Dim DifferencePos As Integer
            Dim Weight As Single
            Dim Height As Single
            Dim PressUnit As String

            With Frm
                .TxtPatID.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.ID).Value)
                .TxtPatID.ForeColor = System.Drawing.Color.Black
                .TxtLName.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.LastName).Value)
                .TxtLName.ForeColor = System.Drawing.Color.Black
                .TxtFName.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.FirstName).Value)
                .TxtFName.ForeColor = System.Drawing.Color.Black
                ' A sex code of 1 selects male and 2 selects female. Any other code clears both
                ' radio buttons.
                If Device.PatientPara(Deklarationen.PatientNames.Sex).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf Device.PatientPara(Deklarationen.PatientNames.Sex).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If
                .RBtnMale.ForeColor = System.Drawing.Color.Black
                .RBtnFemale.ForeColor = System.Drawing.Color.Black
                ' This flag is inverted here and inverted back after the birthday text is set, so
                ' it is flipped only while TxtBirthday changes.
                .IsInitialized = Not .IsInitialized
                If Device.PatientPara(Deklarationen.PatientNames.Birthday).Value <> 0 Then
                    ' The birthday is packed with the year above bit 16, the month in bits 8 to 15
                    ' and the day in the low byte. Integer division binds tighter than And. For
                    ' example, 129434382 gives year 1975, month (129434382 \ 256) And 255 = 3 and
                    ' day 14.
                    .TxtBirthday.Text = DateSerial(CInt(Device.PatientPara(Deklarationen.PatientNames.Birthday).Value \ &H10000), CInt(Device.PatientPara(Deklarationen.PatientNames.Birthday).Value \ 256 And 255), CInt(Device.PatientPara(Deklarationen.PatientNames.Birthday).Value And 255)).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                .TxtBirthday.ForeColor = System.Drawing.Color.Black
                .IsInitialized = Not .IsInitialized
                .TxtStreet.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.Street).Value)
                .TxtStreet.ForeColor = System.Drawing.Color.Black
                .TxtCity.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.City).Value)
                .TxtCity.ForeColor = System.Drawing.Color.Black
                .TxtZipCode.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.Zip).Value)
                .TxtZipCode.ForeColor = System.Drawing.Color.Black
                .TxtPhone.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.Phone).Value)
                .TxtPhone.ForeColor = System.Drawing.Color.Black

                ' A UnitWeight of 0 means kilograms. Any other value is treated as pounds, and
                ' UnitHeight below follows the same rule.
                If UnitWeight = 0 Then
                    .RBtnKg.Checked = True
                    .RBtnLb.Checked = False
                    .LblWeightUnit.Text = "kg"
                Else
                    .RBtnKg.Checked = False
                    .RBtnLb.Checked = True
                    .LblWeightUnit.Text = "lb"
                End If

                If UnitHeight = 0 Then
                    .RBtnCm.Checked = True
                    .RBtnIn.Checked = False
                    .LblHeightUnit.Text = "cm"
                Else
                    .RBtnCm.Checked = False
                    .RBtnIn.Checked = True
                    .LblHeightUnit.Text = "in"
                End If

                If Device.PatientPara(Deklarationen.PatientNames.Weight).Value <> 0 Then
                    If UnitWeight = 1 Then
                        ' The stored value divided by Convert gives kilograms. Pounds multiply
                        ' that by 2.204623. With Value 750 and Convert 10 this shows 75.0 kg or
                        ' 165.3 lb. A zero value leaves the box blank.
                        .TxtWeight.Text = Format((2.204623 * Device.PatientPara(Deklarationen.PatientNames.Weight).Value / Device.PatientPara(Deklarationen.PatientNames.Weight).Convert), "0.0")
                    Else
                        .TxtWeight.Text = Format((Device.PatientPara(Deklarationen.PatientNames.Weight).Value / Device.PatientPara(Deklarationen.PatientNames.Weight).Convert), "0.0")
                    End If
                Else
                    .TxtWeight.Text = ""
                End If
                .TxtWeight.ForeColor = System.Drawing.Color.Black
                If Device.PatientPara(Deklarationen.PatientNames.Height).Value <> 0 Then
                    If UnitHeight = 1 Then
                        ' Inches are the stored height times 0.393701, rounded to a whole number,
                        ' so 180 shows as 71. The cm branch shows the stored value unchanged.
                        .TxtHeight.Text = System.Math.Round(Device.PatientPara(Deklarationen.PatientNames.Height).Value * 0.393701, 0)
                    Else
                        .TxtHeight.Text = Device.PatientPara(Deklarationen.PatientNames.Height).Value
                    End If
                Else
                    .TxtHeight.Text = ""
                End If
                .TxtHeight.ForeColor = System.Drawing.Color.Black
                ' A zero blood-pressure value is shown as an empty box rather than as 0, and the
                ' systolic value below is handled the same way.
                If Device.PatientPara(Deklarationen.PatientNames.BPdias).Value <> 0 Then
                    .TxtMin.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.BPdias).Value)
                Else
                    .TxtMin.Text = ""
                End If
                .TxtMin.ForeColor = System.Drawing.Color.Black
                If Device.PatientPara(Deklarationen.PatientNames.BPsys).Value <> 0 Then
                    .TxtMax.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.BPsys).Value)
                Else
                    .TxtMax.Text = ""
                End If
                .TxtMax.ForeColor = System.Drawing.Color.Black

                .LblBMIValue.Text = ""
                ' BMI is computed only when both weight and height text is present, and the height
                ' check keeps the divisor non-zero.
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    If Device.PatientPara(Deklarationen.PatientNames.Height).Value <> 0 Then
                        Weight = Device.PatientPara(Deklarationen.PatientNames.Weight).Value / Device.PatientPara(Deklarationen.PatientNames.Weight).Convert
                        Height = Device.PatientPara(Deklarationen.PatientNames.Height).Value / Device.PatientPara(Deklarationen.PatientNames.Height).Convert
                        Height = Height / 100 ' in m umrechnen
                        .LblBMIValue.Visible = True
                        ' BMI is kilograms over metres squared. With 75 kg and 1.80 m this is 75 /
                        ' 3.24, which is about 23.15 and shows as 23.1.
                        .LblBMIValue.Text = Format((Weight / Height ^ 2), "0.0")
                    End If
                End If

                .TxtInsurance.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.Insurance).Value)
                .TxtInsurance.ForeColor = System.Drawing.Color.Black
                .TxtGP.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.Physician).Value)
                .TxtGP.ForeColor = System.Drawing.Color.Black
                .TxtComment.Text = CStr(Device.PatientPara(Deklarationen.PatientNames.Comment).Value)
                .TxtComment.ForeColor = System.Drawing.Color.Black
                ' The gap between the bottom of the mode panel and the top of the start-pressure
                ' panel becomes the spacing used to stack every later panel.
                DifferencePos = .PnlStartPressure.Top - .PnlMode.Top - .PnlMode.Height
                XPos = .PnlStartPressure.Top
                ' The unit text comes from the saved PressureUnit setting on prDeviceHandle, not
                ' from Device.
                PressUnit = gui.ViewUtils.getUnitString(prDeviceHandle.devicePara(ParaNames.PressureUnit).Saved)
                ' Mode 0 shows the single CPAP pressure. Any other mode shows the inspiratory and
                ' expiratory pressures as start and minimum.
                If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                    .LblStartPressureValue.Text = CStr(Device.DevicePara(ParaNames.PressCPAP).Value / Device.DevicePara(ParaNames.PressCPAP).Convert & " " & PressUnit)
                Else
                    .LblStartPressureValue.Text = CStr(Device.DevicePara(ParaNames.PressureInsp).Value / Device.DevicePara(ParaNames.PressureInsp).Convert & " " & PressUnit)
                    .LblMinPressureValue.Text = CStr(Device.DevicePara(ParaNames.PressureExsp).Value / Device.DevicePara(ParaNames.PressureExsp).Convert & " " & PressUnit)
                End If
                ' In modes other than 0, the minimum-pressure panel moves one row below the
                ' start-pressure panel.
                If Not Device.DevicePara(ParaNames.Mode).Value = 0 Then
                    XPos = XPos + DifferencePos + .PnlStartPressure.Height
                    .PnlMinPressure.Top = XPos
                End If
                ' Only modes 0 and 3 set the mode text, labels and panel visibility. Other modes
                ' leave those controls as they were.
                If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                    .LblModeValue.Text = "CPAP"
                    .LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                    .PnlMinPressure.Visible = False
                    .PnlMaxPressure.Visible = False
                ElseIf Device.DevicePara(ParaNames.Mode).Value = 3 Then
                    .LblModeValue.Text = "Bilevel S"
                    .LblStartPressure.Text = PRFrmMain.PatLng(42)
                    .LblMinPressure.Text = PRFrmMain.PatLng(43)
                    .PnlMinPressure.Visible = True
                    .PnlMaxPressure.Visible = False
                End If
                ' The serial-number and version panels take the next two rows. Every row is
                ' PnlStartPressure.Height plus the gap, so in mode 0 they sit one row higher than
                ' in other modes.
                XPos = XPos + DifferencePos + .PnlStartPressure.Height
                .PnlSN.Top = XPos
                XPos = XPos + DifferencePos + .PnlStartPressure.Height
                .PnlSVersion.Top = XPos
                ' The serial number is cut to its first 16 characters, and then surrounding spaces
                ' are trimmed.
                .LblSNValue.Text = Trim(Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                ' The version prints as its integer part, then a dot, then the fraction times 1000
                ' in three digits. For example, 2.015 shows as 2.015 and 3.5 shows as 3.500.
                .LblSVersionValue.Text = CStr(Int(PrSWVersion)) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            End With
        Catch ex As Exception
            ' A failure stops the fill partway, so controls after the failing line keep their old
            ' values. A message appears only when Debugvar is set.
            If Debugvar Then ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function
End Class
