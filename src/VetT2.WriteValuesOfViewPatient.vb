Imports ObdeRa.gui
Imports ObdeRa.devicedef
Partial Public Class VetT2
    Inherits Device

#Region "Fields"

#End Region

#Region "Constructors"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fills the patient form from PatientPara and DevicePara and arranges the device panels for
    ''' the saved mode and the connected model. It returns no value.
    ''' </summary>
    Public Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient)
        ' PosY and PosX track where the next device panel goes. PanelHeight and PanelWidth are
        ' measured from the form's own panels further down, so the layout follows whatever the
        ' designer placed.
        Dim PosY As Integer
        Dim PanelHeight As Integer
        Dim PosX As Integer
        Dim PanelWidth As Integer
        Dim PressureUnitString As String
        Dim Version As String
        Try
            ' patient data
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value
            ' Every control's ForeColor is set back to black right after its value is written, and
            ' the same pattern repeats for each field below.
            Frm.TxtPatID.ForeColor = Color.Black
            ' lastname
            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value
            Frm.TxtLName.ForeColor = Color.Black
            ' firstname
            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value
            Frm.TxtFName.ForeColor = Color.Black
            ' gender
            Select Case PatientPara(PatientNames.Sex).Value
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
            ' birthday
            Frm.IsInitialized = Not Frm.IsInitialized
            If PatientPara(PatientNames.Birthday).Value = 0 Then
                Frm.TxtBirthday.Text = ""
            Else
                ' The birthday is packed as year * 65536 + month * 256 + day, so 15 March 2000 is
                ' stored as 131072783 (2000 * 65536 + 3 * 256 + 15). A value of 0 means no
                ' birthday and leaves the field blank.
                Frm.TxtBirthday.Text = DateSerial((PatientPara(PatientNames.Birthday).Value \ 65536), (PatientPara(PatientNames.Birthday).Value \ 256) And &HFF, PatientPara(PatientNames.Birthday).Value And &HFF).ToShortDateString
            End If
            Frm.TxtBirthday.ForeColor = Color.Black
            Frm.IsInitialized = Not Frm.IsInitialized

            ' street
            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value
            Frm.TxtStreet.ForeColor = Color.Black
            ' city
            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value
            Frm.TxtCity.ForeColor = Color.Black
            ' zip code
            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value
            Frm.TxtZipCode.ForeColor = Color.Black
            ' phone
            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value
            Frm.TxtPhone.ForeColor = Color.Black
            '' weight
            If UnitWeight = 0 Then
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"
            Else
                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"
            End If
            '' Height
            If UnitHeight = 0 Then
                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"
            Else
                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"
            End If
            '' Pat. Body weigth
            If PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    ' Example: a stored value of 800 with a Convert of 10 is 80.0 kg, shown as
                    ' 176.4 lb at 2.204623 lb per kg.
                    Frm.TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If
            Frm.TxtWeight.ForeColor = Color.Black
            '' Pat. Body height
            If PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    ' Example: 180 cm * 0.393701 = 70.87, rounded to 71 in.
                    Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If
            Frm.TxtHeight.ForeColor = Color.Black

            ' min & max pressure
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If
            Frm.TxtMin.ForeColor = Color.Black
            If PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""
            End If
            Frm.TxtMax.ForeColor = Color.Black
            '' Pat. BMI
            Frm.LblBMIValue.Text = ""
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                If PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim lPWeight As Single
                    Dim lPBMIHeight As Single
                    ' stored values are metric (kg, cm)
                    lPWeight = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                    lPBMIHeight = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert
                    lPBMIHeight = lPBMIHeight / 100.0F
                    Frm.LblBMIValue.Visible = True
                    Frm.LblBMIValue.Text = Format(lPWeight / lPBMIHeight ^ 2, "0.0")
                End If
            End If
            ' insurance
            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value
            Frm.TxtInsurance.ForeColor = Color.Black
            ' general practioner
            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value
            Frm.TxtGP.ForeColor = Color.Black
            ' comment
            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value
            Frm.TxtComment.ForeColor = Color.Black
            ' device data
            PanelHeight = Frm.PnlStartPressure.Top - Frm.PnlMode.Top - Frm.PnlMode.Height
            PosY = Frm.PnlStartPressure.Top
            ' mode
            Select Case DevicePara(ParaNames.Mode).Saved
                Case DeviceMode.APAP.Value
                    PosY += PanelHeight + Frm.PnlStartPressure.Height
                    Frm.PnlMinPressure.Top = PosY
                    PosY += PanelHeight + Frm.PnlStartPressure.Height
                    Frm.PnlMaxPressure.Top = PosY
                Case DeviceMode.FPAP.Value
                    ' ParaNames.IFlex = -1 marks that the parameter is not available, and
                    ' DevicePara(ParaNames.IFlex) is only read when it is not -1. In FPAP the min
                    ' panel, which shows the flex level, is placed only in that case.
                    If ParaNames.IFlex = -1 Then
                        PosY += PanelHeight + Frm.PnlStartPressure.Height
                        Frm.PnlMinPressure.Visible = True
                        Frm.PnlMinPressure.Top = PosY
                    Else
                        Frm.PnlMinPressure.Visible = False
                    End If
                Case DeviceMode.BIPAPS.Value, DeviceMode.BIPAPST.Value, DeviceMode.BIPAPT.Value
                    PosY += PanelHeight + Frm.PnlStartPressure.Height
                    Frm.PnlMinPressure.Top = PosY
            End Select
            ' Version
            PressureUnitString = ViewUtils.getUnitString(PRDeviceHandle.devicePara(ParaNames.PressureUnit).Saved)
            ' A Saved mode that matches none of these cases leaves LblModeValue with its previous
            ' text.
            Select Case DevicePara(ParaNames.Mode).Saved
                Case DeviceMode.CPAP.Value
                    Frm.LblModeValue.Text = DeviceMode.CPAP.DisplayValue
                Case DeviceMode.APAP.Value
                    Frm.LblModeValue.Text = DeviceMode.APAP.DisplayValue
                Case DeviceMode.FPAP.Value
                    Frm.LblModeValue.Text = DeviceMode.FPAP.DisplayValue
                Case DeviceMode.BIPAPS.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPS.DisplayValue
                Case DeviceMode.BIPAPST.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPST.DisplayValue
                Case DeviceMode.BIPAPT.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPT.DisplayValue
                Case DeviceMode.BIPAPPCV.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPPCV.DisplayValue
            End Select
            ' BIPAPPCV sets no labels, so the pressure labels keep whatever they held before.
            Select Case DevicePara(ParaNames.Mode).Saved
                Case DeviceMode.CPAP.Value
                    Frm.PnlMinPressure.Visible = False
                    Frm.PnlMaxPressure.Visible = False
                    ' CPAP shows only the start panel, filled with PressCPAP. For example, Saved
                    ' 85 with Convert 10 shows 8.5 followed by the unit string.
                    Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                    Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressCPAP).Saved / DevicePara(ParaNames.PressCPAP).Convert) & " " & PressureUnitString
                ' In APAP, the min and max panels were already positioned in the layout block
                ' above. Here they are made visible and filled with the minimum and maximum
                ' pressures.
                Case DeviceMode.APAP.Value
                    Frm.LblStartPressure.Text = PRFrmMain.PatLng(23)
                    Frm.LblStartPressureValue.Text = DevicePara(ParaNames.StartPress).Saved / DevicePara(ParaNames.StartPress).Convert & " " & PressureUnitString
                    Frm.PnlMinPressure.Visible = True
                    Frm.LblMinPressure.Text = PRFrmMain.PatLng(24)
                    Frm.LblMinPressureValue.Text = DevicePara(ParaNames.MinPress).Saved / DevicePara(ParaNames.MinPress).Convert & " " & PressureUnitString
                    Frm.PnlMaxPressure.Visible = True
                    Frm.LblMaxPressure.Text = PRFrmMain.PatLng(25)
                    Frm.LblMaxPressureValue.Text = DevicePara(ParaNames.MaxPress).Saved / DevicePara(ParaNames.MaxPress).Convert & " " & PressureUnitString
                ' FPAP leaves the visibility of the min panel as the layout block set it. Only its
                ' label and value text are written here.
                Case DeviceMode.FPAP.Value
                    Frm.PnlMaxPressure.Visible = False
                    Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                    Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressFlex).Saved / DevicePara(ParaNames.PressFlex).Convert & " " & PressureUnitString
                    Frm.LblMinPressure.Text = PRFrmMain.DeviceLng(53)
                    ' The flex level carries its own unit, not the pressure unit.
                    Frm.LblMinPressureValue.Text = DevicePara(ParaNames.FlexLevel).Saved / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit ' flexX
                Case DeviceMode.BIPAPS.Value, DeviceMode.BIPAPST.Value, DeviceMode.BIPAPT.Value
                    Frm.PnlMaxPressure.Visible = False
                    ' Start pressure is IPAP
                    Frm.LblStartPressure.Text = PRFrmMain.PatLng(42)
                    Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressureInsp).Saved / DevicePara(ParaNames.PressureInsp).Convert & " " & PressureUnitString
                    ' end pressure is EPAP
                    Frm.PnlMinPressure.Visible = True
                    Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)
                    Frm.LblMinPressureValue.Text = DevicePara(ParaNames.PressureExsp).Saved / DevicePara(ParaNames.PressureExsp).Convert & " " & PressureUnitString
                Case DeviceMode.BIPAPPCV.Value
                    ' avoid blank screen for BiPAP-PCV
            End Select

            ' pos: old
            PosX = Frm.PnlMode.Left
            PanelWidth = Frm.PnlMode.Width
            ' pos: new
            Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID,
                                devicedef.AcceptedDevices.POINT2CPAP.ID,
                                devicedef.AcceptedDevices.CARAAUTOCPAP.ID,
                                devicedef.AcceptedDevices.CARACPAP.ID,
                                devicedef.AcceptedDevices.PRUEFENPOINT2.ID,
                                devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID,
                                devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.POINT2ST20.ID,
                                devicedef.AcceptedDevices.ATMOVITALST20.ID,
                                devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID
                    Frm.PnlIFlex.Visible = True
                    Frm.PnlEFlex.Visible = True
                    Frm.LblIFlexValue.Text = (DevicePara(ParaNames.IFlexResistance).Saved / DevicePara(ParaNames.IFlexResistance).Convert).ToString
                    Frm.LblEFlexValue.Text = (DevicePara(ParaNames.EFlexResistance).Saved / DevicePara(ParaNames.EFlexResistance).Convert).ToString
                    ' pos
                    If DevicePara(ParaNames.Mode).Saved = DeviceMode.APAP.Value Then
                        PosY = Frm.PnlPatID.Top
                        Frm.PnlIFlex.Top = PosY
                        ' The right column starts at 2 * PosX + PanelWidth, giving it the same
                        ' margin as the left one. Example: PosX 8 and width 200 give 216.
                        Frm.PnlIFlex.Left = 2 * PosX + PanelWidth
                        PosY += PanelHeight + Frm.PnlStartPressure.Height
                        Frm.PnlEFlex.Top = PosY
                        Frm.PnlEFlex.Left = 2 * PosX + PanelWidth
                        PosY += PanelHeight + Frm.PnlStartPressure.Height
                    Else
                        ' Here the flex panels continue the left column from the last pressure
                        ' panel placed above. PosY is then reset so that serial number and version
                        ' start at the top of the right column.
                        PosY += PanelHeight + Frm.PnlStartPressure.Height
                        Frm.PnlIFlex.Top = PosY
                        Frm.PnlIFlex.Left = PosX
                        PosY += PanelHeight + Frm.PnlStartPressure.Height
                        Frm.PnlEFlex.Top = PosY
                        Frm.PnlEFlex.Left = PosX
                        PosY = Frm.PnlPatID.Top
                    End If
                ' Models outside the list show IFlex and EFlex unscaled. They do so only when that
                ' parameter exists and the saved mode is APAP or FPAP.
                Case Else
                    If ParaNames.IFlex <> -1 And (DevicePara(ParaNames.Mode).Saved = DeviceMode.APAP.Value Or DevicePara(ParaNames.Mode).Saved = DeviceMode.FPAP.Value) Then
                        Frm.PnlIFlex.Visible = True
                        Frm.PnlEFlex.Visible = True
                        Frm.LblIFlexValue.Text = DevicePara(ParaNames.IFlex).Saved.ToString
                        Frm.LblEFlexValue.Text = DevicePara(ParaNames.EFlex).Saved.ToString
                        ' This is the same two-way placement as for the listed models: the right
                        ' column top in APAP, otherwise continuing the left column and then
                        ' resetting PosY.
                        If DevicePara(ParaNames.Mode).Saved = DeviceMode.APAP.Value Then
                            PosY = Frm.PnlPatID.Top
                            Frm.PnlIFlex.Top = PosY
                            Frm.PnlIFlex.Left = 2 * PosX + PanelWidth
                            PosY += PanelHeight + Frm.PnlStartPressure.Height
                            Frm.PnlEFlex.Top = PosY
                            Frm.PnlEFlex.Left = 2 * PosX + PanelWidth
                            PosY += PanelHeight + Frm.PnlStartPressure.Height
                        Else
                            PosY += PanelHeight + Frm.PnlStartPressure.Height
                            Frm.PnlIFlex.Top = PosY
                            Frm.PnlIFlex.Left = PosX
                            PosY += PanelHeight + Frm.PnlStartPressure.Height
                            Frm.PnlEFlex.Top = PosY
                            Frm.PnlEFlex.Left = PosX
                            PosY = Frm.PnlPatID.Top
                        End If
                    Else
                        ' With no flex panels shown, the serial number and version panels start at
                        ' the top of the right column.
                        Frm.PnlIFlex.Visible = False
                        Frm.PnlEFlex.Visible = False
                        PosY = Frm.PnlPatID.Top
                    End If
            End Select
            ' Serial number and version always go in the right column, one row apart. At this
            ' point PosY is either the top of that column or the row below the APAP flex panels.
            Frm.PnlSN.Left = 2 * PosX + PanelWidth
            Frm.PnlSVersion.Left = 2 * PosX + PanelWidth
            Frm.PnlSN.Top = PosY
            PosY += PanelHeight + Frm.PnlStartPressure.Height
            Frm.PnlSVersion.Top = PosY
            ' Only the first 16 characters of the serial number are kept, and surrounding spaces
            ' are trimmed.
            Frm.LblSNValue.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Saved, 16))
            ' The "###0.000" format gives at least one integer digit and exactly three decimals,
            ' so 2.5 becomes 2.500 before it is passed to ViewUtils.
            Version = ViewUtils.changeToAmericanDecimalSeparator(Format(devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion, "###0.000"))
            ' When SalesVersion is available it replaces the software version. It is stored in
            ' thousandths, so 1234 is shown as 1.234.
            If ParaNames.SalesVersion <> -1 Then Version = ViewUtils.changeToAmericanDecimalSeparator(Format(PRDeviceHandle.Devicepara(ParaNames.SalesVersion).Saved / 1000, "###0.000"))
            ' Whichever version source was chosen above is the only text written to the label.
            Frm.LblSVersionValue.Text = Version

        Catch ex As Exception
            ' The exception is logged and swallowed. A failure partway through leaves the form
            ' partly filled.
            log.ErrorFormat("Error while writing PatientValues" & ex.ToString, ex.StackTrace)
        End Try
    End Function
#End Region

End Class
