' Sends an edited serial number to the device and fills the patient form from the stored patient
' and device parameters. SendSerialNumber packs the serial string into a fixed 32-slot block of
' ParaSend and sends the parameters. It then clears the change flag, refreshes the patient and
' counter views through prDeviceHandle and identifies the device again. WriteValuesOfView turns
' stored values (packed birthday, scaled weight and height, unit settings, mode codes) into
' display text, computes BMI and stacks the mode-dependent panels. Both methods catch every
' exception themselves and return Nothing.
Imports System.Math
Imports Tools.TransformTools
Imports log4net

Partial Public Class MELODY2
    Inherits BiLevel

#Region "DeviceData"

#Region "Communication"

    ''' <summary>
    ''' Any exception is logged, and the steps after the failing one are skipped, so a failed send
    ''' also leaves the views unrefreshed.
    ''' </summary>
    Public Overrides Function SendSerialNumber() As Object
        Try
            ' Called before the loop writes the serial characters into ParaSend.
            prDeviceHandle.IniParaSend()
            Dim Index As Long
            ' Changed is compared with the text "1" here but reset to the number 0 below. When it
            ' is not flagged, the block is not rewritten, yet SendParameters still runs.
            If DevicePara(Deklarationen.ParaNames.SerialNumber).Changed = "1" Then
                Index = 113
                Dim SValue As String = DevicePara(Deklarationen.ParaNames.SerialNumber).Value
                ' Slots 113 through 144 (32 slots) each take the character code of the next
                ' character. Shorter serials are padded with 0 and longer ones are cut after 32
                ' characters, so "AB12" gives 65, 66, 49, 50 followed by 28 zeros.
                Do While Index < 145 '32
                    If Len(SValue) > 0 Then
                        ParaSend(Index) = Asc(Left(SValue, 1))
                        ' Drops the first character; on a one-character string this yields "", so
                        ' later slots are padded.
                        SValue = Mid(SValue, 2) ' Rest des Strings
                    Else
                        ParaSend(Index) = 0
                    End If
                    Index += 1
                Loop
            End If
            prDeviceHandle.SendParameters(False, True)
            ' Cleared only after the send, so the next call does not rewrite the block unless the
            ' serial is edited again.
            DevicePara(Deklarationen.ParaNames.SerialNumber).Changed = 0
            ' The patient and times/counters views are redrawn from the current values before
            ' identifyDevice runs.
            prDeviceHandle.WriteValuesofView(PrFrmPatient)
            prDeviceHandle.WriteValuesofView(PrFrmTimesCounters)
            identifyDevice()
        Catch ex As Exception
            log.Error("error in Method SendSerialNumber", ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads PatientPara and DevicePara, writes text into Frm's controls and resets every filled
    ''' field's colour to black. A failure part way through leaves the remaining fields unchanged.
    ''' </summary>
    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient) As Object

        Dim StepHeight As Integer
        Dim StepTop As Integer
        Dim PSVWeight As Single
        Dim PSVHeight As Single

        Try
            With Frm
                ' Patient ID
                .TxtPatID.Text = CStr(PatientPara(PatientNames.ID).Value)
                .TxtPatID.ForeColor = Color.Black
                ' Patient name
                .TxtLName.Text = CStr(PatientPara(PatientNames.LastName).Value)
                .TxtLName.ForeColor = Color.Black
                ' Patient first name
                .TxtFName.Text = CStr(PatientPara(PatientNames.FirstName).Value)
                .TxtFName.ForeColor = Color.Black
                ' Patient sex
                If PatientPara(PatientNames.Sex).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If
                .RBtnMale.ForeColor = Color.Black
                .RBtnFemale.ForeColor = Color.Black
                ' Birthday
                .IsInitialized = Not .IsInitialized
                If PatientPara(PatientNames.Birthday).Value <> 0 Then
                    ' The birthday is packed with the year above bit 16, the month in bits 8–15
                    ' and the day in the low 8 bits. A stored 0 means no birthday and gives an
                    ' empty box.
                    .TxtBirthday.Text = DateSerial(CInt(PatientPara(PatientNames.Birthday).Value \ 65536), CInt((PatientPara(PatientNames.Birthday).Value \ 256) And &HFF), CInt(PatientPara(PatientNames.Birthday).Value And &HFF)).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                .TxtBirthday.ForeColor = Color.Black
                .IsInitialized = Not .IsInitialized
                ' Street
                .TxtStreet.Text = CStr(PatientPara(PatientNames.Street).Value)
                .TxtStreet.ForeColor = Color.Black
                ' City
                .TxtCity.Text = CStr(PatientPara(PatientNames.City).Value)
                .TxtCity.ForeColor = Color.Black
                ' ZipCode
                .TxtZipCode.Text = CStr(PatientPara(PatientNames.Zip).Value)
                .TxtZipCode.ForeColor = Color.Black
                ' Patient Phone Number
                .TxtPhone.Text = CStr(PatientPara(PatientNames.Phone).Value)
                .TxtPhone.ForeColor = Color.Black
                ' Unit
                If Deklarationen.UnitWeight = 0 Then
                    .RBtnKg.Checked = True
                    .RBtnLb.Checked = False
                    .LblWeightUnit.Text = "kg"
                Else
                    .RBtnKg.Checked = False
                    .RBtnLb.Checked = True
                    .LblWeightUnit.Text = "lb"
                End If
                ' Unit
                If Deklarationen.UnitHeight = 0 Then
                    .RBtnCm.Checked = True
                    .RBtnIn.Checked = False
                    .LblHeightUnit.Text = "cm"
                Else
                    .RBtnCm.Checked = False
                    .RBtnIn.Checked = True
                    .LblHeightUnit.Text = "in"
                End If
                ' Weight
                If PatientPara(PatientNames.Weight).Value <> 0 Then
                    If Deklarationen.UnitWeight = 1 Then
                        ' Weight is stored scaled by Convert. With Value 750 and Convert 10, it
                        ' shows 75.0 in kg or 2.204623 × 75 = 165.3 in lb.
                        .TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                    Else
                        .TxtWeight.Text = Format((PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                    End If
                Else
                    .TxtWeight.Text = ""
                End If

                .TxtWeight.ForeColor = Color.Black
                ' Height
                If PatientPara(PatientNames.Height).Value <> 0 Then
                    If Deklarationen.UnitHeight = 1 Then
                        ' Height is shown as stored in cm without Convert. For inches it is
                        ' rounded to a whole number, so 180 becomes 70.87, shown as 71.
                        .TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                    Else
                        .TxtHeight.Text = CStr(PatientPara(PatientNames.Height).Value)
                    End If
                Else
                    .TxtHeight.Text = ""
                End If
                .TxtHeight.ForeColor = Color.Black
                If PatientPara(PatientNames.BPdias).Value <> 0 Then
                    .TxtMin.Text = CStr(PatientPara(PatientNames.BPdias).Value)
                Else
                    .TxtMin.Text = ""
                End If
                .TxtMin.ForeColor = Color.Black
                If PatientPara(PatientNames.BPsys).Value <> 0 Then
                    .TxtMax.Text = CStr(PatientPara(PatientNames.BPsys).Value)
                Else
                    .TxtMax.Text = ""
                End If
                .TxtMax.ForeColor = Color.Black
                ' BMI
                .LblBMIValue.Text = ""
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    If PatientPara(PatientNames.Height).Value <> 0 Then
                        ' BMI always uses kg and metres, whatever unit is displayed. Weight 750/10
                        ' = 75 kg and height 180 cm (Convert 1) = 1.8 m give 75 / 3.24 = 23.1.
                        PSVWeight = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                        PSVHeight = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert
                        PSVHeight = PSVHeight / 100
                        .LblBMIValue.Visible = True
                        .LblBMIValue.Text = Format(PSVWeight / (PSVHeight ^ 2), "0.0")
                    End If
                End If
                ' Patient Insurance
                .TxtInsurance.Text = CStr(PatientPara(PatientNames.Insurance).Value)
                .TxtInsurance.ForeColor = Color.Black
                ' Patient GP
                .TxtGP.Text = CStr(PatientPara(PatientNames.Physician).Value)
                .TxtGP.ForeColor = Color.Black
                ' Patient Comment
                .TxtComment.Text = CStr(PatientPara(PatientNames.Comment).Value)
                .TxtComment.ForeColor = Color.Black
                ' Device Mode
                StepHeight = .PnlStartPressure.Top - .PnlMode.Top - .PnlMode.Height
                StepTop = .PnlStartPressure.Top
                ' Mode 0 shows only the CPAP pressure; every other mode shows inspiratory and
                ' expiratory pressure.
                If DevicePara(Deklarationen.ParaNames.Mode).Value = 0 Then
                    .LblStartPressureValue.Text = DevicePara(Deklarationen.ParaNames.PressCPAP).Value / DevicePara(Deklarationen.ParaNames.PressCPAP).Convert & " " & DevicePara(Deklarationen.ParaNames.PressCPAP).Unit
                Else
                    .LblStartPressureValue.Text = DevicePara(Deklarationen.ParaNames.PressureInsp).Value / DevicePara(Deklarationen.ParaNames.PressureInsp).Convert & " " & DevicePara(Deklarationen.ParaNames.PressureInsp).Unit
                    .LblMinPressureValue.Text = DevicePara(Deklarationen.ParaNames.PressureExsp).Value / DevicePara(Deklarationen.ParaNames.PressureExsp).Convert & " " & DevicePara(Deklarationen.ParaNames.PressureExsp).Unit
                End If
                StepTop = StepTop + StepHeight + .PnlStartPressure.Height
                ' Only modes 6, 3, 4 and 5 set the mode name, the pressure captions (PatLng 42 and
                ' 43) and the panel visibility. For any other mode, including 0, these are left as
                ' they were.
                If DevicePara(Deklarationen.ParaNames.Mode).Value = 6 Then
                    .LblModeValue.Text = "PCV"
                    .LblStartPressure.Text = Deklarationen.PRFrmMain.PatLng(42)
                    .LblMinPressure.Text = Deklarationen.PRFrmMain.PatLng(43)
                    .PnlMinPressure.Visible = True
                    .PnlMaxPressure.Visible = False
                ElseIf DevicePara(Deklarationen.ParaNames.Mode).Value = 3 Then
                    .LblModeValue.Text = "Bilevel S"
                    .LblStartPressure.Text = Deklarationen.PRFrmMain.PatLng(42)
                    .LblMinPressure.Text = Deklarationen.PRFrmMain.PatLng(43)
                    .PnlMinPressure.Visible = True
                    .PnlMaxPressure.Visible = False
                ElseIf DevicePara(Deklarationen.ParaNames.Mode).Value = 4 Then
                    .LblModeValue.Text = "Bilevel ST"
                    .LblStartPressure.Text = Deklarationen.PRFrmMain.PatLng(42)
                    .LblMinPressure.Text = Deklarationen.PRFrmMain.PatLng(43)
                    .PnlMinPressure.Visible = True
                    .PnlMaxPressure.Visible = False
                ElseIf DevicePara(Deklarationen.ParaNames.Mode).Value = 5 Then
                    .LblModeValue.Text = "Bilevel T"
                    .LblStartPressure.Text = Deklarationen.PRFrmMain.PatLng(42)
                    .LblMinPressure.Text = Deklarationen.PRFrmMain.PatLng(43)
                    .PnlMinPressure.Visible = True
                    .PnlMaxPressure.Visible = False
                End If
                ' PnlSN and PnlSVersion are placed one step apart below the pressure panels, each
                ' step using PnlMinPressure.Height. With start Top 100, gap 8 and heights 30,
                ' StepTop moves 100 → 138 → 176 for PnlSN → 214 for PnlSVersion.
                StepTop = StepTop + StepHeight + .PnlMinPressure.Height
                .PnlSN.Top = StepTop
                StepTop = StepTop + StepHeight + .PnlMinPressure.Height
                .PnlSVersion.Top = StepTop
                ' Only the first 16 characters are shown, trimmed, although 32 slots are sent.
                .LblSNValue.Text = Trim(Left(CStr(DevicePara(Deklarationen.ParaNames.SerialNumber).Value), 16))
                ' The version is shown as the integer part, a dot and the fraction times 1000 in
                ' three digits, so 2.5 shows as "2.500".
                .LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            End With
        Catch ex As Exception
            ' The error is shown only when Debugvar is set; otherwise it is dropped silently.
            If Deklarationen.Debugvar Then ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function

#End Region

#End Region


End Class
