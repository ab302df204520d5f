' Sends an edited serial number to the device and fills the patient form from the stored patient
' and device parameters. SendSerialNumber writes the serial number into the send buffer and sends
' it. It then clears the serial number's changed flag, refreshes the patient and times/counters
' views, and identifies the device again. WriteValuesOfView reads PatientPara and DevicePara,
' converts units for display, computes BMI, and stacks the pressure, serial number and version
' panels according to the mode. Both methods catch every exception: the first logs it, and the
' second shows a message only when Debugvar is set.
Imports System.Text
Imports Rectangle = System.Drawing.Rectangle
Imports FormatLibrary
Imports log4net

Partial Public Class FlexTREND1700
Inherits Device

    'Defines a logger for this class/type.

#Region "Methods"

#Region "identification und details"

    Public Overridable Function SendSerialNumber() As Object
        ' IniParaSend has to run before ParaSend is filled, so that slots this method does not
        ' write hold their initialized values when the buffer is sent.
        Try
            'Init Send - Array
            prDeviceHandle.IniParaSend()

            Dim i As Long
            Dim SerialNumber As String
            Dim HelpByte As Long

            HelpByte = ParaNames.SerialNumber
            If Device.DevicePara(HelpByte).Changed = "1" Then
                ' The serial number occupies send slots 113 to 144 inclusive, which is 32 bytes.
                ' For "AB12", slots 113 to 116 get 65, 66, 49 and 50, and the remaining 28 slots
                ' get 0. Characters after the 32nd are never sent.
                i = 113
                SerialNumber = CStr(Device.DevicePara(HelpByte).Value)
                While i < 145
                    If Len(SerialNumber) > 0 Then
                        ' Asc takes the code of the leading character, and Mid(...,2) then drops
                        ' that character, so the string is consumed one character per slot.
                        ParaSend(i) = Asc(Left(SerialNumber, 1))
                        SerialNumber = Mid(SerialNumber, 2)
                    Else
                        ParaSend(i) = 0
                    End If
                    i += 1
                End While
            End If

            prDeviceHandle.SendParameters(False, True)
            ' Resetting the flag keeps a later call from writing the serial number again unless it
            ' is marked changed once more.
            Device.DevicePara(ParaNames.SerialNumber).Changed = 0

            ' The views are refreshed after the send so that the displayed values reflect what was
            ' just sent.
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
            identifyDevice()
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller sees no failure.
            log.Error("error in Method SendSerialNumber", ex)
        End Try
    End Function

    Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient) As Object
        Try
            Dim Height, Weight As Single
            Dim LastPosition As Integer
            Dim PanelGap As Integer

            With Frm
                .TxtPatID.Text = CStr(Device.PatientPara(PatientNames.ID).Value)
                .TxtPatID.ForeColor = Color.Black
                .TxtLName.Text = CStr(Device.PatientPara(PatientNames.LastName).Value)
                .TxtLName.ForeColor = Color.Black
                .TxtFName.Text = CStr(Device.PatientPara(PatientNames.FirstName).Value)
                .TxtFName.ForeColor = Color.Black


                ' A Sex value of 1 selects male and 2 selects female. Any other value clears both
                ' buttons.
                If Device.PatientPara(PatientNames.Sex).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf Device.PatientPara(PatientNames.Sex).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If

                .RBtnMale.ForeColor = Color.Black
                .RBtnFemale.ForeColor = Color.Black

                .IsInitialized = Not .IsInitialized
                If Device.PatientPara(PatientNames.Birthday).Value <> 0 Then
                    ' The birthday is packed as year times 65536, plus month times 256, plus day.
                    ' For example, 2000-03-15 is 131072783: integer division by 65536 gives 2000,
                    ' division by 256 gives 512003, masking that with FF gives 3, and masking the
                    ' whole value with FF gives 15. A value of 0 means no birthday.
                    .TxtBirthday.Text = DateSerial(CInt(Device.PatientPara(PatientNames.Birthday).Value \ &H10000), CInt((Device.PatientPara(PatientNames.Birthday).Value \ &H100) And &HFF), CInt(Device.PatientPara(PatientNames.Birthday).Value And &HFF)).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                .TxtBirthday.ForeColor = Color.Black
                .IsInitialized = Not .IsInitialized

                .TxtStreet.Text = CStr(Device.PatientPara(PatientNames.Street).Value)
                .TxtStreet.ForeColor = Color.Black
                .TxtCity.Text = CStr(Device.PatientPara(PatientNames.City).Value)
                .TxtCity.ForeColor = Color.Black
                .TxtZipCode.Text = CStr(Device.PatientPara(PatientNames.Zip).Value)
                .TxtZipCode.ForeColor = Color.Black
                .TxtPhone.Text = CStr(Device.PatientPara(PatientNames.Phone).Value)
                .TxtPhone.ForeColor = Color.Black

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

                If Device.PatientPara(PatientNames.Weight).Value <> 0 Then
                    If UnitWeight = 1 Then
                        ' Value divided by Convert gives kg, which is then scaled to pounds. For
                        ' Value 750 and Convert 10: 2.204623 times 750 divided by 10 is 165.35,
                        ' shown as "165.3".
                        .TxtWeight.Text = Format((2.204623 * Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                    Else
                        .TxtWeight.Text = Format(Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                    End If
                Else
                    .TxtWeight.Text = ""
                End If

                .TxtWeight.ForeColor = Color.Black

                If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                    If UnitHeight = 1 Then
                        ' The inch value is the stored Value times 0.393701, rounded to a whole
                        ' number. For example, 180 gives 70.87, shown as 71.
                        .TxtHeight.Text = Math.Round(Device.PatientPara(PatientNames.Height).Value * 0.393701, 0)
                    Else
                        .TxtHeight.Text = CStr(Device.PatientPara(PatientNames.Height).Value)
                    End If
                Else
                    .TxtHeight.Text = ""
                End If
                .TxtHeight.ForeColor = Color.Black

                ' A blood pressure of 0 is treated as not entered and shown blank, and the same
                ' holds for BPsys.
                If Device.PatientPara(PatientNames.BPdias).Value <> 0 Then
                    .TxtMin.Text = CStr(Device.PatientPara(PatientNames.BPdias).Value)
                Else
                    .TxtMin.Text = ""
                End If
                .TxtMin.ForeColor = Color.Black

                If Device.PatientPara(PatientNames.BPsys).Value <> 0 Then
                    .TxtMax.Text = CStr(Device.PatientPara(PatientNames.BPsys).Value)
                Else
                    .TxtMax.Text = ""
                End If
                .TxtMax.ForeColor = Color.Black

                    .LblBMIValue.Text = ""
                    .LblBMIValue.Visible = False
                    ' BMI is shown only when both text boxes are filled and the stored height is
                    ' non-zero, which guards the division. It is computed from the stored kg and
                    ' cm, whatever the display units. For example, 75 kg and 180 cm give 75
                    ' divided by 1.8 squared, which is 23.1.
                    If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                        Weight = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert
                        Height = Device.PatientPara(PatientNames.Height).Value / Device.PatientPara(PatientNames.Height).Convert

                        'stored values are always kg and cm
                        Height = Height / 100

                        .LblBMIValue.Visible = True
                        .LblBMIValue.Text = Format(Weight / (Height ^ 2), "0.0")
                    End If
                End If

                    .TxtInsurance.Text = CStr(Device.PatientPara(PatientNames.Insurance).Value)
                    .TxtInsurance.ForeColor = Color.Black
                    .TxtGP.Text = CStr(Device.PatientPara(PatientNames.Physician).Value)
                    .TxtGP.ForeColor = Color.Black
                    .TxtComment.Text = CStr(Device.PatientPara(PatientNames.Comment).Value)
                    .TxtComment.ForeColor = Color.Black


                    ' PanelGap is the designer spacing between the mode panel and the start
                    ' pressure panel. Each later panel is placed one start-panel height plus this
                    ' gap below the previous one.
                    PanelGap = .PnlStartPressure.Top - .PnlMode.Top - .PnlMode.Height
                    LastPosition = .PnlStartPressure.Top
                    ' Only FLEX mode (2) moves the min pressure panel into the slot below the
                    ' start pressure panel.
                    If Device.DevicePara(ParaNames.Mode).Value = 2 Then
                        LastPosition = LastPosition + PanelGap + .PnlStartPressure.Height
                        .PnlMinPressure.Top = LastPosition
                    End If

                    If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                        .LblStartPressureValue.Text = CStr(Device.DevicePara(ParaNames.PressCPAP).Value / Device.DevicePara(ParaNames.PressCPAP).Convert & " " & Device.DevicePara(ParaNames.PressCPAP).Unit)
                    ElseIf Device.DevicePara(ParaNames.Mode).Value = 2 Then
                        .LblStartPressureValue.Text = CStr(Device.DevicePara(ParaNames.PressFlex).Value / Device.DevicePara(ParaNames.PressFlex).Convert & " " & Device.DevicePara(ParaNames.PressFlex).Unit)
                        .LblMinPressureValue.Text = CStr(Device.DevicePara(ParaNames.FlexLevel).Value / Device.DevicePara(ParaNames.FlexLevel).Convert & " " & Device.DevicePara(ParaNames.FlexLevel).Unit)
                    End If

                    ' Only modes 0 (CPAP) and 2 (FLEX) are handled. Any other mode leaves the
                    ' labels and panel visibility as they were.
                    If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                        .LblModeValue.Text = "CPAP"
                        .LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                        .PnlMinPressure.Visible = False
                        .PnlMaxPressure.Visible = False
                    ElseIf Device.DevicePara(ParaNames.Mode).Value = 2 Then
                        .LblModeValue.Text = "FLEX"
                        .LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                        .LblMinPressure.Text = PRFrmMain.DeviceLng(53)
                        .PnlMinPressure.Visible = True
                        .PnlMaxPressure.Visible = False
                    End If

                ' The serial number and version panels stack under the last panel shown. With a
                ' start pressure Top of 100, a height of 30 and a gap of 10, mode 2 places them at
                ' 180 and 220, and mode 0 places them at 140 and 180.
                LastPosition = LastPosition + PanelGap + .PnlStartPressure.Height
                .PnlSN.Top = LastPosition
                LastPosition = LastPosition + PanelGap + .PnlStartPressure.Height
                .PnlSVersion.Top = LastPosition

                ' Only the first 16 characters are displayed, trimmed, although 32 slots are sent.
                .LblSNValue.Text = Trim(Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                ' The fractional part is shown as three digits, so 1.25 is displayed as "1.250".
                .LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            End With
        Catch ex As Exception
            ' When Debugvar is off, the exception is swallowed with no message or log.
            If Debugvar Then
                ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString, "AutoTREND")
            End If
        End Try
    End Function
#End Region

#End Region
End Class
