' Fills the patient form from the stored patient and device parameters, reading each entry's
' Value, dividing by its Convert factor where scaled, and turning it into text for the matching
' control. Patient fields come first: birthday is unpacked from one integer, weight and height are
' shown in the units chosen in Deklarationen, and BMI is worked out from the stored metric values.
' The device tab is then laid out by the Mode parameter, which decides which pressure panels are
' shown, where they sit and which labels they carry. Option Strict Off lets Values be assigned to
' Text and used in arithmetic without explicit conversions.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.DateAndTime


Partial Public Class AutoCPAP
    Inherits Device

#Region "Declarations"

#End Region

#Region "Write Values of View"

    ''' <summary>
    ''' Each patient text control gets its value and has its colour reset to black; zero numeric
    ''' values are shown as empty boxes rather than "0".
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient)

        Dim PnlTopFirstLine, PnlTopFurtherLine As Integer
        Dim Weight, Height As Single

        Try

            'Patient Tab
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value
            Frm.TxtPatID.ForeColor = System.Drawing.Color.Black

            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value
            Frm.TxtLName.ForeColor = System.Drawing.Color.Black

            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value
            Frm.TxtFName.ForeColor = System.Drawing.Color.Black

            ' A Sex value of 1 selects male and 2 selects female; any other value clears both
            ' buttons, so no sex is shown.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If
            Frm.RBtnMale.ForeColor = System.Drawing.Color.Black
            Frm.RBtnFemale.ForeColor = System.Drawing.Color.Black

            ' IsInitialized is inverted before the birthday text is written and inverted back
            ' after, so it ends in its starting state; anything reading it while the text changes
            ' sees the opposite value.
            Frm.IsInitialized = (Not Frm.IsInitialized)
            If (PatientPara(PatientNames.Birthday).Value <> 0) Then
                ' The birthday is packed as year * 65536 + month * 256 + day, e.g. 17 May 1980 is
                ' 129762577, which gives year 1980, month (506885 And 255) = 5 and day (129762577
                ' And 255) = 17; zero means no birthday and leaves the box empty.
                Frm.TxtBirthday.Text = DateSerial(PatientPara(PatientNames.Birthday).Value \ 65536, _
                                                (PatientPara(PatientNames.Birthday).Value \ 256) And 255, _
                                                PatientPara(PatientNames.Birthday).Value And 255).ToShortDateString()
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.TxtBirthday.ForeColor = System.Drawing.Color.Black
            Frm.IsInitialized = (Not Frm.IsInitialized)

            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value
            Frm.TxtStreet.ForeColor = System.Drawing.Color.Black

            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value
            Frm.TxtCity.ForeColor = System.Drawing.Color.Black

            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value
            Frm.TxtZipCode.ForeColor = System.Drawing.Color.Black

            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value
            Frm.TxtPhone.ForeColor = System.Drawing.Color.Black

            ' The unit settings only choose the radio buttons, unit labels and displayed numbers;
            ' the stored patient values stay metric.
            If (Deklarationen.UnitWeight = 0) Then
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"
            Else
                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"
            End If
            If (Deklarationen.UnitHeight = 0) Then
                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"
            Else
                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"
            End If
            ' Weight is Value / Convert in kilograms; for pounds it is multiplied by 2.204623,
            ' e.g. Value 750 with Convert 10 gives "75.0" kg or "165.3" lb.
            If (PatientPara(PatientNames.Weight).Value <> 0) Then
                If (Deklarationen.UnitWeight = 1) Then
                    Frm.TxtWeight.Text = Format(2.204623 * PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format((PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert), "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If
            Frm.TxtWeight.ForeColor = System.Drawing.Color.Black

            ' Height is shown as the stored Value without dividing by Convert; for inches it is
            ' multiplied by 0.393701 and rounded to whole numbers, e.g. 180 gives 71.
            If (PatientPara(PatientNames.Height).Value <> 0) Then
                If (Deklarationen.UnitHeight = 1) Then
                    Frm.TxtHeight.Text = System.Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If
            Frm.TxtHeight.ForeColor = System.Drawing.Color.Black

            ' Diastolic pressure goes into the Min box and systolic into the Max box, each empty
            ' when zero.
            If (PatientPara(PatientNames.BPdias).Value <> 0) Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If
            Frm.TxtMin.ForeColor = System.Drawing.Color.Black
            If (PatientPara(PatientNames.BPsys).Value <> 0) Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""
            End If
            Frm.TxtMax.ForeColor = System.Drawing.Color.Black

            'BMI
            If (Frm.TxtWeight.Text <> "") And (Frm.TxtHeight.Text <> "") Then
                If (PatientPara(PatientNames.Height).Value <> 0) Then
                    Weight = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                    Height = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert

                    Height = Height / 100

                    Frm.LblBMIValue.Visible = True
                    Frm.LblBMIValue.Text = Format(Weight / (Height ^ 2), "0.0")
                End If
            End If

            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value
            Frm.TxtInsurance.ForeColor = System.Drawing.Color.Black

            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value
            Frm.TxtGP.ForeColor = System.Drawing.Color.Black

            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value
            Frm.TxtComment.ForeColor = System.Drawing.Color.Black

            'Device Tab
            'Panelpositionen
            PnlTopFirstLine = Frm.PnlStartPressure.Top - Frm.PnlMode.Top - Frm.PnlMode.Height
            PnlTopFurtherLine = Frm.PnlStartPressure.Top
            If (DevicePara(ParaNames.Mode).Value = 1) Then 'APAP
                PnlTopFurtherLine += PnlTopFirstLine + Frm.PnlStartPressure.Height
                Frm.PnlMinPressure.Top = PnlTopFurtherLine
                PnlTopFurtherLine += PnlTopFirstLine + Frm.PnlStartPressure.Height
                Frm.PnlMaxPressure.Top = PnlTopFurtherLine
            ElseIf (DevicePara(ParaNames.Mode).Value = 2) Then 'Flex
                PnlTopFurtherLine += PnlTopFirstLine + Frm.PnlStartPressure.Height
                Frm.PnlMinPressure.Top = PnlTopFurtherLine
            End If

            ' Each pressure label shows Value / Convert followed by the parameter's unit; in FLEX
            ' mode the Min panel shows the flex level instead of a pressure.
            If (DevicePara(ParaNames.Mode).Value = 0) Then 'CPAP
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressCPAP).Value / DevicePara(ParaNames.PressCPAP).Convert & " " _
                    & DevicePara(ParaNames.PressCPAP).Unit
            ElseIf (DevicePara(ParaNames.Mode).Value = 1) Then 'APAP
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.StartPress).Value / DevicePara(ParaNames.StartPress).Convert & " " _
                    & DevicePara(ParaNames.StartPress).Unit
                Frm.LblMaxPressureValue.Text = DevicePara(ParaNames.MaxPress).Value / DevicePara(ParaNames.MaxPress).Convert & " " _
                    & DevicePara(ParaNames.MaxPress).Unit
                Frm.LblMinPressureValue.Text = DevicePara(ParaNames.MinPress).Value / DevicePara(ParaNames.MinPress).Convert & " " _
                    & DevicePara(ParaNames.MinPress).Unit
            ElseIf (DevicePara(ParaNames.Mode).Value = 2) Then 'FLEX
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressFlex).Value / DevicePara(ParaNames.PressFlex).Convert & " " _
                    & DevicePara(ParaNames.PressFlex).Unit
                Frm.LblMinPressureValue.Text = DevicePara(ParaNames.FlexLevel).Value / DevicePara(ParaNames.FlexLevel).Convert & " " _
                    & DevicePara(ParaNames.FlexLevel).Unit
            End If

            ' Captions come from the language tables by index; a Mode other than 0, 1 or 2 leaves
            ' mode text, captions and panel visibility unchanged.
            If (DevicePara(ParaNames.Mode).Value = 0) Then 'CPAP
                Frm.LblModeValue.Text = "CPAP"
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
            ElseIf (DevicePara(ParaNames.Mode).Value = 1) Then 'APAP
                Frm.LblModeValue.Text = "APAP"
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(23)
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(24)
                Frm.LblMaxPressure.Text = PRFrmMain.PatLng(25)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = True
            ElseIf (DevicePara(ParaNames.Mode).Value = 2) Then  'FLEX
                Frm.LblModeValue.Text = "FLEX"
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                Frm.LblMinPressure.Text = PRFrmMain.DeviceLng(53)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
            End If

            ' Serial number and software version panels follow the last pressure row placed above,
            ' so they move up when fewer pressure panels are shown.
            PnlTopFurtherLine += PnlTopFirstLine + Frm.PnlStartPressure.Height
            Frm.PnlSN.Top = PnlTopFurtherLine
            PnlTopFurtherLine += PnlTopFirstLine + Frm.PnlStartPressure.Height
            Frm.PnlSVersion.Top = PnlTopFurtherLine
            ' Only the first 16 characters of the serial number are shown, with surrounding spaces
            ' removed.
            Frm.LblSNValue.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
            ' The version is split into whole part and three-digit fraction, e.g. 2.015 gives
            ' "2.015" and 1.5 gives "1.500".
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

        Catch ex As Exception
            ' Any exception stops filling the remaining controls; it is reported only when
            ' Debugvar is set and otherwise ignored.
            If (Debugvar = True) Then ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try

    End Function

#End Region

End Class
