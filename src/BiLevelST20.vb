' Configures one bilevel device model on top of BiLevelST. The constructor and DefStructPara fix
' its settings and parameter limits. The FrmPatient DesignView lays out three areas from
' Device.PatientPara and Device.DevicePara: the patient form, the status panel and the device-info
' panel. The FrmParameterPopup DesignView adds a trigger control for one firmware range, and
' UpdateSettingsGraphicDisplay draws the axes and grid for the curve chosen on prFrmSettings. The
' FrmPatient layout is built from fractions of the form size and flows through running PicX/StepY
' offsets, so rows must be placed in order. Frm.IsInitialized is shared state: that layout builds
' the pressure bar panels only while it is False, and sets it True after a run that finishes
' without error.
Imports ObdeRa.gui

''' <summary>
''' Model-specific variant of BiLevelST; every member here overrides or extends the base class
''' behaviour.
''' </summary>
Public Class BiLevelST20
    Inherits BiLevelST

    ''' <summary>
    ''' MyBase.New runs first, so the three settings assigned here replace any values the base
    ''' constructor gave them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ShowAll = True
        Bound = Deklarationen.EnumBounds.Bound95
        WaitTime = 500

    End Sub

    ''' <summary>
    ''' Lays out the patient window in one pass. Each control's size and position is a fraction of
    ''' the form or of a row size, so the layout scales with the form. The patient panel is sized
    ''' first, because the display and character panels take their height from what is left below
    ''' it. Any exception stops the layout where it happened and is only reported when Debugvar is
    ''' set; the panels then stay as far as they got and IsInitialized is not set.
    ''' </summary>
    Public Overrides Function DesignView(ByVal Frm As FrmPatient)
        Dim PenR As New Pen(Color.DarkGoldenrod)
        Dim StFmt As New StringFormat()
        Dim Cnt As Integer
        Dim PicX As Long
        Dim PicY As Long
        Dim PicW As Long
        Dim PicH As Long
        Dim FrmW As Long
        Dim StepX As Long
        Dim StepY As Long
        Dim PanelGap As Long
        Dim StepYBar As Long
        Dim BarGap As Long


        Try
            StFmt.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal
            ' Deklarationen.Brush is shared, so the old brush is disposed before it is replaced; a
            ' new one is created on every layout call.
            If Deklarationen.Brush IsNot Nothing Then Deklarationen.Brush.Dispose()
            Deklarationen.Brush = New SolidBrush(Color.Black)
            ' The form size is read once, and every later measure derives from these two values or
            ' from panel sizes computed from them.
            FrmW = Frm.Width
            PicH = Frm.Height

            'Patient
            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' This starting height of 45% is provisional: once the buttons are placed, the panel
            ' height is set again to fit its content.
            Frm.PnlPatient.Width = CInt(FrmW * 0.94)
            Frm.PnlPatient.Height = CInt(PicH * 0.45)
            Frm.PnlPatient.Top = CInt(PicH * 0.03)
            Frm.PnlPatient.Left = CInt(FrmW * 0.04)
            Frm.PnlPatient.Parent = Frm

            'Patient
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height

            ' Row height, column width, first row offset and row gap all come from the provisional
            ' panel size. With a panel 450 high, PicY is 45, StepY starts at 54 and PanelGap is
            ' 0.01 × 450 = 4.5, which the implicit conversion to Long rounds to 4 (round half to
            ' even). The second row then starts at 54 + 45 + 4 = 103.
            PicY = 0.1 * Frm.PnlPatient.Height
            PicW = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            PicX = 0.01 * Frm.PnlPatient.Width
            StepY = 0.12 * Frm.PnlPatient.Height
            PanelGap = 0.01 * Frm.PnlPatient.Height

            'Patient ID
            Frm.PnlPatID.Left = PicX
            ' The first row starts at 12% of the panel height, which leaves room for the heading
            ' label placed at 1.5%.
            Frm.PnlPatID.Top = StepY
            Frm.PnlPatID.Width = PicW
            Frm.PnlPatID.Height = PicY

            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = 0.02 * PicW
            ' Offsets inside a row are relative to the PicY-tall row panel; (PicY - Height) / 2
            ' centres the control vertically, so AutoSize must already have set the label height.
            Frm.LblPatID.Top = (PicY - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            ' Entry boxes take 90% of the row height and run from 37% to 97% of the row width,
            ' leaving the label the first 37%.
            Frm.TxtPatID.Height = PicY * 0.9
            Frm.TxtPatID.Width = PicW * 0.6
            Frm.TxtPatID.Left = 0.37 * PicW
            Frm.TxtPatID.Top = (PicY - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            ' Each field is filled straight from the matching PatientPara value, so the form shows
            ' what is currently held for the patient.
            Frm.TxtPatID.Text = Device.PatientPara(PatientNames.ID).Value

            'Family Name
            StepY += PicY + PanelGap
            Frm.PnlLName.Left = PicX
            Frm.PnlLName.Top = StepY
            Frm.PnlLName.Width = PicW
            Frm.PnlLName.Height = PicY

            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = 0.02 * PicW
            Frm.LblLName.Top = (PicY - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            Frm.TxtLName.Height = PicY * 0.9
            Frm.TxtLName.Width = PicW * 0.6
            Frm.TxtLName.Left = 0.37 * PicW
            Frm.TxtLName.Top = (PicY - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = Device.PatientPara(PatientNames.LastName).Value

            StepY += PicY + PanelGap
            'First Name
            Frm.PnlFName.Left = PicX
            Frm.PnlFName.Top = StepY
            Frm.PnlFName.Width = PicW
            Frm.PnlFName.Height = PicY

            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = 0.02 * PicW
            Frm.LblFName.Top = (PicY - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            Frm.TxtFName.Height = PicY * 0.9
            Frm.TxtFName.Width = PicW * 0.6
            Frm.TxtFName.Left = 0.37 * PicW
            Frm.TxtFName.Top = (PicY - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = Device.PatientPara(PatientNames.FirstName).Value

            'Sex
            StepY += PicY + PanelGap
            Frm.PnlSex.Left = PicX
            Frm.PnlSex.Top = StepY
            Frm.PnlSex.Width = PicW
            Frm.PnlSex.Height = PicY

            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = 0.02 * PicW
            Frm.LblSex.Top = (PicY - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            ' The two radio buttons each take half of the 60% input span: male starts at 37% and
            ' female at 67%, so together they cover the same area as a text box.
            Frm.RBtnMale.Height = PicY * 0.9
            Frm.RBtnFemale.Height = PicY * 0.9
            Frm.RBtnMale.Width = PicW * 0.6 / 2
            Frm.RBtnFemale.Width = PicW * 0.6 / 2
            Frm.RBtnMale.Left = 0.37 * PicW
            Frm.RBtnMale.Top = (PicY - Frm.RBtnMale.Height) / 2

            Frm.RBtnFemale.Left = 0.67 * PicW
            Frm.RBtnFemale.Top = (PicY - Frm.RBtnFemale.Height) / 2
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            ' Sex is coded 1 for male and 2 for female; any other value, including 0, leaves both
            ' buttons unchecked.
            If (Device.PatientPara(PatientNames.Sex).Value = 1) Then
                Frm.RBtnMale.Checked = True
            ElseIf (Device.PatientPara(PatientNames.Sex).Value = 2) Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            'Birthday
            StepY += PicY + PanelGap
            Frm.PnlBirthday.Left = PicX
            Frm.PnlBirthday.Top = StepY
            Frm.PnlBirthday.Width = PicW
            Frm.PnlBirthday.Height = PicY

            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = 0.02 * PicW
            Frm.LblBirthday.Top = (PicY - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            Frm.TxtBirthday.Height = PicY * 0.9
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = 0.37 * PicW
            Frm.TxtBirthday.Top = (PicY - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black

            ' A Birthday of 0 leaves the box as it was. Otherwise the value is packed with the
            ' year above bit 16, the month in the second byte and the day in the low byte: 1980 ×
            ' 65536 + 5 × 256 + 17 unpacks to DateSerial(1980, 5, 17).
            If (Device.PatientPara(PatientNames.Birthday).Value <> 0) Then
                Frm.TxtBirthday.Text = DateSerial(Device.PatientPara(PatientNames.Birthday).Value \ &H10000, (Device.PatientPara(PatientNames.Birthday).Value \ &H100) And &HFF, Device.PatientPara(PatientNames.Birthday).Value And &HFF)
            End If

            'Street
            StepY += PicY + PanelGap
            Frm.PnlStreet.Left = PicX
            Frm.PnlStreet.Top = StepY
            Frm.PnlStreet.Width = PicW
            Frm.PnlStreet.Height = PicY

            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = 0.02 * PicW
            Frm.LblStreet.Top = (PicY - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            Frm.TxtStreet.Height = PicY * 0.9
            Frm.TxtStreet.Width = PicW * 0.6
            Frm.TxtStreet.Left = 0.37 * PicW
            Frm.TxtStreet.Top = (PicY - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = Device.PatientPara(PatientNames.Street).Value

            'City
            StepY += PicY + PanelGap
            Frm.PnlCity.Left = PicX
            Frm.PnlCity.Top = StepY
            Frm.PnlCity.Width = PicW
            Frm.PnlCity.Height = PicY

            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = 0.02 * PicW
            Frm.LblCity.Top = (PicY - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            Frm.TxtCity.Height = PicY * 0.9
            Frm.TxtCity.Width = PicW * 0.6
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (PicY - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = Device.PatientPara(PatientNames.City).Value

            'Zip Code
            StepY += PicY + PanelGap
            Frm.PnlZipCode.Left = PicX
            Frm.PnlZipCode.Top = StepY
            Frm.PnlZipCode.Width = PicW
            Frm.PnlZipCode.Height = PicY

            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = 0.02 * PicW
            Frm.LblZipCode.Top = (PicY - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            Frm.TxtZipCode.Height = PicY * 0.9
            Frm.TxtZipCode.Width = PicW * 0.6
            Frm.TxtZipCode.Left = 0.37 * PicW
            Frm.TxtZipCode.Top = (PicY - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = Device.PatientPara(PatientNames.Zip).Value

            'Phone
            StepY += PicY + PanelGap
            Frm.PnlPhone.Left = PicX
            Frm.PnlPhone.Top = StepY
            Frm.PnlPhone.Width = PicW
            Frm.PnlPhone.Height = PicY

            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = 0.02 * PicW
            Frm.LblPhone.Top = (PicY - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            Frm.TxtPhone.Height = PicY * 0.9
            Frm.TxtPhone.Width = PicW * 0.6
            Frm.TxtPhone.Left = 0.37 * PicW
            Frm.TxtPhone.Top = (PicY - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = Device.PatientPara(PatientNames.Phone).Value

            ' The right column restarts at the top of the first left row, so both columns line up
            ' row by row.
            StepY = Frm.PnlPatID.Top

            'Weight
            PicX = 0.5312765957446809 * Frm.PnlPatient.Width
            Frm.PnlWeight.Left = PicX
            Frm.PnlWeight.Top = StepY
            Frm.PnlWeight.Width = PicW
            Frm.PnlWeight.Height = PicY

            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = 0.02 * PicW
            Frm.LblWeight.Top = (PicY - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)

            Frm.TxtWeight.Height = PicY * 0.9
            ' Weight and height boxes are narrower (20%) so that the unit label at 58% and the two
            ' unit radio buttons at 68% and 83% (each 15% wide) fit in the same row.
            Frm.TxtWeight.Width = PicW * 0.2
            Frm.TxtWeight.Left = 0.37 * PicW
            Frm.TxtWeight.Top = (PicY - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black

            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * PicW
            Frm.LblWeightUnit.Top = (PicY - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnKg.Height = PicY * 0.9
            Frm.RBtnLb.Height = PicY * 0.9
            Frm.RBtnKg.Width = PicW * 0.15
            Frm.RBtnLb.Width = PicW * 0.15
            Frm.RBtnKg.Left = 0.68 * PicW
            Frm.RBtnKg.Top = (PicY - Frm.RBtnKg.Height) / 2


            Frm.RBtnLb.Left = 0.83 * PicW
            Frm.RBtnLb.Top = (PicY - Frm.RBtnLb.Height) / 2

            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            'Height
            StepY += PicY + PanelGap
            Frm.PnlHeight.Left = PicX
            Frm.PnlHeight.Top = StepY
            Frm.PnlHeight.Width = PicW
            Frm.PnlHeight.Height = PicY

            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = 0.02 * PicW
            Frm.LblHeight.Top = (PicY - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)

            Frm.TxtHeight.Height = PicY * 0.9
            Frm.TxtHeight.Width = PicW * 0.2
            Frm.TxtHeight.Left = 0.37 * PicW
            Frm.TxtHeight.Top = (PicY - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black

            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * PicW
            Frm.LblHeightUnit.Top = (PicY - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnCm.Height = PicY * 0.9
            Frm.RBtnIn.Height = PicY * 0.9
            Frm.RBtnCm.Width = PicW * 0.15
            Frm.RBtnIn.Width = PicW * 0.15
            Frm.RBtnCm.Left = 0.68 * PicW
            Frm.RBtnCm.Top = (PicY - Frm.RBtnCm.Height) / 2

            Frm.RBtnIn.Left = 0.83 * PicW
            Frm.RBtnIn.Top = (PicY - Frm.RBtnIn.Height) / 2

            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' UnitWeight 0 selects kilograms and any other value selects pounds. Both radio states
            ' and the unit label are set explicitly so they cannot disagree.
            If (UnitWeight = 0) Then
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

            ' A stored weight of 0 leaves the box empty. Otherwise Value / Convert gives the
            ' weight and, for pounds, is multiplied by 2.204623. With Value 750 and Convert 10
            ' this shows "75.0", or "165.3" in pounds.
            If Device.PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Format(2.204623 * Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            End If
            ' Height is shown as the raw Value for centimetres and as Value × 0.393701 rounded to
            ' whole inches, e.g. 180 becomes 70.87 and shows as 71. Unlike the BMI below, this
            ' text does not divide by Convert.
            If Device.PatientPara(PatientNames.Height).Value <> 0 Then

                If UnitHeight = 1 Then
                    Frm.TxtHeight.Text = Math.Round(Device.PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = Device.PatientPara(PatientNames.Height).Value
                End If
            End If
            StepY += PicY + PanelGap
            Frm.PnlBMI.Left = PicX
            Frm.PnlBMI.Top = StepY
            ' BMI and blood pressure share one row: BMI takes 40% of the column width and BP
            ' starts at 42%, leaving a 2% gap, and takes the remaining 58%.
            Frm.PnlBMI.Width = PicW * 0.4
            Frm.PnlBMI.Height = PicY

            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = 0.02 * PicW
            Frm.LblBMI.Top = (PicY - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            Frm.LblBMIValue.AutoSize = True
            ' The BMI value label is placed after the BMI caption's measured width plus a 4%
            ' margin, so it follows the caption whatever its length.
            Frm.LblBMIValue.Left = 0.04 * PicW + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (PicY - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PnlBP.Left = PicX + 0.42 * PicW
            Frm.PnlBP.Top = StepY
            Frm.PnlBP.Width = PicW * 0.58
            Frm.PnlBP.Height = PicY

            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = 0.02 * PicW
            Frm.LblBP.Top = (PicY - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)

            ' Within the BP panel, TxtMax sits at 60%, the slash at 75% and TxtMin at 80%, so the
            ' row reads systolic / diastolic. Each box is 15% of the BP panel width.
            Frm.TxtMin.Height = PicY * 0.9
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (PicY - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black

            ' A stored value of 0 leaves the blood pressure box empty rather than showing "0".
            If Device.PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = Device.PatientPara(PatientNames.BPdias).Value
            End If

            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (PicY - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.TxtMax.Height = PicY * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (PicY - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black

            If Device.PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = Device.PatientPara(PatientNames.BPsys).Value
            End If
            ' This runs after the weight and height boxes are filled, and those are only filled
            ' for nonzero values. The checks together mean a BMI is shown only when both values
            ' exist, and a zero height can never reach the division.
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim Height As Single
                    Dim Weight As Single
                    Weight = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert
                    Height = Device.PatientPara(PatientNames.Height).Value / Device.PatientPara(PatientNames.Height).Convert
                    ' BMI is weight divided by height squared, using the Convert-scaled values. If
                    ' weight comes out at 75 and height at 1.8, the result is 75 / 3.24 = 23.148,
                    ' shown as "23.1".
                    Frm.LblBMIValue.Text = Format(Weight / (Height ^ 2), "0.0")
                End If
            End If
            StepY += PicY + PanelGap
            Frm.PnlInsurance.Left = PicX
            Frm.PnlInsurance.Top = StepY
            Frm.PnlInsurance.Width = PicW
            Frm.PnlInsurance.Height = PicY

            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = 0.02 * PicW
            Frm.LblInsurance.Top = (PicY - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            Frm.TxtInsurance.Height = PicY * 0.9
            Frm.TxtInsurance.Width = PicW * 0.6
            Frm.TxtInsurance.Left = 0.37 * PicW
            Frm.TxtInsurance.Top = (PicY - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = Device.PatientPara(PatientNames.Insurance).Value

            StepY += PicY + PanelGap
            Frm.PnlGP.Left = PicX
            Frm.PnlGP.Top = StepY
            Frm.PnlGP.Width = PicW
            Frm.PnlGP.Height = PicY

            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = 0.02 * PicW
            Frm.LblGP.Top = (PicY - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            Frm.TxtGP.Height = PicY * 0.9
            Frm.TxtGP.Width = PicW * 0.6
            Frm.TxtGP.Left = 0.37 * PicW
            Frm.TxtGP.Top = (PicY - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = Device.PatientPara(PatientNames.Physician).Value

            'Comment
            StepY += PicY + PanelGap
            ' The comment caption goes in the right column under the GP row. PicX plus the
            ' heading's own left offset keeps it indented like the panel heading.
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            Frm.LblComment.Left = PicX + Frm.LblPatient.Left
            Frm.LblComment.Top = StepY + 0.02 * Frm.PnlPatient.Height
            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = Device.PatientPara(PatientNames.Comment).Value


            StepY += PicY + PanelGap
            'Picture Height Text Box 
            Frm.TxtComment.Height = 3 * PicY + 2 * PanelGap
            Frm.TxtComment.Width = PicW
            Frm.TxtComment.Left = PicX
            Frm.TxtComment.Top = StepY
            Frm.TxtComment.Multiline = True

            ' The buttons go two gaps below the comment box.
            StepY += Frm.TxtComment.Height + PanelGap * 2

            'Reset / Accept Button
            Dim size As Integer
            ' LblTest is used only as a measuring label: each caption is set in turn and the wider
            ' one is kept, so both buttons get the same width. For example, captions 40 and 55
            ' wide give buttons 137 wide after rounding.
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            size = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(37)
            If (size < Frm.LblTest.Width) Then
                size = Frm.LblTest.Width
            End If

            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(37)
            Frm.BtnReset.Width = size * 2.5
            Frm.BtnAccept.Width = size * 2.5

            Frm.BtnReset.Height = PicY
            Frm.BtnAccept.Height = PicY

            Frm.BtnReset.Top = StepY
            Frm.BtnAccept.Top = StepY

            ' Accept is right-aligned with the comment box. Reset starts two button widths further
            ' left, which leaves a gap one button wide between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width

            ' The patient panel is now shrunk or grown to end one heading margin below the
            ' buttons, replacing the provisional 45% height.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            'Display Panel
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlDisplay.Width = FrmW * 0.6
            ' The display panel takes what remains of 90% of the form height below the patient
            ' panel, so this must follow the resize above. The two 3% margins account for the
            ' rest.
            Frm.PnlDisplay.Height = PicH * 0.9 - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * PicH
            Frm.PnlDisplay.Left = FrmW * 0.04
            Frm.PnlDisplay.Parent = Frm

            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = FrmW * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' The character panel starts at 68% of the form width and is 30% wide, so it ends at
            ' 98%. This leaves a 4% gap after the display panel, which ends at 64%.
            Frm.PnlCharacter.Left = FrmW * 0.08 + FrmW * 0.6
            Frm.PnlCharacter.Parent = Frm

            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top

            ' The status layout reuses PicW from the patient columns but derives new row sizes
            ' from the display panel height; PicX goes back to the left margin.
            PicX = 0.01 * Frm.PnlPatient.Width
            StepY = Frm.PnlPatID.Top
            ' The status panel splits the height below the heading into 6 rows, with 95% as row
            ' and 5% as gap. Example: a height of 300 with StepY 48 gives 252 / 6 = 42, so PicY is
            ' 40 and PanelGap is 2 after rounding to Long.
            PicY = 0.95 * (Frm.PnlDisplay.Height - StepY) / 6
            PanelGap = 0.05 * (Frm.PnlDisplay.Height - StepY) / 6


            'blower
            Frm.PnlBlower.Left = PicX
            Frm.PnlBlower.Top = StepY
            Frm.PnlBlower.Width = PicW
            ' The blower panel covers three status rows and their two gaps, so the pressure bar
            ' and its labels fit inside it.
            Frm.PnlBlower.Height = 3 * PicY + 2 * PanelGap

            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Status icons are square at 40% of the row height and vertically centred in the first
            ' row.
            Frm.PicBlower.Width = PicY / 2.5
            Frm.PicBlower.Height = PicY / 2.5
            Frm.PicBlower.Left = 0.05 * PicW
            Frm.PicBlower.Top = (PicY - Frm.PicBlower.Height) / 2

            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = 0.1 * PicW
            Frm.LblBlower.Top = (PicY - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)



            'Onoff Button
            Dim LblOnoff As New Label()
            LblOnoff.AutoSize = True
            LblOnoff.Font = Deklarationen.FontNormal
            LblOnoff.Text = PRFrmMain.BtnLng(5) + " / " + PRFrmMain.BtnLng(6)

            ' When the caption is taller than 70% of the row, the button grows to 71% and is
            ' pinned 7.5% from the top instead of being centred. With PicY 40 and a caption 30
            ' high, the button becomes 28 high at Top 3.
            If 0.7 * PicY < LblOnoff.Height Then
                Frm.BtnOnoff.Height = 0.71 * PicY
                Frm.BtnOnoff.Top = 0.15 * PicY / 2
            Else
                Frm.BtnOnoff.Height = 0.7 * PicY
                Frm.BtnOnoff.Top = (PicY - Frm.BtnOnoff.Height) / 2
            End If
            Frm.BtnOnoff.Width = 0.3 * PicW
            Frm.BtnOnoff.Left = 0.98 * PicW - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) + " / " + PRFrmMain.BtnLng(6)

            'Pressure Bar Label
            StepY += PanelGap + PicY
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * PicW
            ' This Top is relative to the blower panel, not StepY. It puts the caption 1.1 label
            ' heights above the bottom of the three-row panel.
            Frm.LblPressure.Top = 3 * PicY - 1.1 * Frm.LblPressure.Height
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)

            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = 0.4 * PicW
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            Dim BarW As Long
            ' Segment width is 70% of the column split into 43 slots and rounded. With PicW 400:
            ' 280 / 43 = 6.51, which rounds to 7. BarH is then 21 and BarH / 31 rounds to 1, so
            ' StepYBar is raised to the minimum of 2 and BarGap becomes 1.
            StepX = CInt(CInt(0.7 * PicW) / 43)
            Dim BarH As Long
            BarH = CInt(3 * StepX)
            StepYBar = BarH / 31
            If (StepYBar < 2) Then
                StepYBar = 2
            End If
            BarGap = StepYBar / 2

            BarW = 0
            ' The pressure bar panels are built only on the first complete layout. Later calls
            ' keep them at the positions computed then, even if PicW has changed.
            If Frm.IsInitialized = False Then

                'Pressure Bar
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * PicY
                Frm.PnlBack.Height = PicY
                ' The back panel holds 40 segments, 20 wide gaps and 20 narrow gaps, plus one more
                ' wide gap at the end. With StepX 7, StepYBar 2 and BarGap 1, this is 280 + 42 +
                ' 20 = 342.
                Frm.PnlBack.Width = StepX * 40 + StepYBar * 21 + BarGap * 20
                Frm.PnlBack.Left = 0.1 * PicW

                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * PicY
                Frm.PnlColor.Width = StepX * 40 + StepYBar * 21 + BarGap * 20
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack

                ' Any panels from an earlier build are removed from their container, last to
                ' first, before the array is replaced, so no stale separators stay on screen.
                If PnlPressureBack IsNot Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For Cnt = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(Cnt))
                        Next
                    End If
                End If
                PnlPressureBack = New PnlArray(Frm)

                ' There are 39 separators, one between each pair of the 40 segments.
                For Cnt = 0 To 38

                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(Cnt))
                    PnlPressureBack(Cnt).Top = 0
                    PnlPressureBack(Cnt).Height = PicY
                    ' Separator Cnt sits right after bar segment Cnt. Left of it are one leading
                    ' wide gap, Cnt+1 segments and the widths of the earlier separators (BarW).
                    ' With StepX 7, StepYBar 2 and BarGap 1, separator 0 covers 9..10 and
                    ' separator 1 covers 17..19.
                    PnlPressureBack(Cnt).Left = StepYBar + StepX + Cnt * StepX + BarW
                    ' Even-numbered separators are narrow (BarGap) and odd ones wide (StepYBar),
                    ' so segments group into pairs: a narrow gap inside a pair and a wide gap
                    ' between pairs.
                    If (Cnt Mod 2) = 0 Then
                        PnlPressureBack(Cnt).Width = BarGap
                        BarW += BarGap
                    Else
                        PnlPressureBack(Cnt).Width = StepYBar
                        BarW += StepYBar
                    End If

                    PnlPressureBack(Cnt).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next


                'pressure Bar
                If PnlPressureBar IsNot Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For Cnt = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(Cnt))
                        Next
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)
                BarW = 0

                ' BarW grows before Left is set, so segment 0 already sits after one wide gap.
                ' With StepX 7, StepYBar 2 and BarGap 1, segments start at 2, 10, 19 and 27.
                ' Segment 39 starts at 273 + 60 = 333 and ends at 340, leaving the last wide gap
                ' to the 342 width.
                For Cnt = 0 To 39
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(Cnt))
                    ' Segments fill 80% of the bar height starting 15% down, so a strip of
                    ' background shows above them.
                    PnlPressureBar(Cnt).Top = 0.15 * PicY
                    PnlPressureBar(Cnt).Height = 0.8 * PicY
                    PnlPressureBar(Cnt).Width = StepX

                    If (Cnt Mod 2) = 0 Then

                        BarW += StepYBar
                    Else

                        BarW += BarGap
                    End If

                    PnlPressureBar(Cnt).Left = Cnt * StepX + BarW
                    PnlPressureBar(Cnt).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next

                'Pressure Labels
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "10"
                Frm.LblEndPress.Text = "20"

                Frm.LblFirstPress.Top = 1.4 * PicY - Frm.LblFirstPress.Height
                Frm.LblMiddlePress.Top = 1.4 * PicY - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = 1.4 * PicY - Frm.LblFirstPress.Height

                Frm.LblFirstPress.Left = 0.1 * PicW - Frm.LblFirstPress.Width * 0.5
                Frm.LblMiddlePress.Left = 0.1 * PicW + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5
                Frm.LblEndPress.Left = 0.1 * PicW + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5
            End If


            ' The second status column restarts at the same top as the blower panel.
            StepY = Frm.PnlPatID.Top


            'Therapy
            Frm.PnlTherapy.Left = 2 * PicX + Frm.PnlBlower.Width
            ' Right-column panels start one margin after the blower panel. Their width is the
            ' display width minus three margins and PicW, so they keep one margin on each side.
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - 3 * PicX - PicW
            Frm.PnlTherapy.Height = PicY

            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicTherapy.Width = PicY / 2.5
            Frm.PicTherapy.Height = PicY / 2.5
            Frm.PicTherapy.Left = 0.05 * PicW
            Frm.PicTherapy.Top = (PicY - Frm.PicTherapy.Height) / 2

            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = 0.1 * PicW
            Frm.LblTherapy.Top = (PicY - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.PnlTherapy.Visible = True

            StepY += PanelGap + PicY
            'Softstart
            Frm.PnlSoftstart.Left = 2 * PicX + Frm.PnlBlower.Width
            Frm.PnlSoftstart.Top = StepY
            Frm.PnlSoftstart.Width = Frm.PnlDisplay.Width - 3 * PicX - PicW
            Frm.PnlSoftstart.Height = PicY

            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicSoftstart.Width = PicY / 2.5
            Frm.PicSoftstart.Height = PicY / 2.5
            Frm.PicSoftstart.Left = 0.05 * PicW
            Frm.PicSoftstart.Top = (PicY - Frm.PicSoftstart.Height) / 2

            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = 0.1 * PicW
            Frm.LblSoftstart.Top = (PicY - Frm.LblSoftstart.Height) / 2
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)
            Frm.PnlSoftstart.Visible = True
            ' For this model, the mask test row is hidden and the leakage and automatic rows take
            ' its place.
            Frm.PnlMasktest.Visible = False

            'Leakage
            StepY += PanelGap + PicY
            Frm.PnlLeakage.Left = 2 * PicX + Frm.PnlBlower.Width
            Frm.PnlLeakage.Top = StepY
            Frm.PnlLeakage.Width = Frm.PnlDisplay.Width - 3 * PicX - PicW
            Frm.PnlLeakage.Height = PicY

            Frm.PnlLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicLeakage.Width = PicY / 2.5
            Frm.PicLeakage.Height = PicY / 2.5
            Frm.PicLeakage.Left = 0.05 * PicW
            Frm.PicLeakage.Top = (PicY - Frm.PicLeakage.Height) / 2

            Frm.LblLeakage.AutoSize = True
            Frm.LblLeakage.Left = 0.1 * PicW
            Frm.LblLeakage.Top = (PicY - Frm.LblLeakage.Height) / 2
            Frm.LblLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLeakage.Text = PRFrmMain.DataLng(25)
            Frm.PnlLeakage.Visible = True

            StepY += PanelGap + PicY
            Frm.PnlAutomatic.Left = 2 * PicX + Frm.PnlBlower.Width
            Frm.PnlAutomatic.Top = StepY
            Frm.PnlAutomatic.Width = Frm.PnlDisplay.Width - 3 * PicX - PicW
            Frm.PnlAutomatic.Height = PicY

            Frm.PnlAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicAutomatic.Width = PicY / 2.5
            Frm.PicAutomatic.Height = PicY / 2.5
            Frm.PicAutomatic.Left = 0.05 * PicW
            Frm.PicAutomatic.Top = (PicY - Frm.PicAutomatic.Height) / 2

            Frm.LblAutomatic.AutoSize = True
            Frm.LblAutomatic.Left = 0.1 * PicW
            Frm.LblAutomatic.Top = (PicY - Frm.LblAutomatic.Height) / 2
            Frm.LblAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblAutomatic.Text = PRFrmMain.PatLng(39)

            Frm.PnlAutomatic.Visible = True


            ' The status row below the blower panel starts one gap after the blower panel's
            ' three-row height, which is the fourth row position.
            StepY = Frm.PnlPatID.Top + PanelGap + Frm.PnlBlower.Height

            Frm.PnlDisplay1.Visible = False

            'Leak
            Frm.PnlDisplay2.Left = PicX
            Frm.PnlDisplay2.Top = StepY
            Frm.PnlDisplay2.Width = PicW
            Frm.PnlDisplay2.Height = PicY

            Frm.PnlDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplay2.AutoSize = True
            Frm.LblDisplay2.Left = 0.1 * PicW
            Frm.LblDisplay2.Top = (PicY - Frm.LblDisplay2.Height) / 2
            Frm.LblDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplay2.Text = PRFrmMain.PatLng(40)

            Frm.LblDisplayValue2.AutoSize = True
            Frm.LblDisplayValue2.Left = 0.4 * PicW
            Frm.LblDisplayValue2.Top = (PicY - Frm.LblDisplayValue2.Height) / 2

            Frm.LblDisplayValue2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplayValue2.Text = ""
            Frm.PnlDisplay2.Visible = True

            'Display values
            PicX = 0.01 * Frm.PnlPatient.Width
            StepY = Frm.PnlPatID.Top


            'Mode
            Frm.PnlMode.Left = PicX
            Frm.PnlMode.Top = StepY
            Frm.PnlMode.Width = PicW * 0.65
            Frm.PnlMode.Height = PicY

            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * PicW
            Frm.LblMode.Top = (PicY - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)

            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * PicW
            Frm.LblModeValue.Top = (PicY - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The mode shown is the DisplayValue of the DeviceMode matching the current Mode
            ' parameter value.
            Frm.LblModeValue.Text = ObdeRa.devicedef.DeviceMode.getMode(Device.DevicePara(ParaNames.Mode).Value).DisplayValue

            Frm.PnlMaxPressure.Visible = False

            'Start Pressure
            StepY += PanelGap + PicY
            Frm.PnlStartPressure.Left = PicX
            Frm.PnlStartPressure.Top = StepY
            Frm.PnlStartPressure.Width = PicW * 0.65
            Frm.PnlStartPressure.Height = PicY

            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Text = PRFrmMain.PatLng(42)
            Frm.LblStartPressure.Left = 0.02 * PicW
            Frm.LblStartPressure.Top = (PicY - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * PicW
            Frm.LblStartPressureValue.Top = (PicY - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Pressures are shown as Value / Convert followed by the unit. Value 100 with Convert
            ' 10 shows "10" and then the unit text.
            Frm.LblStartPressureValue.Text = Device.DevicePara(ParaNames.PressureInsp).Value / Device.DevicePara(ParaNames.PressureInsp).Convert & " " & Device.DevicePara(ParaNames.PressureInsp).Unit

            'End Pressure
            StepY += PanelGap + PicY
            Frm.PnlMinPressure.Left = PicX
            Frm.PnlMinPressure.Top = StepY
            Frm.PnlMinPressure.Width = PicW * 0.65
            Frm.PnlMinPressure.Height = PicY

            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)
            Frm.LblMinPressure.Left = 0.02 * PicW
            Frm.LblMinPressure.Top = (PicY - Frm.LblMinPressure.Height) / 2
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = 0.45 * PicW
            Frm.LblMinPressureValue.Top = (PicY - Frm.LblMinPressureValue.Height) / 2
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressureValue.Text = Device.DevicePara(ParaNames.PressureExsp).Value / Device.DevicePara(ParaNames.PressureExsp).Convert & " " & Device.DevicePara(ParaNames.PressureExsp).Unit


            'SerialNumber
            StepY += PanelGap + PicY
            Frm.PnlSN.Left = PicX
            Frm.PnlSN.Top = StepY
            Frm.PnlSN.Width = PicW * 0.65
            Frm.PnlSN.Height = PicY

            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * PicW
            Frm.LblSN.Top = (PicY - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * PicW
            Frm.LblSNValue.Top = (PicY - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Only the first 16 characters of the serial number are shown; shorter values appear
            ' in full.
            Frm.LblSNValue.Text = Microsoft.VisualBasic.Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16)

            'SWVersion
            StepY += PanelGap + PicY
            Frm.PnlSVersion.Left = PicX
            Frm.PnlSVersion.Top = StepY
            Frm.PnlSVersion.Width = PicW * 0.65
            Frm.PnlSVersion.Height = PicY

            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * PicW
            Frm.LblSVersion.Top = (PicY - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * PicW
            Frm.LblSVersionValue.Top = (PicY - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version shows the whole part, a dot and the fraction as three digits: 5.6 gives
            ' 1000 × 0.6 = 600, which shows as "5.600".
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True
            ' IsInitialized is set only after every step has finished. If an exception skips this
            ' line, the next call rebuilds the pressure bar.
            Frm.IsInitialized = True
        Catch ex As Exception
            ' Errors are shown only when Debugvar is set; otherwise the layout stops silently at
            ' the failing step.
            If (Debugvar) Then
                ErrorMessage("DesignView(FrmPatient), " + ex.ToString(), "AutoTREND")
            End If
        End Try
    End Function


    ''' <summary>
    ''' Adds to the base parameter popup layout. A trigger selector is shown only for software
    ''' versions 5.6 to 5.9, and the controls are realigned afterwards.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized is False while the controls are changed and is set True after the Try
        ' block, even when an exception occurred.
        Frm.IsInitialized = False

        Try

            MyBase.DesignView(Frm)
            ' Control listeners are off while the base class and this code set control values, and
            ' the Finally block turns them back on even if something throws.
            Frm.unregisterCtrlListener()
            ' Both ends of the range are included, and the comparison uses Single literals.
            If PrSWVersion >= 5.6F And PrSWVersion <= 5.9F Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                Frm.LblPress5.Text = PRFrmMain.DeviceLng(49)
                ' The trigger combo box is filled from the Trigger parameter and then coloured
                ' through ViewUtils for that parameter.
                gui.ViewUtils.initParameterControl(Frm.CboPress5, Device.DevicePara(ParaNames.Trigger), False)
                gui.ViewUtils.colorControl(Frm.CboPress5, ParaNames.Trigger)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
            End If
            ' alignControls runs after the trigger row's visibility is decided, so that the
            ' decision is part of the alignment.
            Frm.alignControls()
        Catch ex As Exception
            If (Debugvar) Then
                ErrorMessage("error while design view of FrmParameter " + ex.StackTrace, "BiLevelST20")
            End If
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Sets this model's parameter limits and defaults after the base definitions, so these
    ''' assignments take precedence.
    ''' </summary>
    Public Overrides Function DefStructPara()
        Call MyBase.DefStructPara()
        ' The Language parameter is marked Factory when the current device's software is below 5.6
        ' and unmarked from 5.6 upwards.
        If (devicelog.DeviceModel.getInstance.CurrentDevice().SoftwareVersion < 5.6F) Then
            Device.DevicePara(ParaNames.Language).Factory = True
        Else
            Device.DevicePara(ParaNames.Language).Factory = False
        End If

        ' Both pressures are limited to 50–200 in stored units. UpdateSettingsGraphicDisplay
        ' derives its axis height from this Max divided by Convert; with a Convert of 10 the axis
        ' runs 0–20.
        Device.DevicePara(ParaNames.PressureInsp).Min = 50
        Device.DevicePara(ParaNames.PressureInsp).Max = 200
        Device.DevicePara(ParaNames.PressureExsp).Min = 50
        Device.DevicePara(ParaNames.PressureExsp).Max = 200

        Device.DevicePara(ParaNames.InspirationPerCent).Def = 40

        ' Def, Saved and Value are all set to 0, so the parameter reads 0 whichever of the three
        ' is used.
        Device.DevicePara(ParaNames.BlockTMode).Def = 0
        Device.DevicePara(ParaNames.BlockTMode).Saved = 0
        Device.DevicePara(ParaNames.BlockTMode).Value = 0

    End Function

    ''' <summary>
    ''' Redraws the chart background for the curve selected on prFrmSettings. Axis text goes onto a
    ''' Graphics created for PnlGraphic, and grid lines go into the PicDrawCanvas image. Grid
    ''' coordinates are therefore relative to the canvas origin, while text coordinates add PicLeft
    ''' and PicTop.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim Index As Integer
        Dim Grafic As Graphics = Nothing
        Dim Cnt As Single
        Dim Cnt2 As Integer
        Dim Y As Single
        Dim Font As Font = FontNormal
        Dim PenR As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim YServPos2 As Integer
        Dim YScal As Integer
        Dim YMinLine As Integer

        Try
            Font = FontNormal

            With prFrmSettings
                Index = .SelectedCurveIndex
                ' Indexes 1 to 4 pick the chart title; any other index keeps the previous title
                ' and draws no grid.
                Select Case Index
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                End Select

                ' Without a canvas image there is nothing to draw on. Return still passes through
                ' Finally, which disposes PenR; Grafic is still Nothing at that point.
                If (.PicDrawCanvas.Image Is Nothing) Then
                    Return
                End If
                Grafic = Graphics.FromImage(.PicDrawCanvas.Image)
                ' The panel Graphics is recreated on each call, and the previous one is disposed
                ' first.
                If .GraPnlGraphic IsNot Nothing Then
                    .GraPnlGraphic.Dispose()
                End If
                .GraPnlGraphic = .PnlGraphic.CreateGraphics()
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                Grafic.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' YScal is the axis height in display units. Max 200 with a Convert of 10 gives 20
                ' steps.
                YScal = CInt(Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert)

                ' Y labels appear every 5 units when YScal divides by 5, else every 3 when it
                ' divides by 3, else every 5. YScal 20 labels 20, 15, 10, 5 and 0; YScal 21 labels
                ' every third step.
                If (YScal Mod 5) = 0 Then
                    YServPos2 = 5
                ElseIf (YScal Mod 3) = 0 Then
                    YServPos2 = 3
                Else
                    YServPos2 = 5
                End If

                Select Case Index
                    'Pressure
                    Case 1
                        ' StepY is pixels per pressure unit; the time axis is split into 20
                        ' columns.
                        .StepY = .PicHeight / YScal
                        .StepX = .PicWidth / 20
                        Cnt = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"

                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt, Y)

                        Cnt = .PicLeft
                        Y = .PicTop
                        PenR.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' Cnt2 counts down from the top, so the label is YScal - Cnt2. LblTest's
                        ' width after each text change right-aligns the number against PicLeft.
                        For Cnt2 = 0 To YScal
                            .LblTest.Text = CInt(YScal - Cnt2)
                            Y = .PicTop + Cnt2 * .StepY
                            If (Cnt2 Mod YServPos2) = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If

                            'Horizontal Striche
                            If Cnt2 <> 0 And Cnt2 <> YScal Then
                                Grafic.DrawLine(PenR, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If

                        Next Cnt2

                        'Sekunden Beschriftung
                        .LblTest.Text = "s"
                        Cnt = .PicLeft + .PicWidth
                        Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt, Y)

                        'vertikale Striche
                        Cnt = .PicLeft
                        Y = .PicTop

                        PenR.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Four solid lines at columns 3, 9, 13 and 19 mark the edges of two
                        ' intervals of six columns.
                        Cnt = 3 * .StepX
                        Grafic.DrawLine(PenR, Cnt, 0, Cnt, .PicHeight)

                        Cnt = 9 * .StepX
                        Grafic.DrawLine(PenR, Cnt, 0, Cnt, .PicHeight)

                        Cnt = 13 * .StepX
                        Grafic.DrawLine(PenR, Cnt, 0, Cnt, .PicHeight)

                        Cnt = 19 * .StepX
                        Grafic.DrawLine(PenR, Cnt, 0, Cnt, .PicHeight)

                        'Sekunden
                        Cnt = 13 * .StepX
                        For Cnt2 = 0 To 3
                            If Cnt2 <> 0 And Cnt2 <> 3 Then
                                Grafic.DrawLine(PenR, Cnt + 2 * Cnt2 * .StepX, 0, Cnt + 2 * Cnt2 * .StepX, .PicHeight)
                            End If
                            .LblTest.Text = Format((3 - Cnt2) * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt + .PicLeft + 2 * Cnt2 * .StepX - .LblTest.Width / 2, Y + .PicHeight)
                        Next
                        Cnt = 3 * .StepX
                        For Cnt2 = 0 To 3
                            If (Cnt2 <> 0 And Cnt2 <> 3) Then
                                Grafic.DrawLine(PenR, Cnt + 2 * Cnt2 * .StepX, 0, Cnt + 2 * Cnt2 * .StepX, .PicHeight)
                            End If

                            .LblTest.Text = Format(Cnt2 * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt + .PicLeft + 2 * Cnt2 * .StepX - .LblTest.Width / 2, Y + .PicHeight)
                        Next

                        ' Both vertical and both horizontal bitmap slots are set to the same
                        ' PicAux image.
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                    'Respiration
                    Case 2
                        .StepY = .PicHeight / YScal
                        ' The respiration chart uses 7 columns. Lines at columns 1 to 6 are
                        ' labelled 0 to 100 in steps of 20 on a percent axis.
                        .StepX = .PicWidth / 7
                        Cnt = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"

                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt, Y)

                        Cnt = .PicLeft
                        Y = .PicTop

                        PenR.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For Cnt2 = 0 To YScal
                            .LblTest.Text = CInt(YScal - Cnt2)
                            Y = .PicTop + Cnt2 * .StepY
                            If (Cnt2 Mod YServPos2) = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If

                            'Horizontal Striche
                            If Cnt2 <> 0 And Cnt2 <> YScal Then
                                Grafic.DrawLine(PenR, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If

                        Next Cnt2

                        .LblTest.Text = "%"
                        Cnt = .PicLeft + .PicWidth
                        Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt, Y)

                        'vertikale Striche
                        Cnt = .PicLeft
                        Y = .PicTop

                        PenR.Color = ColorTranslator.FromOle(COLOR_FONT)


                        For Cnt2 = 1 To 6
                            Cnt = Cnt2 * .StepX
                            Grafic.DrawLine(PenR, Cnt, 0, Cnt, .PicHeight)

                            .LblTest.Text = 20 * (Cnt2 - 1)
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                        Next

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                    'Softstart
                    Case 3
                        .StepY = .PicHeight / YScal
                        .StepX = .PicWidth / 20
                        Cnt = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"

                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt, Y)

                        Cnt = .PicLeft
                        Y = .PicTop
                        PenR.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For Cnt2 = 0 To YScal
                            .LblTest.Text = CInt(YScal - Cnt2)
                            Y = .PicTop + Cnt2 * .StepY
                            If Cnt2 Mod YServPos2 = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If

                            'Horizontal Striche
                            If Cnt2 <> 0 And Cnt2 <> YScal Then
                                Grafic.DrawLine(PenR, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next Cnt2

                        ' YMinLine is the number of pressure steps from the top down to the
                        ' minimum inspiratory pressure. With YScal 20 and a minimum of 5 it is 15,
                        ' so the black line is drawn at 15 × StepY.
                        YMinLine = YScal - Device.DevicePara(ParaNames.PressureInsp).Min / Device.DevicePara(ParaNames.PressureInsp).Convert

                        PenR.Color = Color.Black
                        Grafic.DrawLine(PenR, 0, .StepY * YMinLine, .PicWidth, .StepY * YMinLine)

                        Cnt = .PicLeft
                        Y = .PicTop + .PicHeight
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt, Y)

                        Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt + .PicWidth - .LblTest.Width, Y)

                        'vertikale Striche
                        For Cnt2 = 1 To 19
                            Cnt = .PicLeft + Cnt2 * .StepX
                            If (Cnt2 < 10) And (Cnt2 >= 4) And (Cnt2 Mod 2 = 0) Then

                                .LblTest.Text = (-(10 - Cnt2)) * 10
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width / 2, Y)
                            ElseIf (Cnt2 > 10) And (Cnt2 <= 16) And (Cnt2 Mod 2 = 0) Then

                                .LblTest.Text = (Cnt2 - 10) * 10
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width / 2, Y)
                            ElseIf Cnt2 = 10 Then

                                .LblTest.Text = 0
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width / 2, Y)
                            End If

                            If Cnt2 = 10 Then
                                PenR.Color = Color.Black
                            Else
                                PenR.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            Grafic.DrawLine(PenR, Cnt - .PicLeft, 0, Cnt - .PicLeft, .PicHeight)
                        Next Cnt2
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                    'Mask alarm
                    Case 4
                        ' The mask alarm chart uses 14 columns and 12 rows. It draws no hPa
                        ' caption, and its Y labels use the brush colour left from earlier
                        ' drawing.
                        .StepX = .PicWidth / 14

                        .StepY = .PicHeight / 12
                        Cnt = .PicLeft
                        Y = .PicTop

                        ' Rows are counted up from the bottom. Odd rows are labelled Cnt2 - 6 (−5,
                        ' −3, −1, 1, 3, 5), and row 6, the zero line, is drawn red.
                        For Cnt2 = 1 To 11
                            Y = .PicTop + .PicHeight - Cnt2 * .StepY
                            If (Cnt2 Mod 2 = 1) Then
                                .LblTest.Text = Cnt2 - 6
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If

                            If (Cnt2 = 6) Then
                                PenR.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                PenR.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            Grafic.DrawLine(PenR, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                        Next Cnt2

                        Cnt = .PicLeft
                        Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt + .PicWidth - .LblTest.Width, Y)

                        'vertikale Striche
                        PenR.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Even columns below 14 are labelled Cnt2 × 5 (0 to 60). Vertical lines
                        ' are drawn only for columns 1 to 12.
                        For Cnt2 = 0 To 14
                            Cnt = .PicLeft + Cnt2 * .StepX
                            If (Cnt2 < 14) And (Cnt2 Mod 2 = 0) Then
                                .LblTest.Text = Cnt2 * 5
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, Cnt - .LblTest.Width / 2, Y)
                            End If

                            If Cnt2 <> 0 And Cnt2 < 13 Then
                                Grafic.DrawLine(PenR, Cnt - .PicLeft, 0, Cnt - .PicLeft, .PicHeight)
                            End If
                        Next Cnt2
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                End Select

                ' The bitmap selection and auxiliary pictures are reset, so the chart starts with
                ' no overlay showing.
                .SelectedBitmapIndex = 0

                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False

                ' Invalidate makes the canvas repaint with the grid just drawn into its image.
                .PicDrawCanvas.Invalidate()
            End With
        Catch ex As Exception
            If (Debugvar) Then
                ErrorMessage("UpdateSettingsGraphicDisplay, " + ex.ToString(), "BiLevelST20.vb")
            End If
        Finally
            ' The canvas Graphics exists only after the early-return check and is disposed only if
            ' it was created. The pen is always disposed; the panel Graphics is kept in
            ' GraPnlGraphic until the next call.
            If Grafic IsNot Nothing Then
                Grafic.Dispose()
            End If
            PenR.Dispose()
        End Try
    End Sub

End Class
