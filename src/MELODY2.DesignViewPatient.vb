' Sizes, positions and fills every control of a patient form for this device from the form's
' current size, so the same layout scales with the window. DesignView first lays out the patient
' panel as two columns of equal rows and fills them from PatientPara. Only then, from that panel's
' final height, does it size the display and character panels below it. Row height is derived
' again from the display panel for the blower, pressure bar, therapy and device rows, which show
' DevicePara values. Brush, Fonts and the two pressure panel arrays persist across calls, and
' Frm.IsInitialized gates rebuilding the pressure bar graph.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.IO.Ports
Imports log4net

Partial Public Class MELODY2
    Inherits BiLevel

    ''' <summary>
    ''' Can be called again on the same form. Every position is recomputed from the form size each
    ''' time, while the pressure bar panels are rebuilt only when Frm.IsInitialized is False. The
    ''' Function has no As clause and no Return, so it hands back Nothing.
    ''' </summary>
    Public Overrides Function DesignView(ByVal Frm As FrmPatient)
        Dim SpaceWidth As Long
        Dim BarWidth As Long
        Dim PnlHigh As Long                 'Height of pressure unit panel
        Dim Top As Long                     'Top position of current object
        Dim Left As Long                    'Left position of current object
        Dim LblWidth As Long                'Width of label for all unit diplay elements
        Dim LblHigh As Long                 'Height of label for all unit diplay elements
        Dim BtnWidth As Integer             'Width of the button text
        Dim i As Integer
        Dim Width As Long                   'Width of current control
        Dim Height As Long
        Dim GraphPen As New Pen(Color.DarkGoldenrod)
        Dim Format As New StringFormat
        Dim PressureSpace As Long
        Dim Lbl As Label
        Dim DateBirthday As Date

        Dim LineWidth As Long
        Dim LinePos As Long

        Try
            Format.FormatFlags = StringFormatFlags.DisplayFormatControl

            ' Brush is shared with other members of the class. The previous brush is disposed
            ' before it is replaced, so repeated calls do not pile up undisposed GDI brushes.
            Fonts = FontNormal
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' Width, Height, Left and Top in this method are locals: the form's size and a moving
            ' layout cursor, not properties of this object. Every fraction below is taken of these
            ' two values or of sizes derived from them.
            Width = Frm.Width
            Height = Frm.Height

            'PnlPatient
            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' The patient panel starts at 94% by 45% of the form, offset 4% from the left and 3%
            ' from the top. For a 1000 x 800 form that is 940 x 360 at (40, 24). This height only
            ' seeds the row size; it is replaced once the content has been placed.
            Frm.PnlPatient.Width = CInt(Width * 0.94)
            Frm.PnlPatient.Height = CInt(Height * 0.45)
            Frm.PnlPatient.Top = CInt(Height * 0.03)
            Frm.PnlPatient.Left = CInt(Width * 0.04)
            Frm.PnlPatient.Parent = Frm

            'Patientendaten
            Frm.LblPatient.Font = FontHead
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            ' The heading sits at 3% of the panel width and 1.5% of its height. The heading on the
            ' display and character panels copies this offset later.
            Frm.LblPatient.Left = CInt(0.03 * Frm.PnlPatient.Width)
            Frm.LblPatient.Top = CInt(0.015 * Frm.PnlPatient.Height)

            ' These metrics are Long, so each product is rounded to a whole pixel when assigned,
            ' with ties going to even. For a 940 x 360 panel: LblHigh = 36, LblWidth = 431 (0.4587
            ' of the width), Left = 9, Top = 43 and PnlHigh = 4. Each row therefore starts 40 px
            ' below the previous one.
            LblHigh = 0.1 * Frm.PnlPatient.Height
            LblWidth = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            Left = 0.01 * Frm.PnlPatient.Width
            Top = 0.12 * Frm.PnlPatient.Height
            PnlHigh = 0.01 * Frm.PnlPatient.Height


            'PnlID
            Frm.PnlPatID.Left = CInt(Left)
            ' Every data row follows one pattern: a panel LblWidth x LblHigh at the cursor, a
            ' caption inset 2% of LblWidth, and an input starting at 37% of LblWidth. Everything
            ' is centred vertically by (LblHigh - control height) / 2.
            Frm.PnlPatID.Top = CInt(Top)
            Frm.PnlPatID.Width = CInt(LblWidth)
            Frm.PnlPatID.Height = CInt(LblHigh)
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            'IDLabel
            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = CInt(0.02 * LblWidth)
            ' Centring relies on the caption's current height, which AutoSize sets from its text.
            ' For example, LblHigh 36 and a 13-px label give CInt(11.5) = 12, because CInt rounds
            ' halves to even.
            Frm.LblPatID.Top = CInt((LblHigh - Frm.LblPatID.Height) / 2)
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            'IDTextbox
            Frm.TxtPatID.Height = CInt(LblHigh * 0.9)
            ' Text boxes are 90% of the row height and 60% of LblWidth wide, starting at 37%, so
            ' they end at 97% of the row. With LblWidth 431 that is left 159, width 259, right
            ' edge 418.
            Frm.TxtPatID.Width = CInt(LblWidth * 0.6)
            Frm.TxtPatID.Left = CInt(0.37 * LblWidth)
            Frm.TxtPatID.Top = CInt((LblHigh - Frm.TxtPatID.Height) / 2)
            Frm.TxtPatID.ForeColor = Color.Black

            ' Text receives the stored Value directly and relies on implicit conversion to a
            ' string. The same applies to the other plain text fields below.
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value

            'last name
            Top += LblHigh + PnlHigh

            'PnlLName
            Frm.PnlLName.Left = CInt(Left)
            ' The cursor has already moved down one row plus gap, so the left column rows start at
            ' 43, 83, 123 and so on, down to the phone row at 363 in the example.
            Frm.PnlLName.Top = CInt(Top)
            Frm.PnlLName.Width = CInt(LblWidth)
            Frm.PnlLName.Height = CInt(LblHigh)
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'nameLabel
            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = CInt(0.02 * LblWidth)
            Frm.LblLName.Top = CInt((LblHigh - Frm.LblLName.Height) / 2)
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            'nameTextbox
            Frm.TxtLName.Height = CInt(LblHigh * 0.9)
            Frm.TxtLName.Width = CInt(LblWidth * 0.6)
            Frm.TxtLName.Left = CInt(0.37 * LblWidth)
            Frm.TxtLName.Top = CInt((LblHigh - Frm.TxtLName.Height) / 2)
            Frm.TxtLName.ForeColor = Color.Black

            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value

            'first name
            Top += LblHigh + PnlHigh

            'PnlFname
            Frm.PnlFName.Left = CInt(Left)
            Frm.PnlFName.Top = CInt(Top)
            Frm.PnlFName.Width = CInt(LblWidth)
            Frm.PnlFName.Height = CInt(LblHigh)
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'fnameLabel
            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = CInt(0.02 * LblWidth)
            Frm.LblFName.Top = CInt((LblHigh - Frm.LblFName.Height) / 2)
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            'fnameTextbox
            Frm.TxtFName.Height = CInt(LblHigh * 0.9)
            Frm.TxtFName.Width = CInt(LblWidth * 0.6)
            Frm.TxtFName.Left = CInt(0.37 * LblWidth)
            Frm.TxtFName.Top = CInt((LblHigh - Frm.TxtFName.Height) / 2)
            Frm.TxtFName.ForeColor = Color.Black

            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value

            'Sex
            Top += LblHigh + PnlHigh

            'PnlSex
            Frm.PnlSex.Left = CInt(Left)
            Frm.PnlSex.Top = CInt(Top)
            Frm.PnlSex.Width = CInt(LblWidth)
            Frm.PnlSex.Height = CInt(LblHigh)
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'sexLabel
            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = CInt(0.02 * LblWidth)
            Frm.LblSex.Top = CInt((LblHigh - Frm.LblSex.Height) / 2)
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            'sexMaleRButton
            Frm.RBtnMale.Height = CInt(LblHigh * 0.9)
            Frm.RBtnFemale.Height = CInt(LblHigh * 0.9)
            ' Each sex option takes half of the usual 60% input width. Male starts at 37% and
            ' female at 67%, so the two sit edge to edge across the same span as a text box.
            Frm.RBtnMale.Width = CInt(LblWidth * 0.6 / 2)
            Frm.RBtnFemale.Width = CInt(LblWidth * 0.6 / 2)
            Frm.RBtnMale.Left = CInt(0.37 * LblWidth)
            Frm.RBtnMale.Top = CInt((LblHigh - Frm.RBtnMale.Height) / 2)
            Frm.RBtnFemale.Left = CInt(0.67 * LblWidth)
            Frm.RBtnFemale.Top = CInt((LblHigh - Frm.RBtnFemale.Height) / 2)
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' A stored 1 selects male and 2 selects female. Any other value, including 0, clears
            ' both options, so no sex is shown as chosen.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            Top += LblHigh + PnlHigh

            'PnlBirthday
            Frm.PnlBirthday.Left = CInt(Left)
            Frm.PnlBirthday.Top = CInt(Top)
            Frm.PnlBirthday.Width = CInt(LblWidth)
            Frm.PnlBirthday.Height = CInt(LblHigh)
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'BirthdayLabel
            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = CInt(0.02 * LblWidth)
            Frm.LblBirthday.Top = CInt((LblHigh - Frm.LblBirthday.Height) / 2)
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            'BirthdayTextbox
            Frm.TxtBirthday.Height = CInt(LblHigh * 0.9)
            ' The width is taken from the panel rather than from LblWidth. The panel was just set
            ' to CInt(LblWidth), so the result matches the other rows.
            Frm.TxtBirthday.Width = CInt(Frm.PnlBirthday.Width * 0.6)
            Frm.TxtBirthday.Left = CInt(0.37 * LblWidth)
            Frm.TxtBirthday.Top = CInt((LblHigh - Frm.TxtBirthday.Height) / 2)
            Frm.TxtBirthday.ForeColor = Color.Black

            ' The flag is inverted before the birthday text is assigned and inverted back
            ' afterwards. Anything that reads IsInitialized while this text changes sees the
            ' opposite of its normal value, and its net value after the pair is unchanged.
            Frm.IsInitialized = Not Frm.IsInitialized
            If PatientPara(PatientNames.Birthday).Value <> 0 Then
                ' PatientPara(PatientNames.Birthday) packs the birth date as year * 65536 + month * 256 + day, so 12
                ' May 1970 is 1970 * 65536 + 5 * 256 + 12 = 129107212. Zero means no date and
                ' leaves the box empty.
                DateBirthday = DateSerial(PatientPara(PatientNames.Birthday).Value \ 65536, (PatientPara(PatientNames.Birthday).Value \ 256) And 255, PatientPara(PatientNames.Birthday).Value And 255)
                ' ToShortDateString formats with the current culture, so the order of day, month
                ' and year in the box follows the machine's regional settings.
                Frm.TxtBirthday.Text = DateBirthday.ToShortDateString
            Else
                Frm.TxtBirthday.Text = ""
            End If

            Frm.IsInitialized = Not Frm.IsInitialized

            'Street
            Top += LblHigh + PnlHigh

            'PnlStreet
            Frm.PnlStreet.Left = CInt(Left)
            Frm.PnlStreet.Top = CInt(Top)
            Frm.PnlStreet.Width = CInt(LblWidth)
            Frm.PnlStreet.Height = CInt(LblHigh)
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'StreetLabel
            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = CInt(0.02 * LblWidth)
            Frm.LblStreet.Top = CInt((LblHigh - Frm.LblStreet.Height) / 2)
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            'StreetTextbox
            Frm.TxtStreet.Height = CInt(LblHigh * 0.9)
            Frm.TxtStreet.Width = CInt(LblWidth * 0.6)
            Frm.TxtStreet.Left = CInt(0.37 * LblWidth)
            Frm.TxtStreet.Top = CInt((LblHigh - Frm.TxtStreet.Height) / 2)
            Frm.TxtStreet.ForeColor = Color.Black

            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value

            'City
            Top += LblHigh + PnlHigh

            'PnlCity
            Frm.PnlCity.Left = CInt(Left)
            Frm.PnlCity.Top = CInt(Top)
            Frm.PnlCity.Width = CInt(LblWidth)
            Frm.PnlCity.Height = CInt(LblHigh)
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'CityLabel
            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = CInt(0.02 * LblWidth)
            Frm.LblCity.Top = CInt((LblHigh - Frm.LblCity.Height) / 2)
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            'CityTextbox
            Frm.TxtCity.Height = CInt(LblHigh * 0.9)
            Frm.TxtCity.Width = CInt(LblWidth * 0.6)
            ' Here the offset is taken from the panel width, which equals the rounded LblWidth, so
            ' the city box lines up with the other boxes.
            Frm.TxtCity.Left = CInt(0.37 * Frm.PnlCity.Width)
            Frm.TxtCity.Top = CInt((LblHigh - Frm.TxtCity.Height) / 2)
            Frm.TxtCity.ForeColor = Color.Black

            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value

            'ZipCode
            Top += LblHigh + PnlHigh

            'PnlZipCode
            Frm.PnlZipCode.Left = CInt(Left)
            Frm.PnlZipCode.Top = CInt(Top)
            Frm.PnlZipCode.Width = CInt(LblWidth)
            Frm.PnlZipCode.Height = CInt(LblHigh)
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'ZipCodeLabel
            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = CInt(0.02 * LblWidth)
            Frm.LblZipCode.Top = CInt((LblHigh - Frm.LblZipCode.Height) / 2)
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            'ZipCodeTextbox
            Frm.TxtZipCode.Height = CInt(LblHigh * 0.9)
            Frm.TxtZipCode.Width = CInt(LblWidth * 0.6)
            Frm.TxtZipCode.Left = CInt(0.37 * LblWidth)
            Frm.TxtZipCode.Top = CInt((LblHigh - Frm.TxtZipCode.Height) / 2)
            Frm.TxtZipCode.ForeColor = Color.Black

            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value

            'Phone
            Top += LblHigh + PnlHigh

            'PnlPhone
            Frm.PnlPhone.Left = CInt(Left)
            Frm.PnlPhone.Top = CInt(Top)
            Frm.PnlPhone.Width = CInt(LblWidth)
            Frm.PnlPhone.Height = CInt(LblHigh)
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'PhoneLabel
            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = CInt(0.02 * LblWidth)
            Frm.LblPhone.Top = CInt((LblHigh - Frm.LblPhone.Height) / 2)
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            'Phone
            Frm.TxtPhone.Height = CInt(LblHigh * 0.9)
            Frm.TxtPhone.Width = CInt(LblWidth * 0.6)
            Frm.TxtPhone.Left = CInt(0.37 * LblWidth)
            Frm.TxtPhone.Top = CInt((LblHigh - Frm.TxtPhone.Height) / 2)
            Frm.TxtPhone.ForeColor = Color.Black


            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value
            ' The right column restarts at the first row's top, so weight sits level with the
            ' patient ID.
            Top = Frm.PnlPatID.Top

            'Weight
            Left = 0.5312765957446809 * Frm.PnlPatient.Width

            'PnlWeight
            Frm.PnlWeight.Left = CInt(Left)
            ' The second column starts at 0.5313 of the panel width. With a 940-px panel that is
            ' 499, so a 431-wide row ends at 930, inside the 940 panel and 59 px to the right of
            ' the first column's end at 440.
            Frm.PnlWeight.Top = CInt(Top)
            Frm.PnlWeight.Width = CInt(LblWidth)
            Frm.PnlWeight.Height = CInt(LblHigh)
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'WeightLabel
            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = CInt(0.02 * LblWidth)
            Frm.LblWeight.Top = CInt((LblHigh - Frm.LblWeight.Height) / 2)
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)

            'WeightTextbox
            Frm.TxtWeight.Height = CInt(LblHigh * 0.9)
            ' The weight box is only 20% wide (37% to 57%). The unit caption follows at 58%, and
            ' the kg and lb options, 15% each, take 68% to 83% and 83% to 98%.
            Frm.TxtWeight.Width = CInt(LblWidth * 0.2)
            Frm.TxtWeight.Left = CInt(0.37 * LblWidth)
            Frm.TxtWeight.Top = CInt((LblHigh - Frm.TxtWeight.Height) / 2)
            Frm.TxtWeight.ForeColor = Color.Black

            'kgIcon
            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = CInt(0.58 * LblWidth)
            Frm.LblWeightUnit.Top = CInt((LblHigh - Frm.LblWeightUnit.Height) / 2)
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'WeightkgButton
            Frm.RBtnKg.Height = CInt(LblHigh * 0.9)
            Frm.RBtnLb.Height = CInt(LblHigh * 0.9)
            Frm.RBtnKg.Width = CInt(LblWidth * 0.15)
            Frm.RBtnLb.Width = CInt(LblWidth * 0.15)
            Frm.RBtnKg.Left = CInt(0.68 * LblWidth)
            Frm.RBtnKg.Top = CInt((LblHigh - Frm.RBtnKg.Height) / 2)
            Frm.RBtnLb.Left = CInt(0.83 * LblWidth)
            Frm.RBtnLb.Top = CInt((LblHigh - Frm.RBtnLb.Height) / 2)

            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' The height row repeats the weight row's layout one row lower, with cm and in options
            ' in the same positions.
            Top = Top + LblHigh + PnlHigh

            Frm.PnlHeight.Left = CInt(Left)
            Frm.PnlHeight.Top = CInt(Top)
            Frm.PnlHeight.Width = CInt(LblWidth)
            Frm.PnlHeight.Height = CInt(LblHigh)
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = CInt(0.02 * LblWidth)
            Frm.LblHeight.Top = CInt((LblHigh - Frm.LblHeight.Height) / 2)
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)

            Frm.TxtHeight.Height = CInt(LblHigh * 0.9)
            Frm.TxtHeight.Width = CInt(LblWidth * 0.2)
            Frm.TxtHeight.Left = CInt(0.37 * LblWidth)
            Frm.TxtHeight.Top = CInt((LblHigh - Frm.TxtHeight.Height) / 2)
            Frm.TxtHeight.ForeColor = Color.Black

            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = CInt(0.58 * LblWidth)
            Frm.LblHeightUnit.Top = CInt((LblHigh - Frm.LblHeightUnit.Height) / 2)
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            Frm.RBtnCm.Height = CInt(LblHigh * 0.9)
            Frm.RBtnIn.Height = CInt(LblHigh * 0.9)
            Frm.RBtnCm.Width = CInt(LblWidth * 0.15)
            Frm.RBtnIn.Width = CInt(LblWidth * 0.15)
            Frm.RBtnCm.Left = CInt(0.68 * LblWidth)
            Frm.RBtnCm.Top = CInt((LblHigh - Frm.RBtnCm.Height) / 2)
            Frm.RBtnIn.Left = CInt(0.83 * LblWidth)
            Frm.RBtnIn.Top = CInt((LblHigh - Frm.RBtnIn.Height) / 2)
            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            ' A UnitWeight of 0 selects kilograms. Any other value selects pounds, and the unit
            ' caption beside the box follows the choice.
            If UnitWeight = 0 Then
                Frm.RBtnKg.Checked = True
                Frm.RBtnLb.Checked = False
                Frm.LblWeightUnit.Text = "kg"
            Else
                Frm.RBtnKg.Checked = False
                Frm.RBtnLb.Checked = True
                Frm.LblWeightUnit.Text = "lb"
            End If

            ' A UnitHeight of 0 selects centimetres. Any other value selects inches, and the unit
            ' caption is set to match.
            If UnitHeight = 0 Then
                Frm.RBtnCm.Checked = True
                Frm.RBtnIn.Checked = False
                Frm.LblHeightUnit.Text = "cm"
            Else
                Frm.RBtnCm.Checked = False
                Frm.RBtnIn.Checked = True
                Frm.LblHeightUnit.Text = "in"
            End If


            'Setzen des Gewichts in der TextBox anhand der Einheit kg oder lb
            If PatientPara(PatientNames.Weight).Value <> 0 Then
                ' Value / Convert gives the weight in kg, shown with one decimal. In pounds it is
                ' multiplied by 2.204623 first; for example, if Convert were 10, a stored 750
                ' shows 75.0 kg or 165.3 lb. A stored 0 leaves the box empty.
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Strings.Format(2.204623 * PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Strings.Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If

            'Setzen der Größe in der TextBox anhand der Einheit cm oder in
            If PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then    'inch
                    ' Inches are centimetres times 0.393701, rounded to whole inches. Math.Round
                    ' with 0 digits rounds halves to even. For example, 180 cm gives 70.87, shown
                    ' as 71.
                    Frm.TxtHeight.Text = Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    ' In centimetres the stored value is shown as is, without dividing by Convert.
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If

            Top += LblHigh + PnlHigh

            'BMI
            'PnlBMI
            Frm.PnlBMI.Left = CInt(Left)
            Frm.PnlBMI.Top = CInt(Top)
            ' BMI and blood pressure share one row. BMI takes the first 40% of LblWidth and blood
            ' pressure starts at 42% with 58% width. In the example BMI spans 499 to 671 and blood
            ' pressure spans 680 to 930.
            Frm.PnlBMI.Width = CInt(LblWidth * 0.4)
            Frm.PnlBMI.Height = CInt(LblHigh)
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'BMILabel
            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = CInt(0.02 * LblWidth)
            Frm.LblBMI.Top = CInt((LblHigh - Frm.LblBMI.Height) / 2)
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            'BMIValueLabel
            Frm.LblBMIValue.AutoSize = True
            ' The value is placed after the caption's measured width plus a 4% margin, so it
            ' follows the caption whatever the language.
            Frm.LblBMIValue.Left = CInt(0.04 * LblWidth + Frm.LblBMI.Width)
            Frm.LblBMIValue.Top = CInt((LblHigh - Frm.LblBMIValue.Height) / 2)
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Blood Pressure
            Frm.PnlBP.Left = CInt(Left + 0.42 * LblWidth)
            Frm.PnlBP.Top = CInt(Top)
            Frm.PnlBP.Width = CInt(LblWidth * 0.58)
            Frm.PnlBP.Height = CInt(LblHigh)
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = CInt(0.02 * LblWidth)
            Frm.LblBP.Top = CInt((LblHigh - Frm.LblBP.Height) / 2)
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)
            Frm.TxtMin.Height = CInt(LblHigh * 0.9)
            Frm.TxtMin.Width = CInt(Frm.PnlBP.Width * 0.15)
            ' Within the blood pressure panel the systolic box sits at 60%, the slash at 75% and
            ' the diastolic box at 80%, each box 15% wide. The row reads systolic / diastolic from
            ' left to right; a 250-px panel puts them at 150, 188 and 200.
            Frm.TxtMin.Left = CInt(0.8 * Frm.PnlBP.Width)
            Frm.TxtMin.Top = CInt((LblHigh - Frm.TxtMin.Height) / 2)

            Frm.TxtMin.ForeColor = Color.Black

            ' A stored 0 means no reading and shows an empty box. The systolic box below follows
            ' the same rule.
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If

            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = CInt(0.75 * Frm.PnlBP.Width)
            Frm.LblSlash.Top = CInt((LblHigh - Frm.LblSlash.Height) / 2)
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            Frm.TxtMax.Height = CInt(LblHigh * 0.9)
            Frm.TxtMax.Width = CInt(Frm.PnlBP.Width * 0.15)
            Frm.TxtMax.Left = CInt(0.6 * Frm.PnlBP.Width)
            Frm.TxtMax.Top = CInt((LblHigh - Frm.TxtMax.Height) / 2)
            Frm.TxtMax.ForeColor = Color.Black

            If PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""
            End If

            ' BMI is mass in kg over height in metres squared, for example 75 / 1.80^2 = 23.1. The
            ' zero check on the height keeps the division defined. The value label is cleared
            ' first, so when either field is empty or the height is zero no BMI is shown.
            Frm.LblBMIValue.Text = ""
            ' The emptiness test uses the text boxes just filled, while the calculation uses the
            ' stored values. A height of 0 therefore gives no BMI even though the check on the
            ' text passed.
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                Dim BMI As Single
                Dim SizeBMI As Single

                If PatientPara(PatientNames.Height).Value <> 0 Then
                    BMI = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                    SizeBMI = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert

                    ' PatientPara(PatientNames.Weight) is stored in kg and PatientPara(PatientNames.Height) in cm, whatever unit is shown.
                    SizeBMI = SizeBMI / 100
                    ' Visibility is only ever switched on here. When no BMI is computed, the label
                    ' keeps its earlier visibility but holds empty text.
                    Frm.LblBMIValue.Visible = True

                    Frm.LblBMIValue.Text = Strings.Format(BMI / (SizeBMI ^ 2), "0.0")

                End If
            End If

            'insurance
            Top = Top + LblHigh + PnlHigh

            'PnlInsurance
            Frm.PnlInsurance.Left = CInt(Left)
            ' Insurance and GP continue the right column below the BMI row, at 163 and 203 in the
            ' example.
            Frm.PnlInsurance.Top = CInt(Top)
            Frm.PnlInsurance.Width = CInt(LblWidth)
            Frm.PnlInsurance.Height = CInt(LblHigh)
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'InsuranceLabel
            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = CInt(0.02 * LblWidth)
            Frm.LblInsurance.Top = CInt((LblHigh - Frm.LblInsurance.Height) / 2)
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            'InsuranceTextbox
            Frm.TxtInsurance.Height = CInt(LblHigh * 0.9)
            Frm.TxtInsurance.Width = CInt(LblWidth * 0.6)
            Frm.TxtInsurance.Left = CInt(0.37 * LblWidth)
            Frm.TxtInsurance.Top = CInt((LblHigh - Frm.TxtInsurance.Height) / 2)
            Frm.TxtInsurance.ForeColor = Color.Black

            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value

            'GP
            Top = Top + LblHigh + PnlHigh

            'PnlGP
            Frm.PnlGP.Left = CInt(Left)
            Frm.PnlGP.Top = CInt(Top)
            Frm.PnlGP.Width = CInt(LblWidth)
            Frm.PnlGP.Height = CInt(LblHigh)
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'GPLabel
            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = CInt(0.02 * LblWidth)
            Frm.LblGP.Top = CInt((LblHigh - Frm.LblGP.Height) / 2)
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            'GPTextbox
            Frm.TxtGP.Height = CInt(LblHigh * 0.9)
            Frm.TxtGP.Width = CInt(LblWidth * 0.6)
            Frm.TxtGP.Left = CInt(0.37 * LblWidth)
            Frm.TxtGP.Top = CInt((LblHigh - Frm.TxtGP.Height) / 2)
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value

            Top = Top + LblHigh + PnlHigh

            'Comment
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            ' The comment heading is inset from the column by the same amount the panel heading is
            ' inset from the panel. It sits 2% of the panel height below the row start, 250 in the
            ' example.
            Frm.LblComment.Left = CInt(Left + Frm.LblPatient.Left)
            Frm.LblComment.Top = CInt(Top + 0.02 * Frm.PnlPatient.Height)
            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value

            'CommentTextbox
            Top = Top + LblHigh + PnlHigh
            ' The comment box is as tall as three rows with the two gaps between them, 3 x 36 + 2
            ' x 4 = 116 in the example.
            Frm.TxtComment.Height = CInt(3 * LblHigh + 2 * PnlHigh)
            Frm.TxtComment.Width = CInt(LblWidth)
            Frm.TxtComment.Left = CInt(Left)
            Frm.TxtComment.Top = CInt(Top)
            Frm.TxtComment.Multiline = True

            ' The cursor moves past the box plus a double gap, so the buttons start at 283 + 116 +
            ' 8 = 407 in the example.
            Top = Top + Frm.TxtComment.Height + PnlHigh * 2


            'Buttons (Test, Übernehmen)
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            ' LblTest serves as a measuring tool: it takes each button caption in turn, and
            ' BtnWidth keeps the wider of the two auto-sized widths. Both buttons then get the
            ' same size whatever the language.
            BtnWidth = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(19)
            If BtnWidth < Frm.LblTest.Width Then
                BtnWidth = Frm.LblTest.Width
            End If
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(19)
            ' Buttons are 2.5 times the wider caption, so a 40-px caption gives 100-px buttons.
            Frm.BtnReset.Width = CInt(BtnWidth * 2.5)
            Frm.BtnAccept.Width = CInt(BtnWidth * 2.5)
            Frm.BtnReset.Height = CInt(LblHigh)
            Frm.BtnAccept.Height = CInt(LblHigh)
            Frm.BtnReset.Top = CInt(Top)
            Frm.BtnAccept.Top = CInt(Top)
            ' Accept is right-aligned with the comment box. Reset starts two button widths to the
            ' left of Accept, leaving one button width of space between them; with a box ending at
            ' 930 and 100-px buttons, Accept spans 830 to 930 and Reset 630 to 730.
            Frm.BtnAccept.Left = CInt(Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width)
            Frm.BtnReset.Left = CInt(Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width)

            ' The panel height is now fitted to its content: the buttons' bottom plus the heading
            ' offset as a bottom margin, 407 + 36 + 5 = 448 in the example. This must happen
            ' before the display panel, whose height and top depend on it.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlDisplay.Width = CInt(Width * 0.6)
            ' The display panel takes whatever remains of 90% of the form height below the patient
            ' panel, with a 3% gap. In the example it is 720 - 448 = 272 high at top 24 + 448 + 24
            ' = 496.
            Frm.PnlDisplay.Height = CInt(Height * 0.9 - Frm.PnlPatient.Height)
            Frm.PnlDisplay.Top = CInt(Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * Height)
            Frm.PnlDisplay.Left = CInt(Width * 0.04)
            Frm.PnlDisplay.Parent = Frm

            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = CInt(Width * 0.3)
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' The character panel starts 8% plus 60% of the form width in and is 30% wide. With a
            ' 1000-px form it spans 680 to 980, leaving a 4% gap after the display panel.
            Frm.PnlCharacter.Left = CInt(Width * 0.08 + Width * 0.6)
            Frm.PnlCharacter.Parent = Frm


            'Display Values
            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)
            ' Both headings reuse the patient heading's offsets so all three panels look alike.
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top

            'Blower
            Left = 0.01 * Frm.PnlPatient.Width
            ' Row metrics are recomputed for the display panel: the height below the first row's
            ' top is split into six equal slots, 95% row and 5% gap. For 272 - 43 = 229 that gives
            ' LblHigh 36 and PnlHigh 2. LblWidth is kept from the patient layout.
            Top = Frm.PnlPatID.Top
            LblHigh = 0.95 * (Frm.PnlDisplay.Height - Top) / 6
            PnlHigh = 0.05 * (Frm.PnlDisplay.Height - Top) / 6

            'PnlBlower
            Frm.PnlBlower.Left = CInt(Left)
            Frm.PnlBlower.Top = CInt(Top)
            Frm.PnlBlower.Width = CInt(LblWidth)
            ' The blower panel is three rows tall with two gaps, 112 px in the example. This
            ' matches the three stacked rows of the therapy column beside it.
            Frm.PnlBlower.Height = CInt(LblHigh * 3 + 2 * PnlHigh)
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'BlowerPic
            Frm.PicBlower.Width = CInt(LblHigh / 2.5)
            ' Icons are square, LblHigh / 2.5 (14 px for a 36-px row), inset 5% of LblWidth and
            ' centred vertically. Captions start at 10%, just after the icon.
            Frm.PicBlower.Height = CInt(LblHigh / 2.5)
            Frm.PicBlower.Left = CInt(0.05 * LblWidth)
            Frm.PicBlower.Top = CInt((LblHigh - Frm.PicBlower.Height) / 2)

            'BlowerLabel Text
            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = CInt(0.1 * LblWidth)
            Frm.LblBlower.Top = CInt((LblHigh - Frm.LblBlower.Height) / 2)
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30) 'Blower

            'BlowerButtonText (On / Off)
            Lbl = New Label
            ' The temporary label takes the on/off text in the normal font only so that its height
            ' can be compared with the room available in the row.
            Lbl.Font = FontNormal
            Lbl.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)


            ' When the caption is taller than 70% of the row, the button gets 71% of the row and
            ' its top is fixed at 7.5% of the row. Otherwise it is 70% high and centred.
            If 0.7 * LblHigh < Lbl.Height Then

                Frm.BtnOnoff.Height = CInt(0.71 * LblHigh)
                Frm.BtnOnoff.Top = CInt(0.15 * LblHigh / 2)
            Else
                Frm.BtnOnoff.Height = CInt(0.7 * LblHigh)
                Frm.BtnOnoff.Top = CInt((LblHigh - Frm.BtnOnoff.Height) / 2)

            End If

            Frm.BtnOnoff.Width = CInt(0.3 * LblWidth)
            ' The button is 30% of LblWidth wide and right-aligned at 98% of it, keeping the same
            ' 2% right margin as the captions' left margin.
            Frm.BtnOnoff.Left = CInt(0.98 * LblWidth - Frm.BtnOnoff.Width)

            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            Top = Top + PnlHigh + LblHigh

            'Pressure BarGraph
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = CInt(0.1 * LblWidth)
            ' The pressure caption is placed so its bottom ends a tenth of its own height above
            ' three row heights, near the bottom of the three-row blower area.
            Frm.LblPressure.Top = CInt(LblHigh * 3 - 1.1 * Frm.LblPressure.Height)
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34) 'Pressure

            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = CInt(0.4 * LblWidth)
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"  'mbar

            ' The bar geometry comes from 70% of LblWidth split into 43 steps. For LblWidth 431:
            ' PressureSpace = CInt(302 / 43) = 7 and SpaceWidth = 21. BarWidth = 21 / 31 rounds to
            ' 1 and is raised to 2, giving LineWidth = 1.
            PressureSpace = CInt(CInt(0.7 * LblWidth) / 43)
            SpaceWidth = CInt(3 * PressureSpace)

            BarWidth = SpaceWidth / 31
            ' The floor of 2 keeps LineWidth, which is half of BarWidth, at least 1 px, so no tick
            ' panel ends up zero wide.
            If BarWidth < 2 Then BarWidth = 2
            LineWidth = BarWidth / 2
            LinePos = 0

            ' Frm.IsInitialized is set True at the end of this method, so the bar graph is built
            ' when the flag is False and skipped when it is True. On a later call in the skipped
            ' case, its panels keep their earlier sizes.
            If Not Frm.IsInitialized Then
                'PnlGrayBack
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = CInt(1.3 * LblHigh)
                Frm.PnlBack.Height = CInt(LblHigh)
                ' The backing width covers 40 segments, 21 thick marks and 20 thin marks: 7 x 40 +
                ' 2 x 21 + 1 x 20 = 342 in the example. It starts at 10% of LblWidth, the same
                ' left edge as the captions.
                Frm.PnlBack.Width = CInt(PressureSpace * 40 + BarWidth * 21 + LineWidth * 20)
                Frm.PnlBack.Left = CInt(0.1 * LblWidth)

                'PnlGreenBar
                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                ' The coloured strip is a tenth of the row high at the top of the backing, with
                ' the same width. The tick panels are added inside it.
                Frm.PnlColor.Height = CInt(0.1 * LblHigh)
                Frm.PnlColor.Width = CInt(PressureSpace * 40 + BarWidth * 21 + LineWidth * 20)
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack

                ' Panels from an earlier build are detached from their container before the array
                ' is replaced, so a rebuild does not leave stale ticks behind the new ones.
                If PnlPressureBack IsNot Nothing AndAlso PnlPressureBack.Count > 0 Then
                    For i = PnlPressureBack.Count - 1 To 0 Step -1
                        Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                    Next
                End If

                PnlPressureBack = New PnlArray(Frm)

                ' Thirty-nine tick panels are built, with even indexes one LineWidth wide and odd
                ' indexes one BarWidth wide. LinePos sums the widths placed so far.
                For i = 0 To 38
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(i))
                    PnlPressureBack(i).Top = 0
                    PnlPressureBack(i).Height = CInt(LblHigh)
                    ' Left is BarWidth + PressureSpace * (i + 1) + LinePos. In the example: i = 0
                    ' at 9 (1 wide), i = 1 at 17 (2 wide), i = 2 at 26 (1 wide).
                    PnlPressureBack(i).Left = CInt(BarWidth + PressureSpace + i * PressureSpace + LinePos)
                    If i Mod 2 = 0 Then
                        PnlPressureBack(i).Width = CInt(LineWidth)
                        LinePos += LineWidth
                    Else
                        PnlPressureBack(i).Width = CInt(BarWidth)
                        LinePos += BarWidth
                    End If
                    PnlPressureBack(i).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next

                If PnlPressureBar IsNot Nothing AndAlso PnlPressureBar.Count > 0 Then
                    For i = PnlPressureBar.Count - 1 To 0 Step -1
                        Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                    Next
                End If
                PnlPressureBar = New PnlArray(Frm)

                ' LinePos is reused as the running sum for the segments, so it has to start from
                ' zero again.
                LinePos = 0
                ' Forty segments, each PressureSpace wide, are placed between the ticks. LinePos
                ' grows by BarWidth on even indexes and by LineWidth on odd ones before each
                ' segment is placed.
                For i = 0 To 39
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(i))
                    PnlPressureBar(i).Top = CInt(0.15 * LblHigh)
                    PnlPressureBar(i).Height = CInt(0.8 * LblHigh)
                    PnlPressureBar(i).Width = CInt(PressureSpace)
                    If i Mod 2 = 0 Then
                        LinePos += BarWidth
                    Else
                        LinePos += LineWidth
                    End If
                    ' Left is i * PressureSpace + LinePos. In the example: i = 0 spans 2 to 9, i =
                    ' 1 spans 10 to 17 and i = 2 spans 19 to 26, filling the gaps between the
                    ' ticks at 9, 17 and 26. The last segment, at 333 to 340, ends inside the
                    ' 342-px backing.
                    PnlPressureBar(i).Left = CInt(i * PressureSpace + LinePos)
                    PnlPressureBar(i).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next

                'Pressure name text
                Frm.LblFirstPress.Text = "0"
                ' The scale is marked 0, 10 and 20 at the start, middle and end of the backing
                ' panel.
                Frm.LblMiddlePress.Text = "10"
                Frm.LblEndPress.Text = "20"

                ' All three scale labels take their top from the first label's height, so their
                ' bottoms line up at 1.4 row heights.
                Frm.LblFirstPress.Top = CInt(LblHigh * 1.4 - Frm.LblFirstPress.Height)
                Frm.LblMiddlePress.Top = CInt(LblHigh * 1.4 - Frm.LblFirstPress.Height)
                Frm.LblEndPress.Top = CInt(LblHigh * 1.4 - Frm.LblFirstPress.Height)

                ' Each label is centred on a point of the backing panel: its left edge (0.1 x
                ' LblWidth, where the backing starts), its middle, and its right edge.
                Frm.LblFirstPress.Left = CInt(0.1 * LblWidth - Frm.LblFirstPress.Width * 0.5)
                Frm.LblMiddlePress.Left = CInt(0.1 * LblWidth + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5)
                Frm.LblEndPress.Left = CInt(0.1 * LblWidth + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5)
            End If

            Top = Frm.PnlPatID.Top

            'PnlTherapy
            Frm.PnlTherapy.Left = CInt(2 * Left + Frm.PnlBlower.Width)
            ' The therapy column starts one margin to the right of the blower panel, at 2 x 9 +
            ' 431 = 449. Its width 600 - 27 - 431 = 142 leaves the same 9-px margin at the display
            ' panel's right edge.
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = CInt(Frm.PnlDisplay.Width - 3 * Left - LblWidth)
            Frm.PnlTherapy.Height = CInt(LblHigh)
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicTherapy.Width = CInt(LblHigh / 2.5)
            Frm.PicTherapy.Height = CInt(LblHigh / 2.5)
            Frm.PicTherapy.Left = CInt(0.05 * LblWidth)
            Frm.PicTherapy.Top = CInt((LblHigh - Frm.PicTherapy.Height) / 2)

            'TherapyLabel Text
            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = CInt(0.1 * LblWidth)
            Frm.LblTherapy.Top = CInt((LblHigh - Frm.LblTherapy.Height) / 2)
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30) 'Therapy
            ' Therapy, soft start and mask test take one row each, spaced like the blower panel's
            ' three rows, so the two columns end level.
            Frm.PnlTherapy.Visible = True

            'PnlSoftstart
            Top += PnlHigh + LblHigh
            Frm.PnlSoftstart.Left = CInt(2 * Left + Frm.PnlBlower.Width)
            Frm.PnlSoftstart.Top = CInt(Top)
            Frm.PnlSoftstart.Width = CInt(Frm.PnlDisplay.Width - 3 * Left - LblWidth)
            Frm.PnlSoftstart.Height = CInt(LblHigh)
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'SoftstartPic
            Frm.PicSoftstart.Width = CInt(LblHigh / 2.5)
            Frm.PicSoftstart.Height = CInt(LblHigh / 2.5)
            Frm.PicSoftstart.Left = CInt(0.05 * LblWidth)
            Frm.PicSoftstart.Top = CInt((LblHigh - Frm.PicSoftstart.Height) / 2)
            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = CInt(0.1 * LblWidth)
            Frm.LblSoftstart.Top = CInt((LblHigh - Frm.LblSoftstart.Height) / 2)
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31) 'Softstart
            Frm.PnlSoftstart.Visible = True

            'PnlMasktest
            Top += PnlHigh + LblHigh
            Frm.PnlMasktest.Left = CInt(2 * Left + Frm.PnlBlower.Width)
            Frm.PnlMasktest.Top = CInt(Top)
            Frm.PnlMasktest.Width = CInt(Frm.PnlDisplay.Width - 3 * Left - LblWidth)
            Frm.PnlMasktest.Height = CInt(LblHigh)
            Frm.PnlMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'MasktestPic
            Frm.PicMasktest.Width = CInt(LblHigh / 2.5)
            Frm.PicMasktest.Height = CInt(LblHigh / 2.5)
            Frm.PicMasktest.Left = CInt(0.05 * LblWidth)
            Frm.PicMasktest.Top = CInt((LblHigh - Frm.PicMasktest.Height) / 2)

            'MasktestLabel Text
            Frm.LblMasktest.AutoSize = True
            Frm.LblMasktest.Left = CInt(0.1 * LblWidth)
            Frm.LblMasktest.Top = CInt((LblHigh - Frm.LblMasktest.Height) / 2)
            Frm.LblMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMasktest.Text = PRFrmMain.PatLng(32) 'Leakage test
            Frm.PnlMasktest.Visible = True

            'Mode
            Left = 0.01 * Frm.PnlPatient.Width
            ' The device information column restarts at the first row's position with rows 65% of
            ' LblWidth wide. Value captions start at 45% of LblWidth.
            Top = Frm.PnlPatID.Top
            'PnlMode
            Frm.PnlMode.Left = CInt(Left)
            Frm.PnlMode.Top = CInt(Top)
            Frm.PnlMode.Width = CInt(LblWidth * 0.65)
            Frm.PnlMode.Height = CInt(LblHigh)
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'ModeLabel
            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = CInt(0.02 * LblWidth)
            Frm.LblMode.Top = CInt((LblHigh - Frm.LblMode.Height) / 2)
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)

            'ModeValueLabel
            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = CInt(0.45 * LblWidth)
            Frm.LblModeValue.Top = CInt((LblHigh - Frm.LblModeValue.Height) / 2)
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            ' Mode values 6, 3, 4 and 5 map to PCV, Bilevel S, Bilevel ST and Bilevel T. All four
            ' show the minimum pressure row and hide the maximum one. Any other value leaves the
            ' mode text, both panels' visibility and the pressure captions as an earlier call or
            ' the designer left them.
            If DevicePara(ParaNames.Mode).Value = 6 Then
                'mode PCV
                Frm.LblModeValue.Text = "PCV"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(42) 'Inipresssure
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(43) 'minimum pressure'
            ElseIf DevicePara(ParaNames.Mode).Value = 3 Then
                'mode Bilevel_S
                Frm.LblModeValue.Text = "Bilevel S"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(42) 'Inipresssure
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(43) 'minimum pressure'
            ElseIf DevicePara(ParaNames.Mode).Value = 4 Then
                'mode Bilevel_ST
                Frm.LblModeValue.Text = "Bilevel ST"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(42) 'Inipresssure
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(43) 'minimum pressure'
            ElseIf DevicePara(ParaNames.Mode).Value = 5 Then
                'mode Bilevel_T
                Frm.LblModeValue.Text = "Bilevel T"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(42) 'Inipresssure
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(43) 'minimum pressure'
            End If

            Top = Top + PnlHigh + LblHigh
            'StartPressure
            'PnlStartPressure
            Frm.PnlStartPressure.Left = CInt(Left)
            Frm.PnlStartPressure.Top = CInt(Top)
            Frm.PnlStartPressure.Width = CInt(LblWidth * 0.65)
            Frm.PnlStartPressure.Height = CInt(LblHigh)
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'StartPressureLabel
            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Left = CInt(0.02 * LblWidth)
            Frm.LblStartPressure.Top = CInt((LblHigh - Frm.LblStartPressure.Height) / 2)
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'StartPressureValueLabel
            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = CInt(0.45 * LblWidth)
            Frm.LblStartPressureValue.Top = CInt((LblHigh - Frm.LblStartPressureValue.Height) / 2)
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The start pressure is the inspiratory value divided by Convert, followed by its
            ' unit. For example, Value 120 with Convert 10 and unit hPa would read "12 hPa", and a
            ' fraction such as 12.5 prints with the culture's decimal sign.
            Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressureInsp).Value / DevicePara(ParaNames.PressureInsp).Convert) & " " & DevicePara(ParaNames.PressureInsp).Unit  'press name
            'MinPressure
            Top = Top + PnlHigh + LblHigh
            'PnlMinPressure
            Frm.PnlMinPressure.Left = CInt(Left)
            Frm.PnlMinPressure.Top = CInt(Top)
            Frm.PnlMinPressure.Width = CInt(LblWidth * 0.65)
            Frm.PnlMinPressure.Height = CInt(LblHigh)
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'MinPressureLabel
            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Text = PRFrmMain.PatLng(43) 'minimum pressure'
            Frm.LblMinPressure.Left = CInt(0.02 * LblWidth)
            Frm.LblMinPressure.Top = CInt((LblHigh - Frm.LblMinPressure.Height) / 2)
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'MinPressureValueLabel
            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = CInt(0.45 * LblWidth)
            Frm.LblMinPressureValue.Top = CInt((LblHigh - Frm.LblMinPressureValue.Height) / 2)
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' The minimum pressure row shows the expiratory parameter, formatted the same way as
            ' the start pressure.
            Frm.LblMinPressureValue.Text = (DevicePara(ParaNames.PressureExsp).Value / DevicePara(ParaNames.PressureExsp).Convert) & " " & DevicePara(ParaNames.PressureExsp).Unit

            'SerialNumber
            Top = Top + PnlHigh + LblHigh

            'PnlSN
            Frm.PnlSN.Left = CInt(Left)
            Frm.PnlSN.Top = CInt(Top)
            Frm.PnlSN.Width = CInt(LblWidth * 0.65)
            Frm.PnlSN.Height = CInt(LblHigh)
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'SNLabel
            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = CInt(0.02 * LblWidth)
            Frm.LblSN.Top = CInt((LblHigh - Frm.LblSN.Height) / 2)
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            'SNValueLabel
            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = CInt(0.45 * LblWidth)
            Frm.LblSNValue.Top = CInt((LblHigh - Frm.LblSNValue.Height) / 2)
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Only the first 16 characters of the serial number are shown. Strings.Left returns
            ' the whole string when it is shorter.
            Frm.LblSNValue.Text = Strings.Left(DevicePara(ParaNames.SerialNumber).Value, 16)

            'SWVersion
            Top = Top + PnlHigh + LblHigh

            'PnlSVersion
            Frm.PnlSVersion.Left = CInt(Left)
            Frm.PnlSVersion.Top = CInt(Top)
            Frm.PnlSVersion.Width = CInt(LblWidth * 0.65)
            Frm.PnlSVersion.Height = CInt(LblHigh)
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'SVersionLabel
            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = CInt(0.02 * LblWidth)
            Frm.LblSVersion.Top = CInt((LblHigh - Frm.LblSVersion.Height) / 2)
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'PnlSVersionValue
            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = CInt(0.45 * LblWidth)
            Frm.LblSVersionValue.Top = CInt((LblHigh - Frm.LblSVersionValue.Height) / 2)
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' The version number is split into its whole part and three digits of fraction. For
            ' example, 2.015 gives "2" and Format(15, "000"), shown as 2.015, and 1.5 shows as
            ' 1.500. The "000" format rounds away tiny floating-point errors in the fraction.
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Strings.Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            Frm.PnlCharacter.Visible = True

            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True
            ' Setting the flag here means a later call skips building the pressure bar graph while
            ' the flag stays True.
            Frm.IsInitialized = True

        Catch ex As Exception
            ' An exception ends the layout where it occurred: controls handled before that keep
            ' their new values, and later ones keep their previous ones. The error text is passed
            ' to ErrorMessage only when Debugvar is set.
            If Debugvar Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
        Finally
            ' The pen is released on every path, whether the layout finished or an exception ended
            ' it early.
            GraphPen.Dispose()
        End Try

    End Function


End Class
