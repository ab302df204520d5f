' Fills the patient form from the device's stored patient parameters and shows a summary of the
' device settings. Patient values are read from Device.PatientPara, converted to the units chosen
' in Deklarationen, and written to the text boxes with black text. A BMI is derived from the
' stored metric weight and height. The device section reads the mode from Device.DevicePara, and
' that mode decides which pressure labels are filled, which panels are shown and how far down the
' serial number and version panels are placed.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports ObdeRa.Deklarationen
Imports ObdeRa.gui
Imports Localization
Imports Tools.IO
Imports DateAndTimeValues


Partial Public Class PointCPAP

    Inherits MonoLevel

    ''' <summary>
    ''' Writes every value in one pass and has no return statement, so it returns Nothing. Any
    ''' exception ends the fill partway through, leaving the controls after the failing one
    ''' unchanged.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient) As Object

        Try

            '*** Patientenparameter start ***
            Frm.TxtPatID.Text = Device.PatientPara(PatNames.PatID).Value
            Frm.TxtPatID.ForeColor = Color.Black
            Frm.TxtLName.Text = Device.PatientPara(PatNames.LName).Value
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtFName.Text = Device.PatientPara(PatNames.FName).Value
            Frm.TxtFName.ForeColor = Color.Black

            ' A stored 1 selects male and 2 selects female. Any other value clears both buttons so
            ' that no sex is shown.
            Select Case Device.PatientPara(PatNames.Sex).Value
                Case 1
                    Frm.RBtnMale.Checked = True
                Case 2
                    Frm.RBtnFemale.Checked = True
                Case Else
                    Frm.RBtnMale.Checked = False
                    Frm.RBtnFemale.Checked = False
            End Select
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnFemale.ForeColor = Color.Black

            ' The flag is inverted before the birthday is written and inverted back afterwards.
            ' Its state on exit is the same as on entry.
            Frm.IsInitialized = Not (Frm.IsInitialized)
            If Device.PatientPara(PatNames.DOB).Value <> 0 Then
                ' The birthday is packed into one integer, with the year above bit 16, the month
                ' in bits 8 to 15 and the day in the low byte. For example, 1980*65536 + 5*256 +
                ' 17 gives 17 May 1980. A stored 0 leaves the field empty.
                Frm.TxtBirthday.Text = DateSerial(CInt(Device.PatientPara(PatNames.DOB).Value \ 65536), _
                                               CInt((Device.PatientPara(PatNames.DOB).Value \ 256) And 255), _
                                                CInt(Device.PatientPara(PatNames.DOB).Value And 255)).ToShortDateString
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.TxtBirthday.ForeColor = Color.Black

            Frm.IsInitialized = Not (Frm.IsInitialized)
            Frm.TxtStreet.Text = Device.PatientPara(PatNames.Street).Value
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtCity.Text = Device.PatientPara(PatNames.City).Value
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtZipCode.Text = Device.PatientPara(PatNames.ZipCode).Value
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtPhone.Text = Device.PatientPara(PatNames.Phone).Value
            Frm.TxtPhone.ForeColor = Color.Black

            ' The radio buttons and unit labels follow the global unit settings rather than
            ' anything stored for the patient.
            If Deklarationen.UnitWeight = Units.METRIC Then
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"
            Else
                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"
            End If
            If Deklarationen.UnitHeight = Units.METRIC Then
                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"
            Else
                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"
            End If

            If Device.PatientPara(PatNames.Weight).Value <> 0 Then
                ' The weight is scaled by Convert, and imperial display also multiplies by
                ' 2.204623. For example, a Value of 800 with a Convert of 10 shows 80.0, or 176.4
                ' in imperial.
                If (Deklarationen.UnitWeight = Units.IMPERIAL) Then Frm.TxtWeight.Text = Format(2.204623 * Device.PatientPara(PatNames.Weight).Value / Device.PatientPara(PatNames.Weight).Convert, "0.0") Else _
                                                         Frm.TxtWeight.Text = Format(Device.PatientPara(PatNames.Weight).Value / Device.PatientPara(PatNames.Weight).Convert, "0.0")
            Else
                Frm.TxtWeight.Text = ""
            End If
            Frm.TxtWeight.ForeColor = Color.Black

            If Device.PatientPara(PatNames.Height).Value <> 0 Then
                ' In imperial mode the raw Value is multiplied by 0.393701 without using Convert
                ' and rounded to whole units, so 180 shows 71. In metric mode the raw Value is
                ' shown as stored.
                If (UnitHeight = Units.IMPERIAL) Then Frm.TxtHeight.Text = Math.Round((Device.PatientPara(PatNames.Height).Value * 0.393701), 0) Else _
                                                        Frm.TxtHeight.Text = Device.PatientPara(PatNames.Height).Value
            Else
                Frm.TxtHeight.Text = ""
            End If
            Frm.TxtHeight.ForeColor = Color.Black

            ' A pressure limit of zero is shown as an empty box rather than "0".
            If Device.PatientPara(PatNames.PMin).Value <> 0 Then Frm.TxtMin.Text = Device.PatientPara(PatNames.PMin).Value Else Frm.TxtMin.Text = ""
            Frm.TxtMin.ForeColor = Color.Black
            If Device.PatientPara(PatNames.PMax).Value <> 0 Then Frm.TxtMax.Text = Device.PatientPara(PatNames.PMax).Value Else Frm.TxtMax.Text = ""
            Frm.TxtMax.ForeColor = Color.Black

            '*** calculation of BMI ***
            If Not (Frm.TxtWeight.Text = "") And Not (Frm.TxtHeight.Text = "") Then
                ' BMI is kg / m² from the stored metric values, whatever unit is displayed. For
                ' example, 80 kg and 180 cm give 80 / 1.8² = 24.7. The label is made visible
                ' here and cleared when weight or height is missing.
                If Device.PatientPara(PatNames.Height).Value <> 0 Then
                    Dim Weight As Single
                    Dim Height As Single
                    Weight = Device.PatientPara(PatNames.Weight).Value / Device.PatientPara(PatNames.Weight).Convert
                    Height = Device.PatientPara(PatNames.Height).Value / Device.PatientPara(PatNames.Height).Convert
                    Height = Height / 100
                    Frm.LblBMIValue.Visible = True
                    Frm.LblBMIValue.Text = Format((Weight / (Height ^ 2)), "0.0")
                End If
            Else
                Frm.LblBMIValue.Text = ""
            End If

            Frm.TxtInsurance.Text = Device.PatientPara(PatNames.Insurance).Value
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtGP.Text = Device.PatientPara(PatNames.PCP).Value
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtComment.Text = Device.PatientPara(PatNames.Note).Value
            Frm.TxtComment.ForeColor = Color.Black
            '*** Patientenparameter end ***

            '*** Geraeteparameter start ***
            Dim distance As Integer = Frm.PnlStartPressure.Top - Frm.PnlMode.Top - Frm.PnlMode.Height
            Dim Positionlabel As Integer = Frm.PnlStartPressure.Top

            ' In mode 2 the min-pressure panel is moved one row below the start-pressure panel,
            ' which also pushes the rows that follow down by one step.
            If Device.DevicePara(ParaNames.Mode).Value = 2 Then
                Positionlabel = Positionlabel + distance + Frm.PnlStartPressure.Height
                Frm.PnlMinPressure.Top = Positionlabel
            End If

            ' The pressure unit is read through prDeviceHandle rather than Device. It is
            ' late-bound, and its Saved value chooses the unit text appended to the pressure
            ' values.
            Dim PressureUnitPara As Object = prDeviceHandle.devicePara(ParaNames.PressureUnit)
            ' nachdem das Objekt über prDeviceHandle initialisiert wurde,
            ' kann es als eigenständiges Objekt benutzt werden
            Dim unitString As String = ViewUtils.getUnitString(PressureUnitPara.Saved)
            ' Only modes 0 and 2 are handled. For any other mode the pressure and mode labels keep
            ' their previous text, and the panels keep their previous visibility.
            If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblStartPressureValue.Text = Device.DevicePara(ParaNames.PressCPAP).Value / _
                                                 Device.DevicePara(ParaNames.PressCPAP).Convert & " " & _
                                                 unitString
            ElseIf Device.DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblStartPressureValue.Text = Device.DevicePara(ParaNames.PressFlex).Value / _
                                                    Device.DevicePara(ParaNames.PressFlex).Convert & " " & _
                                                    unitString
                ' The flex level takes its unit from the parameter's own Unit and not from the
                ' pressure unit string.
                Frm.LblMinPressureValue.Text = Device.DevicePara(ParaNames.FlexLevel).Value / _
                                                Device.DevicePara(ParaNames.FlexLevel).Convert & " " & _
                                                Device.DevicePara(ParaNames.FlexLevel).Unit
            End If

            If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblModeValue.Text = "CPAP"
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
            ElseIf Device.DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblModeValue.Text = "FLEX"
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                Frm.LblMinPressure.Text = PRFrmMain.DeviceLng(53)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
            End If

            ' The serial number and version rows each sit one step below the previous row. For
            ' example, with the start panel at Top 100, a height of 30 and a gap of 10, mode 2
            ' places min at 140, serial at 180 and version at 220. Mode 0 places serial at 140 and
            ' version at 180.
            Positionlabel = Positionlabel + distance + Frm.PnlStartPressure.Height
            Frm.PnlSN.Top = Positionlabel
            Positionlabel = Positionlabel + distance + Frm.PnlStartPressure.Height
            Frm.PnlSVersion.Top = Positionlabel
            ' At most the first 16 characters of the serial number are shown, with surrounding
            ' spaces removed.
            Frm.LblSNValue.Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
            ' The fractional part of the version is shown as three digits, so 3.5 becomes "3.500".
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & _
                                        "." & _
                                        Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            '*** Geraeteparameter end ***

        Catch ex As Exception
            ' Errors are swallowed. A message appears only when Debugvar is set.
            If Debugvar Then Call ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function


End Class
