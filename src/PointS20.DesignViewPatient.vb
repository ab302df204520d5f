' Sizes and places every control of a patient form as fractions of the form's size, and fills the
' controls from Device.PatientPara and Device.DevicePara. Everything happens in one pass. The
' patient panel's two columns of rows are placed top-down with a running offset, the patient panel
' is then resized to end just below its buttons, and the display and character panels share the
' height that remains. The pressure bar graphic is built only while Frm.IsInitialized is False,
' and the method sets that flag to True at the end, so later calls on the same form redo the
' layout but keep the existing bars. The class members Fonts, Brush, PnlPressureBack and
' PnlPressureBar are replaced here, so other drawing code sees the new objects after a call.
Imports Tools
Imports Tools.SETTINGS.MODE
Imports ObdeRa.gui

Partial Public Class PointS20
    Inherits MonoLevel

    ''' <summary>
    ''' Only the controls of Frm and members outside this method are changed; no return value is
    ''' assigned. Any exception stops the layout at the failing step, leaves the controls placed so
    ''' far as they are, and is reported only when Debugvar is set.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)
        Dim StrFmt As New StringFormat
        Dim g As Graphics
        Dim PatientWeight As Single
        Dim Pen As Pen = New Pen(Color.DarkGoldenrod)
        Dim LoopCount As Integer
        Dim PatientPanelHeigth As Long, PatientPanelWidth As Long
        Dim Height As Long, LeftMargin As Long
        Dim PatientHeight As Single, PnlHeight As Long, PnlWidth As Long, TextboxOffset As Long
        Dim LblTest As Label
        Dim ButtonsWidth As Integer
        Dim PanelWidth As Long, PressureWidth As Long
        Dim Distance As Long, NumberOfBars As Long
        Dim PressureText As Object

        Try
            ' The unit text is read once, from the saved pressure-unit parameter, and appended to
            ' every pressure value and to lblPressureUnit further down. Because it is inside the
            ' Try, a failure here skips the whole layout.
            PressureText = ViewUtils.getUnitString(prDeviceHandle.devicePara(ParaNames.PressureUnit).Saved)

            StrFmt.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal
            ' The previous brush is disposed before it is replaced, so repeated layout calls do
            ' not leave one undisposed brush behind for each call.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)
            PatientPanelWidth = Frm.Width
            PatientPanelHeigth = Frm.Height
            Frm.pnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' The patient panel takes 94% of the form width and a provisional 45% of its height.
            ' For a 1000 x 1000 form that is 940 x 450 at left 40, top 30. The height only seeds
            ' the row sizes below and is overwritten once the buttons are placed.
            Frm.pnlPatient.Width = 0.94 * PatientPanelWidth
            Frm.pnlPatient.Height = 0.45 * PatientPanelHeigth
            Frm.pnlPatient.Top = 0.03 * PatientPanelHeigth
            Frm.pnlPatient.Left = 0.04 * PatientPanelWidth
            Frm.pnlPatient.Parent = Frm

            Frm.lblPatient.Font = FontHead
            Frm.lblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.lblPatient.BackColor = PRFrmMain.BackColor
            Frm.lblPatient.AutoSize = True
            Frm.lblPatient.Text = PRFrmMain.MnuLng(17) '"Patientendaten"
            Frm.lblPatient.Left = 0.03 * Frm.pnlPatient.Width
            Frm.lblPatient.Top = 0.015 * Frm.pnlPatient.Height


            ' Row metrics for the left and right columns. With a 940 x 450 patient panel:
            ' PnlHeight 45, PnlWidth 0.9174468085106382 * 940 / 2 = 431.2 → 431, LeftMargin 9.4 →
            ' 9, first row top 54, and a gap of 4.5 → 4 because conversion to Long rounds halves
            ' to even.
            PnlHeight = 0.1 * Frm.pnlPatient.Height
            PnlWidth = 0.9174468085106382 * Frm.pnlPatient.Width / 2
            LeftMargin = 0.01 * Frm.pnlPatient.Width
            TextboxOffset = 0.12 * Frm.pnlPatient.Height
            Height = 0.01 * Frm.pnlPatient.Height
            ' Every row repeats one pattern: a panel PnlWidth wide and PnlHeight tall, a label at
            ' 2% of the row width, and an input at 37% of the row width that is 60% wide, so the
            ' input ends at 97% of the row.
            Frm.pnlPatID.Left = LeftMargin
            Frm.pnlPatID.Top = TextboxOffset
            Frm.pnlPatID.Width = PnlWidth
            Frm.pnlPatID.Height = PnlHeight
            Frm.pnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblPatID.AutoSize = True
            Frm.lblPatID.Left = 0.02 * PnlWidth
            ' The label is centred vertically as half of the space left over once its current
            ' height is taken out of the row height. AutoSize is set first so that height follows
            ' the font.
            Frm.lblPatID.Top = (PnlHeight - Frm.lblPatID.Height) / 2
            Frm.lblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblPatID.Text = PRFrmMain.PatLng(0) 'PatientID
            ' The text box is 90% of the row height and centred the same way. With PnlHeight 45 it
            ' is 40 or 41 tall, depending on how the Double rounds into the integer Height
            ' property.
            Frm.txtPatID.Height = PnlHeight * 0.9
            Frm.txtPatID.Width = PnlWidth * 0.6
            Frm.txtPatID.Left = 0.37 * PnlWidth
            Frm.txtPatID.Top = (PnlHeight - Frm.txtPatID.Height) / 2
            Frm.txtPatID.ForeColor = Color.Black
            Frm.txtPatID.Text = Device.PatientPara(Deklarationen.PatientNames.ID).value
            ' Each step moves one row plus one gap down. With the sample numbers the left-column
            ' rows start at 54, 103, 152, 201 and so on.
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlLName.Left = LeftMargin
            Frm.pnlLName.Top = TextboxOffset
            Frm.pnlLName.Width = PnlWidth
            Frm.pnlLName.Height = PnlHeight
            Frm.pnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblLName.AutoSize = True
            Frm.lblLName.Left = 0.02 * PnlWidth
            Frm.lblLName.Top = (PnlHeight - Frm.lblLName.Height) / 2
            Frm.lblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblLName.Text = PRFrmMain.PatLng(1) 'LastName
            Frm.txtLName.Height = PnlHeight * 0.9
            Frm.txtLName.Width = PnlWidth * 0.6
            Frm.txtLName.Left = 0.37 * PnlWidth
            Frm.txtLName.Top = (PnlHeight - Frm.txtLName.Height) / 2
            Frm.txtLName.ForeColor = Color.Black
            Frm.txtLName.Text = Device.PatientPara(Deklarationen.PatientNames.LastName).value
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlFName.Left = LeftMargin
            Frm.pnlFName.Top = TextboxOffset
            Frm.pnlFName.Width = PnlWidth
            Frm.pnlFName.Height = PnlHeight
            Frm.pnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblFName.AutoSize = True
            Frm.lblFName.Left = 0.02 * PnlWidth
            Frm.lblFName.Top = (PnlHeight - Frm.lblFName.Height) / 2
            Frm.lblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblFName.Text = PRFrmMain.PatLng(2) 'FirstName
            Frm.txtFName.Height = PnlHeight * 0.9
            Frm.txtFName.Width = PnlWidth * 0.6
            Frm.txtFName.Left = 0.37 * PnlWidth
            Frm.txtFName.Top = (PnlHeight - Frm.txtFName.Height) / 2
            Frm.txtFName.ForeColor = Color.Black
            Frm.txtFName.Text = Device.PatientPara(Deklarationen.PatientNames.FirstName).value
            TextboxOffset = TextboxOffset + PnlHeight + Height


            Frm.pnlSex.Left = LeftMargin
            Frm.pnlSex.Top = TextboxOffset
            Frm.pnlSex.Width = PnlWidth
            Frm.pnlSex.Height = PnlHeight
            Frm.pnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblSex.AutoSize = True
            Frm.lblSex.Left = 0.02 * PnlWidth
            Frm.lblSex.Top = (PnlHeight - Frm.lblSex.Height) / 2
            Frm.lblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblSex.Text = PRFrmMain.PatLng(3) 'Geschlecht
            ' The two sex buttons split the usual 60% input width: each is 30% of the row, male at
            ' 37% and female at 67%, so together they end at 97% like the text boxes.
            Frm.rbtnMale.Height = PnlHeight * 0.9
            Frm.rbtnFemale.Height = PnlHeight * 0.9
            Frm.rbtnMale.Width = PnlWidth * 0.6 / 2
            Frm.rbtnFemale.Width = PnlWidth * 0.6 / 2
            Frm.rbtnMale.Left = 0.37 * PnlWidth
            Frm.rbtnMale.Top = (PnlHeight - Frm.rbtnMale.Height) / 2
            Frm.rbtnFemale.Left = 0.67 * PnlWidth
            Frm.rbtnFemale.Top = (PnlHeight - Frm.rbtnFemale.Height) / 2
            Frm.rbtnMale.ForeColor = Color.Black
            Frm.rbtnMale.Text = PRFrmMain.PatLng(16) 'Männlich
            Frm.rbtnFemale.ForeColor = Color.Black
            Frm.rbtnFemale.Text = PRFrmMain.PatLng(17) 'Weiblich
            Frm.rbtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.rbtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' A stored value of 1 selects male and 2 selects female. Any other value, including 0,
            ' clears both buttons.
            If Device.PatientPara(Deklarationen.PatientNames.Sex).value = 1 Then
                Frm.rbtnMale.Checked = True
            ElseIf Device.PatientPara(Deklarationen.PatientNames.Sex).value = 2 Then
                Frm.rbtnFemale.Checked = True
            Else
                Frm.rbtnMale.Checked = False
                Frm.rbtnFemale.Checked = False
            End If
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlBirthday.Left = LeftMargin
            Frm.pnlBirthday.Top = TextboxOffset
            Frm.pnlBirthday.Width = PnlWidth
            Frm.pnlBirthday.Height = PnlHeight
            Frm.pnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblBirthday.AutoSize = True
            Frm.lblBirthday.Left = 0.02 * PnlWidth
            Frm.lblBirthday.Top = (PnlHeight - Frm.lblBirthday.Height) / 2
            Frm.lblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblBirthday.Text = PRFrmMain.PatLng(4) 'Geburtstag
            Frm.txtBirthday.Height = PnlHeight * 0.9
            ' pnlBirthday.Width was set to PnlWidth just above, so this width equals the 60% width
            ' of the other text boxes.
            Frm.txtBirthday.Width = Frm.pnlBirthday.Width * 0.6
            Frm.txtBirthday.Left = 0.37 * PnlWidth
            Frm.txtBirthday.Top = (PnlHeight - Frm.txtBirthday.Height) / 2
            Frm.txtBirthday.ForeColor = Color.Black
            ' The flag is inverted around the birthday text assignment and inverted back
            ' afterwards. Any handler that reads Frm.IsInitialized while the text changes
            ' therefore sees the opposite value, and the flag's value after this block is the same
            ' as before it.
            Frm.IsInitialized = Not Frm.IsInitialized
            ' The birthday is stored packed as year * 65536 + month * 256 + day. For example, 17
            ' May 1980 is 129762577: \ 65536 gives 1980, \ 256 gives 506885, And 255 gives 5, and
            ' the low byte is 17. Zero means no birthday and leaves the box empty.
            If Device.PatientPara(Deklarationen.PatientNames.Birthday).value <> 0 Then
                Frm.txtBirthday.Text = DateSerial(CInt(Device.PatientPara(Deklarationen.PatientNames.Birthday).value \ 65536), CInt((Device.PatientPara(Deklarationen.PatientNames.Birthday).value \ 256) And 255), CInt(Device.PatientPara(Deklarationen.PatientNames.Birthday).value And 255)).ToShortDateString
            Else
                Frm.txtBirthday.Text = ""
            End If
            Frm.IsInitialized = Not Frm.IsInitialized
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlStreet.Left = LeftMargin
            Frm.pnlStreet.Top = TextboxOffset
            Frm.pnlStreet.Width = PnlWidth
            Frm.pnlStreet.Height = PnlHeight
            Frm.pnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblStreet.AutoSize = True
            Frm.lblStreet.Left = 0.02 * PnlWidth
            Frm.lblStreet.Top = (PnlHeight - Frm.lblStreet.Height) / 2
            Frm.lblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblStreet.Text = PRFrmMain.PatLng(5) 'Straße
            Frm.txtStreet.Height = PnlHeight * 0.9
            Frm.txtStreet.Width = PnlWidth * 0.6
            Frm.txtStreet.Left = 0.37 * PnlWidth
            Frm.txtStreet.Top = (PnlHeight - Frm.txtStreet.Height) / 2
            Frm.txtStreet.ForeColor = Color.Black
            Frm.txtStreet.Text = Device.PatientPara(Deklarationen.PatientNames.Street).value
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlCity.Left = LeftMargin
            Frm.pnlCity.Top = TextboxOffset
            Frm.pnlCity.Width = PnlWidth
            Frm.pnlCity.Height = PnlHeight
            Frm.pnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblCity.AutoSize = True
            Frm.lblCity.Left = 0.02 * PnlWidth
            Frm.lblCity.Top = (PnlHeight - Frm.lblCity.Height) / 2
            Frm.lblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblCity.Text = PRFrmMain.PatLng(6) 'Stadt
            Frm.txtCity.Height = PnlHeight * 0.9
            Frm.txtCity.Width = PnlWidth * 0.6
            ' pnlCity.Width equals PnlWidth here, so this left edge matches the 37% used in the
            ' other rows.
            Frm.txtCity.Left = 0.37 * Frm.pnlCity.Width
            Frm.txtCity.Top = (PnlHeight - Frm.txtCity.Height) / 2
            Frm.txtCity.ForeColor = Color.Black
            Frm.txtCity.Text = Device.PatientPara(Deklarationen.PatientNames.City).value
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlZipCode.Left = LeftMargin
            Frm.pnlZipCode.Top = TextboxOffset
            Frm.pnlZipCode.Width = PnlWidth
            Frm.pnlZipCode.Height = PnlHeight
            Frm.pnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblZipCode.AutoSize = True
            Frm.lblZipCode.Left = 0.02 * PnlWidth
            Frm.lblZipCode.Top = (PnlHeight - Frm.lblZipCode.Height) / 2
            Frm.lblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblZipCode.Text = PRFrmMain.PatLng(7) 'Postleitzahl
            Frm.txtZipCode.Height = PnlHeight * 0.9
            Frm.txtZipCode.Width = PnlWidth * 0.6
            Frm.txtZipCode.Left = 0.37 * PnlWidth
            Frm.txtZipCode.Top = (PnlHeight - Frm.txtZipCode.Height) / 2
            Frm.txtZipCode.ForeColor = Color.Black
            Frm.txtZipCode.Text = Device.PatientPara(Deklarationen.PatientNames.Zip).value
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlPhone.Left = LeftMargin
            Frm.pnlPhone.Top = TextboxOffset
            Frm.pnlPhone.Width = PnlWidth
            Frm.pnlPhone.Height = PnlHeight
            Frm.pnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblPhone.AutoSize = True
            Frm.lblPhone.Left = 0.02 * PnlWidth
            Frm.lblPhone.Top = (PnlHeight - Frm.lblPhone.Height) / 2
            Frm.lblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblPhone.Text = PRFrmMain.PatLng(8) 'Telefon
            Frm.txtPhone.Height = PnlHeight * 0.9
            Frm.txtPhone.Width = PnlWidth * 0.6
            Frm.txtPhone.Left = 0.37 * PnlWidth
            Frm.txtPhone.Top = (PnlHeight - Frm.txtPhone.Height) / 2
            Frm.txtPhone.ForeColor = Color.Black
            Frm.txtPhone.Text = Device.PatientPara(Deklarationen.PatientNames.Phone).value
            'next column
            TextboxOffset = Frm.pnlPatID.Top
            LeftMargin = 0.5312765957446809 * Frm.pnlPatient.Width
            Frm.pnlWeight.Left = LeftMargin
            Frm.pnlWeight.Top = TextboxOffset
            Frm.pnlWeight.Width = PnlWidth
            Frm.pnlWeight.Height = PnlHeight
            Frm.pnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblWeight.AutoSize = True
            Frm.lblWeight.Left = 0.02 * PnlWidth
            Frm.lblWeight.Top = (PnlHeight - Frm.lblWeight.Height) / 2
            Frm.lblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblWeight.Text = PRFrmMain.PatLng(9) 'Gewicht[kg]
            Frm.txtWeight.Height = PnlHeight * 0.9
            ' Weight and height rows use a short box (20% of the row width at 37%), a unit label
            ' at 58% and two unit buttons each 15% wide at 68% and 83%.
            Frm.txtWeight.Width = PnlWidth * 0.2
            Frm.txtWeight.Left = 0.37 * PnlWidth
            Frm.txtWeight.Top = (PnlHeight - Frm.txtWeight.Height) / 2
            Frm.txtWeight.ForeColor = Color.Black
            Frm.lblWeightUnit.AutoSize = True
            Frm.lblWeightUnit.Left = 0.58 * PnlWidth
            Frm.lblWeightUnit.Top = (PnlHeight - Frm.lblWeightUnit.Height) / 2
            Frm.lblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.rbtnKg.Height = PnlHeight * 0.9
            Frm.rbtnLb.Height = PnlHeight * 0.9
            Frm.rbtnKg.Width = PnlWidth * 0.15
            Frm.rbtnLb.Width = PnlWidth * 0.15
            Frm.rbtnKg.Left = 0.68 * PnlWidth
            Frm.rbtnKg.Top = (PnlHeight - Frm.rbtnKg.Height) / 2
            Frm.rbtnLb.Left = 0.83 * PnlWidth
            Frm.rbtnLb.Top = (PnlHeight - Frm.rbtnLb.Height) / 2
            Frm.rbtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.rbtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlHeight.Left = LeftMargin
            Frm.pnlHeight.Top = TextboxOffset
            Frm.pnlHeight.Width = PnlWidth
            Frm.pnlHeight.Height = PnlHeight
            Frm.pnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblHeight.AutoSize = True
            Frm.lblHeight.Left = 0.02 * PnlWidth
            Frm.lblHeight.Top = (PnlHeight - Frm.lblHeight.Height) / 2
            Frm.lblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblHeight.Text = PRFrmMain.PatLng(10) 'Größe [cm]
            Frm.txtHeight.Height = PnlHeight * 0.9
            Frm.txtHeight.Width = PnlWidth * 0.2
            Frm.txtHeight.Left = 0.37 * PnlWidth
            Frm.txtHeight.Top = (PnlHeight - Frm.txtHeight.Height) / 2
            Frm.txtHeight.ForeColor = Color.Black
            Frm.lblHeightUnit.AutoSize = True
            Frm.lblHeightUnit.Left = 0.58 * PnlWidth
            Frm.lblHeightUnit.Top = (PnlHeight - Frm.lblHeightUnit.Height) / 2
            Frm.lblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.rbtnCm.Height = PnlHeight * 0.9
            Frm.rbtnIn.Height = PnlHeight * 0.9
            Frm.rbtnCm.Width = PnlWidth * 0.15
            Frm.rbtnIn.Width = PnlWidth * 0.15
            Frm.rbtnCm.Left = 0.68 * PnlWidth
            Frm.rbtnCm.Top = (PnlHeight - Frm.rbtnCm.Height) / 2
            Frm.rbtnIn.Left = 0.83 * PnlWidth
            Frm.rbtnIn.Top = (PnlHeight - Frm.rbtnIn.Height) / 2
            Frm.rbtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.rbtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' UnitWeight and UnitHeight are read from members outside this method. Zero selects kg
            ' or cm; every other value selects lb or in and sets the unit label to match.
            If UnitWeight = 0 Then
                Frm.rbtnKg.Checked = True
                Frm.rbtnLb.Checked = False
                Frm.lblWeightUnit.Text = "kg"
            Else
                Frm.rbtnKg.Checked = False
                Frm.rbtnLb.Checked = True
                Frm.lblWeightUnit.Text = "lb"
            End If
            If UnitHeight = 0 Then
                Frm.rbtnCm.Checked = True
                Frm.rbtnIn.Checked = False
                Frm.lblHeightUnit.Text = "cm"
            Else
                Frm.rbtnCm.Checked = False
                Frm.rbtnIn.Checked = True
                Frm.lblHeightUnit.Text = "in"
            End If
            ' The stored weight is divided by its Convert factor and shown with one decimal. It is
            ' multiplied by 2.204623 only when UnitWeight is exactly 1. With a Convert of 10, a
            ' stored 800 shows 80.0 kg or 176.4 lb. A stored zero leaves the box empty.
            If Device.PatientPara(Deklarationen.PatientNames.Weight).value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.txtWeight.Text = Format(2.204623 * Device.PatientPara(Deklarationen.PatientNames.Weight).value / Device.PatientPara(Deklarationen.PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.txtWeight.Text = Format(Device.PatientPara(Deklarationen.PatientNames.Weight).value / Device.PatientPara(Deklarationen.PatientNames.Weight).Convert, "0.0")
                End If
            Else
                Frm.txtWeight.Text = ""
            End If
            ' Centimetres are shown as stored, without the Convert factor. Inches are the value
            ' times 0.393701, rounded to a whole number: 180 becomes 70.866 and shows as 71. A
            ' stored zero leaves the box empty.
            If Device.PatientPara(Deklarationen.PatientNames.Height).value <> 0 Then
                If UnitHeight = 1 Then
                    Frm.txtHeight.Text = Math.Round(Device.PatientPara(Deklarationen.PatientNames.Height).value * 0.393701, 0)
                Else
                    Frm.txtHeight.Text = Device.PatientPara(Deklarationen.PatientNames.Height).value
                End If
            Else
                Frm.txtHeight.Text = ""
            End If
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlBMI.Left = LeftMargin
            Frm.pnlBMI.Top = TextboxOffset
            ' The BMI panel takes 40% of the row width and the blood-pressure panel starts at 42%
            ' and is 58% wide, so the two together fill one row with a 2% gap.
            Frm.pnlBMI.Width = PnlWidth * 0.4
            Frm.pnlBMI.Height = PnlHeight
            Frm.pnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblBMI.AutoSize = True
            Frm.lblBMI.Left = 0.02 * PnlWidth
            Frm.lblBMI.Top = (PnlHeight - Frm.lblBMI.Height) / 2
            Frm.lblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblBMI.Text = PRFrmMain.PatLng(11) 'BMI:
            Frm.lblBMIValue.AutoSize = True
            ' The BMI value follows the label at the label's width plus 4% of the row width. It
            ' relies on AutoSize having already sized lblBMI to its text.
            Frm.lblBMIValue.Left = 0.04 * PnlWidth + Frm.lblBMI.Width
            Frm.lblBMIValue.Top = (PnlHeight - Frm.lblBMIValue.Height) / 2
            Frm.lblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.pnlBP.Left = LeftMargin + 0.42 * PnlWidth
            Frm.pnlBP.Top = TextboxOffset
            Frm.pnlBP.Width = PnlWidth * 0.58
            Frm.pnlBP.Height = PnlHeight
            Frm.pnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblBP.AutoSize = True
            Frm.lblBP.Left = 0.02 * PnlWidth
            Frm.lblBP.Top = (PnlHeight - Frm.lblBP.Height) / 2
            Frm.lblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblBP.Text = PRFrmMain.PatLng(12) 'Blutdruck:
            ' Inside the blood-pressure panel the order from left to right is txtMax at 60%, the
            ' slash at 75% and txtMin at 80%, each box 15% of the panel. The systolic value
            ' therefore reads before the diastolic one.
            Frm.txtMin.Height = PnlHeight * 0.9
            Frm.txtMin.Width = Frm.pnlBP.Width * 0.15
            Frm.txtMin.Left = 0.8 * Frm.pnlBP.Width
            Frm.txtMin.Top = (PnlHeight - Frm.txtMin.Height) / 2
            Frm.txtMin.ForeColor = Color.Black
            ' Zero stands for no reading, so the box is left empty instead of showing 0. The
            ' systolic box below follows the same rule.
            If Device.PatientPara(Deklarationen.PatientNames.BPdias).value <> 0 Then
                Frm.txtMin.Text = Device.PatientPara(Deklarationen.PatientNames.BPdias).value
            Else
                Frm.txtMin.Text = ""
            End If
            Frm.lblSlash.AutoSize = True
            Frm.lblSlash.Text = "/"
            Frm.lblSlash.Left = 0.75 * Frm.pnlBP.Width
            Frm.lblSlash.Top = (PnlHeight - Frm.lblSlash.Height) / 2
            Frm.lblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.txtMax.Height = PnlHeight * 0.9
            Frm.txtMax.Width = Frm.pnlBP.Width * 0.15
            Frm.txtMax.Left = 0.6 * Frm.pnlBP.Width
            Frm.txtMax.Top = (PnlHeight - Frm.txtMax.Height) / 2
            Frm.txtMax.ForeColor = Color.Black
            If Device.PatientPara(Deklarationen.PatientNames.BPsys).value <> 0 Then
                Frm.txtMax.Text = Device.PatientPara(Deklarationen.PatientNames.BPsys).value
            Else
                Frm.txtMax.Text = ""
            End If
            ' Both text checks fail when the stored weight or height is zero, because the boxes
            ' are then empty. The extra height check keeps the division away from zero. If the
            ' check fails, lblBMIValue stays empty.
            Frm.lblBMIValue.Text = ""
            ' VB's And evaluates both text comparisons; they only read the boxes, so this has no
            ' side effect.
            If Frm.txtWeight.Text <> "" And Frm.txtHeight.Text <> "" Then
                If Device.PatientPara(Deklarationen.PatientNames.Height).value <> 0 Then
                    ' Weight and height are both divided by their Convert factors before squaring.
                    ' For example, weight 80 and height 180 with a height Convert of 100 give 80 /
                    ' 1.8² = 24.69, shown as 24.7. This value is always metric, whatever unit the
                    ' boxes display.
                    PatientWeight = Device.PatientPara(Deklarationen.PatientNames.Weight).value / Device.PatientPara(Deklarationen.PatientNames.Weight).Convert
                    PatientHeight = Device.PatientPara(Deklarationen.PatientNames.Height).value / Device.PatientPara(Deklarationen.PatientNames.Height).Convert
                    Frm.lblBMIValue.Text = Format(PatientWeight / (PatientHeight ^ 2), "0.0")
                End If
            End If
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlInsurance.Left = LeftMargin
            Frm.pnlInsurance.Top = TextboxOffset
            Frm.pnlInsurance.Width = PnlWidth
            Frm.pnlInsurance.Height = PnlHeight
            Frm.pnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblInsurance.AutoSize = True
            Frm.lblInsurance.Left = 0.02 * PnlWidth
            Frm.lblInsurance.Top = (PnlHeight - Frm.lblInsurance.Height) / 2
            Frm.lblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblInsurance.Text = PRFrmMain.PatLng(13) 'Versicherung
            Frm.txtInsurance.Height = PnlHeight * 0.9
            Frm.txtInsurance.Width = PnlWidth * 0.6
            Frm.txtInsurance.Left = 0.37 * PnlWidth
            Frm.txtInsurance.Top = (PnlHeight - Frm.txtInsurance.Height) / 2
            Frm.txtInsurance.ForeColor = Color.Black
            Frm.txtInsurance.Text = Device.PatientPara(Deklarationen.PatientNames.Insurance).value
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.pnlGP.Left = LeftMargin
            Frm.pnlGP.Top = TextboxOffset
            Frm.pnlGP.Width = PnlWidth
            Frm.pnlGP.Height = PnlHeight
            Frm.pnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblGP.AutoSize = True
            Frm.lblGP.Left = 0.02 * PnlWidth
            Frm.lblGP.Top = (PnlHeight - Frm.lblGP.Height) / 2
            Frm.lblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblGP.Text = PRFrmMain.PatLng(14) 'Hausarzt
            Frm.txtGP.Height = PnlHeight * 0.9
            Frm.txtGP.Width = PnlWidth * 0.6
            Frm.txtGP.Left = 0.37 * PnlWidth
            Frm.txtGP.Top = (PnlHeight - Frm.txtGP.Height) / 2
            Frm.txtGP.ForeColor = Color.Black
            Frm.txtGP.Text = Device.PatientPara(Deklarationen.PatientNames.Physician).value
            TextboxOffset = TextboxOffset + PnlHeight + Height
            Frm.lblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.lblComment.BackColor = PRFrmMain.BackColor
            Frm.lblComment.AutoSize = True
            Frm.lblComment.Text = PRFrmMain.PatLng(15) 'Kommentar:
            ' The comment heading sits in the right column, indented by the same amount as the
            ' patient heading, and 2% of the panel height below the last row.
            Frm.lblComment.Left = LeftMargin + Frm.lblPatient.Left
            Frm.lblComment.Top = TextboxOffset + 0.02 * Frm.pnlPatient.Height
            Frm.txtComment.ForeColor = Color.Black
            Frm.txtComment.Text = Device.PatientPara(Deklarationen.PatientNames.Comment).value
            TextboxOffset = TextboxOffset + PnlHeight + Height
            ' The comment box is as tall as three rows plus the two gaps between them. After it
            ' the offset moves on by the box height and two gaps, where the buttons go.
            Frm.txtComment.Height = 3 * PnlHeight + 2 * Height
            Frm.txtComment.Width = PnlWidth
            Frm.txtComment.Left = LeftMargin
            Frm.txtComment.Top = TextboxOffset
            Frm.txtComment.MultiLine = True
            TextboxOffset = TextboxOffset + Frm.txtComment.Height + Height * 2
            'Buttons
            Frm.lblTest.Text = PRFrmMain.PatLng(18) 'Reset
            ButtonsWidth = Frm.lblTest.Width
            Frm.lblTest.Text = PRFrmMain.PatLng(19) 'Übernehmen / Zurück
            If ButtonsWidth < Frm.lblTest.Width Then
                ButtonsWidth = Frm.lblTest.Width
            End If
            Frm.btnReset.Text = PRFrmMain.PatLng(18)
            Frm.btnAccept.Text = PRFrmMain.PatLng(19) 'Übernehmen
            Frm.btnReset.Width = ButtonsWidth * 2.5
            Frm.btnAccept.Width = ButtonsWidth * 2.5
            Frm.btnReset.Height = PnlHeight
            Frm.btnAccept.Height = PnlHeight
            Frm.btnReset.Top = TextboxOffset
            Frm.btnAccept.Top = TextboxOffset
            ' Accept is right-aligned with the comment box. Reset is placed two button widths
            ' further left, which leaves a gap of one button width between the two.
            Frm.btnAccept.Left = Frm.txtComment.Left + Frm.txtComment.Width - Frm.btnAccept.Width
            Frm.btnReset.Left = Frm.btnAccept.Left - 2 * Frm.btnAccept.Width
            ' The patient panel's height is now reset to end at the bottom of the buttons plus a
            ' margin equal to the heading's top offset. The display panels below depend on this
            ' value, so this line must run before them.
            Frm.pnlPatient.Height = Frm.btnReset.Top + Frm.btnReset.Height + Frm.lblPatient.Top


            'Display
            Frm.pnlDisplay.BorderStyle = BorderStyle.Fixed3D
            ' The display panel takes 60% of the form width and whatever is left of 90% of the
            ' form height after the patient panel. It starts 3% of the form height below the
            ' patient panel.
            Frm.pnlDisplay.Width = 0.6 * PatientPanelWidth
            Frm.pnlDisplay.Height = 0.9 * PatientPanelHeigth - Frm.pnlPatient.Height
            Frm.pnlDisplay.Top = Frm.pnlPatient.Top + Frm.pnlPatient.Height + 0.03 * PatientPanelHeigth
            Frm.pnlDisplay.Left = 0.04 * PatientPanelWidth
            Frm.pnlDisplay.Parent = Frm

            Frm.pnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.pnlCharacter.Width = 0.3 * PatientPanelWidth
            Frm.pnlCharacter.Height = Frm.pnlDisplay.Height
            Frm.pnlCharacter.Top = Frm.pnlDisplay.Top
            ' The character panel starts at 68% of the form width (4% margin, 60% display, 4%
            ' gap), is 30% wide, and shares the display panel's top and height.
            Frm.pnlCharacter.Left = 0.08 * PatientPanelWidth + 0.6 * PatientPanelWidth
            Frm.pnlCharacter.Parent = Frm

            Frm.lblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.lblDisplay.BackColor = PRFrmMain.BackColor
            Frm.lblDisplay.AutoSize = True
            Frm.lblDisplay.Text = PRFrmMain.PatLng(28) 'Display
            Frm.lblDisplay.Left = Frm.lblPatient.Left
            Frm.lblDisplay.Top = Frm.lblPatient.Top

            Frm.lblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.lblCharacter.BackColor = PRFrmMain.BackColor
            Frm.lblCharacter.AutoSize = True
            Frm.lblCharacter.Text = PRFrmMain.PatLng(21) 'Fenster
            Frm.lblCharacter.Left = Frm.lblPatient.Left
            Frm.lblCharacter.Top = Frm.lblPatient.Top

            ' Display rows reuse the patient panel's LeftMargin, first-row top and PnlWidth. Only
            ' the row height changes: the area below the first-row top is split into six slots,
            ' each 95% row and 5% gap. With a 300-high display and a top of 54, 246 / 6 = 41 gives
            ' PnlHeight 39 and a gap of 2.
            LeftMargin = 0.01 * Frm.pnlPatient.Width
            TextboxOffset = Frm.pnlPatID.Top
            PnlHeight = 0.95 * (Frm.pnlDisplay.Height - TextboxOffset) / 6 'Bereich des Displays in 6 Teile
            Height = 0.05 * (Frm.pnlDisplay.Height - TextboxOffset) / 6
            'Blower
            Frm.pnlBlower.Left = LeftMargin
            Frm.pnlBlower.Top = TextboxOffset
            Frm.pnlBlower.Width = PnlWidth
            ' The blower panel spans three rows and their two gaps, leaving space for the on/off
            ' button in its first row and the pressure bar graphic below it.
            Frm.pnlBlower.Height = PnlHeight * 3 + 2 * Height
            Frm.pnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.picBlower.Width = PnlHeight / 2.5
            Frm.picBlower.Height = PnlHeight / 2.5
            Frm.picBlower.Left = 0.05 * PnlWidth
            Frm.picBlower.Top = (PnlHeight - Frm.picBlower.Height) / 2
            Frm.lblBlower.AutoSize = True
            Frm.lblBlower.Left = 0.1 * PnlWidth
            Frm.lblBlower.Top = (PnlHeight - Frm.lblBlower.Height) / 2
            Frm.lblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblBlower.Text = PRFrmMain.PatLng(30) 'Gebläse
            ' LblTest is a new, unparented label built with the normal font. Only its height is
            ' read, to decide how tall the on/off button must be.
            LblTest = New Label
            LblTest.Font = FontNormal
            LblTest.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6) 'Schalten
            ' When 70% of the row is shorter than the measuring label, the button gets 71% of the
            ' row and a top of 7.5% of the row. Otherwise it is 70% of the row and centred, which
            ' puts its top at 15%.
            If 0.7 * PnlHeight < LblTest.Height Then
                Frm.btnOnoff.Height = 0.71 * PnlHeight
                Frm.btnOnoff.Top = 0.15 * PnlHeight / 2
            Else
                Frm.btnOnoff.Height = 0.7 * PnlHeight
                Frm.btnOnoff.Top = (PnlHeight - Frm.btnOnoff.Height) / 2
            End If
            Frm.btnOnoff.Width = 0.3 * PnlWidth
            ' The on/off button is 30% of the row width and right-aligned at 98% of it.
            Frm.btnOnoff.Left = 0.98 * PnlWidth - Frm.btnOnoff.Width
            Frm.btnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.btnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            'Pressure
            TextboxOffset = TextboxOffset + Height + PnlHeight
            Frm.lblPressure.AutoSize = True
            Frm.lblPressure.Left = 0.1 * PnlWidth
            ' The pressure caption sits 1.1 label heights above the bottom of three rows, so its
            ' baseline clears the bottom of the blower panel.
            Frm.lblPressure.Top = PnlHeight * 3 - 1.1 * Frm.lblPressure.Height
            Frm.lblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblPressure.Text = PRFrmMain.PatLng(34) 'Druck

            Frm.lblPressureUnit.AutoSize = True
            Frm.lblPressureUnit.Left = 0.4 * PnlWidth
            Frm.lblPressureUnit.Top = Frm.lblPressure.Top
            Frm.lblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblPressureUnit.Text = PressureText 'cmH2O

            ' The bar width comes from 70% of the row width divided by 39 and rounded. With
            ' PnlWidth 431: 301.7 → 302, then 302 / 39 = 7.74 → 8. PressureWidth is 24, Distance
            ' is 24 / 28 = 0.86 → 1 and is raised to the minimum of 2, and NumberOfBars becomes 1.
            ' Distance is the wide gap and NumberOfBars the narrow gap, both in pixels.
            PanelWidth = CInt(CInt(0.7 * PnlWidth) / 39) '40 pressurebars with 39 spaces between them
            PressureWidth = CInt(3 * PanelWidth)
            Distance = PressureWidth / 28
            If Distance < 2 Then Distance = 2
            NumberOfBars = Distance / 2
            ' PressureWidth is reset here and used from now on as the running sum of the gaps
            ' placed so far.
            PressureWidth = 0 ' graphical representation for pressure!
            ' This whole block runs only on the first layout of a form, because IsInitialized is
            ' set to True at the end of the method. Later calls keep the existing bars and scale
            ' labels unchanged.
            If Not (Frm.IsInitialized) Then
                '40 pressurebars with 39 spaces between them
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * PnlHeight
                Frm.PnlBack.Height = PnlHeight
                ' The strip holds 40 bars, 20 wide gaps, 20 narrow gaps and one extra wide gap as
                ' a trailing margin. With the sample numbers that is 8 * 40 + 2 * 21 + 1 * 20 =
                ' 382.
                Frm.PnlBack.Width = PanelWidth * 40 + Distance * 21 + NumberOfBars * 20
                Frm.PnlBack.Left = 0.1 * PnlWidth

                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * PnlHeight
                Frm.PnlColor.Width = PanelWidth * 40 + Distance * 21 + NumberOfBars * 20
                Frm.PnlColor.Left = 0
                ' PnlColor is a thin strip 10% of a row high across the top of PnlBack, above the
                ' bars, which start at 15%. It holds the gap markers built next.
                Frm.PnlColor.Parent = Frm.PnlBack

                ' Panels of an earlier array are removed from PnlColor before the array is
                ' replaced. Removal runs from the highest index down to 0.
                If Not (PnlPressureBack Is Nothing) Then
                    If PnlPressureBack.Count > 0 Then
                        For LoopCount = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(LoopCount))
                        Next
                    End If
                End If
                ' The code relies on AddNewPanel making the new panel available at index
                ' LoopCount, because each panel is indexed straight after it is added.
                PnlPressureBack = New PnlArray(Frm)
                ' The 35 markers fill the gaps that follow bars 0 to 34. Even indexes take the
                ' narrow width and odd indexes the wide width, and each one's left edge is the end
                ' of the bar before it. With the sample numbers, marker 0 is at 2 + 8 + 0 = 10 (1
                ' wide) and marker 1 is at 2 + 8 + 8 + 1 = 19 (2 wide), exactly where the gaps
                ' after bar 0 and bar 1 fall.
                For LoopCount = 0 To 34
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(LoopCount))
                    PnlPressureBack(LoopCount).Top = 0
                    ' The markers are a full row tall but sit inside the 10% strip, so only the
                    ' strip's height of each marker can show.
                    PnlPressureBack(LoopCount).Height = PnlHeight
                    PnlPressureBack(LoopCount).Left = Distance + PanelWidth + LoopCount * PanelWidth + PressureWidth
                    If LoopCount Mod 2 = 0 Then
                        PnlPressureBack(LoopCount).Width = NumberOfBars
                        PressureWidth = PressureWidth + NumberOfBars
                    Else
                        PnlPressureBack(LoopCount).Width = Distance
                        PressureWidth = PressureWidth + Distance
                    End If
                    PnlPressureBack(LoopCount).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next

                ' Old bars are removed from PnlBack, the parent they were added to, from the
                ' highest index down, before the array is replaced.
                If Not (PnlPressureBar Is Nothing) Then
                    If PnlPressureBar.Count > 0 Then
                        For LoopCount = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(LoopCount))
                        Next
                    End If
                End If

                PnlPressureBar = New PnlArray(Frm)
                PressureWidth = 0
                ' Each bar is preceded by a gap: a wide one before even indexes and a narrow one
                ' before odd indexes. Bars therefore come in pairs split by a narrow gap, with a
                ' wide gap between pairs. With the sample numbers the bars start at 2, 11 and 21,
                ' each 8 wide, and bar 39 ends at 380.
                For LoopCount = 0 To 39
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(LoopCount))
                    PnlPressureBar(LoopCount).Top = 0.15 * PnlHeight
                    PnlPressureBar(LoopCount).Height = 0.8 * PnlHeight
                    PnlPressureBar(LoopCount).Width = PanelWidth
                    If LoopCount Mod 2 = 0 Then PressureWidth = PressureWidth + Distance Else PressureWidth = PressureWidth + NumberOfBars
                    PnlPressureBar(LoopCount).Left = LoopCount * PanelWidth + PressureWidth
                    PnlPressureBar(LoopCount).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next
                ' The scale labels 0, 10 and 20 are centred on the start, middle and end of
                ' PnlBack. They share one top edge, taken from lblFirstPress's height.
                Frm.lblFirstPress.Text = "0"
                Frm.lblMiddlePress.Text = "10"
                Frm.lblEndPress.Text = "20"
                Frm.lblFirstPress.Top = PnlHeight * 1.4 - Frm.lblFirstPress.Height
                Frm.lblMiddlePress.Top = PnlHeight * 1.4 - Frm.lblFirstPress.Height
                Frm.lblEndPress.Top = PnlHeight * 1.4 - Frm.lblFirstPress.Height
                Frm.lblFirstPress.Left = 0.1 * PnlWidth - Frm.lblFirstPress.Width * 0.5
                Frm.lblMiddlePress.Left = 0.1 * PnlWidth + 0.5 * Frm.PnlBack.Width - Frm.lblMiddlePress.Width * 0.5
                Frm.lblEndPress.Left = 0.1 * PnlWidth + Frm.PnlBack.Width - Frm.lblEndPress.Width * 0.5
            End If

            TextboxOffset = Frm.pnlPatID.Top
            ' The right-hand display column starts one margin past the blower panel and is as wide
            ' as the display minus three margins and the blower width, which leaves a margin on
            ' each side.
            Frm.pnlTherapy.Left = 2 * LeftMargin + Frm.pnlBlower.Width
            Frm.pnlTherapy.Top = Frm.pnlPatID.Top
            Frm.pnlTherapy.Width = Frm.pnlDisplay.Width - 3 * LeftMargin - PnlWidth
            Frm.pnlTherapy.Height = PnlHeight
            Frm.pnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.picTherapy.Width = PnlHeight / 2.5
            Frm.picTherapy.Height = PnlHeight / 2.5
            Frm.picTherapy.Left = 0.05 * PnlWidth
            Frm.picTherapy.Top = (PnlHeight - Frm.picTherapy.Height) / 2
            Frm.lblTherapy.AutoSize = True
            Frm.lblTherapy.Left = 0.1 * PnlWidth
            Frm.lblTherapy.Top = (PnlHeight - Frm.lblTherapy.Height) / 2
            Frm.lblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' This row uses the same text entry, PatLng(30), as the blower caption.
            Frm.lblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.pnlTherapy.Visible = True
            TextboxOffset = TextboxOffset + Height + PnlHeight
            Frm.pnlSoftstart.Left = 2 * LeftMargin + Frm.pnlBlower.Width
            Frm.pnlSoftstart.Top = TextboxOffset
            Frm.pnlSoftstart.Width = Frm.pnlDisplay.Width - 3 * LeftMargin - PnlWidth
            Frm.pnlSoftstart.Height = PnlHeight
            Frm.pnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.picSoftstart.Width = PnlHeight / 2.5
            Frm.picSoftstart.Height = PnlHeight / 2.5
            Frm.picSoftstart.Left = 0.05 * PnlWidth
            Frm.picSoftstart.Top = (PnlHeight - Frm.picSoftstart.Height) / 2
            Frm.lblSoftstart.AutoSize = True
            Frm.lblSoftstart.Left = 0.1 * PnlWidth
            Frm.lblSoftstart.Top = (PnlHeight - Frm.lblSoftstart.Height) / 2
            Frm.lblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblSoftstart.Text = PRFrmMain.PatLng(31) 'Slope
            Frm.pnlSoftstart.Visible = True
            TextboxOffset = TextboxOffset + Height + PnlHeight
            Frm.pnlMasktest.Left = 2 * LeftMargin + Frm.pnlBlower.Width
            Frm.pnlMasktest.Top = TextboxOffset
            Frm.pnlMasktest.Width = Frm.pnlDisplay.Width - 3 * LeftMargin - PnlWidth
            Frm.pnlMasktest.Height = PnlHeight
            Frm.pnlMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.picMasktest.Width = PnlHeight / 2.5
            Frm.picMasktest.Height = PnlHeight / 2.5
            Frm.picMasktest.Left = 0.05 * PnlWidth
            Frm.picMasktest.Top = (PnlHeight - Frm.picMasktest.Height) / 2
            Frm.lblMasktest.AutoSize = True
            Frm.lblMasktest.Left = 0.1 * PnlWidth
            Frm.lblMasktest.Top = (PnlHeight - Frm.lblMasktest.Height) / 2
            Frm.lblMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblMasktest.Text = PRFrmMain.PatLng(32) 'Maskentest
            Frm.pnlMasktest.Visible = True
            'next column
            LeftMargin = 0.01 * Frm.pnlPatient.Width
            TextboxOffset = Frm.pnlPatID.Top
            Frm.pnlMode.Left = LeftMargin
            Frm.pnlMode.Top = TextboxOffset
            Frm.pnlMode.Width = PnlWidth * 0.65
            Frm.pnlMode.Height = PnlHeight
            Frm.pnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblMode.AutoSize = True
            Frm.lblMode.Left = 0.02 * PnlWidth
            Frm.lblMode.Top = (PnlHeight - Frm.lblMode.Height) / 2
            Frm.lblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblMode.Text = PRFrmMain.PatLng(22) 'Therapy
            Frm.lblModeValue.AutoSize = True
            Frm.lblModeValue.Left = 0.45 * PnlWidth
            Frm.lblModeValue.Top = (PnlHeight - Frm.lblModeValue.Height) / 2
            Frm.lblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            'Maximaldruck
            Frm.pnlMaxPressure.Visible = False
            TextboxOffset = TextboxOffset + Height + PnlHeight
            Frm.pnlStartPressure.Left = LeftMargin
            Frm.pnlStartPressure.Top = TextboxOffset
            Frm.pnlStartPressure.Width = PnlWidth * 0.65
            Frm.pnlStartPressure.Height = PnlHeight
            Frm.pnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblStartPressure.AutoSize = True
            Frm.lblStartPressure.Left = 0.02 * PnlWidth
            Frm.lblStartPressure.Top = (PnlHeight - Frm.lblStartPressure.Height) / 2
            Frm.lblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblStartPressureValue.AutoSize = True
            Frm.lblStartPressureValue.Left = 0.45 * PnlWidth
            Frm.lblStartPressureValue.Top = (PnlHeight - Frm.lblStartPressureValue.Height) / 2
            Frm.lblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Mode 0 shows the CPAP pressure. Every other mode shows the inspiratory pressure as
            ' the start value and the expiratory pressure as the minimum. Each value is divided by
            ' its Convert factor and followed by the unit text; a stored 100 with a Convert of 10
            ' shows as "10" and the unit.
            If Device.DevicePara(ParaNames.Mode).value = 0 Then
                Frm.lblStartPressureValue.Text = Device.DevicePara(ParaNames.PressCPAP).value / Device.DevicePara(ParaNames.PressCPAP).Convert & " " & PressureText
            Else
                Frm.lblStartPressureValue.Text = Device.DevicePara(ParaNames.PressureInsp).value / Device.DevicePara(ParaNames.PressureInsp).Convert & " " & PressureText
                Frm.lblMinPressureValue.Text = Device.DevicePara(ParaNames.PressureExsp).value / Device.DevicePara(ParaNames.PressureExsp).Convert & " " & PressureText
            End If
            ' Only modes 0 and 3 set the mode name, the captions and the visibility of the
            ' minimum-pressure row. Any other mode keeps whatever those controls already show.
            If Device.DevicePara(ParaNames.Mode).value = 0 Then
                Frm.lblModeValue.Text = "CPAP"
                Frm.pnlMinPressure.Visible = False
                Frm.pnlMaxPressure.Visible = False
                Frm.lblStartPressure.Text = PRFrmMain.DeviceLng(7)
            ElseIf Device.DevicePara(ParaNames.Mode).value = 3 Then
                Frm.lblModeValue.Text = "Bilevel S"
                Frm.pnlMinPressure.Visible = True
                Frm.pnlMaxPressure.Visible = False
                Frm.lblStartPressure.Text = PRFrmMain.PatLng(42) 'Druck inspiratorisch:
                Frm.lblMinPressure.Text = PRFrmMain.PatLng(43) 'Druck exspiratorisch:
            End If
            ' In CPAP the offset is not advanced, so the hidden minimum-pressure panel takes the
            ' same slot as the start pressure, and the serial number row follows directly below
            ' the start pressure.
            If Not (Device.DevicePara(ParaNames.Mode).value = 0) Then
                TextboxOffset = TextboxOffset + Height + PnlHeight
            End If
            Frm.pnlMinPressure.Left = LeftMargin
            Frm.pnlMinPressure.Top = TextboxOffset
            Frm.pnlMinPressure.Width = PnlWidth * 0.65
            Frm.pnlMinPressure.Height = PnlHeight
            Frm.pnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblMinPressure.AutoSize = True
            Frm.lblMinPressure.Left = 0.02 * PnlWidth
            Frm.lblMinPressure.Top = (PnlHeight - Frm.lblMinPressure.Height) / 2
            Frm.lblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblMinPressureValue.AutoSize = True
            Frm.lblMinPressureValue.Left = 0.45 * PnlWidth
            Frm.lblMinPressureValue.Top = (PnlHeight - Frm.lblMinPressureValue.Height) / 2
            Frm.lblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            TextboxOffset = TextboxOffset + Height + PnlHeight
            Frm.pnlSN.Left = LeftMargin
            Frm.pnlSN.Top = TextboxOffset
            Frm.pnlSN.Width = PnlWidth * 0.65
            Frm.pnlSN.Height = PnlHeight
            Frm.pnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblSN.AutoSize = True
            Frm.lblSN.Left = 0.02 * PnlWidth
            Frm.lblSN.Top = (PnlHeight - Frm.lblSN.Height) / 2
            Frm.lblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblSN.Text = PRFrmMain.PatLng(26) 'Seriennummer
            Frm.lblSNValue.AutoSize = True
            Frm.lblSNValue.Left = 0.45 * PnlWidth
            Frm.lblSNValue.Top = (PnlHeight - Frm.lblSNValue.Height) / 2
            Frm.lblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Only the first 16 characters of the stored serial number are shown.
            Frm.lblSNValue.Text = Left(Device.DevicePara(ParaNames.SerialNumber).value, 16)
            TextboxOffset = TextboxOffset + Height + PnlHeight
            Frm.pnlSVersion.Left = LeftMargin
            Frm.pnlSVersion.Top = TextboxOffset
            Frm.pnlSVersion.Width = PnlWidth * 0.65
            Frm.pnlSVersion.Height = PnlHeight
            Frm.pnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblSVersion.AutoSize = True
            Frm.lblSVersion.Text = PRFrmMain.PatLng(27) 'SW-Version
            Frm.lblSVersion.Left = 0.02 * PnlWidth
            Frm.lblSVersion.Top = (PnlHeight - Frm.lblSVersion.Height) / 2
            Frm.lblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.lblSVersionValue.AutoSize = True
            Frm.lblSVersionValue.Left = 0.45 * PnlWidth
            Frm.lblSVersionValue.Top = (PnlHeight - Frm.lblSVersionValue.Height) / 2
            Frm.lblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version is shown as the whole part, a dot, and the fractional part times 1000 as
            ' three digits. For example, 1.25 shows as 1.250.
            Frm.lblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000.0! * (PrSWVersion - Int(PrSWVersion)), "000")
            'Some values
            Frm.pnlCharacter.Visible = True
            Frm.pnlDisplay.Visible = True
            Frm.pnlPatient.Visible = True
            Frm.IsInitialized = True
        Catch ex As Exception
            ' The error is only shown when Debugvar is set; otherwise it is dropped and the method
            ' returns with the layout partly applied.
            If Debugvar Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
        Finally
            ' Pen and StrFmt are created at the top of the method, so they are disposed in
            ' Finally, on the normal path and the error path alike.
            Pen.Dispose()
            StrFmt.Dispose()
        End Try

    End Function


End Class
